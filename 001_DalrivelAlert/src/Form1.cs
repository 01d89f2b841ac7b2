using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.Diagnostics;
using Microsoft.Win32;
using System.Runtime.InteropServices;
using System.IO;

namespace DalrivelAlert
{
	/// <summary>
	/// Summary description for Form1.
	/// </summary>
	public class Form1 : System.Windows.Forms.Form
	{
		// Declare Form Objects
		private System.Timers.Timer timer1;
		private System.Windows.Forms.TextBox textbox;

		private RegistryData rd;
		private WavSounds ws = new WavSounds();

		public Form1()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
			// Checks once at startup rather than waiting the full 60000 ms interval for the first
			// tick.
			timer1.Stop();
			CheckDsaFile();
			timer1.Start();
		}

		private void CheckDsaFile()
		{
			rd = new RegistryData();
			String directory = rd.GetDalrivelDirectoryName();
			// GetDalrivelDirectoryName never returns null, so this test always passes.
			if(directory != null)
			{
				String dsaFileName = rd.GetDsaFileName(directory);
				// An empty name means the folder is missing or holds no .dsa file.
				if(dsaFileName != null && dsaFileName.Length != 0)
				{
					rd.ReadAlertFile(dsaFileName);
					if(rd.IsAlertEnabled())
					{
						FileInfo fInfo = new FileInfo(rd.GetAlertFile());
						if(fInfo.Exists)
						{
							// MCI allows one open device per alias, so the earlier MediaFile must
							// be stopped and closed before Play opens it again.
							ws.StopPlay();
							// Play ignores the flags argument, so SND_SYNC has no effect. MCI
							// "play" without "wait" returns at once, and StopPlay at the next
							// alert closes the previous MediaFile alias before it is reopened.
							ws.Play(rd.GetAlertFile(), ws.SND_SYNC);
						}
						else
						{
							// A relative path, so the log lands in the process's current
							// directory.
							FileInfo logFile = new FileInfo("dalrivel.log");
							StreamWriter stream = logFile.AppendText();
							stream.WriteLine(rd.GetAlertFile() + " does not exist. " + DateTime.Now);
							stream.Close();
						}
					}
					// This runs even when the alert is disabled or the sound is missing; only the
					// file's desktoprefresh value decides it.
					rd.UpdateDesktop();
					// Delete the file after execute
					FileInfo dsaFile = new FileInfo(dsaFileName);
					// The .dsa file is deleted only after it has been handled. If anything above
					// throws, it stays and is retried on the next tick.
					dsaFile.Delete();
				}
			}
			rd = null;
		}

		public void WriteError(String message)
		{
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			base.Dispose( disposing );
		}


		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(Form1));
            this.timer1 = new System.Timers.Timer();
            this.textbox = new System.Windows.Forms.TextBox();
            ((System.ComponentModel.ISupportInitialize)(this.timer1)).BeginInit();
            this.SuspendLayout();
            // 
            // timer1
            // 
            this.timer1.Enabled = true;
            this.timer1.Interval = 60000;
            this.timer1.SynchronizingObject = this;
            this.timer1.Elapsed += new System.Timers.ElapsedEventHandler(this.timer1_Elapsed);
            // 
            // textbox
            // 
            this.textbox.Location = new System.Drawing.Point(26, 17);
            this.textbox.Name = "textbox";
            this.textbox.Size = new System.Drawing.Size(106, 20);
            this.textbox.TabIndex = 0;
            this.textbox.Text = "textBox1";
            // 
            // Form1
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.ClientSize = new System.Drawing.Size(169, 94);
            this.Controls.Add(this.textbox);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Name = "Form1";
            this.ShowInTaskbar = false;
            this.Text = "Form1";
            this.WindowState = System.Windows.Forms.FormWindowState.Minimized;
            this.Load += new System.EventHandler(this.Form1_Load);
            ((System.ComponentModel.ISupportInitialize)(this.timer1)).EndInit();
            this.ResumeLayout(false);

		}
		#endregion

		/// <summary>
		/// The main entry point for the application.
		/// </summary>
		[STAThread]
		static void Main() 
		{
			Process[] runningProcess = Process.GetProcessesByName("DalriVelAlert");
			// The running instance counts itself, so one match means no other copy is running. The
			// name must match the executable's name without extension.
			if(runningProcess.GetLength(0) <= 1)
			{
				Application.Run(new Form1());
			}
			else
			{
                Application.Exit();
			}
		}
		private void ExitClick(object sender, System.EventArgs args)
		{
			Application.Exit();
		}

		/// <summary>
		/// SynchronizingObject is this form, so the handler runs on the UI thread and a tick never
		/// overlaps another. Only InvalidOperationException is swallowed; any other exception from
		/// CheckDsaFile escapes the handler.
		/// </summary>
		private void timer1_Elapsed(object sender, System.Timers.ElapsedEventArgs e)
		{
			try
			{
				CheckDsaFile();
			}
			catch(System.InvalidOperationException)
			{
			}
		}

		private void Form1_Load(object sender, System.EventArgs e)
		{
		
		}
	}

	public class RegistryData
	{
		private string DSID = "";
		private string AlertFile = "";
		private bool DesktopRefresh = false;


		[ DllImport( "shell32.dll" ) ]
		internal static extern void SHChangeNotify(
			SHCNE                        fEvents,
			SHCNF                        fSources,
			IntPtr                       dwItem1,
			IntPtr                       dwItem2
			) ;

		public enum SHCNE : uint
		{
			SHCNE_RENAMEITEM         = 0x00000001,
			SHCNE_CREATE             = 0x00000002,
			SHCNE_DELETE             = 0x00000004,
			SHCNE_MKDIR              = 0x00000008,
			SHCNE_RMDIR              = 0x00000010,
			SHCNE_MEDIAINSERTED      = 0x00000020,
			SHCNE_MEDIAREMOVED       = 0x00000040,
			SHCNE_DRIVEREMOVED       = 0x00000080,
			SHCNE_DRIVEADD           = 0x00000100,
			SHCNE_NETSHARE           = 0x00000200,
			SHCNE_NETUNSHARE         = 0x00000400,
			SHCNE_ATTRIBUTES         = 0x00000800,
			SHCNE_UPDATEDIR          = 0x00001000,
			SHCNE_UPDATEITEM         = 0x00002000,
			SHCNE_SERVERDISCONNECT   = 0x00004000,
			SHCNE_UPDATEIMAGE        = 0x00008000,
			SHCNE_DRIVEADDGUI        = 0x00010000,
			SHCNE_RENAMEFOLDER       = 0x00020000,
			SHCNE_FREESPACE          = 0x00040000,
			SHCNE_EXTENDED_EVENT     = 0x04000000,
			SHCNE_ASSOCCHANGED       = 0x08000000,
			SHCNE_DISKEVENTS         = 0x0002381F,
			SHCNE_GLOBALEVENTS       = 0x0C0581E0,
			SHCNE_ALLEVENTS          = 0x7FFFFFFF,
			SHCNE_INTERRUPT          = 0x80000000
		} ;
		public enum SHCNF : int
		{
			SHCNF_IDLIST             = 0x0000,   // LPITEMIDLIST
			SHCNF_PATHA              = 0x0001,   // path name
			SHCNF_PRINTERA           = 0x0002,   // printer friendly name
			SHCNF_DWORD              = 0x0003,   // DWORD
			SHCNF_PATHW              = 0x0005,   // path name
			SHCNF_PRINTERW           = 0x0006,   // printer friendly name
			SHCNF_TYPE               = 0x00FF,
			SHCNF_FLUSH              = 0x1000,
			SHCNF_FLUSHNOWAIT        = 0x2000
		} ;

		public RegistryData() 
		{
		}

		public string GetDalrivelDirectoryName()
		{
			// Missing key or value is filled with the default directory and written back, so later
			// runs read the stored value. Writing under LocalMachine needs rights to that hive.
			RegistryKey regKey = Registry.LocalMachine;
			string directoryName = "";
			RegistryKey existingKey = regKey.OpenSubKey("SOFTWARE\\DalriVel");
			if(existingKey == null)
			{
				directoryName = @"c:\Program Files\Dalrivel\binex";
				regKey.CreateSubKey("SOFTWARE\\DalriVel").Close();
				regKey = regKey.OpenSubKey("SOFTWARE\\DalriVel", true);
				regKey.SetValue("GlobalAlertPollingDirectory", directoryName);
			}
			else
			{
				existingKey.Close();
				regKey = regKey.OpenSubKey("SOFTWARE\\DalriVel", true);
				if(regKey.GetValue("GlobalAlertPollingDirectory") == null)
				{
					directoryName = @"c:\Program Files\Dalrivel\binex";
					regKey.SetValue("GlobalAlertPollingDirectory", directoryName);
				}
				else
				{
					directoryName = regKey.GetValue("GlobalAlertPollingDirectory").ToString();
				}
			}
			regKey.Close();
			return directoryName;
		}

		public string GetDsaFileName(string directoryName)
		{
			String dsaFileName = "";
			DirectoryInfo dir = new DirectoryInfo(directoryName);
			if(dir.Exists)
			{
				// Only the first .dsa file in enumeration order is handled per tick; the rest wait
				// for later ticks.
				FileInfo[] files = dir.GetFiles();
				foreach (FileInfo file in files)
				{
					Console.WriteLine(file.Extension);
					// The comparison is ordinal and case-sensitive, so ".DSA" is not matched.
					if(file.Extension.Equals(".dsa"))
					{
						dsaFileName = file.FullName;
						break;
					}
				}
			}
			return dsaFileName;
		}

		public void ReadAlertFile(String FileName)
		{
			StreamReader sr = new StreamReader(FileName);
			string line;
			while((line = sr.ReadLine()) != null)
			{
				// Only the text between the first and second '=' is kept, so a value that contains
				// '=' is cut short. Lines without '=' are skipped. Keys match case-insensitively,
				// and the last occurrence wins.
				String[] sArray = line.Split(new Char[] {'='});
				if(sArray != null && sArray.Length > 1)
				{
					String key = sArray[0];
					String value = sArray[1];
					if(key.ToLower().Equals("dsid"))
					{
						this.DSID = value;
					}
					else if(key.ToLower().Equals("alertfile"))
					{
						this.AlertFile = value;
					}
					else if(key.ToLower().Equals("desktoprefresh"))
					{
						if(value.ToLower().Equals("true"))
						{
							DesktopRefresh = true;
						}
						else
						{
							DesktopRefresh = false;
						}
					}
				}
			}
			// The reader is never null here. It is not closed if ReadLine throws.
			if(sr != null) sr.Close();
		}

		public String GetAlertFile()
		{
			return this.AlertFile;
		}

		/// <summary>
		/// An unknown DSID is enabled by default: the key is created with AlertEnabled = 1. If no
		/// dsid line was read, DSID stays empty and the check uses SOFTWARE\DalriVel itself.
		/// </summary>
		public bool IsAlertEnabled()
		{
			RegistryKey regKey = Registry.CurrentUser;
			bool result = false;
			RegistryKey existingKey = regKey.OpenSubKey("SOFTWARE\\DalriVel\\" + DSID);
			if(existingKey == null)
			{
				regKey.CreateSubKey("SOFTWARE\\DalriVel\\" + DSID).Close();
				regKey = regKey.OpenSubKey("SOFTWARE\\DalriVel\\" + DSID, true);
				regKey.SetValue("AlertEnabled", 1);
				result = true;
			}
			else
			{
				existingKey.Close();
				regKey = regKey.OpenSubKey("SOFTWARE\\DalriVel\\" + DSID, true);
				if(regKey.GetValue("AlertEnabled") == null)
				{
					regKey.SetValue("AlertEnabled", 1);
				}
				// A stored value that is not an integer makes int.Parse throw FormatException. The
				// timer handler does not catch that.
				int value = int.Parse(regKey.GetValue("AlertEnabled").ToString());
				if(value == 1)
				{
					result = true;
				}
				else
				{
					result = false;
				}
			}
			regKey.Close();
			return result;
		}

		public void UpdateDesktop()
		{
			if(DesktopRefresh)
			{
				new ChangeDesktop.Update().ChangeDeskTop();
			}
		}
	}

	public class WavSounds
	{
		/// <summary>
		/// These values are the winmm PlaySound flags. Play passes none of them on.
		/// </summary>
		public int SND_SYNC = 0;
		public int SND_ASYNC = 1;
		public int SND_NODEFAULT = 2;
		public int SND_MEMORY = 4;
		public int SND_LOOP = 8;
		public int SND_NOSTOP = 16;
		public int SND_NOWAIT = 8192;
		public int SND_ALIAS = 65536;
		public int SND_ALIAS_ID = 1114112;
		public int SND_FILENAME = 131072;
		public int SND_RESOURCE = 262148;
		public int SND_PURGE = 64;
		public int SND_APPLICATION = 128;
		private string sCommand;
		private bool bPlay = false;

		/* The PlaySound function plays a waveform sound. The PlaySound function 
		   can play a sound specified by a file name, a resource, or a system-event 
		   alias. You can also use the PlaySound function to stop a sound that is 
		   currently playing. */
		[DllImport( "WinMM.dll" )]
		public static extern bool PlaySound(byte[] wfname, int fuSound);

		/* The mciSendString function sends a command string to an MCI device. */
		[DllImport( "winmm.dll" )]
		private static extern long mciSendString(
			string strCommand,
			System.Text.StringBuilder strReturn,
			int iReturnLength,
			IntPtr hwndCallback
			);

		/* Play
		    Plays a sound file using the mciSendString function.
		    The file is opened as mpegvideo under the alias MediaFile and then played. 
		    Input to the method is the name of the file to be played and the SoundFlags 
		    which are ignored as they do not carry any meaning with this function */
		public void Play(string wfname, int SoundFlags)
		{
			// This function is modified to work for mp3 and wav files

			// Opens the file
			// An alias has to be given to it as this is how mciSendString will recognize
			// this opened file in future.
			bPlay = true;
			// "type mpegvideo" lets MCI open both mp3 and wav files. The quotes keep paths with
			// spaces as one argument.
			sCommand = "open \"" + wfname + "\" type mpegvideo alias MediaFile";
			mciSendString(sCommand, null, 0, IntPtr.Zero);
			// Play it
			sCommand = "play MediaFile";
			mciSendString(sCommand, null, 0, IntPtr.Zero);
		}

		/* StopPlay
			Stop playing the file using the mciSendString function, if one is playing, 
			and close it. */
		public void StopPlay()
		{
			// Stop the file using the alias
			if(bPlay)
			{
				sCommand = "stop MediaFile";
				mciSendString(sCommand, null, 0, IntPtr.Zero);

				// Close the file
				sCommand = "close MediaFile";
				mciSendString(sCommand, null, 0, IntPtr.Zero);
				bPlay = false;
			}
		}
	}
}
