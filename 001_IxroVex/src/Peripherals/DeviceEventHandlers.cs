using System.Runtime.InteropServices;					// Required for dll import

namespace IxroVex.Peripherals
{
	/// <summary>
	/// Adapter Event Handler.
	/// </summary>
	public delegate void AdapterMessageEventHandler(object sender, AdapterEvent eAdapter);

	/// <summary>
	/// Interface Event Handler.
	/// </summary>
	public delegate void InterfaceMessageEventHandler(object sender, InterfaceEvent eInterface);

	/// <summary>
	/// Docking Event Handler.
	/// Implemented in DeviceDockingMessageEventHandler.
	/// Signature must match DCock.dll. Do not remove or rename!
	/// </summary>
	public delegate void DockingMessageEventHandler(object sender, PeripheralsEventArgs eDocking);				

	/// <summary>
	/// Tethering Event Handler
	/// Implemented in DeviceTetherMessageEventHandler
	/// Signature must match DCock.dll. Do not remove or rename!
	/// </summary>
	public delegate void TetherMessageEventHandler(object sender, PeripheralsEventArgs eTether);		// Tethering Event Handler
} //End Namespace IxroVex.Peripherals
