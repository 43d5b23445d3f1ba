/*
 * Dialog where the user types the captcha code shown in Form1's embedded browser; the code is
 * written into a web form there and submitted. The opensigned flag, set by the caller, picks the
 * target. True means WebBrowser4's first form and its "captcha" field. False means WebBrowser1's
 * second form and its "captchaRequest" field, after which Form1's status text is set and Timer2
 * started. Button1 and the Enter key in TextBox1 run the same submission, and Button2 just closes.
 * Each control property's setter moves the event handler from the old control to the new one.
 */
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using GenialSiS.My;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace GenialSiS
{
    [DesignerGenerated()]
    public partial class Form2 : System.Windows.Forms.Form
    {
        /// <summary>
        /// Handlers are attached before InitializeComponent. opensigned starts false, so the
        /// WebBrowser1 target is the default unless the caller changes it.
        /// </summary>
        public Form2() : base()
        {
            FormClosing += Form2_FormClosing;
            Load += Form2_Load;

            opensigned = false;
            InitializeComponent();
        }

        [DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
                components.Dispose();
            base.Dispose(disposing);
        }

        /// <summary>
        /// Container that Dispose releases. InitializeComponent never assigns it, so it can stay
        /// null, which is why Dispose checks it first.
        /// </summary>
        private IContainer components;

        // Appunti: Il codice seguente è 
        // obbligatorio per il designer Windows Form. 
        // Può essere modificato utilizzando il designer Windows Form.  
        // Non modificarlo utilizzando l'editor di codice.
        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            var resources = new System.ComponentModel.ComponentResourceManager(typeof(Form2));
            Button1 = new Button();
            TextBox1 = new TextBox();
            WebBrowser1 = new WebBrowser();
            Button2 = new Button();
            SuspendLayout();
            // 
            // Button1
            // 
            Button1.Location = new Point(149, 126);
            Button1.Name = "Button1";
            Button1.Size = new Size(131, 23);
            Button1.TabIndex = 5;
            Button1.Text = "Button1";
            Button1.UseVisualStyleBackColor = true;
            // 
            // TextBox1
            // 
            TextBox1.Location = new Point(12, 127);
            TextBox1.Name = "TextBox1";
            TextBox1.Size = new Size(131, 20);
            TextBox1.TabIndex = 4;
            // 
            // WebBrowser1
            // 
            WebBrowser1.Location = new Point(12, 29);
            WebBrowser1.MinimumSize = new Size(20, 20);
            WebBrowser1.Name = "WebBrowser1";
            WebBrowser1.ScrollBarsEnabled = false;
            WebBrowser1.Size = new Size(268, 94);
            WebBrowser1.TabIndex = 3;
            // 
            // Button2
            // 
            Button2.Location = new Point(12, 0);
            Button2.Name = "Button2";
            Button2.Size = new Size(268, 23);
            Button2.TabIndex = 6;
            Button2.Text = "Button2";
            Button2.UseVisualStyleBackColor = true;
            // 
            // Form2
            // 
            AutoScaleDimensions = new SizeF(6.0f, 13.0f);
            AutoScaleMode = AutoScaleMode.Font;
            ClientSize = new Size(292, 152);
            Controls.Add(Button2);
            Controls.Add(Button1);
            Controls.Add(TextBox1);
            Controls.Add(WebBrowser1);
            Icon = (Icon)resources.GetObject("$this.Icon");
            Name = "Form2";
            Text = "Codice ottico";
            ResumeLayout(false);
            PerformLayout();
        }

        private Button _Button1;

        /// <summary>
        /// The setter unhooks Button1_Click from the previous button before hooking it to the new
        /// one. Replacing the control never leaves a stale subscription, and assigning null only
        /// unsubscribes. Synchronized locks the instance during the swap.
        /// </summary>
        internal virtual Button Button1
        {
            [DebuggerNonUserCode()]
            get
            {
                return _Button1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            [DebuggerNonUserCode()]
            set
            {
                if (_Button1 != null)
                {
                    _Button1.Click -= Button1_Click;
                }

                _Button1 = value;
                if (_Button1 != null)
                {
                    _Button1.Click += Button1_Click;
                }
            }
        }

        private TextBox _TextBox1;

        /// <summary>
        /// Same swap pattern; every key typed in the box goes to text_KeyPress.
        /// </summary>
        internal virtual TextBox TextBox1
        {
            [DebuggerNonUserCode()]
            get
            {
                return _TextBox1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            [DebuggerNonUserCode()]
            set
            {
                if (_TextBox1 != null)
                {
                    _TextBox1.KeyPress -= text_KeyPress;
                }

                _TextBox1 = value;
                if (_TextBox1 != null)
                {
                    _TextBox1.KeyPress += text_KeyPress;
                }
            }
        }

        private WebBrowser _WebBrowser1;

        /// <summary>
        /// Same swap pattern for DocumentCompleted, whose handler is empty.
        /// </summary>
        internal virtual WebBrowser WebBrowser1
        {
            [DebuggerNonUserCode()]
            get
            {
                return _WebBrowser1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            [DebuggerNonUserCode()]
            set
            {
                if (_WebBrowser1 != null)
                {
                    _WebBrowser1.DocumentCompleted -= WebBrowser1_DocumentCompleted;
                }

                _WebBrowser1 = value;
                if (_WebBrowser1 != null)
                {
                    _WebBrowser1.DocumentCompleted += WebBrowser1_DocumentCompleted;
                }
            }
        }

        private Button _Button2;

        /// <summary>
        /// Same swap pattern; Button2's click only closes the dialog.
        /// </summary>
        internal virtual Button Button2
        {
            [DebuggerNonUserCode()]
            get
            {
                return _Button2;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            [DebuggerNonUserCode()]
            set
            {
                if (_Button2 != null)
                {
                    _Button2.Click -= Button2_Click;
                }

                _Button2 = value;
                if (_Button2 != null)
                {
                    _Button2.Click += Button2_Click;
                }
            }
        }

        /// <summary>
        /// Chooses which page in Form1 receives the code, as described for Button1_Click.
        /// </summary>
        public bool opensigned;

        /// <summary>
        /// A code that is blank after trimming shows the "valido" message and keeps the dialog
        /// open. Any exception, such as a page not loaded, too few forms or a missing field, shows
        /// generror and also leaves it open. The dialog closes only after a successful submit.
        /// </summary>
        private void Button1_Click(object sender, EventArgs e)
        {
            try
            {
                if (Operators.CompareString(TextBox1.Text.Trim(), "", false) == 0)
                    Interaction.MsgBox(MyProject.Forms.Form1.lang("valido"), MsgBoxStyle.OkOnly);
                else
                {
                    if (opensigned)
                    {
                        {
                            var pageForm = MyProject.Forms.Form1.WebBrowser4.Document.Forms[0];
                            pageForm.All["captcha"].InnerText = TextBox1.Text;
                            pageForm.InvokeMember("Submit");
                        }
                    }
                    else
                    {
                        {
                            var pageForm = MyProject.Forms.Form1.WebBrowser1.Document.Forms[1];
                            pageForm.All["captchaRequest"].InnerText = TextBox1.Text;
                            pageForm.InvokeMember("Submit");
                            // After a WebBrowser1 submit, the status shows the waiting text and
                            // Timer2 starts its 15-tick automatic submit cycle.
                            MyProject.Forms.Form1.statox.Text = Conversions.ToString(MyProject.Forms.Form1.lang("attendicap"));
                            MyProject.Forms.Form1.Timer2.Start();
                        }
                    }

                    // Form1 is taken out of TopMost before the dialog closes.
                    MyProject.Forms.Form1.TopMost = false;
                    Close();
                }
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(MyProject.Forms.Form1.lang("generror"), MsgBoxStyle.OkOnly);
            }
        }

        /// <summary>
        /// Reacts only to a carriage return (Enter) and repeats Button1_Click's logic, so a change
        /// to one must be made in both. Other keys pass through unchanged, and any remaining
        /// exception is swallowed.
        /// </summary>
        private void text_KeyPress(object sender, KeyPressEventArgs e)
        {
            try
            {
                if (Operators.CompareString(e.KeyChar.ToString(), Constants.vbCr, false) == 0)
                {
                    try
                    {
                        if (Operators.CompareString(TextBox1.Text.Trim(), "", false) == 0)
                            Interaction.MsgBox(MyProject.Forms.Form1.lang("valido"), MsgBoxStyle.OkOnly);
                        else
                        {
                            if (opensigned)
                            {
                                {
                                    var pageForm = MyProject.Forms.Form1.WebBrowser4.Document.Forms[0];
                                    pageForm.All["captcha"].InnerText = TextBox1.Text;
                                    pageForm.InvokeMember("Submit");
                                }
                            }
                            else
                            {
                                {
                                    var pageForm = MyProject.Forms.Form1.WebBrowser1.Document.Forms[1];
                                    pageForm.All["captchaRequest"].InnerText = TextBox1.Text;
                                    pageForm.InvokeMember("Submit");
                                    MyProject.Forms.Form1.statox.Text = Conversions.ToString(MyProject.Forms.Form1.lang("attendicap"));
                                    MyProject.Forms.Form1.Timer2.Start();
                                }
                            }

                            MyProject.Forms.Form1.TopMost = false;
                            Close();
                        }
                    }
                    catch (Exception ex)
                    {
                        Interaction.MsgBox(MyProject.Forms.Form1.lang("generror"), MsgBoxStyle.OkOnly);
                    }
                }
            }
            catch (Exception ex)
            {
            }
        }

        /// <summary>
        /// A fixed border with no control box leaves the buttons and a submit as the usual ways to
        /// close. The text is cleared because a closed modal dialog is hidden, not disposed, so the
        /// same instance shows again with its old content.
        /// </summary>
        private void Form2_Load(object sender, EventArgs e)
        {
            FormBorderStyle = FormBorderStyle.FixedDialog;
            ControlBox = false;
            TextBox1.Text = "";
            TextBox1.Focus();
        }

        private void Form2_FormClosing(object sender, FormClosingEventArgs e)
        {
        }

        private void Button2_Click(object sender, EventArgs e)
        {
            // Closes without submitting anything and without changing Form1's TopMost.
            Close();
        }

        private void WebBrowser1_DocumentCompleted(object sender, WebBrowserDocumentCompletedEventArgs e)
        {
        }
    }
}
