using System;
using System.Runtime.InteropServices;
using static DalrivelAlert.RegistryData;

namespace ChangeDesktop
{
	/// <summary>
	/// Tells the shell that file associations changed, so the desktop icons are redrawn.
	/// </summary>
	public class Update
	{
		[DllImport("shell32.dll")]
		static extern void SHChangeNotify(SHCNE wEventId, SHCNF uFlags, IntPtr dwItem1, IntPtr dwItem2);

		public void ChangeDeskTop()
		{
			SHChangeNotify(SHCNE.SHCNE_ASSOCCHANGED, SHCNF.SHCNF_IDLIST, IntPtr.Zero, IntPtr.Zero);
		}
	}
}
