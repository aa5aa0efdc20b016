using System.Runtime.InteropServices;

namespace IxroVex.Utility
{
	/// <summary>
	/// Encapsulates beep attributes.
	/// </summary>
	[StructLayout(LayoutKind.Sequential)]
	internal struct BeepType
	{
		/// <summary>
		/// With sequential layout, declaration order is memory order. Swapping freq and dur changes
		/// what native code reads.
		/// </summary>
		public uint freq;
		public uint dur;
	} // End Class BeepType
}
