/*
 * Shows a fixed information screen whose single OK menu item closes it. On load the one label is
 * resized to cover the whole form, so its centred text stays centred on screens larger than the
 * designer's 176 by 180 layout.
 */
using System;

using System.Windows.Forms;

namespace Alarm_Manager
{
	/// <summary>
	/// Summary description for About.
	/// </summary>
	public class About : System.Windows.Forms.Form
	{
		private System.Windows.Forms.MenuItem menuItem1;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.MainMenu mainMenu1;
		
		public About()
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
            this.menuItem1.Text = "OK";
            this.menuItem1.Click += new System.EventHandler(this.menuItem1_Click);
            this.label1.Font = new System.Drawing.Font("Segoe Condensed", 14F, System.Drawing.FontStyle.Bold);
            this.label1.ForeColor = System.Drawing.Color.White;
            this.label1.Location = new System.Drawing.Point(0, 0);
            this.label1.Size = new System.Drawing.Size(176, 180);
            this.label1.Text = "Alarm Manager v1.0\r\n\r\n(c) 2006 Zalmetia.net\r\n\r\ninfo@zalmetia.net\r\n\r\n2006/01/29";
            this.label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.BackColor = System.Drawing.Color.DarkSlateGray;
            this.ClientSize = new System.Drawing.Size(176, 180);
            this.Controls.Add(this.label1);
            this.Menu = this.mainMenu1;
            this.Text = "About";
            this.Load += new System.EventHandler(this.About_Load);

		}
		#endregion

		private void menuItem1_Click(object sender, System.EventArgs e)
		{
            this.Close();   
		}

        private void About_Load(object sender, System.EventArgs e)
        {
            // Done at load, once the form has taken its real size on the device.
            label1.Width = this.Width;
            label1.Height = this.Height;   
        }
	}
}
