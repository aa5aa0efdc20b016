/*
 * Receives notifications from the native USI library and turns each successful data read into a
 * .NET event. USIClass creates a hidden Callback message window, registers its handle with the
 * library under WM_USI, and unregisters when the owning top-level form closes. Callback's WndProc
 * passes every WM_USI message to OnUSI. OnUSI fetches the byte buffer, decodes it with the ANSI
 * code page and raises DataReady with a USIEventArgs.
 */
using System;
using System.Text;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using Microsoft.WindowsCE.Forms;

namespace USICF
{
	internal class Callback : MessageWindow
	{
		public const int WM_USER = 0x0400;
		/// <summary>
		/// Equals WM_USER + 1 (0x0400 + 1); this id is handed to USI_Register, so the library's
		/// notifications arrive as this message.
		/// </summary>
		public const int WM_USI	 = 0x0401; 

		private USIClass container;

		public Callback(USIClass container)
		{
			this.container = container;
		}
		
		/// <summary>
		/// Only WM_USI is forwarded to the owner, but every message, WM_USI included, still reaches
		/// the base handler.
		/// </summary>
		protected override void WndProc(ref Microsoft.WindowsCE.Forms.Message m)
		{
			int msg = m.Msg;
			if (msg == Callback.WM_USI)
				container.OnUSI(m.WParam, m.LParam);
			
			base.WndProc(ref m);
		}

	}
	public class USIClass
	{
		private const int SM_ERROR_SYS   = 1;
		private const int SM_ERROR       = 2;
		private const int SM_DATAREADY   = 5;
		private const int CP_ACP	     = 0x00;

		// callback for USI messages
		private Callback msgUSI;

		// parent form
		private Form parentForm;

		// usi event handler
		public delegate void USIEventHandler(object sender, USIEventArgs e);

		// data ready
		private USIEventHandler handlerDataReady;

		[DllImport("USI.dll")]
		private static extern int USI_Register(IntPtr hWnd, UInt32 msgId);

		[DllImport("USI.dll")]
		private static extern int USI_EnableScan(int enable);

		[DllImport("USI.dll")]
		private static extern void USI_Unregister();

		[DllImport("USI.dll")]
		private static extern UInt32 USI_GetDataLength();

		[DllImport("USI.dll")]
		private static extern UInt32 USI_GetData(byte[] pData, UInt32 len, out UInt32 type);
		
		[DllImport("USI.dll")]
		private static extern void USI_ReadOK();

		[DllImport("USI.dll")]
		private static extern void USI_ResetData();

		[DllImport("CoreDLL.dll")]
		private static extern int MultiByteToWideChar( UInt32 CodePage, UInt32 dwFlags, byte[] lpMultiByteStr, 
			int cbMultiByte, StringBuilder lpWideCharStr, int cchWideChar );
		
		public event USIEventHandler DataReady
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add 	{ this.handlerDataReady += value; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove	{ this.handlerDataReady -= value; }
		}

		public USIClass(Form parent)
		{
			msgUSI = new Callback(this);

			// A zero result means no notifications would ever arrive, so construction fails
			// instead of returning an object that never raises events.
			if (USI_Register(msgUSI.Hwnd, (uint)Callback.WM_USI) == 0)
				throw new ApplicationException("USI register failed");

			// Scanning starts disabled; callers turn it on through EnableScanner.
			USI_EnableScan(0);
			// Hooks the top-level form rather than the given control, so unregistering happens
			// when the whole window closes.
			parentForm = (Form)parent.TopLevelControl;
			parentForm.Closed += new EventHandler(parentForm_Closed);
		}

		private void parentForm_Closed(object sender, EventArgs e)
		{
			USI_Unregister();
		}

		internal void OnUSI(IntPtr wpa, IntPtr lpa)
		{
			int 	 	msgType;
			UInt32 		len;
			UInt32		type;
			byte[] 		arrData;
			StringBuilder sb;
			USIEventArgs eUSI;

			msgType = wpa.ToInt32();

			// wParam carries the notification kind; SM_ERROR_SYS, SM_ERROR and any other code are
			// ignored here.
			if (msgType != SM_DATAREADY)
				return;

			len = USI_GetDataLength();
			arrData = new byte[len];
			// A nonzero result leads to USI_ReadOK, decoding and the event; a zero result discards
			// the pending data through USI_ResetData and raises nothing.
			if (USI_GetData(arrData, len, out type) != 0)
			{
				USI_ReadOK();
				
				sb = new StringBuilder((int)len);
				// The builder's capacity, equal to the byte count, caps the characters written:
				// for example, a 12-byte read allows at most 12 characters.
				MultiByteToWideChar( CP_ACP, 0, arrData, (int) len, sb, sb.Capacity );

				eUSI = new USIEventArgs(sb.ToString(), type);
				if (handlerDataReady != null)
					handlerDataReady(this, eUSI);
			}
			else
			{
				USI_ResetData();
			}
		}
		public void EnableScanner(bool enable)
		{
			if (enable)
				USI_EnableScan(1);
			else
				USI_EnableScan(0);
		}
	}
	/// <summary>
	/// Carries the decoded text and the type value from one read; both are set once in the
	/// constructor and only exposed through getters.
	/// </summary>
	public class USIEventArgs : EventArgs
	{
		string	_barcodeData;
		uint	_barcodeType;
		public USIEventArgs(string sBarcodeData, uint nBarcodeType)
		{
			_barcodeData = sBarcodeData;
			_barcodeType = nBarcodeType;
		}
	
		public string BarcodeData
		{
			get { return _barcodeData;}
		}

		public uint BarcodeType
		{
			get { return _barcodeType;}
		}

	}
}
