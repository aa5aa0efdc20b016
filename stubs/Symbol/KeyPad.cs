// Stand-in for the Symbol SDK's Symbol.Keyboard.KeyPad of the MC70: no key driver is attached, so
// KeyStateNotify is never raised and SetKeyState has no state to change.
using System;

namespace Symbol.Keyboard
{
	public delegate void KeyboardEventHandler(object sender, KeyboardEventArgs e);

	public class KeyboardEventArgs : EventArgs
	{
		public KeyboardEventArgs(int keyState)
		{
			KeyState = keyState;
		}

		public int KeyState { get; private set; }
	}

	public class KeyPad : IDisposable
	{
		public event KeyboardEventHandler KeyStateNotify;

		public KeyPad()
		{
		}

		public void SetKeyState(int type, int mask, bool set)
		{
		}

		public void Dispose()
		{
		}
	}
}
