// Stand-in for Microsoft.WindowsCE.Forms (MessageWindow and Message) of the .NET Compact Framework,
// which no registry serves. Only the members that MsgWnd calls. A MessageWindow registers itself with
// the coredll.dll stand-in, which delivers to it the messages sent to HWND_BROADCAST.
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;

namespace Microsoft.WindowsCE.Forms {
	public struct Message {
		public int Msg { get; set; }
		public IntPtr WParam { get; set; }
		public IntPtr LParam { get; set; }
	}

	public class MessageWindow {
		private delegate void WindowProcedure(IntPtr hwnd, int msg, IntPtr wParam, IntPtr lParam);

		[DllImport("coredll.dll")]
		private static extern IntPtr CreateMessageWindow(WindowProcedure procedure);

		// A window stays registered while the process lives, so its procedure is never collected.
		private static readonly List<WindowProcedure> procedures = new List<WindowProcedure>();

		public MessageWindow() {
			WindowProcedure procedure = Receive;
			procedures.Add(procedure);
			CreateMessageWindow(procedure);
		}

		private void Receive(IntPtr hwnd, int msg, IntPtr wParam, IntPtr lParam) {
			Message m = new Message { Msg = msg, WParam = wParam, LParam = lParam };
			WndProc(ref m);
		}

		protected virtual void WndProc(ref Message m) {
		}
	}
}
