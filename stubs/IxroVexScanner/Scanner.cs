// Stand-in for the Dalsavan handheld's IxroVex.Barcode.Scanner: no scan engine is attached, a scan
// arrives only through Scan, called by a test.
using IxroVex.Barcode.ScannerServices;

namespace IxroVex.Barcode
{
	public class Scanner
	{
		private ScannerServicesDriver driver;
		private bool enabled;

		public event ScanCompleteEventHandler ScanCompleteEvent;

		public Scanner()
		{
		}

		public ScannerServicesDriver Driver
		{
			get { return driver; }
			set { driver = value; }
		}

		public bool Enabled
		{
			get { return enabled; }
			set { enabled = value; }
		}

		/// <summary>
		/// Delivers a scanned label: raises ScanCompleteEvent with the text while the scanner is enabled.
		/// </summary>
		public void Scan(string text)
		{
			if (enabled && ScanCompleteEvent != null)
				ScanCompleteEvent(this, new ScanCompleteEventArgs(text));
		}
	}
}
