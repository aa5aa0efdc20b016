namespace IxroVex.Keyboard
{
	/// <summary>
	/// List the list of functions that can be programmed to the keyboard.
	/// </summary>
	public enum Function : byte
	{
		/// <summary>
		/// Disables keyboard raw input for the specific key.
		/// </summary>
		/// <example>The backlight function will trigger when ctrl-b is pressed, but will
		/// not show up as a 'b' in the system input queue.</example>
		Skip = 0,
		/// <summary>
		/// Changes the key code for subsequent keys pressed to the blue code
		/// (f1-f13).
		/// </summary>
		Blue = 1,
		/// <summary>
		/// Changes the key code for subsequent keys pressed to the orange code
		/// (secondary codes).
		/// </summary>
		Orange = 2,
		/// <summary>
		/// Locks the shift key down until the shift key is pressed a second time
		/// to unlock the key.
		/// </summary>
		Shift = 4,
		/// <summary>
		/// Locks the control key down until the control key is pressed a second time
		/// to unlock the key.
		/// </summary>
		Control = 5,
		/// <summary>
		/// Locks the alt shift key down until the alt key is pressed a second time
		/// to unlock the key.
		/// </summary>
		Alt = 6,
		/// <summary>
		/// Sends the key code when the key is pressed without being shifted via
		/// any active shift states.
		/// </summary>
		SendUnshiftedCode = 7,
		/// <summary>
		/// Sends the key code when the key is pressed with any shift state currently in effect,
		/// including blue or orange.
		/// </summary>
		SendShiftedCode = 8,
		/// <summary>
		/// Sends the cooked characters to the system.
		/// </summary>
		SendCode = 9,
		/// <summary>
		/// Increases the display contrast.
		/// </summary>
		ContrastUp = 12,
		/// <summary>
		/// Decreases the display contrast.
		/// </summary>
		ContrastDown = 13,
		/// <summary>
		/// Increases the volume.
		/// </summary>
		VolumeUp = 14,
		/// <summary>
		/// Decreases the volume.
		/// </summary>
		VolumeDown = 15,
		/// <summary>
		/// Turns the scanner on.
		/// </summary>
		ScannerOn = 16,
		/// <summary>
		/// Turns the current application off.
		/// </summary>
		TerminalOff = 19,
		/// <summary>
		/// Sets the backlight brighter and then dimmer each time it is triggered. 
		/// </summary>
		BackLightCycleUp = 20,
		/// <summary>
		/// Sends the characters programmed to the key as a sting.
		/// </summary>
		Macro = 21,
		/// <summary>
		/// Sends the programmed Unicode character.
		/// </summary>
		SendUnicode = 23,
		/// <summary>
		/// Increases the intensity of the display backlight.
		/// </summary>
		BackLightBrighter = 24,
		/// <summary>
		/// Decreases the intensity of the display backlight.
		/// </summary>
		BackLightDimmer = 25,
		/// <summary>
		/// Sets the brightness of the display backlight brighter and then dimmer
		/// each time its trigger is pressed.
		/// </summary>
		BackLightCycleDown = 26,
		/// <summary>
		/// Sets the power state of the device.
		/// </summary>
		SystemPowerState = 27,
		/// <summary>
		/// Sends the cooked DPad com code for the current focused control.
		/// </summary>
		SendDPadCode = 28
	}
	/// <summary>
	/// List of the various power actions that can be programmed to the keyboard
	/// key mapping to act as a power hotkey.
	/// </summary>
	public enum SystemPowerState : ushort
	{
		/// <summary>
		/// Suspends the device.
		/// </summary>
		Suspend = 0,
		/// <summary>
		/// Resets the device without RAM loss.
		/// </summary>
		WarmReset = 1,
		/// <summary>
		/// Resets the device with RAM loss.
		/// </summary>
		ColdReset = 2,
		/// <summary>
		/// Resets the device into the boot loader without loosing RAM.
		/// </summary>
		ResetToBootLoader = 3
	}
}
