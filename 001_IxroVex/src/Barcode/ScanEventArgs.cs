using System;

namespace IxroVex.Barcode
{
	/// <summary>
	/// Event data of the scanner delegates in Barcodes.cs.
	/// </summary>
	public class ScanEventArgs : EventArgs
	{
	}

	/// <summary>
	/// Carries the text of a completed scan.
	/// </summary>
	public class ScanCompleteEventArgs : EventArgs
	{
		private string text;

		public ScanCompleteEventArgs(string text)
		{
			this.text = text;
		}

		public string Text
		{
			get { return text; }
		}
	}

	public class ScanFailedEventArgs : EventArgs
	{
	}

	public class ScanSingleClickEventArgs : EventArgs
	{
	}

	public class ScanDoubleClickEventArgs : EventArgs
	{
	}

	public class ScanTriggerEventArgs : EventArgs
	{
	}
}
