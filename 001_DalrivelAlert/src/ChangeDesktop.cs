using System;
using static DalrivelAlert.RegistryData;

namespace ChangeDesktop
{
	/// <summary>
	/// Tells the shell that file associations changed, so the desktop icons are redrawn.
	/// </summary>
	public class Update
	{
		public void ChangeDeskTop()
		{
			SHChangeNotify(SHCNE.SHCNE_ASSOCCHANGED, SHCNF.SHCNF_IDLIST, IntPtr.Zero, IntPtr.Zero);
		}
	}
}
