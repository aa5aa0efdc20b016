using System;
using System.Runtime.InteropServices;

namespace IxroVex
{
	/// <summary>
	/// coredll named-event calls, used to tell other processes that a setting changed.
	/// </summary>
	internal class Win32
	{
		private const int EVENT_PULSE = 1;

		private Win32()
		{}

		[DllImport("coredll.dll", CharSet = CharSet.Unicode, SetLastError = true)]
		public static extern IntPtr CreateEvent(IntPtr lpEventAttributes, bool bManualReset, bool bInitialState, string lpName);

		/// <summary>
		/// coredll exports no PulseEvent; on Windows CE it is EventModify with EVENT_PULSE.
		/// </summary>
		public static bool PulseEvent(IntPtr hEvent)
		{
			return EventModify(hEvent, EVENT_PULSE);
		}

		[DllImport("coredll.dll", SetLastError = true)]
		public static extern bool CloseHandle(IntPtr hObject);

		[DllImport("coredll.dll", SetLastError = true)]
		private static extern bool EventModify(IntPtr hEvent, int function);
	}
}
