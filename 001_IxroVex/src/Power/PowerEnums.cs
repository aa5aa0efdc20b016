using System;

namespace IxroVex.Power
{
	/// <summary>
	/// Enumerated type that represents the AC power status.
	/// </summary>
	public enum ACPowerStatusValues
	{
		/// <summary>
		/// Unknown sits at 255, well apart from the small values above. Compare for it by equality.
		/// </summary>
		Offline					= 0,			/// AC power is offline
		Online					= 1,			/// AC power is online
		BackupPower				= 2,			/// Running on backup power
		Unknown					= 255			/// AC power status is unknown
	}

	/// <summary>
	/// Enumerated type that represents the battery chemistries.
	/// </summary>
	public enum BatteryChemistries
	{
		Alkaline				= 1,			/// Alkaline battery
		NickelCadmium			= 2,			/// Nickel cadmium battery
		NickelMetalHydride		= 3,			/// Nickel metal hydride battery
		LithiumIon				= 4,			/// Lithium ion battery
		LithiumPolymer			= 5,			/// Lithium polymer battery
		ZincAir					= 6,			/// Zinc air battery
		Unknown					= 255			/// Battery chemistry is unknown
	}

	/// <summary>
	/// Enumerated type that represents the battery status.
	/// </summary>
	[Flags]
	public enum BatteryStatusValues
	{
		High					= 1,			/// Battery charge is high
		Low						= 2,			/// Battery charge is low
		Critical				= 4,			/// Battery charge is critical
		Charging				= 8,			/// Battery is charging
		NoSystemBattery			= 128,			/// No system battery present
		/// <summary>
		/// Unknown (255) has every lower flag bit set, so a mask test such as (status &amp; High)
		/// != 0 is also true for Unknown. Check for Unknown by equality before testing single
		/// flags.
		/// </summary>
		Unknown					= 255			/// Battery status is unknown
	}

	/// <summary>
	/// Enumerated type that represents the system power states.
	/// </summary>
	[Flags]
	public enum PowerStates : uint
	{
		On						= 0x00010000,	/// System is on
		Off						= 0x00020000,	/// System is off
		Critical				= 0x00040000,	/// Critical power state
		Boot					= 0x00080000,	/// System is booting
		Idle					= 0x00100000,	/// System is idle
		Suspend					= 0x00200000,	/// System is suspended
		Resume					= 0x00400000,	/// System is resuming
		Reset					= 0x00800000,	/// System is resetting
		/// <summary>
		/// 0x80000000 does not fit in int, which is why this enum is based on uint.
		/// </summary>
		Preferred				= 0x80000000,	/// Preferred power state
		/// <summary>
		/// UserIdle is zero, so (state &amp; UserIdle) is always zero. Test it by equality, and
		/// note it is also default(PowerStates).
		/// </summary>
		UserIdle				= 0x00000000	/// User is idle
	}
}
