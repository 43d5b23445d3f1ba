/*
 * Drives an online open-signing form in an embedded browser for a list of package files. Button19,
 * Button18 and Button17 add, remove and clear entries in ListBox2. Button16 validates the IMEI and
 * email, saves settings with writeimpo, sets certificax and starts navigation. When the form page
 * loads, WebBrowser4_DocumentCompleted fills the fields, types the file path through SendKeys and
 * starts Timer3, whose tick checks the agreement box, clicks a link and opens Form2 modally with
 * the captcha image.
 */
using System;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using GenialSiS.My;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace GenialSiS
{
    public partial class Form1 : System.Windows.Forms.Form
    {
        private void Button16_Click(object sender, EventArgs e)
        {
            int a;
            // Checks run in order, with the first failure reported: an empty IMEI, then an empty
            // email, then an IMEI that is not exactly 15 digits.
            if (Operators.CompareString(imeios.Text.Trim(), "", false) == 0)
                Interaction.MsgBox(lang("errimei"), Constants.vbCritical);
            else if (Operators.CompareString(emailos.Text.Trim(), "", false) == 0)
                Interaction.MsgBox(lang("generror"), Constants.vbCritical);
            else if (!Regex.Match(imeios.Text.Trim(), @"^[0-9]{15}$").Success)
                Interaction.MsgBox(lang("errnumimei"), Constants.vbCritical);
            else
            {
                writeimpo();
                if (ListBox2.Items.Count < 1)
                    Interaction.MsgBox(lang("selectafile"), Constants.vbCritical);
                else
                {
                    certificax = true;
                    l = 0;
                    a = ListBox2.Items.Count - 1;
                    // The loop runs without returning to the message loop, so each pass restarts
                    // navigation and overwrites stringaos. When the page finishes loading,
                    // stringaos holds the last listed file; with one file, l goes from 0 to 1 and
                    // that file is used.
                    while (l <= a)
                    {
                        WebBrowser4.Navigate(@"https://www.symbiansigned.com/app/page/public/openSignedOnline.do");
                        stringaos = Conversions.ToString(ListBox2.Items[l]);
                        l = l + 1;
                    }
                }
            }
        }

        private void Button19_Click(object sender, EventArgs e)
        {
            int a;
            try
            {
                OpenFileDialog1.Filter = "SIS/SISX (*.sis *.sisx)|*.sis;*.sisx|SIS (*.sis)|*.sis|SISX (*.sisx)|*.sisx|" + lang("tuttifile") + " (*.*)|*.*";
                OpenFileDialog1.Multiselect = true;
                // Multiselect is on, so every chosen file is appended in dialog order, and paths
                // already in the list are added again.
                if (OpenFileDialog1.ShowDialog() == DialogResult.OK)
                {
                    var loopTo = OpenFileDialog1.FileNames.Length - 1;
                    for (a = 0; a <= loopTo; a++)
                        ListBox2.Items.Add(OpenFileDialog1.FileNames[a]);
                }
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(lang("erropening"), MsgBoxStyle.OkOnly);
            }
        }

        private void Button18_Click(object sender, EventArgs e)
        {
            // Only the selected entry is removed; with no selection the index is -1 and nothing
            // happens.
            if (ListBox2.SelectedIndex != -1)
                ListBox2.Items.RemoveAt(ListBox2.SelectedIndex);
        }

        private void Button17_Click(object sender, EventArgs e)
        {
            ListBox2.Items.Clear();
        }

        private void WebBrowser4_DocumentCompleted(object sender, WebBrowserDocumentCompletedEventArgs e)
        {
            string pra;
            pra = WebBrowser4.Document.Url.Host + WebBrowser4.Document.Url.PathAndQuery;
            
            if (certificax)
            {
                // The form is filled only while certificax is set and the loaded address matches
                // the form page.
                if (pra.Contains("www.symbiansigned.com/app/page/public/openSignedOnline.do"))
                {
                        {
                        WebBrowser4.Document.Forms[0].All["imei"].InnerText = imeios.Text.Trim();
                        WebBrowser4.Document.Forms[0].All["email"].InnerText = emailos.Text.Trim();
                        WebBrowser4.Document.Forms[0].All["application"].Focus();
                        // SendKeys treats + ^ % ~ ( ) { } [ ] as commands, so each one is wrapped
                        // in braces to be typed literally. For example, C:\a(1).sis is sent as
                        // C:\a{(}1{)}.sis into the focused file field.
                        SendKeys.Send(Regex.Replace(stringaos, @"[+^%~(){}\[\]]", "{$0}"));
                        Timer3.Start();
                        Timer3.Interval = 2000;
                        // Clearing certificax stops later page loads in this browser from
                        // refilling the form.
                        certificax = false;
                    }
                }
            }
        }

        private void Timer3_Tick(object sender, EventArgs e)
        {
            // Stopping the timer first means the modal Form2 below cannot be re-entered by a
            // second tick.
            Timer3.Stop();
            // The agreement box is replaced with markup that has checked set rather than being
            // clicked. This runs 2 seconds after the form was filled.
            WebBrowser4.Document.Forms[0].All["acceptLegalAgreement"].OuterHtml
                = @"<input id=""acceptLegalAgreement"" type=""checkbox"" name=""acceptLegalAgreement"" value=""true"" checked=true/>";
            WebBrowser4.Document.Forms[0].All["checkboxSelectLink"].InvokeMember("Click");
            MyProject.Forms.Form2.opensigned = true;
            MyProject.Forms.Form2.Text = INIAccess.INIRead(readimpo().ToString().Trim(), "Interface", "title2");
            MyProject.Forms.Form2.Button1.Text = INIAccess.INIRead(readimpo().ToString().Trim(), "Interface", "f2button1");
            MyProject.Forms.Form2.Button2.Text = Conversions.ToString(lang("clo"));
            MyProject.Forms.Form2.WebBrowser1.Navigate("https://www.symbiansigned.com/app/Captcha.jpg");
            MyProject.Forms.Form2.TextBox1.Text = "";
            // opensigned is set on Form2 before it is shown. ShowDialog keeps this handler waiting
            // until Form2 closes.
            MyProject.Forms.Form2.ShowDialog();
        }

        private void Button21_Click(object sender, EventArgs e)
        {
        }
    }
}
