/*
 * Waits for one registered window message and shows a message box naming the control code that
 * arrives in WParam. For a data code, it also shows the string that LParam points to. Any WParam
 * code not listed is ignored.
 */
using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using Microsoft.WindowsCE.Forms;

public class MsgWnd : MessageWindow {
	private const int ACK = 0x06;
	private const int NACK = 0x15;
	private const int ENQ = 0x05;
	private const int DATA = 0x44;
	private const int STATUS_REQUEST = 0x51;
	private const int STATUS_ANSWER = 0x53;
	private const int EOT = 0x04;
	private const int ETX = 0x03;
	private const int CAN = 0x18;
	private const int MSR_FAIL = 0x4d;

	[DllImport("coredll.dll")]
	public static extern uint RegisterWindowMessage(string lpString);

	/// <summary>
	/// Both sides register the same string, so they get the same message id. This lets the sender
	/// and this window agree on it.
	/// </summary>
	uint WM_RECEIVE_MSG = RegisterWindowMessage("VELTENEX_PRT_OK");

	public MsgWnd() {

	}

	protected unsafe override void WndProc(ref Microsoft.WindowsCE.Forms.Message msg) {
		if(msg.Msg == WM_RECEIVE_MSG) {
			if(msg.WParam == (IntPtr)DATA) {
				MessageBox.Show("DATA");
				// Treats LParam as a pointer to a null-terminated 8-bit string. new String(sbyte*)
				// reads up to that terminator.
				sbyte* szKey = (sbyte*)msg.LParam.ToPointer();
				MessageBox.Show(new String(szKey));
			} else if(msg.WParam == (IntPtr)EOT) {
				MessageBox.Show("EOT");
			} else if(msg.WParam == (IntPtr)ETX) {
				MessageBox.Show("ETX");
			} else if(msg.WParam == (IntPtr)ACK) {
				MessageBox.Show("ACK");
			} else if(msg.WParam == (IntPtr)NACK) {
				MessageBox.Show("NACK");
			} else if(msg.WParam == (IntPtr)MSR_FAIL) {
				MessageBox.Show("MSR_FAIL");
			}
		} 

		// Every message is passed on to the base handler, including the ones handled above.
		base.WndProc(ref msg);
	}
}
