using System;

namespace IxroVex.Power
{
	/// <summary>
	/// Event data of the battery status and power transition delegates.
	/// </summary>
	public class BatteryStatusEventArgs : EventArgs
	{
	}

	public class PowerTransitionEventArgs : EventArgs
	{
	}
}
