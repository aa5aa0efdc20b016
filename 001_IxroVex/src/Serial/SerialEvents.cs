using System.Runtime.CompilerServices;

namespace IxroVex.Serial
{
	/// <summary>
	/// Event handler for base ReceivedEvent
	/// </summary>
	public delegate void ReceivedEventHandler(object sender, ReceivedEventArgs e);
	
	/// <summary>
	/// Event handler for SerialPort ErrorEvent
	/// </summary>
	public delegate void ErrorEventHandler(object sender, ErrorEventArgs e);

	/// <summary>
	/// Event handler for SerialPort TransmittedEvent
	/// </summary>
	public delegate void TransmittedEventHandler(object sender, TransmittedEventArgs e);

	/// <summary>
	/// Event handler that represents a SerialPortAttached event.
	/// </summary>
	public delegate void SerialPortAttachedEventHandler(object sender, SerialPortAttachedEvent e);

	/// <summary>
	/// Event handler that represents a SerialPortDetached event.
	/// </summary>
	public delegate void SerialPortDetachedEventHandler(object sender, SerialPortDetachedEvent e);

	/// <summary>
	/// Event handler that represents a SerialPort LocationChanged event.
	/// </summary>
	public delegate void SerialPortLocationChangeEventHandler(object sender, SerialPortLocationChangeEvent ePort);
}
