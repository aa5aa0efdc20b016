namespace IxroVex.RFID
{
	/// <summary>
	/// Internal enumeration to handle the return codes from
	/// rfid library API calls.
	/// </summary>
	internal enum RfidErrorCode
	{
		Success					= 0x00000000,
		DeviceNotAvailable		= 0x00000001,
		UnknownDevice			= 0x00000002,
		InvalidDevice			= 0x00000003,
		OperationFailed			= 0x00000004,
		TagLocked				= 0x00000005,
		NoSpace					= 0x00000006,
		DeviceNotFound			= 0x00000007,
		/// <summary>
		/// Unknown is the only negative member, so it stays apart from the zero-based codes above.
		/// </summary>
		Unknown					= -1
	}
}
