using System.Windows.Forms;

namespace IxroVex.RFID
{
	/// <summary>
	/// The valid values of the RFID trigger state
	/// </summary>
	public enum TriggerState
	{
		/// <summary>
		/// The trigger is depressed
		/// </summary>
		Down,
		/// <summary>
		/// The trigger is in the normal position
		/// </summary>
		Up
	};

	/// <summary>
	/// The valid values of the RFID tag types
	/// </summary>
	public enum RfidTagType : byte
	{
		/// <summary>
		/// ISO 15693
		/// </summary>
		ISO15693 = 1, 
					
		/// <summary>
		/// ANSI 256
		/// </summary>
		ANSI256 = 2,
		
		/// <summary>
		/// ICODE
		/// </summary>
		ICODE	= 3,

		/// <summary>
		/// TAGIT
		/// </summary>
		TAGIT	= 4,

		/// <summary>
		/// EPC
		/// </summary>
		EPC     = 5, 

		/// <summary>
		/// PICOTAG
		/// </summary>
		PICOTAG = 6, 

		/// <summary>
		/// MICROCHIP
		/// </summary>
		MICROCHIP = 7, 
					
		/// <summary>
		/// EPC CLASS0 
		/// </summary>
		EPC_CLASS0 = 8, 

		/// <summary>
		/// EPC CLASS0 PLUS
		/// </summary>
		EPC_CLASS0_PLUS = 9, 

		/// <summary>
		/// EPC CLASS1 96 bit
		/// </summary>
		EPC_CLASS1 = 10, 

		/// <summary>
		/// EPC CLASS1 119 bit
		/// </summary>
		EPC_CLASS1_119 = 11, 

		/// <summary>
		/// ISO 18000
		/// </summary>
		ISO18000 = 12, 

		/// <summary>
		/// EM
		/// </summary>
		EM = 13,

		/// <summary>
		/// Bistar
		/// </summary>
		BISTAR = 14
	};
}
