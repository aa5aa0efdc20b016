using System;

namespace IxroVex.Windows.Forms
{
	/// <summary>
	/// Delegate to represent an event handler for the OrientationChanged event.
	/// </summary>
	/// <param name="sender"></param>
	/// <param name="e"></param>
	public delegate void OrientationChangedEventHandler(object sender, OrientationChangedEventArgs e);
}
