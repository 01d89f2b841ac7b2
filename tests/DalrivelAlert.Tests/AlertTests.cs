using System;
using System.IO;
using Microsoft.Win32;
using Xunit;

namespace DalrivelAlert.Tests
{
	/// <summary>
	/// The alert poller's start: it reads the polling folder from the registry and handles the
	/// .dsa file it finds there.
	/// </summary>
	public class AlertTests : IDisposable
	{
		readonly string folder = Path.Combine(Path.GetTempPath(), "dsa-" + Guid.NewGuid().ToString("N"));
		readonly object savedFolder;
		readonly string savedDirectory = Environment.CurrentDirectory;

		public AlertTests()
		{
			Directory.CreateDirectory(folder);
			using (var key = Registry.LocalMachine.CreateSubKey(@"SOFTWARE\DalriVel"))
			{
				savedFolder = key.GetValue("GlobalAlertPollingDirectory");
				key.SetValue("GlobalAlertPollingDirectory", folder);
			}
			Environment.CurrentDirectory = folder;
		}

		public void Dispose()
		{
			Environment.CurrentDirectory = savedDirectory;
			using (var key = Registry.LocalMachine.CreateSubKey(@"SOFTWARE\DalriVel"))
			{
				if (savedFolder == null) key.DeleteValue("GlobalAlertPollingDirectory", false);
				else key.SetValue("GlobalAlertPollingDirectory", savedFolder);
			}
			Directory.Delete(folder, true);
		}

		string WriteDsa(string dsid, string sound, bool refresh)
		{
			string path = Path.Combine(folder, dsid + ".dsa");
			File.WriteAllText(path, "dsid=" + dsid + "\nalertfile=" + sound + "\ndesktoprefresh=" + (refresh ? "true" : "false") + "\n");
			return path;
		}

		[Fact]
		public void StartLogsAMissingSoundAndDeletesTheDsaFile()
		{
			string sound = Path.Combine(folder, "missing.wav");
			string dsa = WriteDsa("44444", sound, false);

			using (new Form1()) { }

			Assert.False(File.Exists(dsa));
			Assert.Contains(sound + " does not exist.", File.ReadAllText(Path.Combine(folder, "dalrivel.log")));
		}
	}
}
