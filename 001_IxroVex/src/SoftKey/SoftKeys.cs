using System;
using System.Windows.Forms;
using IxroVex.SoftKey;

namespace IxroVex.SoftKey
{
	// Enumerated Type Mapping to dll
	/// <summary>
	/// The valid softkey values that can be reported by the various 
	/// classes in this library.
	/// </summary>
	public enum SoftKeys
	{
		/// <summary>
		/// If no key significance can be attached to the key or if the event generator
		/// does not report what key was pressed and released.
		/// </summary>
		None		= 0,	/// No key pressed - default value

		/// <summary>
		/// The left most navigation key.
		/// </summary>
		LeftKey		= 1,	/// Left Key - Key 3 on Commicator 3B

		/// <summary>
		/// The right most navigation key.
		/// </summary>
		RightKey	= 2,	/// Right Key - Key 4 on Commicator 3B

		/// <summary>
		/// The up most navigation key.
		/// </summary>
		UpKey		= 3,	/// Up Key - Key 1 on Commicator 3B

		/// <summary>
		/// The down most navigation key.
		/// </summary>
		DownKey		= 4,	/// Down Key - Key 2 on Commicator 3B

		/// <summary>
		/// Not currently used.
		/// </summary>
		Key1		= 5,	/// Reserved
		
		/// <summary>
		/// Not currently used.
		/// </summary>
		Key2		= 6		/// Reserved
	}
} //ends "namespace IxroVex.SoftKey"
