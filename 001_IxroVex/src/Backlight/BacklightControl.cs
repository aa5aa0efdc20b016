using System;
using System.Runtime.InteropServices;
using IxroVex.Utility;
using IxroVex.Runtime.InteropServices;
using IxroVex.Configuration;

namespace IxroVex.Backlight
{
	/// <summary>
	/// <p>Provides methods for driving the backlights of the IxroVex  end user
	/// device.</p>
	/// <p>Properties are provided to access adjust the settings of the display
	/// and keyboard backlights.  Values that can range from 0-100, such as intensity,
	/// are expressed as a percentatage.  You should use the 
	/// <see cref="IxroVex.Backlight.BacklightControl.IsSupported"/>
	/// before attempting to use a feature such as the ambient light sensor.</p>
	/// </summary>
	public class BacklightControl
	{
		#region Public Constance(s)
	/// <summary>
	/// <p><b>Value:</b><p> Off-Time value to be used to demonstrate infinite On-Time 
	/// <see cref="IxroVex.Backlight.BacklightControl.DisplayBacklightOnTime"/>
	/// <see cref="IxroVex.Backlight.BacklightControl.KeyboardBacklightOnTime"/>
	/// </p>
	/// </summary>
		public const int OnTime_Infinite = 0x7fffffff;	
		#endregion // Public Constance(s)

		#region Private Static Variable(s)

		/// <summary>
		/// Setters accept only values listed here; OnTime_Infinite is the only non-timeout entry.
		/// The array is returned by reference from ValidDisplayBacklightOnTimes, so a caller that
		/// writes into it changes what the setter accepts.
		/// </summary>
		private static int[] BacklightOnTimes = new int[] {5000, 10000, 15000, 30000, 60000, 120000, 300000, OnTime_Infinite};
		/// <summary>
		/// 0 disables dimming; any other value must match an entry exactly.
		/// ValidDisplayBacklightDimTimes exposes this same array.
		/// </summary>
		private static int[] BacklightDimTimes = new int[] {0, 5000, 10000, 15000, 30000, 60000, 120000, 300000};
		/// <summary>
		/// Kept separate from BacklightOnTimes so the keyboard list can differ;
		/// ValidKeyboardBacklightOnTimes exposes this same array.
		/// </summary>
		private static int[] KeyboardOnTimes = new int[] {5000, 10000, 15000, 30000, 60000, 120000, 300000, OnTime_Infinite};
		private static bool _isInitialized = false;
		/// <summary>
		/// Filled from the driver in Initialize; getters fall back to these when the registry key
		/// cannot be opened or the value is absent.
		/// </summary>
		private static Win32.backlightParamsType _displayDefaultValues = new Win32.backlightParamsType();
		private static Win32.backlightParamsType _keyboardDefaultValues = new Win32.backlightParamsType();
		private static bool _hasDisplayLightSensor = false;
		private static bool _hasKeyboardLightSensor = false;
		/// <summary>
		/// The threshold limits stay at zero unless the driver answers the threshold query, and are
		/// then only used after the sensor flag is checked.
		/// </summary>
		private static Win32.BacklightCtrl_ThresholdLimits _dispThresholdLimits = new Win32.BacklightCtrl_ThresholdLimits();
		private static Win32.BacklightCtrl_IntesityLimits _dispIntensityLimits = new Win32.BacklightCtrl_IntesityLimits();
		private static Win32.BacklightCtrl_ThresholdLimits _kbdThresholdLimits = new Win32.BacklightCtrl_ThresholdLimits();
		private static Win32.BacklightCtrl_IntesityLimits _kbdIntensityLimits = new Win32.BacklightCtrl_IntesityLimits();
		#endregion //Private Static Variable(s)

		#region Builtin Constructor(s)

		/// <summary>
		/// Runs before the first member access; if the driver cannot be opened, every later use of
		/// the class fails with a TypeInitializationException wrapping this exception.
		/// </summary>
		static BacklightControl()
		{
	        if (Initialize() == false)
		        throw new ApplicationException("Could not get default backlight settings.");
		}
		#endregion //Builtin Constructor(s)

		#region Public Class Property(s)
		/// <summary>
 		/// <p><b>Property:</b><p />Gets/Sets to keep the display backlight on while the device is on
		/// external power. If the System Always On flag is set to 1: the display backlight intensity
		/// BacklightControl.DisplayBacklightIntensity property is reapplied to the backlight
		/// controller each time the device is powered up.
		/// </summary>
		public static bool DisplayBacklightAlwaysOnForAcPower
		{
			get 
			{
				try
				{
					// The registry value is named prefix plus setting, e.g. "DisplayExtAlwaysOn".
					int val = ReadBacklightRegistryInt(Win32.backlightctrl_regDisplayPrefix, Win32.backlightctrl_regExtAlwaysOn, _displayDefaultValues.extAlwaysOn);
					return val != 0;
				}
				catch(ApplicationException)
				{
					throw;
				}
			}
			set
			{
				try
				{
					// Stores 1 or 0; any nonzero stored value reads back as true.
					SetBacklightRegistryInt(Win32.backlightctrl_regDisplayPrefix, Win32.backlightctrl_regExtAlwaysOn, value?1:0);
				}
				catch(ApplicationException)
				{
					throw;
				}
			}
		}
		/// <summary>
		/// <p><b>Property:</b><p />Gets/Sets the dim time for the display backlight.
		/// </summary>
		/// <remarks>
		/// Valid dim times are listed below:
		/// <list>
		/// <item>0 Dim Disabled</item>
		/// <item>5000 (5 seconds)</item>
		/// <item>10000 (10 seconds)</item>
		/// <item>15000 (15 seconds)</item>
		/// <item>30000 (30 seconds)</item>
		/// <item>60000 (1 min)</item>
		/// <item>120000 (2 min)</item>
		/// <item>300000 (5 min)</item>
		/// </list>
		/// </remarks>
		/// <exception cref="System.ArgumentOutOfRangeException">
		/// If dim time is no in list of valid dim times.
		/// </exception> 
		public static int DisplayBacklightDimTime
		{
			get 
			{
				try
				{
					// Returns the raw stored milliseconds, not checked against BacklightDimTimes.
					return ReadBacklightRegistryInt(Win32.backlightctrl_regDisplayPrefix, Win32.backlightctrl_regDimTimeout, _displayDefaultValues.dimTimeout);
				}
				catch(ApplicationException)
				{
					throw;
				}
			}
			set
			{
				try
				{
					// An exact match is required; a value such as 7000 is rejected rather than
					// rounded.
					if (!DoesArrayContainValue(value, BacklightDimTimes))
						throw new System.ArgumentOutOfRangeException("Invalid dim-time specified.");

					SetBacklightRegistryInt(Win32.backlightctrl_regDisplayPrefix, Win32.backlightctrl_regDimTimeout, value);
				}
				catch(ApplicationException)
				{
					throw;
				}
			}
		}
		/// <summary>
		/// <p><b>Property:</b><p />Gets/Sets the backlight intensity for the display. Valid
		/// values are in the range of 0 to 100.
		/// </summary>
		/// <remarks>
		/// <p>Setting a value of 0 turns the display backlight off. Increasing the intensity
		/// value increases the brightness of the backlight.</p>
		/// </remarks>
		public static int DisplayBacklightIntensity
		{
			get 
			{
				try
				{
					int val = ReadBacklightRegistryInt(Win32.backlightctrl_regDisplayPrefix, Win32.backlightctrl_regIntensity, _displayDefaultValues.intensity);
					// The registry holds the raw driver level; it is scaled to 0-100 against the
					// adjusted limits computed in Initialize.
					return ConvertToPercentage(val, Convert.ToInt32(_dispIntensityLimits.min), Convert.ToInt32(_dispIntensityLimits.max));
				}
				catch(ApplicationException)
				{
					throw;}
			}
			set
			{
				// Range is checked before conversion, so ConvertFromPercentage never sees values
				// outside 0-100 from here.
				if (value < 0 || value > 100)
					throw new ApplicationException("Invalid intensity value.");

				// E.g. with min 4 and max 20, 50 percent stores 50*16/100+4 = 12.
				int Val = ConvertFromPercentage(value, Convert.ToInt32(_dispIntensityLimits.min), Convert.ToInt32(_dispIntensityLimits.max));

				value = Val;
				try
				{
					SetBacklightRegistryInt(Win32.backlightctrl_regDisplayPrefix, Win32.backlightctrl_regIntensity, value);
				}
				catch(ApplicationException)
				{
					throw;
				}
			}		
		}
		/// <summary>
		/// <p><b>Property:</b><p />Gets/Sets the time, in milliseconds, that the display backlight is
		/// on before it shuts off.
		/// </summary>
		/// <remarks>
		/// <p>Setting this to the value of the constant <see cref="IxroVex.Backlight.BacklightControl.OnTime_Infinite"/>,
		/// backlight timeout is disabled and the backlight remains on indefinitely.</p>
		/// </remarks>
		/// <exception cref="System.ArgumentOutOfRangeException">
		/// Setting on time to a value that is not in the list of valid on times.
		/// </exception>
		/// <seealso cref="IxroVex.Backlight.BacklightControl.ValidDisplayBacklightOnTimes"/>
		public static int DisplayBacklightOnTime
		{
			get 
			{
				try
				{
					// Returns the raw stored milliseconds, which may be OnTime_Infinite.
					return ReadBacklightRegistryInt(Win32.backlightctrl_regDisplayPrefix, Win32.backlightctrl_regTimeout, _displayDefaultValues.timeout);
				}
				catch(ApplicationException)
				{
					throw;
				}
			}
			set
			{
				try
				{
					if (!DoesArrayContainValue(value, BacklightOnTimes))
						throw new System.ArgumentOutOfRangeException("Invalid on-time specified.");

					SetBacklightRegistryInt(Win32.backlightctrl_regDisplayPrefix, Win32.backlightctrl_regTimeout, value);
				}
				catch(ApplicationException)
				{
					throw;
				}

			}		
		}
		/// <summary>
		///  <p><b>Property:</b><p />Gets/sets the value the ambient light sensor reads to cause the backlight
		/// to begin working.
		/// </summary>
		/// <exception cref="System.ApplicationException">Device does not have an ambient light sensor.</exception>
		/// <exception cref="System.ApplicationException">Setting the threshold to a value that is not in the range 0-100.</exception>
		public static int DisplayBacklightThreshold
		{
			get
			{
				// The sensor flag is set only when the driver answered the threshold-limits query
				// in Initialize.
				if (!_hasDisplayLightSensor)
					throw new ApplicationException("No ambient light sensor.");
				try
				{
					int val = ReadBacklightRegistryInt(Win32.backlightctrl_regDisplayPrefix, Win32.backlightctrl_regThreshold, _displayDefaultValues.threshold);
					// The threshold limits are ints, so no conversion is needed here unlike the
					// byte intensity limits.
					return ConvertToPercentage(val, _dispThresholdLimits.min, _dispThresholdLimits.max);
				}
				catch(ApplicationException)
				{
					throw;
				}
			}
			set
			{
				if (!_hasDisplayLightSensor)
					throw new ApplicationException("No ambient light sensor.");
				if (value < 0 || value > 100)
					throw new ApplicationException("Invalid threshold specified.");
				
				// Integer division truncates toward min, so a percentage can read back one lower
				// than written.
				int Val = ConvertFromPercentage(value, _dispThresholdLimits.min, _dispThresholdLimits.max);

				value = Val;
				try
				{
					SetBacklightRegistryInt(Win32.backlightctrl_regDisplayPrefix, Win32.backlightctrl_regThreshold, value);
				}
				catch(ApplicationException)
				{
					throw;
				}
			}
		}

		/// <summary>
		/// <p><b>Property:</b><p />Gets/Sets to keep the keyboard backlight on while the device is on
		/// external power. If the System Always On flag is set to 1: the keyboard backlight intensity
		/// BacklightControl.KeyboardBacklightIntensity property is reapplied to the backlight
		/// controller each time the device is powered up.
		/// </summary>
		public static bool KeyboardBacklightAlwaysOnForAcPower
		{
			get 
			{
				try
				{
					// Keyboard settings use the "Keybd" prefix, which also selects the keyboard
					// change event.
					int val = ReadBacklightRegistryInt(Win32.backlightctrl_regKeybdPrefix, Win32.backlightctrl_regExtAlwaysOn, _keyboardDefaultValues.extAlwaysOn);
					return val != 0;
				}
				catch(ApplicationException)
				{
					throw;
				}
			}
			set
			{
				try
				{
					SetBacklightRegistryInt(Win32.backlightctrl_regKeybdPrefix, Win32.backlightctrl_regExtAlwaysOn, value?1:0);
				}
				catch(ApplicationException)
				{
					throw;
				}
			}
		}
		/// <summary>
		/// <p><b>Property:</b><p />Gets/Sets the backlight intensity for the keyboard. Valid
		/// values are in the range of 0 to 100.
		/// </summary>
		/// <remarks>
		/// <p>Setting a value of 0 turns the keyboard backlight off. Increasing the intensity
		/// value increases the brightness of the backlight.</p>
		/// </remarks>
		public static int KeyboardBacklightIntensity
		{
			get 
			{
				try
				{
					// Scaled against the keyboard limits, which use 11 steps instead of the
					// display's 8.
					int val = ReadBacklightRegistryInt(Win32.backlightctrl_regKeybdPrefix, Win32.backlightctrl_regIntensity, _keyboardDefaultValues.intensity);
					return ConvertToPercentage(val, Convert.ToInt32(_kbdIntensityLimits.min), Convert.ToInt32(_kbdIntensityLimits.max));
				}
				catch(ApplicationException)
				{
					throw;
				}
			}
			set
			{
				if (value < 0 || value > 100)
					throw new ApplicationException("Invalid intensity specified.");
				
				int Val = ConvertFromPercentage(value, Convert.ToInt32(_kbdIntensityLimits.min), Convert.ToInt32(_kbdIntensityLimits.max));

				value = Val;
				try
				{
					SetBacklightRegistryInt(Win32.backlightctrl_regKeybdPrefix, Win32.backlightctrl_regIntensity, value);
				}
				catch(ApplicationException)
				{
					throw;
				}
			}		
		}
		/// <summary>
		/// <p><b>Property:</b><p />Gets/Sets the time, in milliseconds, that the keyboard backlight is
		/// on before it shuts off.
		/// </summary>
		/// <remarks>
		/// <p>Setting this to the value of the constant <see cref="IxroVex.Backlight.BacklightControl.OnTime_Infinite"/>,
		/// backlight timeout is disabled and the backlight remains on indefinitely.</p>
		/// </remarks>		
		/// <exception cref="System.ArgumentOutOfRangeException">
		/// Setting on time to a value that is not in the list of valid on times.
		/// </exception>
		/// <seealso cref="IxroVex.Backlight.BacklightControl.ValidKeyboardBacklightOnTimes"/>
		public static int KeyboardBacklightOnTime
		{
			get 
			{
				try
				{
					return ReadBacklightRegistryInt(Win32.backlightctrl_regKeybdPrefix, Win32.backlightctrl_regTimeout, _keyboardDefaultValues.timeout);
				}
				catch(ApplicationException)
				{
					throw;
				}
			}
			set
			{
				try
				{
					if (!DoesArrayContainValue(value, KeyboardOnTimes))
						throw new System.ArgumentOutOfRangeException("Invalid on-time specified.");

					SetBacklightRegistryInt(Win32.backlightctrl_regKeybdPrefix, Win32.backlightctrl_regTimeout, value);
				}
				catch(ApplicationException)
				{
					throw;
				}
			}		
		}
		/// <summary>
		/// <p><b>Property:</b><p />Gets/sets the value the ambient light sensor reads to cause the keyboard backlight
		/// to begin working.
		/// </summary>
		/// <exception cref="System.ApplicationException">Device does not have an ambient light sensor.</exception>
		/// <exception cref="System.ApplicationException">Setting the threshold to a value that is not in the range 0-100.</exception>
		public static int KeyboardBacklightThreshold
		{
			get
			{
				if (!_hasKeyboardLightSensor)
					throw new ApplicationException("No ambient light sensor.");
				try
				{
					int val = ReadBacklightRegistryInt(Win32.backlightctrl_regKeybdPrefix, Win32.backlightctrl_regThreshold, _keyboardDefaultValues.threshold);
					return ConvertToPercentage(val, _kbdThresholdLimits.min, _kbdThresholdLimits.max);
				}
				catch(ApplicationException)
				{
					throw;
				}
			}
			set
			{
				if (!_hasKeyboardLightSensor)
					throw new ApplicationException("No ambient light sensor.");
				if (value < 0 || value > 100)
					throw new ApplicationException("Invalid threshold specified.");

				int Val = ConvertFromPercentage(value, _kbdThresholdLimits.min, _kbdThresholdLimits.max);

				value = Val;
				try
				{
					SetBacklightRegistryInt(Win32.backlightctrl_regKeybdPrefix, Win32.backlightctrl_regThreshold, value);
				}
				catch(ApplicationException)
				{
					throw;
				}
			}		
		}
		/// <summary>
		/// <p><b>Property:</b><p /> returns an int array containing the valid display backlight dim times.
		/// </summary>
		public static int[] ValidDisplayBacklightDimTimes
		{
			// The live array is returned; writing into it changes validation in the setter.
			get { return BacklightDimTimes; }
		}
		/// <summary>
		/// <p><b>Property:</b><p /> returns an int array containing the valid display backlight times.
		/// </summary>
		public static int[] ValidDisplayBacklightOnTimes
		{
			get { return BacklightOnTimes; }
		}
		/// <summary>
		/// <p><b>Property:</b><p /> returns an int array containing the valid keyboard backlight
		/// on times.
		/// </summary>
		public static int[] ValidKeyboardBacklightOnTimes
		{
			get { return KeyboardOnTimes; }
		}
		#endregion // Public Class Property(s)
		#region Public Class Method(s)
		/// <summary>
		/// <p><b>Method:</b><p>This method determines if a device has backlights.
		/// </summary>
		public static bool IsSupported()
		{
			return true;
		}
		#endregion //Public Class Method(s)

		#region Private Class Method(s)
		/// <summary>
		/// Called once from the static constructor; the flag makes a repeat call a no-op.
		/// </summary>
		private static bool Initialize()
		{
			if (_isInitialized)
				return true;
			// Opens the driver for read and write (0xC0000000), no sharing, open-existing (3),
			// normal attributes (128).
			IntPtr hDevice = IxroVex.Utility.Win32.CreateFile(Win32.backlightctrl_DriverName, 0xC0000000, 0, null, 3, 128, 0);
			if (hDevice.ToInt32() == -1)
				return false;

			int dwRead = 0;
		
			byte[] buffer;

			// The struct is serialized only to size the output buffer; the driver overwrites its
			// contents.
			buffer = Marshalling.StructToByte(_displayDefaultValues);
			// The result is not checked; on failure the buffer keeps the zeroed struct contents
			// and those become the defaults.
			IxroVex.Utility.Win32.DeviceIoControl(hDevice, Win32.IOCTL_BACKLIGHT_GET_DEFAULTS, null, 0, buffer, buffer.Length, ref dwRead, null);
			_displayDefaultValues = (Win32.backlightParamsType)Marshalling.ByteToStruct(buffer, 0, buffer.Length, typeof(Win32.backlightParamsType));

			buffer = Marshalling.StructToByte(_dispIntensityLimits);
			IxroVex.Utility.Win32.DeviceIoControl(hDevice, Win32.IOCTL_BACKLIGHT_GET_INTENSITY_LIMITS, null, 0, buffer, buffer.Length, ref dwRead, null);
			_dispIntensityLimits = (Win32.BacklightCtrl_IntesityLimits)Marshalling.ByteToStruct(buffer, 0, buffer.Length, typeof(Win32.BacklightCtrl_IntesityLimits));

			int min = Convert.ToInt32(_dispIntensityLimits.min );
			int max = Convert.ToInt32(_dispIntensityLimits.max );
			// since our range is 0-100 alter our min/max here...
			min = max - ((max-min)/Win32.DisplayBacklightIntensitySteps) * Win32.DisplayBacklightIntensitySteps;
			// Written back so every later percentage conversion uses the adjusted minimum.
			_dispIntensityLimits.min = (byte)min;

			buffer = Marshalling.StructToByte(_dispThresholdLimits);
			// Success of this query is what marks the display as having a light sensor.
			if (IxroVex.Utility.Win32.DeviceIoControl(hDevice, Win32.IOCTL_BACKLIGHT_GET_THRESHOLD_LIMITS, null, 0, buffer, buffer.Length, ref dwRead, null))
			{
				_hasDisplayLightSensor = true;
				_dispThresholdLimits = (Win32.BacklightCtrl_ThresholdLimits)Marshalling.ByteToStruct(buffer, 0, buffer.Length, typeof(Win32.BacklightCtrl_ThresholdLimits));

				min =  _dispThresholdLimits.min;
				max =  _dispThresholdLimits.max;
				// since our range is 0-100 alter our min/max here...
				min = max - ((max-min)/Win32.DisplayBacklightThresholdSteps) * Win32.DisplayBacklightThresholdSteps;
				_dispThresholdLimits.min = (Int16)min;
			}

			buffer = Marshalling.StructToByte(_keyboardDefaultValues);
			IxroVex.Utility.Win32.DeviceIoControl(hDevice, Win32.IOCTL_BACKLIGHT_KEYBD_GET_DEFAULTS, null, 0, buffer, buffer.Length, ref dwRead, null);
			_keyboardDefaultValues = (Win32.backlightParamsType)Marshalling.ByteToStruct(buffer, 0, buffer.Length, typeof(Win32.backlightParamsType));

			buffer = Marshalling.StructToByte(_kbdIntensityLimits);
			IxroVex.Utility.Win32.DeviceIoControl(hDevice, Win32.IOCTL_BACKLIGHT_KEYBD_GET_INTENSITY_LIMITS, null, 0, buffer, buffer.Length, ref dwRead, null);
			_kbdIntensityLimits = (Win32.BacklightCtrl_IntesityLimits)Marshalling.ByteToStruct(buffer, 0, buffer.Length, typeof(Win32.BacklightCtrl_IntesityLimits));

			min =  Convert.ToInt32(_kbdIntensityLimits.min );
			max =  Convert.ToInt32(_kbdIntensityLimits.max );
			// since our range is 0-100 alter our min/max here...
			min = max - ((max-min)/Win32.KeyboardBacklightIntensitySteps) * Win32.KeyboardBacklightIntensitySteps;
			_kbdIntensityLimits.min = (byte)min;

			buffer = Marshalling.StructToByte(_kbdThresholdLimits);
			// Success of this query is what marks the keyboard as having a light sensor.
			if (IxroVex.Utility.Win32.DeviceIoControl(hDevice, Win32.IOCTL_BACKLIGHT_KEYBD_GET_THRESHOLD_LIMITS, null, 0, buffer, buffer.Length, ref dwRead, null))
			{
				_hasKeyboardLightSensor = true;
				_kbdThresholdLimits = (Win32.BacklightCtrl_ThresholdLimits)Marshalling.ByteToStruct(buffer, 0, buffer.Length, typeof(Win32.BacklightCtrl_ThresholdLimits));

				min =  _kbdThresholdLimits.min;
				max =  _kbdThresholdLimits.max;
				// since our range is 0-100 alter our min/max here...			
				min = max - ((max-min)/Win32.KeyboardBacklightThresholdSteps) * Win32.KeyboardBacklightThresholdSteps;
				_kbdThresholdLimits.min = (Int16)min;
			}

			// Only closed on the success path; the handle is not kept after the limits are read.
			IxroVex.Utility.Win32.CloseHandle(hDevice);
			_isInitialized = true;
			return true;
		}

		private static void PulseBacklightUpdateEvent(string prefix)
		{
			// A manual-reset event named prefix plus "BacklightChangeEvent"; pulsing it tells the
			// listener which backlight changed.
			IntPtr hEvt = IxroVex.Win32.CreateEvent((IntPtr)0, true, false, prefix + Win32.backlightctrl_BacklightChangeEventName);
			if (hEvt!=IntPtr.Zero)			
				IxroVex.Win32.PulseEvent(hEvt);
			
			// Closed even when creation returned zero.
			IxroVex.Win32.CloseHandle(hEvt);
		}

		/// <summary>
		/// Any failure opening the key yields the default; the value itself is cast to int, so a
		/// non-integer value throws InvalidCastException.
		/// </summary>
		private static int ReadBacklightRegistryInt(string keyStr1, string keyStr2, int defaultValue)
		{
			RegKey Key = null;
			try
			{
				Key = RegKey.OpenKey(RegistryHive.CurrentUser, Win32.backlightctrl_regKey, false);
			}
			catch 
			{
				return defaultValue;
			}
			string Str = keyStr1 + keyStr2;
			// A missing value also yields the default.
			int Val = (int)Key.GetValue(Str, defaultValue);
			Key.Close();
			return Val;
		}

		/// <summary>
		/// Unlike the reader, a failure opening the key propagates to the caller.
		/// </summary>
		private static void SetBacklightRegistryInt(string keyStr1, string keyStr2, int val)
		{
			RegKey Key = RegKey.OpenKey(RegistryHive.CurrentUser, Win32.backlightctrl_regKey, true);
			string Str = keyStr1 + keyStr2;
			Key.SetValue(Str, val);
			Key.Close();						
			// Signals after the registry write so the listener reads the new value.
			PulseBacklightUpdateEvent(keyStr1);
		}

		/// <summary>
		/// Supports both ascending and descending limits; out-of-range values clip to 0 or 100.
		/// </summary>
		private static int ConvertToPercentage(int val, int min, int max)
		{
			// Specific checking of min == max since we are
			//  are checking for a 'do nothing'.
			if (min == max) 
				return 0;

			// Clip if we are out of range.
			if (min < max)
			{
				if (val < min)
					return 0;
				if (val > max)
					return 100;
			}
			else
			{
				if (val > min)
					return 0;
				if (val < max)
					return 100;
			}
			

			// Adding span minus one before dividing rounds away from zero, so the result is the
			// ceiling in either direction.
			int direction = (max>min) ? 1 : -1;

			// E.g. val 12, min 4, max 20: (8*100+15)/16 = 50.
			int Val = (((val-min)*100 + (max-min-direction)) / (max - min));

			return Val;
		}

		/// <summary>
		/// Out-of-range percentages clip to the limits; equal limits always return min.
		/// </summary>
		private static int ConvertFromPercentage(int percentage, int min, int max)
		{
			if (percentage < 0)
				return min;
			if (percentage > 100)
				return max;
			if (min == max)
				return min;

			// E.g. 100 percent with min 4, max 20 gives exactly 20; lower values truncate.
			int Val = ((percentage * (max - min) / 100)+min);

			return Val;
		}

		/// <summary>
		/// Linear exact match; an empty array accepts nothing.
		/// </summary>
		private static bool DoesArrayContainValue(int Value, int[] Values)
		{
			for(int i = 0; i < Values.Length; i++)
				if (Values[i] == Value)
					return true;
			return false;
		}

		#endregion //Private Class Method(s)	
	}

	internal class Win32
	{
		#region Public Constance(s)
		/// <summary>
		/// Step counts used to trim each minimum so the usable span divides evenly.
		/// </summary>
		public const int	DisplayBacklightIntensitySteps = 8;
		public const int	DisplayBacklightThresholdSteps = 8;
		public const int	KeyboardBacklightIntensitySteps = 11;
		public const int	KeyboardBacklightThresholdSteps = 11;
		/// <summary>
		/// Device name passed to CreateFile in Initialize.
		/// </summary>
		public const string backlightctrl_DriverName = "BKL1:";
		/// <summary>
		/// Relative to HKEY_CURRENT_USER; value names are prefix plus setting name.
		/// </summary>
		public const string backlightctrl_regKey = @"ControlPanel\BackLight";
		public const string backlightctrl_regDisplayPrefix = "Display";
		public const string backlightctrl_regExtAlwaysOn = "ExtAlwaysOn";
		public const string backlightctrl_regDimTimeout = "DimTimeout";
		public const string backlightctrl_regIntensity = "Intensity";
		public const string backlightctrl_regTimeout = "Timeout";
		public const string backlightctrl_regThreshold = "Threshold";
		public const string backlightctrl_regKeybdPrefix = "Keybd";
		public const string backlightctrl_BacklightChangeEventName = "BacklightChangeEvent";
		public const int			IOCTL_BACKLIGHT_GET_DEFAULTS = unchecked((int)0x8000201B);
		public const int			IOCTL_BACKLIGHT_GET_INTENSITY_LIMITS = unchecked((int)0x80002007);
		public const int			IOCTL_BACKLIGHT_GET_THRESHOLD_LIMITS = unchecked((int)0x80002003);
		public const int			IOCTL_BACKLIGHT_KEYBD_GET_DEFAULTS = unchecked((int)0x8000301B);
		public const int			IOCTL_BACKLIGHT_KEYBD_GET_INTENSITY_LIMITS = unchecked((int)0x80003007);
		public const int			IOCTL_BACKLIGHT_KEYBD_GET_THRESHOLD_LIMITS = unchecked((int)0x80003003);


		#endregion // Public Constance(s)

		#region Private Methods(s)
		private Win32()
		{}
		#endregion //Private Methods(s)

		#region Internal Class Structure(s)
		/// <summary>
		/// Sequential layout so the byte image matches what the driver returns; field order must
		/// not change.
		/// </summary>
		[StructLayout(LayoutKind.Sequential)]
		internal class backlightParamsType
		{
			public int threshold = 0;
			public int timeout = 0;
			public int dimTimeout = 0;
			public int extAlwaysOn = 0;
			public int intensity = 0;
		}
		[StructLayout(LayoutKind.Sequential)]
		internal class BacklightCtrl_ThresholdLimits
		{
			public int min = 0;
			public int max = 0;
		}
		/// <summary>
		/// Byte fields; the intensity conversions widen them with Convert.ToInt32, and the trimmed
		/// minimum is cast back to byte.
		/// </summary>
		[StructLayout(LayoutKind.Sequential)]
		internal class BacklightCtrl_IntesityLimits
		{
			public byte min = 0;
			public byte max = 0;
		}
		#endregion //Internal Class Structure(s)
	}
}
