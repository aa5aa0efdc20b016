namespace IxroVex.Barcode
{
	/// <summary>
	/// Values are fixed wire codes and have gaps; numbers must not be renumbered.
	/// </summary>
	public enum BarcodeSymbology : int {
		None = 0,
		Code39 = 1,
		Codabar = 2,
		Code128 = 3,
		Code2of5Straight = 4,
		IATA25 = 5,
		Interleaved2of5 = 6,
		Code93 = 7,
		UPCA = 8,
		UPCE = 9,
		EAN8 = 10,
		EAN13 = 11,
		Code11 = 12,
		MSIPlessy = 14,
		EAN128 = 15,
		UPCE1 = 16,
		PDF417 = 17,
		Code39FullAscii = 19,
		/// <summary>Not in Data Capture specification</summary>
		Trioptic = 21,
		Bookland = 22,
		CouponCode = 23,
		ISBT128 = 25,
		MicroPDF417 = 26,
		DataMatrix = 27,
		QRCode = 28,
		PostalPostNet = 30,
		PostalPlaNet = 31,
		Code32 = 32,
		ISBT128Concat = 33,
		PostalJapan = 34,
		PostalAustralia = 35,
		PostalDutch = 36,
		MaxiCode = 37,
		Postbar = 38,
		PostalRoyalMail = 39,
		MacroPDF417 = 40,
		RSS = 48,
		RSSLimited = 49,
		RSSExpanded = 50,
		ParameterFNC3 = 51,		
		ScanletWebCode = 55,
		CueCATCode = 56,

		/// <summary>
		/// The +64 range marks the two-digit supplement variant of the base code, e.g. UPCA_2 = 72.
		/// </summary>
		UPCA_2 = UPCA + 64,
		UPCE_2 = UPCE + 64,
		EAN8_2 = EAN8 + 64,
		EAN13_2 = EAN13 + 64,
		UPCE1_2 = UPCE1 + 64,

		CompositeCCA_EAN128 = 81,
		CompositeCCA_EAN13 = 82,
		CompositeCCA_EAN8 = 83,
		CompositeCCA_RSSExpanded = 84,
		CompositeCCA_RSSLimited = 85,
		CompositeCCA_RSS = 86,
		CompositeCCA_UPCA = 87,
		CompositeCCA_UPCE = 88,
		CompositeCCC_EAN128 = 89,
		TLC39 = 90,

		/// <summary>
		/// CC-B composites are the CC-A codes plus 16, e.g. CompositeCCB_EAN128 = 97.
		/// </summary>
		CompositeCCB_EAN128 = CompositeCCA_EAN128 + 16,
		CompositeCCB_EAN13 = CompositeCCA_EAN13 + 16,
		CompositeCCB_EAN8 = CompositeCCA_EAN8 + 16,
		CompositeCCB_RSSExpanded = CompositeCCA_RSSExpanded + 16,
		CompositeCCB_RSSLimited = CompositeCCA_RSSLimited + 16,
		CompositeCCB_RSS = CompositeCCA_RSS + 16,
		CompositeCCB_UPCA = CompositeCCA_UPCA + 16,
		CompositeCCB_UPCE = CompositeCCA_UPCE + 16,

		/// <summary>
		/// The +128 range marks the five-digit supplement variant of the base code, e.g. UPCA_5 =
		/// 136.
		/// </summary>
		UPCA_5 = UPCA + 128,
		UPCE_5 = UPCE + 128,
		EAN8_5 = EAN8 + 128,
		EAN13_5 = EAN13 + 128,
		UPCE1_5 = UPCE1 + 128,

		MacroMicroPDF = 154,
		UPC_EAN = 160,
		PostalKorea = 161,
		Aztec2D = 162,
		/// <summary>
		/// Resolves to 163, one past Aztec2D.
		/// </summary>
		Unknown = UPC_EAN + 3
	}

	/// <summary>
	/// Reported through a failure event rather than thrown; values are sparse codes.
	/// </summary>
	public enum ScanFailedError {
		/// <summary><b>Expected.</b> 
		/// <p>The scanner engine encountered an error during the scanning cycle.</p>
		/// </summary>
		/// <remarks><p>The scanner engine aborted its scanning cycle. The data being scanned was not complete. 
		/// This can occur if the scanner got confused while scanning; for instance if you moved the scanner 
		/// before the scanner had stopped scanning.</p>
		/// <p>Be sure to indicate the error to the user (by displaying a message on the screen, or sounding the beeper). 
		/// We have made this an event and not an exception, because it is to be expected to occur.</p></remarks>
		Failed = 1,
		/// <summary><b>Expected.</b> 
		/// <p>Scanning timed out. Either the scanner took too long to complete its scanning cycle, or there was no valid barcode to scan.</p>
		/// </summary>
		/// <remarks>
		/// <p>When scanning in <b>RasterMode.Sliding</b> mode, this error will be sent when the scanner times out (see 
		/// <see cref="IxroVex.Barcode.ScannerService.Timeout"/>), which frequently occurs, since the scanner will keep 
		/// trying to find a valid barcode until the scanner times out. The default operation (if you do not specify a Timeout) is 
		/// to have the scanner scan forever (until a valid scan, or the user cancels the scanning through the UI).</p>
		/// <p>In <b>RasterMode.Fixed</b> mode, this error occurs any time the scanner could not find a valid scan.</p>
		/// <p>Be sure to indicate the error to the user (by displaying a message on the screen or sounding the beeper). 
		/// We have made this an event and not an exception, because it is to be expected to occur.</p></remarks>
		TimedOut = 5,
		/// <summary><b>Expected.</b> 
		/// <p>Scanning was cancelled by the user (typically by releasing the trigger).</p>
		/// </summary>
		/// <remarks><p>In <see cref="RasterMode.Sliding"/> mode, the scanner will keep running until it is shutdown server-side. The UI will completely shut-down the 
		/// scanner after a user-configurable amount of time. The scanner will then notify its clients that the scan was cancelled.</p>
		/// <p>Be sure to indicate the error to the user (by displaying a message on the screen, or sounding the beeper). 
		/// We have made this an event and not an exception, because it is to be expected to occur.</p> 
		/// </remarks>
		Cancelled = 26
	}

	/// <summary>
	/// Raw trigger position passed to trigger event handlers.
	/// </summary>
	public enum TriggerState {
		Up = 0,
		Down = 1
	}

	public enum TriggerCaptureState {
		Disabled = 0,
		Enabled = 1
	}

	public delegate void ScanEventHandler(object sender, ScanEventArgs e);
	public delegate void ScanCompleteEventHandler(object sender, ScanCompleteEventArgs e);
	public delegate void ScanFailedEventHandler(object sender, ScanFailedEventArgs e);
	public delegate void ScanSingleClickEventHandler(object sender, ScanSingleClickEventArgs e);
	public delegate void ScanDoubleClickEventHandler(object sender, ScanDoubleClickEventArgs e);
	public delegate void ScanTriggerEventHandler(object sender, ScanTriggerEventArgs e);
}
