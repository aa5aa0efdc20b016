using System;

namespace IxroVex.Windows.Forms
{
	/// <summary>
	/// Event data of OrientationChangedEventHandler.
	/// </summary>
	public class OrientationChangedEventArgs : EventArgs
	{
	}
}
