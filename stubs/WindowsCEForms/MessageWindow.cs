// Stand-in for the Compact Framework's Microsoft.WindowsCE.Forms.MessageWindow and Message:
// a hidden window whose messages reach the overridable WndProc, as USICF's callback window uses it.
using System;
using System.Windows.Forms;

namespace Microsoft.WindowsCE.Forms
{
	public struct Message
	{
		public IntPtr HWnd;
		public int Msg;
		public IntPtr WParam;
		public IntPtr LParam;
		public IntPtr Result;
	}

	public class MessageWindow : IDisposable
	{
		private readonly Sink sink;

		public MessageWindow()
		{
			sink = new Sink(this);
			sink.CreateHandle(new CreateParams { Caption = "" });
		}

		public IntPtr Hwnd { get { return sink.Handle; } }

		protected virtual void WndProc(ref Message m)
		{
		}

		public void Dispose()
		{
			sink.DestroyHandle();
		}

		private class Sink : NativeWindow
		{
			private readonly MessageWindow owner;

			public Sink(MessageWindow owner) { this.owner = owner; }

			protected override void WndProc(ref System.Windows.Forms.Message m)
			{
				Message ce = new Message { HWnd = m.HWnd, Msg = m.Msg, WParam = m.WParam, LParam = m.LParam };
				owner.WndProc(ref ce);
				m.Result = ce.Result;
				base.WndProc(ref m);
			}
		}
	}
}
