using System;

namespace IxroVex.Power
{
	/// <summary>
	/// OnACPowerOnline Event handler.  Every time the device is put into the cradle this event will fire.
	/// </summary>
	public delegate void ACPowerOnlineEventHandler(object sender, EventArgs e);

	/// <summary>
	/// OnACPowerOffline Event handler. Every time the device is removed from the cradle this event will fire.
	/// </summary>
	public delegate void ACPowerOfflineEventHandler(object sender, EventArgs e);

	/// <summary>
	/// BatteryStatusChangeEventHandler Event handler.  Every time the battery status changes this event will fire.
	/// </summary>
	public delegate void BatteryStatusChangeEventHandler(object sender, BatteryStatusEventArgs e);

	/// <summary>
	/// PowerInfoChangeEventHandler Event handler.  Every time the power infomation changes this event will fire.
	/// </summary>
	public delegate void PowerInfoChangeEventHandler(object sender, EventArgs e);

	/// <summary>
	/// PowerTransitionEventHandler Event handler.  Every time the Power State Transition changes this event will fire.
	/// </summary>
	public delegate void PowerTransitionEventHandler(object sender, PowerTransitionEventArgs e);
}
