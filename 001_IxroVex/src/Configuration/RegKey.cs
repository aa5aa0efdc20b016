using System;
using Microsoft.Win32;

namespace IxroVex.Configuration
{
	/// <summary>
	/// An open key below one of the RegistryHive roots.
	/// </summary>
	internal class RegKey
	{
		private RegistryKey key;

		private RegKey(RegistryKey key)
		{
			this.key = key;
		}

		/// <summary>
		/// Throws ApplicationException when the key does not exist.
		/// </summary>
		public static RegKey OpenKey(RegistryHive hive, string subKey, bool writable)
		{
			// The RegistryHive values are the predefined HKEY handles, as in Microsoft.Win32.RegistryHive.
			RegistryKey root = RegistryKey.OpenBaseKey((Microsoft.Win32.RegistryHive)(int)hive, RegistryView.Default);
			RegistryKey key = root.OpenSubKey(subKey, writable);
			root.Close();
			if (key == null)
				throw new ApplicationException("Could not open registry key " + subKey + ".");
			return new RegKey(key);
		}

		public object GetValue(string name, object defaultValue)
		{
			return key.GetValue(name, defaultValue);
		}

		public void SetValue(string name, object value)
		{
			key.SetValue(name, value);
		}

		public void Close()
		{
			key.Close();
		}
	}
}
