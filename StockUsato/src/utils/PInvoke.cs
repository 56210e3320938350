/*
 * Windows CE helpers built on P/Invoke into coredll and aygshell. They make a form full screen,
 * select and show the soft input panel, capture the hardware keys 0xC1 to 0xC5 as hotkeys so their
 * presses are swallowed, and read the device ID through a kernel I/O control call. All public
 * members are static. InputMessageWindow is the hidden window that receives the hotkey messages.
 */
using System;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using Microsoft.WindowsCE.Forms;

namespace it.priradex.pda.utils {
	public class PInvoke {
		[DllImport("coredll")]
		static extern IntPtr FindWindow(String wndClass, String caption);

		[DllImport("coredll")]
		static extern IntPtr GetWindow(IntPtr hWnd, int nType);

		[DllImport("coredll")]
		static extern int GetPixel(IntPtr hdc, int nXPos, int nYPos);

		[DllImport("coredll")]
		static extern void SetPixel(IntPtr hdc, int nXPos, int nYPos, int clr);
 
		[DllImport("coredll")]
		static extern IntPtr GetDC(IntPtr hWnd);

		[DllImport("coredll")]
		static extern void ReleaseDC(IntPtr hWnd, IntPtr hDC);

		[DllImport("coredll.dll")]
		static extern Boolean SipSetCurrentIM(byte[] clsid);

		[DllImport("coredll.dll")]
		static extern bool SipShowIM(int dwFlag);

		[DllImport("coredll.dll")]
		protected static extern uint RegisterHotKey(IntPtr hWnd, int id, uint fsModifiers, uint vk);
		[DllImport("coredll.dll", EntryPoint="UnregisterFunc1")]
		protected static extern uint UnregisterFunc1(uint fsModifiers, int id);


		private const int WM_LBUTTONDOWN = 0x0201;
		private const int WM_LBUTTONUP = 0x0202;
		private const int GW_CHILD = 5;




		private const uint SHFS_SHOWTASKBAR = 0x0001;
		private const uint SHFS_HIDETASKBAR = 0x0002;
		private const uint SHFS_SHOWSTARTICON = 0x0010;
		private const uint SHFS_HIDESTARTICON = 0x0020;

		[DllImport("aygshell.dll")]
		private static extern UInt32 SHFullScreen(IntPtr hwndRequester, UInt32 dwState);

		[DllImport("coredll.dll")] 
		private static extern IntPtr GetCapture();

		// The return value is true for a positive outcome, false otherwise.
		[DllImport("coredll.dll")]
		static extern bool KernelIoControl(
			int IoControlCode,
			IntPtr InputBuffer,
			int InputBufferSize,
			byte[] OutputBuffer,
			int OutputBufferSize,
			ref int BytesReturned
			);


		#region FullScreen

		/// <summary>
		/// Hides both the taskbar and the start icon for this form's window, then maximizes the
		/// form and removes its control box.
		/// </summary>
		public static void fullScreen(Form thisform)
		{
			IntPtr hwndRequester = thisform.Handle;
			SHFullScreen(hwndRequester, SHFS_HIDESTARTICON | SHFS_HIDETASKBAR);
			thisform.WindowState = FormWindowState.Maximized;
			thisform.ControlBox = false;
		}

		#endregion

		#region Nascondi SIP
/// <summary> 
		///  Mostra il SIP
		/// </summary> 
		public static void ShowNumericSip() 
		{ 
			// Selects the input method by class ID, then finds the child of the SIP window and
			// probes its pixel at (2,2): it writes the system window color, reads it back and
			// restores the original value.
			Guid clsid = new Guid("{42429667-ae04-11d0-a4f8-00aa00a749b9}"); 
			SipSetCurrentIM(clsid.ToByteArray()); 
 
			IntPtr sipHWND = FindWindow("SipWndClass", null); 
			sipHWND = GetWindow(sipHWND, GW_CHILD); 
 
			IntPtr dc = GetDC(sipHWND); 
			int original = GetPixel(dc, 2, 2); 
			// Packs the color with red in the low byte, green in the next byte and blue in the
			// third. For example, white (255,255,255) becomes 0xFFFFFF.
			int color = System.Drawing.SystemColors.Window.R 
				| System.Drawing.SystemColors.Window.G << 8 
				| System.Drawing.SystemColors.Window.B << 16; 
 
			Microsoft.WindowsCE.Forms.Message msg; 
 
			SetPixel(dc, 2, 2, color); 
			int newpixel = GetPixel(dc, 2, 2); 
			SetPixel(dc, 2, 2, original); 
 
			// A left-button down/up pair is sent to the SIP child only when the read-back pixel
			// equals the original. Then the device context is released and the SIP is shown.
			if(original == newpixel) 
			{ 
				msg = Microsoft.WindowsCE.Forms.Message.Create( 
					sipHWND, 
					WM_LBUTTONDOWN, 
					new IntPtr(1), 
					new IntPtr(0x90009)); 
 
				Microsoft.WindowsCE.Forms.MessageWindow.SendMessage(ref msg); 
 
				msg = Microsoft.WindowsCE.Forms.Message.Create( 
					sipHWND, 
					WM_LBUTTONUP, 
					new IntPtr(0), 
					new IntPtr(0x90009)); 
 
				Microsoft.WindowsCE.Forms.MessageWindow.SendMessage(ref msg); 
			} 
 
			ReleaseDC(sipHWND, dc); 
			PInvoke.SipShowIM(1); 
		} 
 
		/// <summary> 
		/// Mostra il SIP 
		/// </summary> 
		static public void ShowAlphaNumericSip() 
		{ 
			Guid clsid = new Guid("{42429667-ae04-11d0-a4f8-00aa00a749b9}"); 
			SipSetCurrentIM(clsid.ToByteArray()); 
			PInvoke.SipShowIM(1); 
		}

		public static bool SipShowIM(bool visible)
		{
			return SipShowIM(visible ? 1 : 0);
		}
		#endregion

		#region Disabilita bottoni

		public static void DisableHardwareKeys()
		{
			InputMessageWindow msgWindow = new InputMessageWindow();
			// Runs from kFirstHardwareKey to kLastHardwareKey inclusive, so five key codes. Each
			// is unregistered, then registered as a hotkey on the message window with the same
			// modifier value 0x8.
			for (int i = (int)HardwareKeys.kFirstHardwareKey; i <= (int)HardwareKeys.kLastHardwareKey; i++)
			{
				UnregisterFunc1(0x0008, i);
				RegisterHotKey(msgWindow.Hwnd, i, 0x8, (uint)i);
			}
		}
		#endregion

		#region IMEI

		public static string DeviceID
		{
			get
			{
				byte[] outBuff = new byte[256];

				int outBuffSz = outBuff.Length;
				int outSz = 0;

				// Fills a 256-byte buffer. Returns null when the call reports failure; the number
				// of bytes returned in outSz is not checked.
				bool ok = KernelIoControl(IOCTL_HAL_GET_DEVICEID, IntPtr.Zero, 0, outBuff, outBuffSz, ref outSz);
				if (!ok)
				{
					return null;
				}
				else
				{
					// The header holds int32 values at byte 4 (platform data offset), 12 (serial
					// offset) and 16 (serial length). All other reads are relative to these.
					int platformStrOffset = BitConverter.ToInt32(outBuff, 4);
					int serialStrOffset = BitConverter.ToInt32(outBuff, 12);
					int serialLength = BitConverter.ToInt32(outBuff, 16);
					System.Text.StringBuilder sb = new System.Text.StringBuilder();
					// Formats the int32 and three int16 values at the platform offset as hex
					// groups 8-4-4-4, each followed by a dash.
					sb.Append(String.Format("{0:X8}-{1:X4}-{2:X4}-{3:X4}-",
						BitConverter.ToInt32(outBuff, platformStrOffset),
						BitConverter.ToInt16(outBuff, platformStrOffset + 4),
						BitConverter.ToInt16(outBuff, platformStrOffset + 6),
						BitConverter.ToInt16(outBuff, platformStrOffset + 8)));

					// Each serial byte is appended as two uppercase hex digits, with no
					// separators.
					for (int i = serialStrOffset; i < serialStrOffset + serialLength; ++i)
					{
						sb.Append(String.Format("{0:X2}", outBuff[i]));
					}

					return sb.ToString();
				}
			}
		}
		#region IDs

		static int FILE_DEVICE_HAL = 0x00000101;
		static int FILE_ANY_ACCESS = 0;
		static int METHOD_BUFFERED = 0;

		/// <summary>
		/// Evaluates to (0x101 &lt;&lt; 16) | (21 &lt;&lt; 2) = 0x01010054. Static fields
		/// initialize in textual order, so the three fields above must stay declared before this
		/// one.
		/// </summary>
		static int IOCTL_HAL_GET_DEVICEID = ((FILE_DEVICE_HAL) << 16) | (FILE_ANY_ACCESS << 14) | ((21) << 2) | (METHOD_BUFFERED);
		#endregion
		#endregion

	}

	internal class InputMessageWindow : MessageWindow
	{
		/// <summary>
		/// Messages with code 0x0312 are dropped; every other message goes to the base handler.
		/// </summary>
		protected override void WndProc(ref Microsoft.WindowsCE.Forms.Message msg)
		{
			if (msg.Msg != 0x0312)
				base.WndProc(ref msg);
		}
	}

	/// <summary>
	/// valori dei codici delle hardwarekeys
	/// </summary>
	public enum HardwareKeys : int
	{
		/// <summary>
		/// kFirstHardwareKey and kLastHardwareKey repeat the values of keys 1 and 5; they are the
		/// bounds of the loop in DisableHardwareKeys.
		/// </summary>
		kFirstHardwareKey = 0xc1,
		kHardwareKey1 = 0xc1,
		kHardwareKey2 = 0xc2,
		kHardwareKey3 = 0xc3,
		kHardwareKey4 = 0xc4,
		kHardwareKey5 = 0xc5,
		kLastHardwareKey = 0xc5
	}
}
