/*
 * Exposes print operations over a CommDevice: set Port, call OpenMoj to open the port, print a
 * string or a single character, then call CloseMoj. Each print resets the device buffer, appends
 * the bytes and flushes them as one write, returning that write's result.
 */
using System;

namespace CFPrinting
{


	public class SmartDevicePrintEngine
	{
		private CommDevice commDevice;

		public SmartDevicePrintEngine()
		{
			commDevice = new CommDevice();

		}
		public void Dispose()
		{
			GC.Collect();
		}

		public void OpenMoj()
		{
			commDevice.Init();
		}
		public void OpenMoj1()
		{
		}

		public void OpenMoj2()
		{
		}

		public void OpenMoj3()
		{
		}

		public int PrintMoj(string Tekst)
		{
			commDevice.SendIsprazniGo();

			for(int i=0; i != Tekst.Length; i++)
			{
				// Each char is cast to its low byte, so 'A' (65) is sent as 65 and a character
				// above 255 loses its high byte.
				commDevice.SendPolniMoj((byte) Convert.ToChar(Tekst.Substring(i,1)));
			}

			int iReturn = commDevice.SendMojNapolnet();
			return iReturn;
		}

		public int PrintMojChar(char NekojKarakter)
		{
			commDevice.SendIsprazniGo();

			commDevice.SendPolniMoj((byte) NekojKarakter);

			int iReturn = commDevice.SendMojNapolnet();
			return iReturn;
		}

		public void CloseMoj()
		{
			commDevice.ClosePort();
		}

		public string Port
		{
			get
			{
				return commDevice.Port;
			}
			set
			{
				commDevice.Port = value;
			}
		}
	}

	public class MobilePrintEngineException: Exception
	{
		public MobilePrintEngineException(string sException)
		{
			System.Windows.Forms.MessageBox.Show("An error occured:" + sException, "MPE Exception");
		}
	}
}
