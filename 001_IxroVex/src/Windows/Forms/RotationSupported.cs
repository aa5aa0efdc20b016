using IxroVex.Utility;

namespace IxroVex.Windows.Forms
{
	/// <summary>
	/// <br><b>Class:</b> <br>The class RotationSupported is a stub class for the Wedge conversion.</br>
	/// </summary>
	internal class RotationSupported
	{
		#region Public Class Property(s)
		/// <summary>
		/// <p><b>Property:</b><p> Always returns false; screen rotation is not supported on this device.
		/// </summary>
		public bool isSupported
		{
			// Always false, so callers must not attempt rotation on this device.
			get { return false; }
		}
		#endregion //Public Class Property(s)
	}
}
