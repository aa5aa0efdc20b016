/*
 * Internal, disposable contract for device-specific system details, offering read-only flash size,
 * free and used flash, three version strings and a machine identifier.
 */
using System;
using Microsoft.WindowsCE.Forms;	

namespace IxroVex.SystemInformation
{
	/// <summary>
	/// Summary description for SystemInformationSpecificBase.
	/// </summary>
	internal interface SystemInformationDeviceSpecific : IDisposable	
	{
		int getFlashSize			{ get;	}

		int getFlashSizeFree		{ get;	}

		int getFlashUsed			{ get;	}

		string pconVersion			{ get;	}

		string softwareVersion		{ get;	}

		string bootCodeVersion		{ get;	}

		string machineUid			{ get;	}
	}
}
