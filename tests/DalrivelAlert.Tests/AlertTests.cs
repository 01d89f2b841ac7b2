/*
 * Each test points the machine-wide polling-folder registry value at a fresh temp folder and makes
 * that folder the current directory, then restores both on dispose. Tests write .dsa files of
 * key=value lines and run the poll by constructing and disposing a Form1. They then check the call
 * log named by DALRIVEL_CALL_LOG and whether the .dsa file was deleted. Per-user AlertEnabled
 * values under each dsid's subkey decide whether a sound is expected.
 */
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
		/// <summary>
		/// The "N" format gives 32 hex digits with no dashes, so every test instance gets its own
		/// folder.
		/// </summary>
		readonly string folder = Path.Combine(Path.GetTempPath(), "dsa-" + Guid.NewGuid().ToString("N"));
		/// <summary>
		/// Holds the value found before the test, or null if there was none, so that Dispose can
		/// put it back or remove it.
		/// </summary>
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
				// With false, DeleteValue does not throw when the value is absent.
				if (savedFolder == null) key.DeleteValue("GlobalAlertPollingDirectory", false);
				else key.SetValue("GlobalAlertPollingDirectory", savedFolder);
			}
			// The recursive delete also removes the sounds, .dsa files and logs the tests leave
			// behind.
			Directory.Delete(folder, true);
		}

		string WriteDsa(string dsid, string sound, bool refresh)
		{
			string path = Path.Combine(folder, dsid + ".dsa");
			// Writes three lines separated by "\n", with the flag as the literal text "true" or
			// "false".
			File.WriteAllText(path, "dsid=" + dsid + "\nalertfile=" + sound + "\ndesktoprefresh=" + (refresh ? "true" : "false") + "\n");
			return path;
		}

		string RunWithCallLog()
		{
			string log = Path.Combine(folder, "calls.log");
			// The variable is cleared in finally even if the constructor throws, so it does not
			// leak into later tests.
			Environment.SetEnvironmentVariable("DALRIVEL_CALL_LOG", log);
			try { using (new Form1()) { } }
			finally { Environment.SetEnvironmentVariable("DALRIVEL_CALL_LOG", null); }
			// An absent log means no call was recorded, and "" lets DoesNotContain still pass.
			return File.Exists(log) ? File.ReadAllText(log) : "";
		}

		/// <summary>
		/// Keys live under HKCU per dsid; 1 enables the alert and 0 disables it.
		/// </summary>
		static void SetAlertEnabled(string dsid, int value)
		{
			using (var key = Registry.CurrentUser.CreateSubKey(@"SOFTWARE\DalriVel\" + dsid))
				key.SetValue("AlertEnabled", value);
		}

		[Fact]
		public void StartPlaysTheSoundRefreshesTheDesktopAndDeletesTheDsaFile()
		{
			string sound = Path.Combine(folder, "ding.wav");
			File.WriteAllText(sound, "RIFF");
			SetAlertEnabled("44444", 1);
			string dsa = WriteDsa("44444", sound, true);

			string calls = RunWithCallLog();

			Assert.Contains("mciSendString(\"open \"" + sound + "\" type mpegvideo alias MediaFile\")", calls);
			Assert.Contains("mciSendString(\"play MediaFile\")", calls);
			// 0x08000000 is the shell's SHCNE_ASSOCCHANGED event.
			Assert.Contains("SHChangeNotify(0x08000000", calls);
			Assert.False(File.Exists(dsa));
		}

		[Fact]
		public void ADisabledAlertPlaysNothingButTheDsaFileIsStillHandled()
		{
			string sound = Path.Combine(folder, "ding.wav");
			File.WriteAllText(sound, "RIFF");
			SetAlertEnabled("55555", 0);
			string dsa = WriteDsa("55555", sound, false);

			string calls = RunWithCallLog();

			Assert.DoesNotContain("mciSendString", calls);
			Assert.False(File.Exists(dsa));
		}

		[Fact]
		public void AnUnknownDsidIsEnabledAndRecordedSo()
		{
			// This makes a dsid that has no key yet; a negative tick count gives a value such as
			// "9-12345".
			string dsid = "9" + Environment.TickCount;
			var data = new RegistryData();
			File.WriteAllText(Path.Combine(folder, "a.dsa"), "dsid=" + dsid + "\n");
			data.ReadAlertFile(Path.Combine(folder, "a.dsa"));

			Assert.True(data.IsAlertEnabled());
			// The value is compared as text, so a DWORD 1 and a string "1" both pass.
			using (var key = Registry.CurrentUser.OpenSubKey(@"SOFTWARE\DalriVel\" + dsid))
				Assert.Equal("1", key.GetValue("AlertEnabled").ToString());
		}

		[Fact]
		public void TheDsaFileIsReadAsItsCommentsSay()
		{
			// Only ".dsa" names a file to handle; the test is case-sensitive.
			File.WriteAllText(Path.Combine(folder, "upper.DSA"), "");
			var data = new RegistryData();
			Assert.Equal("", data.GetDsaFileName(folder));
			string dsa = Path.Combine(folder, "b.dsa");
			// The middle line has no '=' and must be skipped without failing the read.
			File.WriteAllText(dsa, "AlertFile=first.wav\nno equals sign\nALERTFILE=c:\\a=b.wav\n");
			Assert.Equal(dsa, data.GetDsaFileName(folder));

			// Keys in any case, the last one wins, and a value is cut at its own '='.
			data.ReadAlertFile(dsa);
			Assert.Equal("c:\\a", data.GetAlertFile());
		}

		[Fact]
		public void ASecondCopyExitsAtOnce()
		{
			// Started as README starts it, through the launcher named after it.
			string binex = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../out/binex"));
			var start = new System.Diagnostics.ProcessStartInfo(Path.Combine(binex, "DalriVelAlert"), "DalriVelAlert.exe") { WorkingDirectory = binex, UseShellExecute = false };
			using (var first = System.Diagnostics.Process.Start(start))
			{
				try
				{
					// The delay gives the first copy time to start before the second is launched.
					System.Threading.Thread.Sleep(3000);
					using (var second = System.Diagnostics.Process.Start(start))
						Assert.True(second.WaitForExit(15000));
					Assert.False(first.HasExited);
				}
				finally { first.Kill(); }
			}
		}

		[Fact]
		public void StartLogsAMissingSoundAndDeletesTheDsaFile()
		{
			// The test never creates this sound file.
			string sound = Path.Combine(folder, "missing.wav");
			string dsa = WriteDsa("44444", sound, false);

			using (new Form1()) { }

			Assert.False(File.Exists(dsa));
			Assert.Contains(sound + " does not exist.", File.ReadAllText(Path.Combine(folder, "dalrivel.log")));
		}
	}
}
