/*
 * Lists the .WAV files in the \Windows folder and lets the user hear one or pick it. Loading fills
 * the list view with bare file names. Play and Set as Tone rebuild the full path by putting
 * \Windows\ in front of the highlighted name, and selecting stores that path in SelectedTone and
 * closes the form. Enter plays the highlighted tone and selects it in one step.
 */
using System;
using System.Collections.Generic;

using System.IO;
using System.Windows.Forms;
using BrasaVan;

namespace Alarm_Manager
{
	/// <summary>
	/// Summary description for ListTones.
	/// </summary>
	public class ListTones : System.Windows.Forms.Form
	{
		private System.Windows.Forms.MenuItem SelectTone;
		private System.Windows.Forms.MenuItem menuItem2;
		private System.Windows.Forms.ListView tones;
		private System.Windows.Forms.MenuItem SelectIt;
		private System.Windows.Forms.MenuItem Play;
        private System.Windows.Forms.MenuItem CancelDialog;
        private System.Windows.Forms.MainMenu mainMenu1;
        private System.Windows.Forms.ColumnHeader columnHeader1;

		/// <summary>
		/// Stays empty unless a tone was chosen before the form closed, for example after Cancel.
		/// </summary>
		public string SelectedTone = "";
				
		public ListTones()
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
            this.SelectTone = new System.Windows.Forms.MenuItem();
            this.menuItem2 = new System.Windows.Forms.MenuItem();
            this.SelectIt = new System.Windows.Forms.MenuItem();
            this.Play = new System.Windows.Forms.MenuItem();
            this.CancelDialog = new System.Windows.Forms.MenuItem();
            this.tones = new System.Windows.Forms.ListView();
            this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
            this.mainMenu1.MenuItems.Add(this.SelectTone);
            this.mainMenu1.MenuItems.Add(this.menuItem2);
            this.SelectTone.Text = "Select";
            this.SelectTone.Click += new System.EventHandler(this.Select_Click);
            this.menuItem2.MenuItems.Add(this.SelectIt);
            this.menuItem2.MenuItems.Add(this.Play);
            this.menuItem2.MenuItems.Add(this.CancelDialog);
            this.menuItem2.Text = "Options";
            this.SelectIt.Text = "Set as Tone";
            this.SelectIt.Click += new System.EventHandler(this.Select_Click);
            this.Play.Text = "Play";
            this.Play.Click += new System.EventHandler(this.Play_Click);
            this.CancelDialog.Text = "Cancel";
            this.CancelDialog.Click += new System.EventHandler(this.CancelDialog_Click);
            this.tones.Columns.Add(this.columnHeader1);
            this.tones.BackColor = System.Drawing.Color.FromArgb(((System.Byte)(224)), ((System.Byte)(224)), ((System.Byte)(224)));
            this.tones.Location = new System.Drawing.Point(0, 0);
            this.tones.Size = new System.Drawing.Size(176, 180);
            this.tones.View = System.Windows.Forms.View.Details;
            this.columnHeader1.Text = "Tone";
            this.columnHeader1.Width = 172;
            this.ClientSize = new System.Drawing.Size(176, 180);
            this.Controls.Add(this.tones);
            this.Menu = this.mainMenu1;
            this.Text = "List of Tones in Windows Folder";
            this.KeyPreview = true;
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.ListTones_KeyDown);
            this.Load += new System.EventHandler(this.ListTones_Load);

		}
		#endregion

		private void ListTones_Load(object sender, System.EventArgs e)
		{
            System.IO.DirectoryInfo info = new DirectoryInfo(@"\Windows");
            System.IO.FileInfo[] files = info.GetFiles("*.WAV");
            foreach (System.IO.FileInfo file in files)
            {
                System.Windows.Forms.ListViewItem item = new System.Windows.Forms.ListViewItem();
                item.Text = file.Name;
                tones.Items.Add(item);
            }

            // The list is stretched to the form's real size, since the designer layout is 176 by
            // 180.
            tones.Width = this.Width;
            tones.Height = this.Height;
		}
		private void Select_Click(object sender, System.EventArgs e)
        {
            // Does nothing when no row is highlighted, leaving SelectedTone as it was.
            if (tones.SelectedIndices.Count == 0)
                return;
            SelectedTone = "\\Windows\\"+tones.Items[tones.SelectedIndices[0]].Text;
            this.Close();
        }

		private void Play_Click(object sender, System.EventArgs e)
		{
			if (this.tones.SelectedIndices.Count == 0)
				return;
			string file="\\Windows\\" + this.tones.Items[this.tones.SelectedIndices[0]].Text;
			// Plays once and asynchronously, so the list stays usable, and a later play replaces
			// this one.
			Velbevo_SoundPlayer.PlaySound(file, IntPtr.Zero, Velbevo_SoundPlayer.SoundFlags.Async | Velbevo_SoundPlayer.SoundFlags.FileName);
		}

		private void ListTones_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			if (e.KeyCode == Keys.Enter)
			{
				// Play runs first; because it is asynchronous, the tone keeps sounding after the
				// form closes.
				Play_Click(this, null);
				Select_Click(this, null);
			}
		}

		private void CancelDialog_Click(object sender, System.EventArgs e)
		{
			this.Close();
		}
	}
}
