/*
 * Handles the developer-certificate request flow in WebBrowser1, a version check in WebBrowser2,
 * drag-and-drop and removal of package files, and importing an existing key and certificate into a
 * named profile. Each WebBrowser1 page load is matched by address and page text. The login page is
 * filled from TextBox2 and TextBox3, the upload page gets the profile's .csr path typed in and
 * starts Timer1, known error texts reset progress, and a success text leads to the certificate
 * download. The ok and ok2 flags keep the login and upload steps from repeating on later loads.
 * Importing stages files in exefolder, then moves them into a profile folder.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Diagnostics;
using System.IO;
using System.Resources;
using System.Runtime.CompilerServices;
using System.Security.Cryptography;
using System.Text.RegularExpressions;
using System.Threading;
using System.Windows.Forms;

namespace GenialSiS
{
    public partial class Form1 : System.Windows.Forms.Form
    {

        private void WebBrowser1_DocumentCompleted_1(object sender, WebBrowserDocumentCompletedEventArgs e)
        {
            // percorso is the host plus path and query, with no scheme, so the Contains checks
            // below match loads over either protocol.
            var percorso = WebBrowser1.Document.Url.Host + WebBrowser1.Document.Url.PathAndQuery;
            // With debugx checked, every load appends the address and full page text to debug.txt
            // in exefolder; write errors are ignored.
            if (debugx.Checked)
            {
                try
                {
                    var debugstring = "\r\r\r" + percorso + "\r\r\r" + WebBrowser1.DocumentText;
                    File.AppendAllText((exefolder + "debug.txt"), debugstring);
                }
                catch (Exception ex)
                {
                }
            }

            // A dnserror address stops the flow: progress, the Timer2 countdown and its label are
            // reset, and the handler returns.
            if (percorso.Contains("dnserror"))
            {
                Interaction.MsgBox(lang("dnserror"), MsgBoxStyle.Critical, null);
                statox.Text = Conversions.ToString(lang("generror"));
                ProgressBar1.Value = 0;
                Timer2.Stop();
                ora2 = 0;
                label33.Text = "";
                return;
            }

            // This check runs on every loaded page before the address tests. It replaces the
            // accept control with a plain submit input and clicks it.
            if (WebBrowser1.DocumentText.Contains("Please read legal agreement through and then accept"))
            {
                WebBrowser1.Document.Forms[0].All["accept"].OuterHtml = "<input id=\"acceptbutton\" type=\"submit\" name=\"accept\" value=\"I Accept\"/>";
                WebBrowser1.Document.Forms[0].All["accept"].InvokeMember("Click");
            }

            if (percorso.Contains("www.symbiansigned.com/app/page"))
            {
                // ok becomes true once a page shows either the logged-in or the login-failure
                // text, so later loads skip the credential fill. Credentials are submitted only
                // when neither text has been seen.
                if (WebBrowser1.DocumentText.Contains("You are logged in"))
                {
                    statox.Text = Conversions.ToString(lang("loggedin"));
                    ProgressBar1.Value = 20;
                    WebBrowser1.Navigate("https://www.symbiansigned.com/app/barclayhtml/devcert/requestupload.jsp");
                    // After a successful login, navigation goes straight to the upload page, which
                    // is handled by the block below.
                    ok = true;
                }
                if (WebBrowser1.DocumentText.Contains("Login failure"))
                {
                    statox.Text = Conversions.ToString(lang("loginfailed"));
                    Interaction.MsgBox(lang("loginfailed"), MsgBoxStyle.Exclamation, null);
                    ok = true;
                    ProgressBar1.Value = 0;
                }
                if (!ok)
                {
                    try
                    {
                        statox.Text = Conversions.ToString(lang("insertuser"));
                        WebBrowser1.Document.Forms[0].All["username"].InnerText = TextBox2.Text.Trim();
                        WebBrowser1.Document.Forms[0].All["password"].InnerText = TextBox3.Text.Trim();
                        WebBrowser1.Document.Forms[0].InvokeMember("Submit");
                        ProgressBar1.Value = 15;
                    }
                    catch (Exception ex)
                    {
                        Interaction.MsgBox(lang("errorpagex"), MsgBoxStyle.OkOnly, null);
                        statox.Text = Conversions.ToString(lang("generror"));
                    }
                }
            }

            if (percorso.Contains("www.symbiansigned.com/app/barclayhtml/devcert/requestupload.jsp"))
            {
                // Reaching the upload page stops Timer2 and clears its countdown before any text
                // check.
                Timer2.Stop();
                ora2 = 0;
                label33.Text = "";

                // Each known rejection text sets ok2 back to false, so the next load of this page
                // fills the upload form again. It also returns before the success check.
                if (WebBrowser1.DocumentText.Contains("Invalid security code"))
                {
                    Interaction.MsgBox(lang("coderrato"), MsgBoxStyle.Critical, null);
                    statox.Text = Conversions.ToString(lang("coderrato2"));
                    ok2 = false;
                    ProgressBar1.Value = 0;
                    return;
                }

                if (WebBrowser1.DocumentText.Contains("File is not valid .csr file"))
                {
                    Interaction.MsgBox(lang("csrerrato"), MsgBoxStyle.Critical, null);
                    statox.Text = Conversions.ToString(lang("csrerrato2"));
                    ok2 = false;
                    ProgressBar1.Value = 0;
                    return;
                }

                if (WebBrowser1.DocumentText.Contains("Security code was empty"))
                {
                    Interaction.MsgBox(lang("coderrato"), MsgBoxStyle.Critical, null);
                    statox.Text = Conversions.ToString(lang("coderrato"));
                    ok2 = false;
                    ProgressBar1.Value = 0;
                    return;
                }

                if (WebBrowser1.DocumentText.Contains("Your request has failed"))
                {
                    Interaction.MsgBox(lang("richiestafallita"), MsgBoxStyle.Critical, null);
                    statox.Text = Conversions.ToString(lang("richiestafallita"));
                    ok2 = false;
                    ProgressBar1.Value = 0;
                    return;
                }

                if (!ok2)
                {
                    // ok2 is set before the attempt, so a reload of this page during the upload
                    // does not type the path a second time.
                    ok2 = true;
                    try
                    {
                        var i = 0;
                        // Focus is requested four times with 100 ms sleeps (i runs 0 to 3 and the
                        // loop exits at 4). The form is then activated so SendKeys types into the
                        // browser's file field.
                        do
                        {
                            WebBrowser1.Document.Forms[1].All["uploadfile"].Focus();
                            Thread.Sleep(100);
                            i += 1;
                        } while (!(i > 3));
                        Activate();

                        var percorsocsr = exefolder + "profiles\\" + profilix.SelectedItem.ToString().Trim() + @"\genialcert.csr";

                        // SendKeys special characters in the path are wrapped in braces; for
                        // example, a profile named a+b sends ...\a{+}b\genialcert.csr.
                        SendKeys.Send(Regex.Replace(percorsocsr, @"[+^%~(){}\[\]]", "{$0}"));
                    }
                    catch (Exception ex)
                    {
                        Interaction.MsgBox(lang("uploaderrorfin"), MsgBoxStyle.OkOnly, null);
                        statox.Text = Conversions.ToString(lang("generror"));
                    }

                    // Progress and status advance even when typing the path failed and the catch
                    // above has shown its message.
                    ProgressBar1.Value = 70;
                    statox.Text = Conversions.ToString(lang("inattesa"));
                    try
                    {
                        statox.Text = Conversions.ToString(lang("captchaat"));
                        My.MyProject.Forms.Form2.Text = INIAccess.INIRead(readimpo().ToString().Trim(), "Interface", "title2");
                        My.MyProject.Forms.Form2.Button1.Text = INIAccess.INIRead(readimpo().ToString().Trim(), "Interface", "f2button1");
                        My.MyProject.Forms.Form2.Button2.Text = Conversions.ToString(lang("clo"));
                        My.MyProject.Forms.Form2.WebBrowser1.Navigate("https://www.symbiansigned.com/app/Captcha.jpg");
                        My.MyProject.Forms.Form2.TextBox1.Text = "";
                        // Form2 is only prepared here, with its texts set and the captcha image
                        // requested; Timer1 is then started to continue the flow.
                        Timer1.Start();
                    }
                    catch (Exception ex)
                    {
                        Interaction.MsgBox(lang("captchaerror"), MsgBoxStyle.OkOnly, null);
                    }
                }

                // The success text is checked on every load of the upload page, including the page
                // the upload itself returns.
                if (WebBrowser1.DocumentText.Contains("Certificate generated successfully"))
                {
                    ProgressBar1.Value = 98;
                    statox.Text = Conversions.ToString(lang("certdone"));
                    // The box offers only OK, so the download block runs once the message is
                    // dismissed.
                    if (Interaction.MsgBox(lang("startd") + "\r" + exefolder + "profiles\\" + profilix.SelectedItem.ToString().Trim() + @"\", MsgBoxStyle.OkOnly, null) == MsgBoxResult.Ok)
                    {
                        Array id_array = null;

                        try
                        {
                            // The pattern takes the first cert_id in the page, and splitting on =
                            // gives the name and the value; for example, cert_id=A1b2 leaves A1b2
                            // as element 1. With no match, Value is empty and Split gives one
                            // element, so GetValue(1) throws inside the empty catch around the
                            // navigation.
                            var td = Regex.Match(WebBrowser1.DocumentText, "cert_id=[\\w]*").Value;
                            id_array = td.Split('=');
                        }
                        catch (Exception ex)
                        {
                            Interaction.MsgBox(lang("errdown"), MsgBoxStyle.OkOnly, null);
                        }

                        try
                        {
                            // Any earlier genialcert.cer in exefolder is removed before the
                            // download is requested.
                            if (File.Exists((exefolder + "genialcert.cer")))
                                File.Delete((exefolder + "genialcert.cer"));
                        }
                        catch (Exception ex)
                        {
                            Interaction.MsgBox(lang("impoxcerdel"), MsgBoxStyle.OkOnly, null);
                        }

                        statox.Text = Conversions.ToString(lang("downcertstarted"));

                        try
                        {
                            WebBrowser1.Navigate("https://www.symbiansigned.com/app/page/devcert/certdownload?status=1&cert_id=" + id_array.GetValue(1));
                        }
                        catch (Exception ex)
                        {
                        }
                        // Completion is reported as soon as navigation is requested; Navigate
                        // returns before the download finishes.
                        statox.Text = Conversions.ToString(lang("downcomp"));
                        ProgressBar1.Value = 100;
                    }
                }
            }
        }

        private void Button5_Click(object sender, EventArgs e)
        {
            var rnd = new Random();
            // The query carries the local major.minor version, the current language and a random
            // number, so each request has a different address.
            WebBrowser2.Navigate("http://www.maker.example/genialsis/ver.php?v=" + Conversions.ToString(My.MyProject.Application.Info.Version.Major) + "." + Conversions.ToString(My.MyProject.Application.Info.Version.Minor) + "&lang=" + currentlang + "&rnd=" + Conversions.ToString(rnd.Next()));
        }

        private void WebBrowser2_DocumentCompleted(object sender, WebBrowserDocumentCompletedEventArgs e)
        {
            var percorso = WebBrowser2.Document.Url.Host + WebBrowser2.Document.Url.PathAndQuery;
            Version remoteversion, localversion;
            Array read_info;

            // Any failure here, such as a first field that is not a valid version, ends the check
            // silently.
            try
            {
                if (percorso.Contains("www.maker.example/genialsis/ver.php"))
                {
                    // The response body is split on |: element 0 is the remote version and element
                    // 1 is text shown with it. For example, 2.1|notes against a local 2.0 shows
                    // the update message, because Version compares numerically.
                    read_info = WebBrowser2.DocumentText.Split('|');
                    // Versione Attuale
                    localversion = new Version(Conversions.ToString(My.MyProject.Application.Info.Version.Major) + "." + Conversions.ToString(My.MyProject.Application.Info.Version.Minor));
                    remoteversion = new Version(Conversions.ToString(NewLateBinding.LateIndexGet(read_info, new object[] { 0 }, null)));
                    if (remoteversion > localversion)
                    {
                        var intro = lang("haila") + " v" + My.MyProject.Application.Info.Version.Major + "." + My.MyProject.Application.Info.Version.Minor + " e " + lang("onlineis") + " v";
                        var remote = intro + read_info.GetValue(0).ToString() + "\r";
                        var message = remote + read_info.GetValue(1).ToString() + "\r" + "\r" + lang("downloaditnow") + " http://www.maker.example " + lang("osu") + " http://www.forum.example";
                        Interaction.MsgBox(message, MsgBoxStyle.OkOnly, null);
                    }
                    else if (!update)
                    {
                        // When no newer version exists, lastvers is shown unless update is set; in
                        // that case update is only cleared, so one silent check shows nothing.
                        Interaction.MsgBox(lang("lastvers"), MsgBoxStyle.OkOnly, null);
                    }
                    else
                    {
                        update = false;
                    }
                }
            }
            catch (Exception ex)
            {
            }
        }

        private void ListBox1_DragEnter(object sender, DragEventArgs e)
        {
            // Only file drops are accepted; other data leaves the effect unchanged, so the drop is
            // refused.
            if (e.Data.GetDataPresent(DataFormats.FileDrop))
                e.Effect = DragDropEffects.All;
        }

        private void ListBox1_DragDrop(object sender, DragEventArgs e)
        {
            if (e.Data.GetDataPresent(DataFormats.FileDrop))
            {
                var FileList = (Array)(e.Data.GetData(DataFormats.FileDrop));
                int i;
                var loopTo = checked(FileList.Length - 1);
                for (i = 0; i <= loopTo; i++)
                {
                    // Only names ending in .sis or .sisx, in any case, are added; other dropped
                    // files are skipped without a message.
                    if (Regex.Match(FileList.GetValue(i).ToString(), @"(\.sis|\.sisx)$", RegexOptions.IgnoreCase).Success)
                        ListBox1.Items.Add(FileList.GetValue(i));
                }
            }
        }

        private void Button6_Click(object sender, EventArgs e)
        {
            if (!(ListBox1.SelectedIndex == -1))
                ListBox1.Items.RemoveAt(ListBox1.SelectedIndex);
        }

        private void Button7_Click(object sender, EventArgs e)
        {
            ListBox1.Items.Clear();
        }

        private void Button8_Click(object sender, EventArgs e)
        {
            try
            {
                OpenFileDialog1.Filter = "KEY (*.key)|*.key|" + lang("tuttifile") + " (*.*)|*.*";
                if (OpenFileDialog1.ShowDialog() == DialogResult.OK)
                    key.Text = OpenFileDialog1.FileName;
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(lang("erroropening"), MsgBoxStyle.OkOnly, null);
            }
        }

        private void Button10_Click(object sender, EventArgs e)
        {
            try
            {
                OpenFileDialog1.Filter = "CER (*.cer)|*.cer|" + lang("tuttifile") + " (*.*)|*.*";
                if (OpenFileDialog1.ShowDialog() == DialogResult.OK)
                    csr.Text = OpenFileDialog1.FileName;
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(lang("erroropening"), MsgBoxStyle.OkOnly, null);
            }
        }

        private void Button9_Click(object sender, EventArgs e)
        {
        }

        private void Button9_Click_1(object sender, EventArgs e)
        {
            // errore is reset here because the steps below only ever set it, and it decides
            // whether the success message appears.
            errore = false;
            var profilo = Interaction.InputBox(Conversions.ToString(lang("nomeprofilo")), "", "", -1, -1).Trim();
            var random = new Random();

            // An empty name becomes imported followed by a random non-negative integer, for
            // example imported12345.
            if (Operators.CompareString(profilo, "", false) == 0)
                profilo = "imported" + Conversions.ToString(random.Next());

            try
            {
                // Both .key and .cer must exist to trigger the overwrite prompt, and answering No
                // abandons the import. The single & evaluates both File.Exists calls.
                if ((File.Exists((exefolder + "profiles\\" + profilo.Trim() + "\\genialcert.key")) & File.Exists((exefolder + "profiles\\" + profilo.Trim() + "\\genialcert.cer"))))
                {
                    if (Interaction.MsgBox(lang("ceresgia"), MsgBoxStyle.YesNo, null) == MsgBoxResult.No)
                    {
                        return;
                    }

                    // File.Delete does not throw for a missing file, so a profile without a .csr
                    // or chiave.txt still clears cleanly.
                    File.Delete((exefolder + "profiles\\" + profilo.Trim() + "\\genialcert.csr"));
                    File.Delete((exefolder + "profiles\\" + profilo.Trim() + "\\genialcert.key"));
                    File.Delete((exefolder + "profiles\\" + profilo.Trim() + "\\genialcert.cer"));
                    File.Delete((exefolder + "profiles\\" + profilo.Trim() + "\\chiave.txt"));
                }
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(lang("files"), MsgBoxStyle.OkOnly, null);
            }

            //Creo nuovo profilo
            try
            {
                // CreateDirectory does nothing when the folder already exists, so re-importing
                // into the same profile works.
                Directory.CreateDirectory((exefolder + "profiles\\" + profilo));
            }
            catch (Exception ex)
            {
            }

            try
            {
                // Files are staged in exefolder under fixed names first. A failed copy sets
                // errore, but the later steps still run.
                if (File.Exists(csr.Text))
                    File.Copy(csr.Text, (exefolder + "genialcert.cer"), true);
                else
                {
                    errore = true;
                    Interaction.MsgBox(lang("imposimportcer"), MsgBoxStyle.OkOnly, null);
                }
            }
            catch (Exception ex)
            {
                errore = true;
                Interaction.MsgBox(lang("imposimportcer"), MsgBoxStyle.OkOnly, null);
            }

            try
            {
                if (File.Exists(key.Text))
                    File.Copy(key.Text, (exefolder + "genialcert.key"), true);
                else
                {
                    errore = true;
                    Interaction.MsgBox(lang("imposimportkey"), MsgBoxStyle.OkOnly, null);
                }
            }
            catch (Exception ex)
            {
                errore = true;
                Interaction.MsgBox(lang("imposimportkey"), MsgBoxStyle.OkOnly, null);
            }

            try
            {
                if (File.Exists((exefolder + "chiave.txt")))
                    File.Delete((exefolder + "chiave.txt"));
                // The old staged chiave.txt is deleted first, so AppendAllText writes only the
                // trimmed password from pwdkey.
                File.AppendAllText((exefolder + "chiave.txt"), pwdkey.Text.Trim());
            }
            catch (Exception ex)
            {
                errore = true;
                Interaction.MsgBox(lang("errorelettura"), MsgBoxStyle.OkOnly, null);
            }

            try
            {
                // File.Move throws if a source is missing or a target exists. The three moves
                // share one try, so the first failure skips the remaining moves.
                File.Move((exefolder + "genialcert.cer"), (exefolder + "profiles\\" + profilo.Trim() + "\\genialcert.cer"));
                File.Move((exefolder + "genialcert.key"), (exefolder + "profiles\\" + profilo.Trim() + "\\genialcert.key"));
                File.Move((exefolder + "chiave.txt"), (exefolder + "profiles\\" + profilo.Trim() + "\\chiave.txt"));
            }
            catch (Exception ex)
            {
                errore = true;
                Interaction.MsgBox(lang("generror"), MsgBoxStyle.OkOnly, null);
            }

            if (!errore)
                Interaction.MsgBox(lang("importeseguita"), MsgBoxStyle.Information, null);
            // The profile name is saved under Personal even when errore is set.
            INIAccess.INIWrite(sPath, "Personal", "profile", profilo.Trim());
        }

        private void Label7_Click(object sender, EventArgs e)
        {
            Process.Start("mailto:info@maker.example?subject=GenialSiS");
        }

        private void Label19_Click(object sender, EventArgs e)
        {
            Process.Start("http://www.maker.example/");
        }

        private void str_TextChanged(object sender, EventArgs e)
        {
            // Runs on every text change and warns as soon as the trimmed text contains a
            // non-digit; the * lets blank text pass.
            if (!Regex.Match(str.Text.Trim(), "^[0-9]*$").Success)
                Interaction.MsgBox(lang("errnumimei"), MsgBoxStyle.Critical, null);
        }
    }
}
