using System.Windows.Forms;

namespace IxroVex.Windows.Forms
{
	/// <summary>
	/// Enumeration that represents the clock-wise screen orientation modes.
	/// </summary>
	public enum Orientations
	{
		Orient0Degrees		= 0x00000000,		/// 0 degrees
		Orient90Degrees		= 0x00000001,		/// 90 degrees
		Orient180Degrees	= 0x00000002,		/// 180 degrees
		/// <summary>
		/// The values are not degrees/90: 270 degrees is 4, not 3. Do not compute them
		/// arithmetically.
		/// </summary>
		Orient270Degrees	= 0x00000004,		/// 270 degrees
	}
}
