///////////////////////////////////////////////////////////////////////
//	IMarshalAttribute.cs
//
//	Handy wrapper class in either C# or VB.Net to help with
//	BinaryReader/BinaryWriter calls using reflection
//
///////////////////////////////////////////////////////////////////////

using System.Reflection;
using System.IO;			// Need BinaryReader / BinaryWriter

namespace IxroVex.Runtime.InteropServices
{
	/// <summary>
	/// Interface Definition for a IMarshalAttribute classes
	/// </summary>
	public interface IMarshalAttribute
	{	
	/// <summary>
	/// BinaryWriter wrapper method to marshal data
	/// </summary>
	/// <param name="structure">ref to volatile structure</param>
	/// <param name="field">ref to FieldInfo</param>
	/// <param name="writer">ref to BinaryWriter (from System.IO namespace)</param>
	void MarshalTo(object structure, FieldInfo field, BinaryWriter writer);
		
	/// <summary>
	/// BinaryReader wrapper method to marshal data
	/// </summary>
	/// <param name="reader">ref to BinaryReader (from System.IO namespace)</param>
	/// <param name="structure">ref to volatile structure</param>
	/// <param name="field">ref to FieldInfo</param>
	void MarshalFrom(BinaryReader reader, object structure, FieldInfo field);

	/// <summary>
	/// Method to determine the size of the return data
	/// </summary>
	/// <param name="structure">ref to volatile structure</param>
	/// <param name="field">ref to FieldInfo</param>
	/// <returns>number of bytes to read in for a given type</returns>
	int Sizeof(object structure, FieldInfo field);

	}	//End Interface

}	//ends "namespace IxroVex.Runtime.InteropServices"
