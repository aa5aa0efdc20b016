namespace IxroVex.RAS
{
	/// <summary>
	/// Event handler that represents a connection state change.
	/// </summary>
	public delegate void ConnectionStateEventHandler(object sender, ConnectionStateEventArgs e);
}
