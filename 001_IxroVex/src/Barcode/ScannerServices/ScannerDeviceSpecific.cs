using IxroVex.Configuration;
using IxroVex.Utility;

namespace IxroVex.Barcode.ScannerServices
{
	/// <summary>
	/// This class reports whether device specific scanner services are supported on this device.
	/// </summary>
	internal class ScannerDeviceSpecific
    {
		#region Constructor(s)		
		/// <summary>
		/// The private constructor keeps the class from being instantiated; its only member is
		/// static.
		/// </summary>
		private ScannerDeviceSpecific ()
		{

		}
		#endregion //Constructor(s)

		#region Public Class Property(s)
		/// <summary>
		/// Device specific scanner services on this device are supported
		/// </summary>
		public static bool IsSupported
		{
			// This build reports support unconditionally; no hardware probe is made.
			get { return true; }
		}
		#endregion //Public Class Property(s)
	}
}
