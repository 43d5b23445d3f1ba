/*
 * Draws and edits one alarm as a row with an on/off image and an hour:minute pair, one field of
 * which is highlighted while the row has focus. Left and Right swap between hour and minute. Enter
 * toggles Checked and raises CheckStateChanged. Up and Down are handed to the owning MainForm
 * through main. Digit keys type into the focused field and raise Changed. Setting Value or Checked
 * redraws the control.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Reflection;

namespace Alarm_Manager
{
	/// <summary>
	/// Summary description for AlarmPickerControl.
	/// </summary>
	public class AlarmPickerControl : System.Windows.Forms.Control
	{
		/// <summary>
		/// Must be set before Up or Down is pressed, since those keys call straight into it.
		/// </summary>
		public MainForm main;
		Bitmap checked_image;
		Bitmap unchecked_image;

		public AlarmPickerControl(DateTime value)
		{
			this.Resize += new EventHandler(AlarmPickerControl_Resize);
			this.Paint +=new PaintEventHandler(AlarmPickerControl_Paint);
			this.KeyDown +=new KeyEventHandler(AlarmPickerControl_KeyDown);
			this.GotFocus +=new EventHandler(AlarmPickerControl_GotFocus);
			this.LostFocus +=new EventHandler(AlarmPickerControl_LostFocus);
			// Both images are resources embedded in the assembly; checked_image is drawn when Checked
			// is true, and unchecked_image otherwise.
			checked_image = new Bitmap(Assembly.GetExecutingAssembly().GetManifestResourceStream("Alarm_Manager.zang1.bmp"));
			unchecked_image = new Bitmap(Assembly.GetExecutingAssembly().GetManifestResourceStream("Alarm_Manager.zang2.bmp"));

			this.Value = value;

			this.Font = new Font("Tahoma",16, FontStyle.Bold);
			

		}

		private void AlarmPickerControl_LostFocus(object sender, EventArgs e)
		{
			this.Refresh();
		}

		private void AlarmPickerControl_GotFocus(object sender, EventArgs e)
		{
			this.Refresh();
		}
		
		/// <summary>
		/// 0 selects the hour field and 1 the minute field.
		/// </summary>
		int focus = 0;
		/// <summary>
		/// Field that took the last digit, or -1 after a handled navigation key; it tells a first
		/// digit from a second one.
		/// </summary>
		int last_focus = -1;
		

		private void AlarmPickerControl_KeyDown(object sender, KeyEventArgs e)
		{
			// Keys the switch does not handle set this to 1, so a digit keeps last_focus and can
			// pair with the previous digit.
			int other_key = 0;
			switch(e.KeyCode)
			{
				case Keys.Enter:
					this.Checked = ! this.Checked;
					if (CheckStateChanged != null)
					{
						CheckStateChanged(this, null);
					}					
					break;
				case Keys.Left:
					if (focus == 1)
					{
						this.focus = 0;
					}
					else
					{
						focus = 1;
					}
					this.Refresh();
					break;
				case Keys.Right:
					if (focus == 0)
						{
							this.focus = 1;
						}
					else
					{
						focus = 0;
					}
					this.Refresh();
					break;
				case Keys.Up:
					this.main.MainForm_KeyDown(this, e);
					break;
				case Keys.Down:
					this.main.MainForm_KeyDown(this, e);
					break;
				default:
					other_key = 1;
					break;
			}

			if (other_key == 0)
			{
				last_focus = -1;
			}

			if (e.KeyValue >= (int)Keys.D0 && e.KeyValue <= (int)Keys.D9)
			{
				string val; 
				if (this.focus == 0)
				{
					val = this.Value.Hour.ToString();
				}
				else if (this.focus ==1)
				{
					val = this.Value.Minute.ToString();
				}
				else 
				{
					return;
				}

				// The digit is appended to the field's current value and only the last two
				// characters are kept; hour 7 followed by key 2 gives 72.
				string newchars = (e.KeyValue - (int)Keys.D0).ToString();
				val += newchars;
				if (val.Length>2)
				{
					val = val.Substring(val.Length-2);
				}
				// The date is today; only the hour and minute carry meaning, and the seconds are
				// set to zero.
				DateTime n = DateTime.Now;


				try
				{
					if (this.focus == 0)
					{
						this.Value = new DateTime(n.Year,n.Month,n.Day,
							int.Parse(val), this.Value.Minute, 0);
					}
					else if (this.focus ==1)
					{
						this.Value = new DateTime(n.Year,n.Month,n.Day,
							this.Value.Hour, int.Parse(val), 0);
					}

					if (Changed != null)
					{
						Changed(this, null);
					}
				}
					
				catch
				{
					// An out-of-range pair such as 72 makes DateTime throw, so the new digit is
					// tried alone and the hour becomes 2; if that fails too, Value is left
					// unchanged.
					try
					{
						val = newchars;

						if (this.focus == 0)
						{
							this.Value = new DateTime(n.Year,n.Month,n.Day,
								int.Parse(val), this.Value.Minute, 0);
						}
						else if (this.focus ==1)
						{
							this.Value = new DateTime(n.Year,n.Month,n.Day,
								this.Value.Hour, int.Parse(val), 0);
						}

						if (Changed != null)
						{
							Changed(this, null);
						}
					}
					catch
					{
	
					}
				}

				// From the hour field after a navigation key, typing 0 7 3 0 gives 07:30: the
				// second digit moves focus to the minute, and the third digit starts a new pair
				// there.
				if (this.last_focus == this.focus)
				{
					this.last_focus = this.focus;
					if (this.focus ==0)
					{
						this.focus = 1;	
					}
					this.Refresh();
					return;
				}
				else
				{
					this.Refresh();
					this.last_focus = this.focus;
					return;
				}
			}
		}
	

		/// <summary>
		/// Takes the arrow keys as input, so they reach KeyDown instead of moving focus.
		/// </summary>
		protected override bool IsInputKey(Keys keyData)
		{
			switch (keyData)
			{
				case Keys.Left: case Keys.Right: case Keys.Up: case Keys.Down:
					return true;
			}
			return base.IsInputKey(keyData);
		}

		private DateTime internal_Value;
		public DateTime Value
		{
			get
			{
				return this.internal_Value;
			}
			set
			{
				this.internal_Value = value;
				this.Refresh();
			}
		}

		private bool internal_Checked;
		public bool Checked
		{
			get
			{
				return this.internal_Checked;
			}
			set
			{
				this.internal_Checked = value;
				this.Refresh();
			}
		}

		/// <summary>
		/// Keeps the height at twice the font size, which is 32 pixels for the 16-point font set in
		/// the constructor.
		/// </summary>
		private void AlarmPickerControl_Resize(object sender, EventArgs e)
		{
			
			if (this.Font!=null) 
				this.Height = (int)(Font.Size * 2);
		}

		public event System.EventHandler Changed;
		public event System.EventHandler CheckStateChanged;

		/// <summary>
		/// Pads a one-character string with a leading zero and returns longer strings unchanged, so
		/// 7 becomes 07 and 12 stays 12.
		/// </summary>
		public static string DD(string s)
		{
			if (s.Length==1)
			{
				s = "0" + s;
			}
			return s;
		}

		private void AlarmPickerControl_Paint(object sender, System.Windows.Forms.PaintEventArgs e)
		{				
			Brush backbrush = new SolidBrush(this.BackColor);			
			Brush selectbrush = new SolidBrush(Color.Crimson);
			Brush forebrush = new SolidBrush(this.ForeColor);
			Brush yellowbrush = new SolidBrush(Color.Yellow);

			int fs = (int)this.Font.Size;

			int myfocus = focus;
			// Without focus no field is highlighted, since -1 matches neither field.
			if (!this.Focused) myfocus = -1;

			int snooze_margin = 30;
			int top_margin = 5;
			int add_margin = -2;

			// On wider screens the image moves down by 15 pixels.
			if (this.Width>200)
			{
				add_margin = -2 + 15;
			}

			// The image is drawn at its own size from the top-left of this square.
			Rectangle backbtn_rectangle_inside = new Rectangle(snooze_margin+10+2, add_margin + 4+2, fs-3, fs-3);
			
			e.Graphics.FillRectangle(this.Focused?selectbrush:backbrush, this.ClientRectangle);

            if (this.Checked)
            {
                e.Graphics.DrawImage(checked_image, backbtn_rectangle_inside.Left, backbtn_rectangle_inside.Top);       
            }
            else
            {
                e.Graphics.DrawImage(unchecked_image, backbtn_rectangle_inside.Left, backbtn_rectangle_inside.Top);       

            }
			
			int[] pos = {0,1,2,3};

			// The hour starts 2.5 font sizes right of the margin, clear of the image; with size 16
			// that is 30 + 40 = 70 pixels.
			pos[0] = (int)(snooze_margin + (2.5 * fs));
			e.Graphics.DrawString(DD(this.Value.Hour.ToString()), this.Font,(myfocus==0)?yellowbrush:forebrush, pos[0],  top_margin);
			// Each later field is placed by measuring a sample string with a trailing dot, which
			// leaves a small gap after the previous text.
			pos[1] = (int)(pos[0] + e.Graphics.MeasureString("44.",this.Font).Width);
			e.Graphics.DrawString(":", this.Font, forebrush, pos[1],  top_margin );
			pos[2] = (int)(pos[1] + e.Graphics.MeasureString(":.",this.Font).Width);
			e.Graphics.DrawString(DD(this.Value.Minute.ToString()), this.Font,(myfocus==1)?yellowbrush:forebrush, pos[2],  top_margin);
			backbrush.Dispose(); selectbrush.Dispose(); forebrush.Dispose(); yellowbrush.Dispose();
		}
	}
}
