using System;

namespace IxroVex.SoftKey
{
	/// <summary>
	/// Delegate declaration. 
	/// Implemented in ButtonPressedEventArgs.cs.
	/// Remove or changing the name of this class will impact
	/// all peripherals dlls.  Peripherals.dll was implemented
	/// with the name SoftKeyButtonPressedEventHandler.
	/// </summary>
	public delegate void KeyPressedEventHandler(object sender, KeyPressedArgs e);
}	//End Namespace IxroVex.SoftKey
