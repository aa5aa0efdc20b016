using System;
using System.Runtime.InteropServices;

namespace IxroVex.Runtime.InteropServices
{
	/// <summary>
	/// Converts sequential-layout structures and classes to and from their byte image.
	/// </summary>
	internal class Marshalling
	{
		private Marshalling()
		{}

		public static byte[] StructToByte(object structure)
		{
			byte[] buffer = new byte[Marshal.SizeOf(structure)];
			IntPtr ptr = Marshal.AllocHGlobal(buffer.Length);
			try
			{
				Marshal.StructureToPtr(structure, ptr, false);
				Marshal.Copy(ptr, buffer, 0, buffer.Length);
			}
			finally
			{
				Marshal.FreeHGlobal(ptr);
			}
			return buffer;
		}

		/// <summary>
		/// Reads an instance of structureType from length bytes of buffer starting at offset.
		/// </summary>
		public static object ByteToStruct(byte[] buffer, int offset, int length, Type structureType)
		{
			IntPtr ptr = Marshal.AllocHGlobal(Math.Max(length, Marshal.SizeOf(structureType)));
			try
			{
				Marshal.Copy(buffer, offset, ptr, length);
				return Marshal.PtrToStructure(ptr, structureType);
			}
			finally
			{
				Marshal.FreeHGlobal(ptr);
			}
		}
	}
}
