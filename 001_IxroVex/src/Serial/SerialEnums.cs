using System;

namespace IxroVex.Serial
{
	// Enumerated Type Mapping to dll
	/// <summary>
	/// Enumerated type that represents valid bytesizes.
	/// </summary>
	public enum ByteSizes
	{
		/// <summary>
		/// The value equals the bit count, so (ByteSizes)8 == Bits8.
		/// </summary>
		Bits7					= 7,					/// Seven byte size
		Bits8					= 8						/// Eight byte size
	}

	/// <summary>
	/// Enumerated type that represents valid DTR control values.
	/// </summary>
	public enum DTRControls
	{
		Disable					= 0,			/// Grounds the DTR line
		Enable					= 1,			/// Sets the DTR line high
		Handshake				= 2				/// Configured for hardware handshake
	}

	/// <summary>
	/// Enumerated type that represents valid port parities.
	/// </summary>
	public enum Parities
	{
		None					= 0,			/// No parity bit
		Odd						= 1,			/// Generates an odd parity checksum
		Even					= 2,			/// Generates an even parity checksum
		Mark					= 3,			/// Checksum is always high
		Space					= 4,			/// Checksum is always low
	}

	/// <summary>
	/// Enumerated type that represents valid port locations.
	/// </summary>
	public enum PortLocation
	{
		PortLocation_OnDevice		    = 0,		/// Port is located on the device
		PortLocation_OnDock				= 1,		/// Port is located on the dock
		PortLocation_Unknown			= 2			/// Port location is unknown
	}
	
	/// <summary>
	/// Enumerated type that represents valid purge buffers
	/// </summary>
	[Flags]
	public enum PurgeBuffers
	{
		/// <summary>
		/// Flags combine. For example, RXClear | TxClear == 0xC clears both buffers without
		/// cancelling pending reads or writes.
		/// </summary>
		RXAbort					= 0x2,			/// Purge the receive buffer and cancel pending read
		RXClear					= 0x8,			/// Purge the receive buffer and do not cancel pending read
		TxAbort					= 0x1,			/// Purge the transmit buffer and cancel pending write
		TxClear					= 0x4,			/// Purge the transmit buffer and do not cancel pending write

	}

	/// <summary>
	/// Enumerated type that represents valid RTS control values.
	/// </summary>
	public enum RTSControls
	{
		/// <summary>
		/// Values 0 to 2 match DTRControls, but Toggle exists only for RTS.
		/// </summary>
		Disable					= 0,			/// Grounds the RTS line
		Enable					= 1,			/// Sets the RTS line high
		Handshake				= 2	,			/// Configured for hardware handshake
		Toggle					= 3				/// RTS toggled to transfer each block
	}

	/// <summary>
	/// Enumerated type that represents valid read modes.
	/// </summary>
	public enum ReadMode
	{
		/// <summary>
		/// Line waits for a trailing &lt;CR&gt;&lt;LF&gt;, so data without one stays unread in that
		/// mode.
		/// </summary>
		Raw						= 0,			/// Read immediately from serial port buffer
		Line					= 1				/// Read block of data from serial port ending in <CR><LF>
	}

	/// <summary>
	/// Enumerated type that represents valid number of stop bits.
	/// </summary>
	public enum StopBits
	{
		/// <summary>
		/// The values are indexes, not stop-bit counts. Bits1 is 0 and Bits2 is 2, so never cast a
		/// count such as 1 straight to StopBits.
		/// </summary>
		Bits1					= 0,			/// One stop bit
		Bits15					= 1,			/// 1.5 stop bits
		Bits2					= 2				/// Two stop bits
	}
}
