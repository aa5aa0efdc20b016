/*
 * Internal contract for an RFID reader: reports its details, lists supported tags, scans, and
 * exposes tags found.
 */
using System;

namespace IxroVex.RFID
{
	/// <summary>
	/// Internal Reader Interface
	/// </summary>
	internal interface RfidReaderBase : IDisposable
	{
		void Dispose();

		string[] GetReaderInformation();

		string[] EnumerateSupportedTags();

		int ScanForAvailableTags();
	
		RfidTag[] Tags { get; }

		string Name { get; }
	}
}
