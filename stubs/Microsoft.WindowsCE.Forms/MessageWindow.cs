// Stand-in for Microsoft.WindowsCE.Forms (MessageWindow and Message) of the .NET Compact Framework,
// which no registry serves. Only the members that MsgWnd calls.
using System;

namespace Microsoft.WindowsCE.Forms {
	public struct Message {
		public int Msg { get; set; }
		public IntPtr WParam { get; set; }
		public IntPtr LParam { get; set; }
	}

	public class MessageWindow {
		public MessageWindow() {
		}

		protected virtual void WndProc(ref Message m) {
		}
	}
}
