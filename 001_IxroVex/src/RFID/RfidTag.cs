namespace IxroVex.RFID
{
	/// <summary>
	/// A tag found by RfidReaderBase.ScanForAvailableTags.
	/// </summary>
	public class RfidTag
	{
	}
}
