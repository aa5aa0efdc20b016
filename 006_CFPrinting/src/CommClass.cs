/*
 * Wraps native device calls for a handheld unit and a write-only serial port used to send print
 * data. CUtil forwards caps-lock, keyboard case mode and scanner requests to SysIOAPI.dll.
 * CommDevice holds a 1024-byte send buffer: callers reset it with SendIsprazniGo, append bytes
 * with SendPolniMoj, then flush with SendMojNapolnet, which writes them to the handle opened by
 * Init. Port must be set before Init, and ClosePort closes the handle and signals a named event
 * created in the constructor.
 */
using System;
using System.Threading;
using System.Runtime.InteropServices;

namespace CFPrinting
{
	public class CUtil
	{
		/* ************  */
		/*  Get Caps-Lock */
		/* ************  */

		[DllImport("SysIOAPI.dll", SetLastError=true)]
		static extern int GetCapsLock();

		[DllImport("SysIOAPI.dll", SetLastError=true)]
		static extern int SetGetVKWorkingMode(int KrijLoweUppe);

		[DllImport("SysIOAPI.dll")]
		public static extern void SetScannerOn(bool bEnable);

		[DllImport("SysIOAPI.dll")]
		public static extern void EnableScannerTrigger(bool bEnable);

		[DllImport("SysIOAPI.dll")]
		public static extern bool GetScannerTrigger();

		[DllImport("SysIOAPI.dll")]
		public static extern bool GetScannerStatus();

		[DllImport("SysIOAPI.dll")]
		public static extern void GoodReadLEDOn(bool bOn);

		[DllImport("SysIOAPI.dll")]
		public static extern void BrightnessUp(bool bUp);

		[DllImport("SysIOAPI.dll")]
		public static extern void ContrastUp(bool bUp);

		[DllImport("SysIOAPI.dll")]
		public static extern void ToggleKeypadLight();

		[DllImport("SysIOAPI.dll")]
		public static extern void KeypadLightOn(bool bOn);

		[DllImport("SysIOAPI.dll")]
		public static extern bool GetKeypadLightStatus();

		[DllImport("SysIOAPI.dll")]
		public static extern void BacklightOn(bool bOn);

		[DllImport("SysIOAPI.dll")]
		public static extern bool GetBacklightStatus();

		[DllImport("SysIOAPI.dll")]
		public static extern void PowerOnColorLCD(bool bOn);

		[DllImport("SysIOAPI.dll")]
		public static extern bool GetPCMCIAStatus(uint nSocket);

		[DllImport("SysIOAPI.dll")]
		public static extern void EnablePCMCIASlot(uint nSocket, bool bEnable);



		/* ********* */
		/* Functions */
		/* ********* */

		public CUtil()
		{
		}

		public int NekojStatus()
		{
			return GetCapsLock();
		}

		/// <summary>
		/// Each of these three wrappers passes a fixed mode to SetGetVKWorkingMode (0, 1 or 2) and
		/// returns the native result unchanged.
		/// </summary>
		public static int AlphaKrij()
		{
			return SetGetVKWorkingMode(0);
		}
		public static int AlphaLowerCase()
		{
			return SetGetVKWorkingMode(1);
		}
		public static int AlphaUpperCase()
		{
			return SetGetVKWorkingMode(2);
		}

		/// <summary>
		/// Both scanner wrappers return 1 whatever the native call does, so the result carries no
		/// status.
		/// </summary>
		public static int VkluciZrakSkener()
		{
			SetScannerOn(true);

			return 1;
		}

		public static int IskluciZrakSkener()
		{
			SetScannerOn(false);

			return 1;
		}
	}


	public class CommDevice
	{
		//constants
		private const int PACKAGE_SIZE = 1024;
		/// <summary>
		/// In Win32, 3 is OPEN_EXISTING and 0x40000000 is GENERIC_WRITE, so Init opens a port that
		/// must already exist, and opens it for writing only.
		/// </summary>
		private const UInt32 EXISTING = 3;
		private const UInt32 WRITE =    0x40000000;
		private const int INVALID_HANDLE = -1;
		private const string ClosePortEventName = "ClosePort";

		/// <summary>
		/// Buffer of bytes to send, plus the index of its last filled slot; SendIsprazniGo sets the
		/// index to -1 so the first appended byte lands in slot 0.
		/// </summary>
		byte[] MojBuf= new byte[PACKAGE_SIZE];
		int TekIndexMojBuf= 0;

		//structures


		[StructLayout(LayoutKind.Sequential)]
		private class DeviceControlBlock //DCB
		{
			public  UInt32 DCBlength;
			public  UInt32 BaudRate;
			public  UInt32 Flags;
			public  UInt16 wReserved;
			public  UInt16 XonLim;
			public  UInt16 XoffLim;
			public  Byte Size;
			public  Byte Parity;
			public  Byte StopBits;
			public  Byte XonChar;
			public  Byte XoffChar;
			public  Byte ErrorChar;
			public  Byte EofChar;
			public  Byte EvtChar;
			public  UInt16 wReserved1;
			public DeviceControlBlock()
			{
				// DCBlength carries the marshaled size of this sequential layout, whose field
				// order matches the native DCB.
				DCBlength = (UInt32)Marshal.SizeOf(typeof(DeviceControlBlock));
				Flags = 1; // fBinary
			}
		}

		private enum EventFlags : uint
		{
			NONE = 0,
			RXCHAR = 1,
			RXFLAG = 2,
			TXEMPTY = 4,
			CTS = 8,
			DSR = 16,
			RLSD = 32,
			BREAK = 64,
			ERR = 128,
			RING = 256,
			PERR = 512,
			RX80FULL = 1024,
			EVENT1 = 2048,
			EVENT2 = 4096,
			POWER = 8192,
			/// <summary>
			/// ALL is 16383, that is 2^14 - 1, the flags from 1 through 8192 OR'ed together.
			/// </summary>
			ALL = 16383
		}

		//Import declarations
		[DllImport("coredll.dll", EntryPoint = "CreateFileW", SetLastError = true)]
		private static extern IntPtr CECreateFileW (string lpFileName, UInt32 dwDesiredAccess, UInt32 dwShareMode, IntPtr lpSecurityAttributes, UInt32 dwCreationDisposition, UInt32 dwFlagsAndAttributes, IntPtr hTemplateFile);

		[DllImport("coredll.dll", EntryPoint = "SetupComm", SetLastError = true)]
		private static extern int CESetupComm (IntPtr hFile, UInt32 dwInQueue, UInt32 dwOutQueue);

		[DllImport("coredll.dll", EntryPoint = "WriteFile", SetLastError = true)]
		private static extern int CEWriteFile (IntPtr hFile,  byte[] lpBuffer, UInt32 nNumberOfBytesToRead, ref int lpNumberOfBytesRead, IntPtr lpOverlapped);

		[DllImport("coredll.dll", EntryPoint = "SetCommMask", SetLastError = true)]
		private static extern int CESetCommMask (IntPtr handle, EventFlags dwEvtMask);

		[DllImport("coredll.dll", EntryPoint = "SetCommState", SetLastError=true)]
		private static extern int CESetCommState (IntPtr hFile, DeviceControlBlock dcb);

		[DllImport("coredll.dll", EntryPoint = "WaitCommEvent", SetLastError=true)]
		private static extern int CEWaitCommEvent (IntPtr hFile, ref EventFlags lpEvtMask, IntPtr lpOverlapped);

		[DllImport("coredll.dll", EntryPoint = "GetCommModemStatus", SetLastError=true)]
		private static extern int CEGetCommModemStatus (IntPtr hFile, ref uint lpModemStat );

		[DllImport("coredll.dll", EntryPoint = "CloseHandle", SetLastError=true)]
		private static extern int CECloseHandle (IntPtr hObject);

		[DllImport("coredll.dll", EntryPoint = "WaitForSingleObject", SetLastError=true)]
		private static extern int CEWaitForSingleObject (IntPtr hHandle, uint dwMilliseconds); 

		enum Flags
		{
			/// <summary>
			/// Action codes for EventModify; ClosePort uses EVENT_SET to signal the close event.
			/// </summary>
			EVENT_PULSE = 1,
			EVENT_RESET = 2,
			EVENT_SET = 3
		}

		[DllImport("coredll.dll", EntryPoint = "EventModify", SetLastError=true)]
		private static extern int CEEventModify (IntPtr hEvent, uint function);

		[DllImport("coredll.dll", EntryPoint = "CreateEvent", SetLastError=true)]
		private static extern IntPtr CECreateEvent (IntPtr lpEventAttributes,  int bManualReset,  int bInitialState, string lpName);

		private string sPort;

		private IntPtr hPort;
		private UInt32 iTransmitBufferSize;

		private UInt32 Acctype;

		private Byte[] bTransmitBuffer;

		/// <summary>
		/// Named event created in the constructor as manual-reset and initially unsignaled, so once
		/// ClosePort sets it, it stays signaled.
		/// </summary>
		private IntPtr ClosePortEvent = IntPtr.Zero;
		

		//Structure objects
		private DeviceControlBlock dcb;

		public CommDevice()
		{
			iTransmitBufferSize = PACKAGE_SIZE;

			dcb = new DeviceControlBlock();
			// Defaults applied by SetDCB: 9600 baud, 8 data bits, and Parity 0 and StopBits 0,
			// which in a DCB mean no parity and one stop bit.
			dcb.BaudRate = 9600;
			dcb.Size = 8;
			dcb.Parity = 0;
			dcb.StopBits = 0;

			Acctype = WRITE;
			ClosePortEvent = IntPtr.Zero;

			bTransmitBuffer = new Byte[iTransmitBufferSize];
			ClosePortEvent = CECreateEvent(IntPtr.Zero, Convert.ToInt32(true), Convert.ToInt32(false), ClosePortEventName);
		}

		private IntPtr OpenPort()
		{
			// A null Port throws on Length, and an empty one leaves hPort as IntPtr.Zero; share
			// mode 0 requests exclusive access.
			if (sPort.Length != 0)
			{
				hPort = CECreateFileW(sPort, Acctype, 0, IntPtr.Zero, EXISTING, 0, IntPtr.Zero);
			}
			else
			{
				hPort = IntPtr.Zero;
			}
			return hPort;
		}

		private void SetupComm()
		{
			// Only the output queue size is set, to 1024 bytes; 0 is passed for the input queue,
			// matching the write-only access.
			CESetupComm(hPort, 0, iTransmitBufferSize);
		}
		
		private void SetDCB()
		{
			CESetCommState(hPort, dcb);
		}
		

		public void Init()
		{
			// SetupComm and SetDCB act on the hPort assigned here, so this call must come first;
			// their return values are ignored.
			hPort = OpenPort();
			SetupComm();
			SetDCB();


		}


		public int SendMojNapolnet()
		{
			// Example: after a reset and three appends the index is 2; it becomes 3, slot 3 gets a
			// 0 terminator, and 3 bytes are written, so the terminator itself is not sent. At most
			// 1023 data bytes fit, because the terminator slot must also lie inside the buffer.
			TekIndexMojBuf++;
			MojBuf[TekIndexMojBuf]= 0;

			int iWritten = 0;
			UInt32 iBytesToWrite = (uint) TekIndexMojBuf;
			// Returns WriteFile's result, nonzero on success; the count in iWritten is discarded,
			// and the buffer is reset either way.
			int bReturn = CEWriteFile(hPort, MojBuf, iBytesToWrite, ref iWritten, IntPtr.Zero);
			TekIndexMojBuf= -1;

			return bReturn;
		}
		
		public void SendIsprazniGo()
		{
			TekIndexMojBuf= -1;
		}


		public void SendPolniMoj(byte Data)
		{
			TekIndexMojBuf++;
			MojBuf[TekIndexMojBuf]= Data;
		}

		public void ClosePort()
		{
			// Only when CloseHandle succeeds is the handle marked invalid and the event signaled.
			if (Convert.ToBoolean(CECloseHandle(hPort)))
			{
				hPort = (IntPtr)INVALID_HANDLE;
				CEEventModify(ClosePortEvent, (uint)Flags.EVENT_SET);
			}
		}
		

		/// <summary>
		/// Only drops the transmit buffer reference; the port handle is closed by ClosePort alone.
		/// </summary>
		public void Dispose()
		{
			bTransmitBuffer = null;
		}

		public string Port
		{
			get
			{
				return sPort;
			}
			set
			{
				sPort = value;
			}
		}


		/// <summary>
		/// Read-only views of the DCB values set in the constructor; nothing changes them
		/// afterwards.
		/// </summary>
		public uint BaudRate
		{
			get
			{
				return dcb.BaudRate;
			}
		}

		public int Parity
		{
			get
			{
				return dcb.Parity;
			}
		}
	}
}
