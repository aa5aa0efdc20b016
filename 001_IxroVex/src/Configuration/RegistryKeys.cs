using Microsoft.Win32;
using IxroVex.Utility;

namespace IxroVex.Configuration
{
	/// <summary>
	/// Indicates the setting hierarchy the setting should reside in.
	/// </summary>
	public enum SettingScopes : int
	{
		/// <summary>
		///  Setting shall be known to all Configuration manager instances on the local device.
		/// </summary>
		Local = 0x00000000,	// Setting is known to all instances on the local device.
		/// <summary>
		/// Setting shall be global among Configuration manager instances (system server wide).
		/// </summary>
		Global = 0x00000001	// Setting is known to all instances system wide.
	}
	/// <summary>
	/// Indicates whether the setting is a configuration or preference item.
	/// </summary>
	public enum SettingTypes
	{
		/// <summary>
		/// A configuration item will be looked up in the Shared Configuration Database (SQL database). The
		/// hierarchical scope is taken into account during the lookup.
		/// </summary>
		Configuration = 0,
		/// <summary>
		/// A preference item will be looked up in the Shared Preference Database (Windows Registry).
		/// User preference settings can be overridden by a configuration setting (managed centrally by a system administrator).
		/// If Global/Local scoping is enabled for settings, then "Preference-Global" values will shadow "Configuration" values
		/// (class <see cref="IxroVex.Configuration.SettingScopes"/> Global).
		/// If neither Global nor Local scoping is enabled then values of type "Preference" will shadow "Configuration" values.
		/// The point at which one type shadow's another is totally up to the implementer's of the respective class.
		/// </summary>
		Preferences = 1
	}
	/// <summary>
	/// Indicates the Shared Registry (Local Machine) hive to open.
	/// </summary>
	public enum RegistryHive : long
	{
		/// <summary>
		/// The HKEY_LOCAL_MACHINE registry hive (not available on other production platforms).
		/// </summary>
		LocalMachine	= 0x80000002,
		/// <summary>
		/// The HKEY_CLASSES_ROOT registry hive.
		/// </summary>
		ClassesRoot		= 0x80000000,
		/// <summary>
		/// The HKEY_CURRENT_USER registry hive.
		/// </summary>
		CurrentUser		= 0x80000001,
		/// <summary>
		/// The HKEY_USERS registry hive (not available on other production platforms).
		/// </summary>
		Users			= 0x80000003
	}
}
