namespace IxroVex.Sound.Beeper
{
	/// <summary>
	/// <p><b>Class:</b><p> The class BeeperDeviceSpecific reports the beeper support of this device.
	/// <br></br>
	/// <br></br>The recommended way to beep is using the IxroVex.Sound.Beeper.Beeper class. 
	/// </summary>
	internal class BeeperDeviceSpecific
	{
		#region Constructor(s)		
		/// <summary>
		/// The private constructor keeps the class from being instantiated; HasBeeper is static.
		/// </summary>
		private BeeperDeviceSpecific()
		{}
		#endregion //Constructor(s)

		#region Public Methods(s)

		/// <summary>
		/// <p><b>Property:</b><p> Returns true if the device model supports a loudspeaker.
		/// </summary>		
		public static bool HasBeeper
		{
			// This build reports a beeper unconditionally; no hardware probe is made.
			get { return true; }
		}
		#endregion //Public Methods(s)

	}
}
