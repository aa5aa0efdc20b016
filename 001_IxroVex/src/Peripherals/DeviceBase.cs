using System;
using IxroVex.Windows.Forms;
using IxroVex.SoftKey;
using System.Windows.Forms;

namespace IxroVex.Peripherals
{
	/// <summary>
	/// Interface used to control the Peripherals device.
	/// </summary>
	internal interface Device : IDisposable
	{
		/// <summary>
		/// Gets the type of docking available.
		/// </summary>
		/// <returns></returns>
		string GetDockingType();

		/// <summary>
		/// Gets the type of tether supported.
		/// </summary>
		/// <returns></returns>
		string GetTetherDevice();

		/// <summary>
		/// Determines if the unit is docked.
		/// </summary>
		/// <returns>true if the unit is docked, false otherwise.</returns>
		bool GetDocking();

		/// <summary>
		/// Determines if the unit is tethered.
		/// </summary>
		/// <returns>true if the unit is tethered, false otherwise.</returns>
		bool GetTether();

		/// <summary>
		/// Starts monitoring Docking status.
		/// If the status changes, the DockingMessageEvent will be fired
		/// </summary>
		/// <returns></returns>
		bool StartDeviceMonitoring();

		/// <summary>
		/// Stops monitoring Docking status.
		/// </summary>
		/// <returns></returns>
		bool StopDeviceMonitoring();

		/// <summary>
		/// Docking Device Status event handler.
		/// Fires when the docking status change is detected.
		/// Implements DockingMessageEventHandler
		/// </summary>
		event DeviceDockingMessageEventHandler devicedockingEvent;

		/// <summary>
		/// Tether Status event handler.
		/// Fires when the tether status change is detected.
		/// Implements TetherMessageEventHandler
		/// </summary>
		event DeviceTetherMessageEventHandler devicetetherEvent;

		/// <summary>
		/// Determines the presence of a hardware device ("serial")
		/// </summary>
		/// <param name="Hardware"></param>
		/// <returns>true if the device is available, false otherwise</returns>
		bool IsHardwarePresent(string Hardware);

		/// <summary>
		/// Returns the power draw for the requested device
		/// </summary>
		/// <param name="Hardware">Specify the device (1 ="screen",2 = "utility",3 = "serial",4 = "serial2",5 = "modem",6 = "parallel",7 = "wlan",8 = "screen2",9 = "screen3",10 = "vibrator")</param>
		/// <returns>power draw in microamps</returns>
		int GetDevicePower(string Hardware);

	} // End Devices 

	/// <summary>
	/// Event Delegates.
	/// Match DCock.dll.  Do not rename or remove.
	/// </summary>
	/// 
	internal delegate void DeviceDockingMessageEventHandler(object sender, PeripheralsEventArgs eDocking);		// Docking Event Handler

	/// <summary>
	/// Same signature as the public TetherMessageEventHandler, but C# delegate types never convert
	/// into one another. Forwarding between them needs a new delegate that wraps the handler. The
	/// parameter names eDocking and eTether play no part in binding. The same holds for the docking
	/// delegate pair above.
	/// </summary>
	internal delegate void DeviceTetherMessageEventHandler(object sender, PeripheralsEventArgs eTether);		// Tethering Event Handler
} //End Namespace IxroVex.Peripherals
