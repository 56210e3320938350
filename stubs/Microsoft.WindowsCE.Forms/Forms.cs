// Stand-in for Microsoft.WindowsCE.Forms, the Compact Framework's device parts: the soft keyboard
// (InputPanel) and native window messages (Message, MessageWindow). There is no soft keyboard and
// no message window on this host: the panel keeps its state and messages go nowhere.
using System;

namespace Microsoft.WindowsCE.Forms
{
	public class InputPanel : System.ComponentModel.Component
	{
		public bool Enabled { get; set; }
	}

	public struct Message
	{
		public IntPtr HWnd;
		public int Msg;
		public IntPtr WParam;
		public IntPtr LParam;
		public IntPtr Result;

		public static Message Create(IntPtr hWnd, int msg, IntPtr wparam, IntPtr lparam)
		{
			Message m = new Message();
			m.HWnd = hWnd;
			m.Msg = msg;
			m.WParam = wparam;
			m.LParam = lparam;
			return m;
		}
	}

	public class MessageWindow : IDisposable
	{
		public IntPtr Hwnd { get { return IntPtr.Zero; } }

		protected virtual void WndProc(ref Message m)
		{
		}

		public static void SendMessage(ref Message m)
		{
		}

		public void Dispose()
		{
		}
	}
}
