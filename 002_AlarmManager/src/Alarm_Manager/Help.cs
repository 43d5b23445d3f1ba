/*
 * Shows the key help for the alarm list: which keys move between alarms, switch between hour and
 * minute, toggle an alarm and edit the time. The Close menu item shuts the form.
 */
using System;
using System.Windows.Forms;

namespace Alarm_Manager
{
	/// <summary>
	/// Summary description for Help.
	/// </summary>
	public class Help : System.Windows.Forms.Form
	{
		private System.Windows.Forms.MenuItem menuItem1;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.MainMenu mainMenu1;
		
		public Help()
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
            this.label1 = new System.Windows.Forms.Label();
            this.mainMenu1.MenuItems.Add(this.menuItem1);
            this.menuItem1.Text = "Close";
            this.menuItem1.Click += new System.EventHandler(this.menuItem1_Click);
            this.label1.Location = new System.Drawing.Point(3, 11);
            this.label1.Size = new System.Drawing.Size(170, 169);
            this.label1.Text = "Up/Down : Alarms\r\nLeft/Right : Hour <> Min\r\nClick : Enable/Disable alarm\r\n\r\nN" +
                "umbers : Edit Hour or Minute\r\n";
            this.label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.BackColor = System.Drawing.Color.Wheat;
            this.ClientSize = new System.Drawing.Size(176, 180);
            this.Controls.Add(this.label1);
            this.Menu = this.mainMenu1;
            this.Text = "Help";
            this.Load += new System.EventHandler(this.Help_Load);

		}
		#endregion

		private void menuItem1_Click(object sender, System.EventArgs e)
		{
			this.Close();
		}

        private void Help_Load(object sender, System.EventArgs e)
        {
            // Stretches the label from its designer size to the form's real size, keeping the
            // centred text in the middle of larger screens.
            label1.Width = this.Width;
            label1.Height = this.Height;
        }
	}
}
