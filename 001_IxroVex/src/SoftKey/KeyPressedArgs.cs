using System;

namespace IxroVex.SoftKey
{
	/// <summary>
	/// Event data of KeyPressedEventHandler.
	/// </summary>
	public class KeyPressedArgs : EventArgs
	{
	}
}
