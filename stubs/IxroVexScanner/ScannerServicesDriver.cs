// Stand-in for the Dalsavan handheld's IxroVex.Barcode.ScannerServices.ScannerServicesDriver: holds the
// scan engine settings the programs set; no engine reads them.
namespace IxroVex.Barcode.ScannerServices
{
	public class ScannerServicesDriver
	{
		public ScannerServicesDriver()
		{
		}

		public string ClickData { get; set; }
		public int ClickTime { get; set; }
		public int DotTime { get; set; }
		public int ScanResultTime { get; set; }
		public int Security { get; set; }
		public int Verify { get; set; }

		public bool CodabarEnabled { get; set; }
		public bool Code11Enabled { get; set; }
		public bool Code128Enabled { get; set; }
		public bool Code39Enabled { get; set; }
		public bool Code93Enabled { get; set; }
		public bool Discrete2Of5Enabled { get; set; }
		public bool EAN13Enabled { get; set; }
		public bool EAN8Enabled { get; set; }
		public bool I2Of5Enabled { get; set; }
		public bool IATA2Of5 { get; set; }
		public bool MSIPlesseyEnabled { get; set; }
		public bool ScanBeep { get; set; }
		public bool ScanIndicator { get; set; }
		public bool ScanLog { get; set; }
		public bool ScanResult { get; set; }
		public bool ShortCode { get; set; }
		public bool UPCAEnabled { get; set; }
		public bool UPCEANEnabled { get; set; }
		public bool UPCEEnabled { get; set; }
	}
}
