using System;

namespace IxroVex.Peripherals
{
	/// <summary>
	/// Event data of the docking, tether, adapter and interface delegates.
	/// </summary>
	public class PeripheralsEventArgs : EventArgs
	{
	}

	public class AdapterEvent : EventArgs
	{
	}

	public class InterfaceEvent : EventArgs
	{
	}
}
