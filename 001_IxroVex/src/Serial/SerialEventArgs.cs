using System;

namespace IxroVex.Serial
{
	/// <summary>
	/// Event data of the serial port delegates in SerialEvents.cs.
	/// </summary>
	public class ReceivedEventArgs : EventArgs
	{
	}

	public class ErrorEventArgs : EventArgs
	{
	}

	public class TransmittedEventArgs : EventArgs
	{
	}

	public class SerialPortAttachedEvent : EventArgs
	{
	}

	public class SerialPortDetachedEvent : EventArgs
	{
	}

	public class SerialPortLocationChangeEvent : EventArgs
	{
	}
}
