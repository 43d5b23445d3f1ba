/*
 * Plays the alarm tone through the platform PlaySound call and drives the alarm screen that counts
 * down to each snooze repeat. On load the screen keeps the backlight on. If
 * MainForm.snooze_minutes is set, it starts a one-second timer and loops the tone from
 * MainForm.AudioFile. Each tick updates the remaining time, and each time the countdown reaches
 * zero the loop and the countdown restart, until the fourth expiry plays one last pass and stops
 * the timer; closing the screen releases the backlight. Keys and the menu items turn the loop
 * into one last pass, and keys also reset the countdown.
 */
using System;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using System.Reflection;
using BrasaVan;

namespace BrasaVan
{
    /// <summary>
    /// Static wrappers over the platform PlaySoundW entry; AlarmingForm and ListTones call
    /// PlaySound with a file path and a flag set.
    /// </summary>
    public class Velbevo_SoundPlayer
    {
        [DllImport("coredll.dll", EntryPoint = "PlaySoundW", SetLastError = true)]
        public static extern bool PlaySound(string lpszName, IntPtr hModule, SoundFlags dwFlags);

        /// <summary>
        /// Same entry point imported a second time so that a numeric zero can be passed where the
        /// sound name goes.
        /// </summary>
        [DllImport("coredll.dll", EntryPoint = "PlaySoundW", SetLastError = true)]
        public static extern bool PlaySound2(long lpsz, IntPtr hModule, SoundFlags dwFlags);

        /// <summary>
        /// Passing no sound name together with SND_PURGE asks the player to stop what is playing.
        /// </summary>
        public static void StopPlayingSounds()
        {
            PlaySound2(0, IntPtr.Zero, SoundFlags.SND_PURGE);
        }


        /// <summary>
        /// The values are bits and are combined with |; Play builds Async | FileName and adds Loop
        /// when asked.
        /// </summary>
        public enum SoundFlags : int
        {
            Alias = 0x00010000,	// the lpszSoundName parameter is a system-event alias in the registry. 
            FileName = 0x00020000,	// the lpszSoundName parameter is a filename. 
            Resource = 0x00040004,	// the lpszSoundName parameter is a resource identifier.

            Sync = 0x00000000,	// play synchronously (default). 
            Async = 0x00000001,	// play asynchronously. 
            NoDefault = 0x00000002,	// silence (!default) if sound not found. 
            Memory = 0x00000004,	// the lpMemory parameter is a pointer to memory. asynchronously.
            Loop = 0x00000008,	// loop the sound until the next sndPlaySound call. 
            NoStop = 0x00000010,	// don't stop any currently playing sound. 
            NoWait = 0x00002000,	// don't wait if the driver is busy. 

            SND_PURGE = 64		  // purge non-static events for task
        }
    }
}

namespace Alarm_Manager
{
	/// <summary>
	/// Summary description for AlarmingForm.
	/// </summary>
	public class AlarmingForm : System.Windows.Forms.Form
	{
		private System.Windows.Forms.Label time_left_label;
		private System.Windows.Forms.Label snooze_label;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.MenuItem menuItem1;
		private System.Windows.Forms.MenuItem menuItem2;
		private System.Windows.Forms.Timer timer1;
		private System.Windows.Forms.Label label2;
        private System.Windows.Forms.MainMenu mainMenu1;

        /// <summary>
        /// Used in the load handler to hold the backlight on while the alarm shows.
        /// </summary>
        [DllImport("coredll")]
        public static extern IntPtr SetPowerRequirement(string pvDevice, Int32 DeviceState, UInt32 DeviceFlags, IntPtr pvSystemState, UInt32 StateFlags);

        /// <summary>
        /// Used when the screen closes to give the backlight back to the power manager.
        /// </summary>
        [DllImport("coredll")]
        public static extern UInt32 ReleasePowerRequirement(IntPtr hPowerReq);

        [DllImport("coredll")]
        public static extern IntPtr GetDesktopWindow();



		/// <summary>
		/// Seconds until the next snooze repeat; 420 matches the 7:00 the label starts with and is
		/// replaced on load from MainForm.snooze_minutes.
		/// </summary>
		private int seconds_left=420;
		/// <summary>
		/// Counts every tick since the form opened and is never reset, so the 30-second check below
		/// can match only once.
		/// </summary>
		private int seconds_played = 0;
		/// <summary>
		/// Number of times the countdown has reached zero.
		/// </summary>
		private int times_played = 0;
		/// <summary>
		/// The backlight request made on load, released when the screen closes.
		/// </summary>
		private IntPtr backlight_request;

		public AlarmingForm()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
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
            this.mainMenu1 = new System.Windows.Forms.MainMenu();
            this.menuItem1 = new System.Windows.Forms.MenuItem();
            this.menuItem2 = new System.Windows.Forms.MenuItem();
            this.time_left_label = new System.Windows.Forms.Label();
            this.snooze_label = new System.Windows.Forms.Label();
            this.label1 = new System.Windows.Forms.Label();
            this.timer1 = new System.Windows.Forms.Timer();
            this.label2 = new System.Windows.Forms.Label();
            this.mainMenu1.MenuItems.Add(this.menuItem1);
            this.mainMenu1.MenuItems.Add(this.menuItem2);
            this.menuItem1.Text = "Stop";
            this.menuItem1.Click += new System.EventHandler(this.menuItem1_Click);
            this.menuItem2.Text = "Snooze";
            this.menuItem2.Click += new System.EventHandler(this.menuItem2_Click);
            this.time_left_label.Font = new System.Drawing.Font("Segoe Condensed", 12F, System.Drawing.FontStyle.Bold);
            this.time_left_label.ForeColor = System.Drawing.Color.FromArgb(((System.Byte)(255)), ((System.Byte)(255)), ((System.Byte)(128)));
            this.time_left_label.Location = new System.Drawing.Point(0, 106);
            this.time_left_label.Size = new System.Drawing.Size(176, 24);
            this.time_left_label.Text = "7:00";
            this.time_left_label.TextAlign = System.Drawing.ContentAlignment.TopCenter;
            this.snooze_label.ForeColor = System.Drawing.Color.White;
            this.snooze_label.Location = new System.Drawing.Point(0, 82);
            this.snooze_label.Size = new System.Drawing.Size(176, 24);
            this.snooze_label.Text = "Snooze after:";
            this.snooze_label.TextAlign = System.Drawing.ContentAlignment.TopCenter;
            this.label1.Font = new System.Drawing.Font("Segoe Condensed", 28F, System.Drawing.FontStyle.Bold);
            this.label1.ForeColor = System.Drawing.Color.Yellow;
            this.label1.Location = new System.Drawing.Point(0, 32);
            this.label1.Size = new System.Drawing.Size(176, 50);
            this.label1.Text = "12:00";
            this.label1.TextAlign = System.Drawing.ContentAlignment.TopCenter;
            this.timer1.Interval = 1000;
            this.timer1.Tick += new System.EventHandler(this.timer1_Tick);
            this.label2.Font = new System.Drawing.Font("Segoe Condensed", 8F, System.Drawing.FontStyle.Bold);
            this.label2.ForeColor = System.Drawing.Color.FromArgb(((System.Byte)(241)), ((System.Byte)(94)), ((System.Byte)(63)));
            this.label2.Location = new System.Drawing.Point(0, 147);
            this.label2.Size = new System.Drawing.Size(176, 33);
            this.label2.Text = "Press numbers, * and # for different snooze times.";
            this.label2.TextAlign = System.Drawing.ContentAlignment.TopCenter;
            this.BackColor = System.Drawing.Color.DarkRed;
            this.ClientSize = new System.Drawing.Size(176, 180);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.snooze_label);
            this.Controls.Add(this.time_left_label);
            this.Controls.Add(this.label2);
            this.Menu = this.mainMenu1;
            this.Text = "ALARM!";
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.AlarmingForm_KeyDown);
            this.Load += new System.EventHandler(this.AlarmingForm_Load);

		}
		#endregion

		/// <summary>
		/// A non-looping play replaces the looping one, so the tone ends after one pass while the
		/// screen closes.
		/// </summary>
		private void menuItem1_Click(object sender, System.EventArgs e)
		{
			Play(false);
			this.Close();
		}

		/// <summary>
		/// Plays asynchronously, so the call returns at once; a new PlaySound call replaces the
		/// sound already playing, which is how passing false ends a loop.
		/// </summary>
		private void Play(bool loop)
		{
			string file = MainForm.AudioFile;
			Velbevo_SoundPlayer.PlaySound(file, IntPtr.Zero, Velbevo_SoundPlayer.SoundFlags.Async | Velbevo_SoundPlayer.SoundFlags.FileName | (loop ? Velbevo_SoundPlayer.SoundFlags.Loop : 0));
		}

		private void AlarmingForm_Load(object sender, System.EventArgs e)
		{
			// Screens wider than 200 pixels get the labels stretched to 240 pixels.
			if (this.Width>200)
			{
				label1.Width = 240;
				snooze_label.Width = 240;
				time_left_label.Width = 240;
				label2.Width = 240;
			}

            string sDevice = "BKL1:";           //backlight device
            // Asks the power manager to hold the backlight device at full power (state 0) while
            // the alarm is showing.
            backlight_request = SetPowerRequirement(sDevice, 0, 0x00000001, IntPtr.Zero, 0);

			// With no snooze length the countdown is hidden, and neither the timer nor the tone is
			// started.
			if (MainForm.snooze_minutes==0)
			{
				this.time_left_label.Visible = false;
				this.snooze_label.Text = "NO SNOOZE";
			}
			else
			{
				// Example: 5 snooze minutes gives 300 seconds, and the tone starts looping at
				// once.
				this.seconds_left = MainForm.snooze_minutes*60;
				this.timer1.Enabled = true;
				Play(true);
			}
			this.label1.Text = DateTime.Now.ToShortTimeString();
		}

		protected override void OnClosed(EventArgs e)
		{
			ReleasePowerRequirement(backlight_request);
			base.OnClosed(e);
		}

		private void timer1_Tick(object sender, System.EventArgs e)
		{
			this.seconds_left--;
			this.seconds_played++;

			// Only the 30th tick matches, so the loop is cut to one pass half a minute after the
			// screen opened and not on later rounds.
			if (this.seconds_played == 30)
			{
				Play(false);
			}

			// Minutes and seconds are each padded to two digits, so 125 seconds left shows as 02 :
			// 05.
			this.time_left_label.Text = AlarmPickerControl.DD((this.seconds_left/60).ToString()) + " : " + 
				AlarmPickerControl.DD((this.seconds_left%60).ToString());

			// On the fourth expiry the tone plays one last pass, the timer stops and the screen
			// reads STOPPED.
			if (this.seconds_left <=0)
			{
				Play(true);
				this.seconds_left = MainForm.snooze_minutes * 60;
				this.times_played++;
				if (this.times_played >3)
				{
					Play(false);
					this.timer1.Enabled = false;
					snooze_label.Text = "";
					time_left_label.Text = "STOPPED";
				}
			}
		}

		/// <summary>
		/// Snooze only turns the loop into one pass; the countdown keeps running.
		/// </summary>
		private void menuItem2_Click(object sender, System.EventArgs e)
		{
			Play(false);
		}

		/// <summary>
		/// Any key silences the loop; digits 1 to 9 set that many minutes, and 0 sets ten minutes.
		/// </summary>
		private void AlarmingForm_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			Play(false);
			switch (e.KeyCode)
			{
				case Keys.D1:
					this.seconds_left = 60;				
					break;
				case Keys.D2:
					this.seconds_left = 120;				
					break;
				case Keys.D3:
					this.seconds_left = 180;				
					break;
				case Keys.D4:
					this.seconds_left = 240;				
					break;
				case Keys.D5:
					this.seconds_left = 300;				
					break;
				case Keys.D6:
					this.seconds_left = 360;				
					break;
				case Keys.D7:
					this.seconds_left = 420;				
					break;
				case Keys.D8:
					this.seconds_left = 480;				
					break;
				case Keys.D9:
					this.seconds_left = 540;				
					break;
				case Keys.D0:
					this.seconds_left = 600;				
					break;
				// On Windows Mobile keypads the star and hash keys report as F8 and F9, here
				// giving 15 and 30 minutes.
				case Keys.F8:
					this.seconds_left = 900;				
					break;
				case Keys.F9:
					this.seconds_left = 1800;				
					break;
			}
			// Runs one tick at once so the new time shows straight away; this also takes off a
			// second, so pressing 5 displays 04 : 59, and unmapped keys cost a second too.
			this.timer1_Tick(this, null);
		}
	}
}
