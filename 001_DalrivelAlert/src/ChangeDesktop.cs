using System;
using System.Runtime.InteropServices;

namespace ChangeDesktop
{
	/// <summary>
	/// Tells the shell that file associations changed, so the desktop icons are redrawn.
	/// </summary>
	public class Update
	{
		[DllImport("shell32.dll")]
		static extern void SHChangeNotify(int wEventId, int uFlags, IntPtr dwItem1, IntPtr dwItem2);

		public void ChangeDeskTop()
		{
			// 0x08000000 is SHCNE_ASSOCCHANGED.
			SHChangeNotify(0x08000000, 0, IntPtr.Zero, IntPtr.Zero);
		}
	}
}
