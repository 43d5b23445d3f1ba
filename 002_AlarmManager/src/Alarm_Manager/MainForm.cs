/*
 * Runs a four-slot alarm screen. Main starts the form, and MainForm_Load builds the pickers, lays
 * them out, loads the saved alarms and then works out the next alarm. Every picker change goes
 * through CheckNextAlarm, which picks the next enabled time, asks the device to launch this
 * executable at that time, updates the labels and rewrites the settings file. Loading and saving
 * share the during_read flag, so events raised while ReadAlarms fills the pickers neither
 * reschedule the alarm nor overwrite the file. When started with an argument, the form shows the
 * alarming dialog instead and then closes.
 */
using System;
using System.Drawing;
using System.Collections;
using System.Windows.Forms;
using BrasaVan;
using System.IO;
using Alarm_Manager;

namespace Alarm_Manager
{
	/// <summary>
	/// Summary description for MainForm
	/// </summary>
	public class MainForm : System.Windows.Forms.Form
	{
		/// <summary>
		/// The four alarm slots are created in MainForm_Load, not in InitializeComponent, so they are
		/// null until the form loads.
		/// </summary>
		private Alarm_Manager.AlarmPickerControl alarm_time1;
		private Alarm_Manager.AlarmPickerControl alarm_time2;
		private Alarm_Manager.AlarmPickerControl alarm_time3;
		private Alarm_Manager.AlarmPickerControl alarm_time4;
		private System.Windows.Forms.MainMenu mainMenu1;
		private System.Windows.Forms.MenuItem menu_close;
		private System.Windows.Forms.MenuItem menu_settings;
		private System.Windows.Forms.MenuItem select_tone;
		private System.Windows.Forms.MenuItem menuItem3;
		private System.Windows.Forms.MenuItem snooze_5;
		private System.Windows.Forms.MenuItem snooze_7;
		private System.Windows.Forms.MenuItem snooze_15;
		private System.Windows.Forms.MenuItem menuItem11;
		private System.Windows.Forms.MenuItem snooze_custom;
		private System.Windows.Forms.MenuItem menu_clear_alarms;
		private System.Windows.Forms.MenuItem menuItem6;
		private System.Windows.Forms.MenuItem menuItem5;

		/// <summary>
		/// Holds the same four pickers in slot order, so loops and key navigation can reach them by
		/// index 0 to 3.
		/// </summary>
		private ArrayList controls;
		private System.Windows.Forms.Label Next_Alarm;
		private System.Windows.Forms.Label current_time;
		private System.Windows.Forms.Timer timer1;
		private System.Windows.Forms.MenuItem menu_Help;

		private string args;

		/// <summary>
		/// True when the program was started with any command-line argument; MainForm_Load checks it
		/// as its last step.
		/// </summary>
		private bool alarming = false;

		/// <summary>
		/// Starts true so that CheckNextAlarm and SaveAlarms do nothing until ReadAlarms has
		/// finished. ReadAlarms clears it on every path, including a missing or rejected file.
		/// </summary>
		private bool during_read = true;

		/// <summary>
		/// Written first in alarms.cfg and compared for exact equality on load, so a file saved
		/// with any other value is ignored entirely.
		/// </summary>
		private double app_version = 1.03;

		/// <summary>
		/// These are static, so every form in the process shares them. Snooze changes reach the
		/// disk only on the next SaveAlarms.
		/// </summary>
		public static short snooze_minutes = 5;
		public static short repeat_times = 3;
		public static string AudioFile = @"\Windows\TimerSound.wav";

		public MainForm(bool alarming,string arg)
		{
			//
			// Required for Windows Form Designer support
			//
			this.InitializeComponent();

			this.alarming = alarming;
			args = arg;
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
			this.menu_close = new System.Windows.Forms.MenuItem();
			this.menu_settings = new System.Windows.Forms.MenuItem();
			this.select_tone = new System.Windows.Forms.MenuItem();
			this.menuItem3 = new System.Windows.Forms.MenuItem();
			this.snooze_5 = new System.Windows.Forms.MenuItem();
			this.snooze_7 = new System.Windows.Forms.MenuItem();
			this.snooze_15 = new System.Windows.Forms.MenuItem();
			this.menuItem11 = new System.Windows.Forms.MenuItem();
			this.snooze_custom = new System.Windows.Forms.MenuItem();
			this.menu_clear_alarms = new System.Windows.Forms.MenuItem();
			this.menuItem6 = new System.Windows.Forms.MenuItem();
			this.menu_Help = new System.Windows.Forms.MenuItem();
			this.menuItem5 = new System.Windows.Forms.MenuItem();
			this.Next_Alarm = new System.Windows.Forms.Label();
			this.current_time = new System.Windows.Forms.Label();
			this.timer1 = new System.Windows.Forms.Timer();
			// 
			// mainMenu1
			// 
			this.mainMenu1.MenuItems.Add(this.menu_close);
			this.mainMenu1.MenuItems.Add(this.menu_settings);
			// 
			// menu_close
			// 
			this.menu_close.Text = "Close";
			this.menu_close.Click += new System.EventHandler(this.menu_close_Click);
			// 
			// menu_settings
			// 
			this.menu_settings.MenuItems.Add(this.select_tone);
			this.menu_settings.MenuItems.Add(this.menuItem3);
			this.menu_settings.MenuItems.Add(this.menu_clear_alarms);
			this.menu_settings.MenuItems.Add(this.menuItem6);
			this.menu_settings.MenuItems.Add(this.menu_Help);
			this.menu_settings.MenuItems.Add(this.menuItem5);
			this.menu_settings.Text = "Settings";
			// 
			// select_tone
			// 
			this.select_tone.Text = "Tone...";
			this.select_tone.Click += new System.EventHandler(this.select_tone_Click);
			// 
			// menuItem3
			// 
			this.menuItem3.MenuItems.Add(this.snooze_5);
			this.menuItem3.MenuItems.Add(this.snooze_7);
			this.menuItem3.MenuItems.Add(this.snooze_15);
			this.menuItem3.MenuItems.Add(this.menuItem11);
			this.menuItem3.MenuItems.Add(this.snooze_custom);
			this.menuItem3.Text = "Snooze";
			// 
			// snooze_5
			// 
			this.snooze_5.Text = "Snooze 5 min";
			this.snooze_5.Click += new System.EventHandler(this.snooze_5_Click);
			// 
			// snooze_7
			// 
			this.snooze_7.Text = "Snooze 7 min";
			this.snooze_7.Click += new System.EventHandler(this.snooze_7_Click);
			// 
			// snooze_15
			// 
			this.snooze_15.Text = "Snooze 15 min";
			this.snooze_15.Click += new System.EventHandler(this.snooze_15_Click);
			// 
			// menuItem11
			// 
			this.menuItem11.Text = "-";
			// 
			// snooze_custom
			// 
			this.snooze_custom.Text = "Custom Snooze";
			// 
			// menu_clear_alarms
			// 
			this.menu_clear_alarms.Text = "Clear All Alarms";
			this.menu_clear_alarms.Click += new System.EventHandler(this.menu_clear_alarms_Click);
			// 
			// menuItem6
			// 
			this.menuItem6.Text = "-";
			// 
			// menu_Help
			// 
			this.menu_Help.Text = "Help";
			this.menu_Help.Click += new System.EventHandler(this.menu_Help_Click);
			// 
			// menuItem5
			// 
			this.menuItem5.Text = "About...";
			this.menuItem5.Click += new System.EventHandler(this.menuItem5_Click);
			// 
			// Next_Alarm
			// 
			this.Next_Alarm.BackColor = System.Drawing.Color.DarkSlateGray;
			this.Next_Alarm.Font = new System.Drawing.Font("Segoe Condensed", 10F, System.Drawing.FontStyle.Bold);
			this.Next_Alarm.ForeColor = System.Drawing.Color.White;
			this.Next_Alarm.Location = new System.Drawing.Point(0, 159);
			this.Next_Alarm.Size = new System.Drawing.Size(176, 21);
			this.Next_Alarm.Text = "NEXT ALARM:";
			this.Next_Alarm.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// current_time
			// 
			this.current_time.BackColor = System.Drawing.SystemColors.InactiveCaption;
			this.current_time.ForeColor = System.Drawing.SystemColors.WindowText;
			this.current_time.Location = new System.Drawing.Point(0, 0);
			this.current_time.Size = new System.Drawing.Size(176, 21);
			this.current_time.Text = "NOW:";
			this.current_time.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// timer1
			// 
			this.timer1.Enabled = true;
			this.timer1.Interval = 10000;
			this.timer1.Tick += new System.EventHandler(this.timer1_Tick);
			// 
			// MainForm
			// 
			this.BackColor = System.Drawing.Color.DarkSlateGray;
			this.ClientSize = new System.Drawing.Size(176, 180);
			this.Controls.Add(this.Next_Alarm);
			this.Controls.Add(this.current_time);
			this.Menu = this.mainMenu1;
			this.Text = "Alarm Manager";
			this.Resize += new System.EventHandler(this.MainForm_Resize);
			this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.MainForm_KeyDown_1);
			this.Load += new System.EventHandler(this.MainForm_Load);

		}
#endregion

		private void MainForm_Resize(object sender, System.EventArgs e)
		{
		}


		/// <summary>
		/// Any argument at all selects alarming mode. The first argument is passed on and stored in
		/// args; with no arguments an empty string is passed.
		/// </summary>
		static void Main(string[] args)
		{
			Application.Run(new MainForm(args.Length>0,(args.Length >0)? args[0]:""));			
		}

		private void MainForm_Load(object sender, System.EventArgs e)
		{
			Next_Alarm.BackColor = SystemColors.InactiveCaption;
			current_time.BackColor = SystemColors.InactiveCaption;
			Next_Alarm.ForeColor = SystemColors.WindowText;
			current_time.ForeColor = SystemColors.WindowText;
			// The pickers must exist before ReadAlarms writes their Checked and Value. Each starts
			// at the current time until the file overrides it.
			alarm_time1 = new AlarmPickerControl(DateTime.Now);
			alarm_time2 = new AlarmPickerControl(DateTime.Now); 
			alarm_time3 = new AlarmPickerControl(DateTime.Now); 
			alarm_time4 = new AlarmPickerControl(DateTime.Now);
			controls = new ArrayList();
			controls.Add(alarm_time1);
			controls.Add(alarm_time2);
			controls.Add(alarm_time3);
			controls.Add(alarm_time4);
			// A form wider than 200 pixels gets bigger fonts. Label height is 2.1 times the font
			// size, so 10 pt gives 21 pixels, and the next-alarm label is pinned to the bottom
			// edge.
			bool qvga = Width > 200;
			if (qvga)
			{
				this.Font = new System.Drawing.Font(this.Font.Name, 10, System.Drawing.FontStyle.Bold);
				current_time.Font = this.Font;
			
				current_time.Height =(int) (current_time.Font.Size *2.1);
				current_time.Width = this.Width ;

				Next_Alarm.Font = this.Font;
				Next_Alarm.Height =(int) (Next_Alarm.Font.Size *2.1);
				Next_Alarm.Width = this.Width ;
				Next_Alarm.Top = this.Height - Next_Alarm.Height ;
			}
			for (int i = 0 ; i < controls.Count ; i++)
				{
					AlarmPickerControl ap = (AlarmPickerControl) controls[i];
					if (qvga)
					{
						ap.Font = new System.Drawing.Font(ap.Font.Name, 24, System.Drawing.FontStyle.Bold);
					}
					// Check-box changes and value changes both go to the same handler, so any edit
					// recomputes and saves the next alarm.
					ap.CheckStateChanged+=new EventHandler(ap_CheckStateChanged);
					ap.Changed+=new EventHandler(ap_CheckStateChanged);
					ap.main = this;
					ap.Left = 0;
					if (qvga)
					{
						// Rows start below the current-time label and are spaced two font sizes
						// apart; at 24 pt, slot 2 sits at 28 + 2*24*2 = 124.
						ap.Top = 28+ (int)( i * ap.Font.Size *2) ; 
					}
					else
					{
						ap.Top = 28+ (int)( i * ap.Font.Size *2) ; 
					}
					ap.Width = Width ;
					ap.BackColor = this.BackColor;
					ap.ForeColor =System.Drawing.Color.White;   
					Controls.Add(ap);
				}
			// ReadAlarms must run first because it clears during_read. CheckNextAlarm(true) then
			// focuses the first enabled slot and schedules the saved next alarm.
			ReadAlarms();
			CheckNextAlarm(true);
			KeyDown += new System.Windows.Forms.KeyEventHandler(MainForm_KeyDown);
			// In alarming mode the main form only loads the settings. The modal dialog blocks
			// until it is dismissed, and then the main form closes once its message loop runs.
			if (alarming)
			{
				AlarmingForm af = new AlarmingForm();
				af.ShowDialog();
				this.BeginInvoke(new MethodInvoker(this.Close));
			}
		}


		#region QVGA/VGA adapter
		/// <summary>
		/// Setting all controls sizes and locations for QVGA
		/// </summary>
		/// <param name="form">
		/// A <see cref="Form"/>
		/// </param>
		private void CheckQVGA(Form form)
		{
			if (form.Width > 200)
			{
				Control.ControlCollection cc = form.Controls;
				foreach (Control c in cc)
				{
					double x, y;

					x = 240.0 / 176;
					y = 320.0 / 200;

					//to make buttons, labels etc bigger
					c.Left = (int)(c.Left * x);
					c.Top = (int)(c.Top * y);
					c.Width = (int)(c.Width * x);
					c.Height = (int)(c.Height * y);

				}
			}
		}
		#endregion

		private void ap_CheckStateChanged(object sender, EventArgs e)
		{
			CheckNextAlarm(false);
		}

		/// <summary>
		/// Scans the four slots once and keeps two minimums: the earliest enabled time later than
		/// now, and the earliest enabled time at or before now. The first is used for today;
		/// otherwise the second is used for tomorrow. At 08:00 with 07:00 and 09:30 enabled, 09:30
		/// today is chosen; with only 07:00 enabled, 07:00 tomorrow is chosen. With select_first,
		/// focus goes to the first enabled slot, or to slot 0 if none is enabled.
		/// </summary>
		public void CheckNextAlarm(bool select_first)
		{
			// Events raised while ReadAlarms is filling the pickers arrive here. Returning early
			// keeps a half-loaded state from being scheduled and saved.
			if (during_read)
			{
				return;
			}
			// Refreshes the current-time label at once instead of waiting for the next timer tick.
			timer1_Tick(this,null);
			// Both minimums start at 23:59:59, and only a strictly smaller time replaces them.
			TimeSpan next_time = new TimeSpan(23, 59, 59);
			TimeSpan oldest_time = new TimeSpan(23, 59, 59);
			int next_control=-1;
			int oldest_control=-1;
			string checked_alarms  = "";
			Next_Alarm.Text = "-";
			for (int i = 0; i < controls.Count; i++)
			{
				if (((AlarmPickerControl)controls[i]).Checked)
				{
					if (select_first)
					{
						((AlarmPickerControl)controls[i]).Focus();
						select_first = false;
					}
					TimeSpan ap_time = ((AlarmPickerControl)controls[i]).Value.TimeOfDay;
					// Only the time of day is compared; the date part of each picker's value plays
					// no role.
					if ( ap_time > System.DateTime.Now.TimeOfDay && ap_time < next_time)
					{
						next_time = ap_time;
						next_control = i;
					}
					else if ( ap_time <= System.DateTime.Now.TimeOfDay  && ap_time < oldest_time)
					{
						oldest_time = ap_time;
						oldest_control = i;
					}
				}
			}
			if (select_first)
			{
				((AlarmPickerControl)controls[0]).Focus();
			}

			int next_alarm = -1;
			TimeSpan next_alarm_time;
			
			bool tomorrow = false;
			if (next_control != -1)
			{
				next_alarm = next_control;
			}
			else
			{
				// oldest_control stays -1 when no slot is enabled, which leads to the "NO ALARMS"
				// branch below.
				next_alarm = oldest_control;
				tomorrow=true;
			}
			
			checked_alarms = "NO_LABEL";
			if (next_alarm != -1)
			{
				next_alarm_time = ((AlarmPickerControl)controls[next_alarm]).Value.TimeOfDay;
				// The full path of the running executable names the program that the device is
				// asked to launch.
				string exe_name = System.Reflection.Assembly.GetCallingAssembly().GetModules(false)[0].FullyQualifiedName;
				// The date is today's, plus one day in the tomorrow case; the hour, minute and
				// second come from the chosen alarm.
				DateTime next_date = DateTime.Now;
				if(tomorrow)
					next_date = next_date.AddDays(1);
				// The existing request for this executable is cleared before the new one is
				// registered, so each call replaces the schedule instead of adding to it.
				PoomRunAppAtTime.__CeClearRunAppAtTime(exe_name);
				PoomRunAppAtTime.__CeRunAppAtTime( exe_name, next_date.Year, next_date.Month, 0,
					next_date.Day, next_alarm_time.Hours, next_alarm_time.Minutes, next_alarm_time.Seconds, 
					next_alarm_time.Milliseconds);
				Next_Alarm.Text =  "First Alarm: " + AlarmPickerControl.DD(next_alarm_time.Hours.ToString()) +":"+ 
					AlarmPickerControl.DD(next_alarm_time.Minutes.ToString());
				if (tomorrow)
					Next_Alarm.Text += "(Tomorrow)";
			}
			else
			{
				Next_Alarm.Text = "NO ALARMS";
			}
			// The file is saved on every recomputation, whether or not an alarm is scheduled, so
			// it always mirrors the pickers.
			SaveAlarms(checked_alarms);
			
		}

		//Save to file
		private string RunningFolder()
		{
			// The executable's name is matched in any case and the folder keeps its own. For
			// example, "\Program Files\Alarm Manager\Alarm Manager.exe" becomes "\Program
			// Files\Alarm Manager\", and that trailing backslash is where callers append "alarms.cfg".
			string path = System.Reflection.Assembly.GetCallingAssembly().GetModules(false)[0].FullyQualifiedName;	
			return System.Text.RegularExpressions.Regex.Replace(path, @"ALARM MANAGER\.EXE", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase);
		}

		/// <summary>
		/// FileMode.Create truncates any existing file, so each save rewrites the whole record.
		/// Errors are shown in a message box and are not rethrown.
		/// </summary>
		private void SaveAlarms(string label)
		{
			if (during_read)
			{
				return;
			}
			FileStream fs = null;
			try
			{
				fs = new FileStream(RunningFolder() + @"alarms.cfg",FileMode.Create,FileAccess.Write);
				BinaryWriter bw = new BinaryWriter(fs);
				// The field order is the file format: version, four enabled flags, four tick
				// counts, snooze minutes and repeat count as 16-bit values, then the tone path.
				// ReadAlarms must read them back in exactly this order and width.
				bw.Write(app_version);
				bw.Write(alarm_time1.Checked);
				bw.Write(alarm_time2.Checked);
				bw.Write(alarm_time3.Checked);
				bw.Write(alarm_time4.Checked);
				bw.Write(alarm_time1.Value.Ticks);
				bw.Write(alarm_time2.Value.Ticks);
				bw.Write(alarm_time3.Value.Ticks);
				bw.Write(alarm_time4.Value.Ticks);
				bw.Write(snooze_minutes);
				bw.Write(repeat_times);
				bw.Write(AudioFile);
			}
			catch (Exception ex)
			{
				MessageBox.Show("ERROR WHILE SAVING ALARMS " + ex.Message);
			}
			finally
			{
				if (fs != null)
				{
					fs.Close();
				}
			}
		}

		/// <summary>
		/// Reads the record written by SaveAlarms back into the pickers and the static settings.
		/// Any failure, such as a missing file, a version mismatch or a short file, is swallowed,
		/// and during_read is cleared afterwards in every case.
		/// </summary>
		private void ReadAlarms()
		{
			//helping flag
			FileStream fs = null;
			try
			{
				during_read = true;
				fs = new FileStream(RunningFolder() + @"alarms.cfg", FileMode.Open);
				BinaryReader br = new BinaryReader(fs);
				// A mismatch throws into the empty catch, so the pickers keep the values set in
				// MainForm_Load.
				if (br.ReadDouble() != app_version)
				{
					throw new Exception("invalid version");
				}
				alarm_time1.Checked = br.ReadBoolean();
				alarm_time2.Checked = br.ReadBoolean();
				alarm_time3.Checked = br.ReadBoolean();
				alarm_time4.Checked = br.ReadBoolean();
				alarm_time1.Value = new DateTime(br.ReadInt64());
				alarm_time2.Value = new DateTime(br.ReadInt64());
				alarm_time3.Value = new DateTime(br.ReadInt64());
				alarm_time4.Value = new DateTime(br.ReadInt64());
				snooze_minutes = br.ReadInt16();
				repeat_times = br.ReadInt16();
				AudioFile = br.ReadString();
                fs.Close();
				during_read = false;
			}
			catch
			{
				//file does not exist
			}
			finally
			{
				if (fs != null)
				{
					fs.Close();
				}
			}

			//helping flag
			during_read = false;
		}
		

		/// <summary>
		/// Moves focus among the pickers and wraps around: Down from slot 3 goes to 0, and Up from
		/// slot 0 goes to 3. If no picker has focus, the index starts at 0; any other key refocuses
		/// the current slot.
		/// </summary>
		public void MainForm_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			int index = 0 ;
			//select currently selected
			for (int i = 0 ; i < controls.Count ; i++)
			{
				if ( ((Control)controls[i]).Focused == true )
				{
					index = i ;
					break;
				}
			}
			//select next one
			switch(e.KeyCode)
			{
				case Keys.Down :
					if (index < controls.Count - 1)
					{
						index+=1;
					}
					else
					{
						index = 0;
					}
					break;
				case Keys.Up :
					if (index > 0)
					{
						index-=1;
					}
					else
					{
						index = controls.Count-1;
					}
					break;
			}
			//focus
			for (int i = 0 ; i < controls.Count ; i++)
			{
				if ( index == i )
				{
					((Control)controls[i]).Focus();
				}
			}
			//draw window

			Refresh();
		}


		private void menu_close_Click(object sender, System.EventArgs e)
		{
			Close();
		}

		/// <summary>
		/// CheckNextAlarm also calls this directly, passing null for the event arguments. The timer
		/// interval is 10 seconds.
		/// </summary>
		private void timer1_Tick(object sender, System.EventArgs e)
		{
			current_time.Text = "NOW : " + DateTime.Now.ToShortTimeString();
		}

		private void MainForm_KeyDown_1(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			switch (e.KeyCode)
			{
				case Keys.A :
					break;
				case Keys.B :
					break;
				case Keys.C :
					break;
				case Keys.D :
					break;
				case Keys.E :
					break;
				case Keys.F :
					break;
				case Keys.G :
					break;
				case Keys.H :
					break;
				case Keys.I :
					break;
				case Keys.J :
					break;
				case Keys.K :
					break;
				case Keys.L :
					break;
				case Keys.M :
					break;
				case Keys.N :
					break;
				case Keys.O :
					break;
				case Keys.P :
					break;
				case Keys.Q :
					break;
				case Keys.R :
					break;
				case Keys.S :
					break;
				case Keys.T :
					break;
			}
		}

		/// <summary>
		/// Clears the launch request under both the fixed install path and the path this executable
		/// actually runs from, then unchecks every slot. The closing CheckNextAlarm call shows "NO
		/// ALARMS" and saves the cleared state.
		/// </summary>
		private void menu_clear_alarms_Click(object sender, System.EventArgs e)
		{
			string path = System.Reflection.Assembly.GetExecutingAssembly().GetModules(false)[0].FullyQualifiedName;	

			//Clear alarm at time specified
			PoomRunAppAtTime.__CeClearRunAppAtTime(@"\Program Files\Alarm Manager\Alarm Manager.Exe");
			PoomRunAppAtTime.__CeClearRunAppAtTime(path);

			foreach (AlarmPickerControl c in controls)
			{
				c.Checked = false;
			}
			//hide next alarm time
			CheckNextAlarm(false);

		}

		/// <summary>
		/// The snooze choices change only the static value, which reaches alarms.cfg on the next
		/// save.
		/// </summary>
		private void snooze_5_Click(object sender, System.EventArgs e)
		{
			snooze_minutes = 5;
		}

		private void snooze_7_Click(object sender, System.EventArgs e)
		{
			snooze_minutes = 7;
		}

		private void snooze_15_Click(object sender, System.EventArgs e)
		{
			snooze_minutes = 15;
		}

		private void menuItem5_Click(object sender, System.EventArgs e)
		{
			About about = new About();
			about.ShowDialog();
		}

		/// <summary>
		/// Only a non-empty selection replaces AudioFile. Tone changes do not pass through
		/// CheckNextAlarm, so the settings are saved here directly.
		/// </summary>
		private void select_tone_Click(object sender, System.EventArgs e)
		{
			ListTones lt = new ListTones();
			lt.ShowDialog();
			if (lt.SelectedTone.Length > 0 )
			{
				AudioFile = lt.SelectedTone;
				SaveAlarms("");
			}
		}

		private void menu_Help_Click(object sender, System.EventArgs e)
		{
			Help h = new Help();
			h.ShowDialog();
		}
	}
}
