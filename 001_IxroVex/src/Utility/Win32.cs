/*
 * Declares the coredll calls for opening a device by name, sending it an I/O control code with in
 * and out byte buffers, and closing the handle; SetLastError lets callers read the failure code
 * through Marshal.GetLastWin32Error.
 */
using System;
using System.Runtime.InteropServices;

namespace IxroVex.Utility
{
	/// <summary>
	/// coredll file and device I/O calls, used to query stream drivers such as BKL1:.
	/// </summary>
	internal class Win32
	{
		private Win32()
		{}

		[DllImport("coredll.dll", CharSet = CharSet.Unicode, SetLastError = true)]
		public static extern IntPtr CreateFile(string lpFileName, uint dwDesiredAccess, uint dwShareMode, byte[] lpSecurityAttributes, uint dwCreationDisposition, uint dwFlagsAndAttributes, int hTemplateFile);

		[DllImport("coredll.dll", SetLastError = true)]
		public static extern bool DeviceIoControl(IntPtr hDevice, int dwIoControlCode, byte[] lpInBuffer, int nInBufferSize, byte[] lpOutBuffer, int nOutBufferSize, ref int lpBytesReturned, byte[] lpOverlapped);

		[DllImport("coredll.dll", SetLastError = true)]
		public static extern bool CloseHandle(IntPtr hObject);
	}
}
