using System;

namespace IxroVex.RAS
{
	/// <summary>
	/// Event data of ConnectionStateEventHandler.
	/// </summary>
	public class ConnectionStateEventArgs : EventArgs
	{
	}
}
