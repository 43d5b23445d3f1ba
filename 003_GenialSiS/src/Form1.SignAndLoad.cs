/*
 * Signs the SIS or SISX files queued in ListBox1 with the selected profile's key and certificate
 * by running signsis.exe once per file, and it also prepares the window at startup. Button2_Click
 * adds files to the queue. Button3_Click signs each file and judges the run from signsis.exe's
 * printed output and from whether the signed file appeared. Button4_Click_1 stores the login in
 * user.txt and the INI, then starts browser navigation with its progress flags reset. Form1_Load
 * picks a language file, loads settings and profile lists, moves old certificate files, restores
 * the check boxes, and then either signs from the command line and closes, or checks for updates
 * and shows the banner.
 */
using System;
using System.Diagnostics;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using System.IO;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using GenialSiS.My;



namespace GenialSiS
{
    public partial class Form1 : System.Windows.Forms.Form
    {

        private void Button3_Click(System.Object sender, System.EventArgs e)
        {
            string[] parti;
            string chiave, percorsofirmato, nomeoriginale;
            int i, j;
            string riga;
            StreamReader sr;
            string comando;
            int k;
            string[] percorso;
            string estensione, nomesis;
            Process p;
            string output;
            StreamReader r;
            StreamWriter w;
            StreamReader sre;
            int c;
            bool errori = false;

            // VB comparison treats a null SelectedItem as an empty string, so having no profile
            // selected at all also stops here.
            if (Operators.ConditionalCompareObjectEqual(profili.SelectedItem, "", false))
            {
                Interaction.MsgBox(lang("selectprofile"), MsgBoxStyle.Critical, null);
            }
            else
            {
                chiave = "";
                percorsofirmato = "";
                if (ListBox1.Items.Count < 1)
                {
                    Interaction.MsgBox(lang("selectafile"), MsgBoxStyle.Critical, null);
                }
                else if (!System.IO.File.Exists(exefolder + "signsis.exe"))
                {
                    Interaction.MsgBox(lang("signsisexe"), MsgBoxStyle.Critical, null);
                }
                else if (!System.IO.File.Exists(exefolder + keyperc))
                {
                    Interaction.MsgBox(lang("keyfile"), MsgBoxStyle.Critical, null);
                }
                else if (!System.IO.File.Exists(exefolder + cerperc))
                {
                    Interaction.MsgBox(lang("cerfile"), MsgBoxStyle.Critical, null);
                }
                else
                {
                    try
                    {
                        // The password file is optional. If it is missing or unreadable, chiave
                        // stays empty and signsis.exe gets no password argument. The leading space
                        // lets chiave be appended straight after the quoted key path.
                        if (System.IO.File.Exists(exefolder + chiaveper))
                        {
                            sr = new StreamReader(exefolder + chiaveper);
                            chiave = " " + sr.ReadToEnd().Trim();
                            sr.Close();
                        }
                    }
                    catch (Exception)
                    {
                    }
                    c = ListBox1.Items.Count - 1;
                    for (k = 0; k <= c; k++)
                    {
                        // errore is a field that is reset for each file, while errori collects
                        // whether any file in the batch failed.
                        errore = false;

                        percorso = ListBox1.Items[k].ToString().Split('\\', '/');

                        // j is the index of the last path part, which is the file name.
                        j = percorso.Length - 1;
                        parti = ListBox1.Items[k].ToString().Split('\\', '/');


                        // Matches ".sis" anywhere in the name, ignoring case. For "game.sisx", the
                        // Split keeps its captured group, giving "game", ".sisx" and "", so [0] is
                        // the name and [1] the extension. ".sisx" is listed first in the Split so
                        // it is not cut as ".sis" plus "x".
                        if (System.Text.RegularExpressions.Regex.Match(parti[j], @"(\.sis|\.sisx)", RegexOptions.IgnoreCase).Success == true)
                        { // e sis
                            estensione = System.Text.RegularExpressions.Regex.Split(parti[j], @"(\.sisx|\.sis)", RegexOptions.IgnoreCase)[1];
                            nomesis = System.Text.RegularExpressions.Regex.Split(parti[j], @"(\.sisx|\.sis)", RegexOptions.IgnoreCase)[0];
                        }
                        else
                        { // non e sis
                            // A file without the extension keeps its whole name and is given
                            // ".sis" for the output.
                            nomesis = parti[j];
                            estensione = ".sis";
                        }

                        // A missing file ends the whole batch, so later files are not signed and
                        // the queue is not cleared.
                        if (!System.IO.File.Exists(ListBox1.Items[k].ToString()))
                        {
                            Interaction.MsgBox(lang("thefile") + " " + nomesis + estensione + " " + lang("doesnotexists"), MsgBoxStyle.OkOnly, null);
                            return;
                        }

                        nomeoriginale = nomesis;

                        // Examples: "app" becomes "app_signed_" plus the profile name.
                        // "app_unsigned" becomes "app_signed_" plus the profile name only when
                        // CheckBox3 is ticked; otherwise the name is unchanged, so the output path
                        // equals the input path.
                        if (nomesis.Contains("unsigned"))
                        {
                            if (CheckBox3.Checked)
                                nomesis = nomesis.Replace("unsigned", "signed") + "_" + profili.SelectedItem;
                        }
                        else
                        {
                            nomesis = nomesis + "_signed" + "_" + profili.SelectedItem;
                        }

                        // The folder is rebuilt from the parts with backslashes, so forward
                        // slashes in the queued path become backslashes.
                        percorsofirmato = "";
                        for (i = 0; i <= j - 1; i++)
                            percorsofirmato = percorsofirmato + parti[i] + "\\";
                        percorsofirmato = percorsofirmato + nomesis + estensione;

                        if (CheckBox4.Checked)
                        {
                            // Only the output name is given here, so it resolves against the
                            // working directory, exefolder, and the signed file lands there.
                            comando = "-o -s -v \"" + ListBox1.Items[k].ToString() + "\" \"" + nomesis + estensione + "\" \"" + exefolder + cerperc + "\" \"" + exefolder + keyperc + "\"" + chiave;
                        }
                        else
                        {
                            comando = "-o -s -v \"" + ListBox1.Items[k].ToString() + "\" \"" + percorsofirmato + "\" \"" + exefolder + cerperc + "\" \"" + exefolder + keyperc + "\"" + chiave;
                        }

                        p = new Process();

                        p.StartInfo.FileName = exefolder + "signsis.exe";
                        p.StartInfo.Arguments = comando;
                        p.StartInfo.UseShellExecute = false;
                        p.StartInfo.CreateNoWindow = true;
                        // Standard input is redirected and closed at once, so signsis.exe sees end
                        // of input instead of waiting for typed input.
                        p.StartInfo.RedirectStandardInput = true;
                        p.StartInfo.RedirectStandardOutput = true;
                        p.StartInfo.RedirectStandardError = true;
                        p.StartInfo.WorkingDirectory = exefolder;
                        try
                        {
                            p.Start();
                        }
                        catch (Exception)
                        {
                            Interaction.MsgBox(lang("processerror"), MsgBoxStyle.OkOnly, null);
                            return;
                        }
                        w = p.StandardInput;
                        w.Close();
                        r = p.StandardOutput;
                        sre = p.StandardError;

                        // Standard error is read asynchronously while standard output is read
                        // synchronously, so neither pipe can fill and stall the other. Only
                        // standard output is checked afterwards.
                        var errorelinee = sre.ReadToEndAsync();
                        output = r.ReadToEnd();
                        riga = errorelinee.Result;
                        // After both streams have ended, the process gets up to 5000 ms to exit
                        // before it is killed.
                        if (!p.WaitForExit(5000))
                            p.Kill();
                        r.Close();
                        sre.Close();
                        p.Close();

                        //  file I/O fault
                        if (output.Contains("file I/O fault"))
                        {
                            Interaction.MsgBox(nomeoriginale + estensione + " :" + lang("errcertifing"), MsgBoxStyle.OkOnly, null);
                            errore = true;
                        }
                        // is not a SIS file
                        if (output.Contains("is not a SIS file"))
                        {
                            Interaction.MsgBox(nomeoriginale + estensione + " :" + lang("isnotsis"), MsgBoxStyle.OkOnly, null);
                            errore = true;
                        }

                        // Could not verify signature with known algorithm
                        if (output.Contains("Could not verify signature with known algorithm"))
                        {
                            Interaction.MsgBox(nomeoriginale + estensione + " :" + lang("signaterror"), MsgBoxStyle.OkOnly, null);
                            errore = true;
                        }

                        // bad password
                        if (output.Contains("bad password"))
                        {
                            Interaction.MsgBox(nomeoriginale + estensione + " :" + lang("signaterror"), MsgBoxStyle.OkOnly, null);
                            errore = true;
                        }

                        if (output.Contains("error:"))
                        {
                            Interaction.MsgBox(nomeoriginale + estensione + " :" + lang("generror") + " - N. 2", MsgBoxStyle.OkOnly, null);
                            errore = true;
                        }
                        // Where the output path equals the input path, this check passes because
                        // the input already existed.
                        if (CheckBox4.Checked)
                        {
                            if (!System.IO.File.Exists(exefolder + nomesis + estensione))
                            {
                                Interaction.MsgBox(lang("generror"), MsgBoxStyle.OkOnly, null);
                                errore = true;
                            }
                        }
                        else
                        {
                            if (!System.IO.File.Exists(percorsofirmato))
                            {
                                Interaction.MsgBox(lang("generror"), MsgBoxStyle.OkOnly, null);
                                errore = true;
                            }
                        }
                        // The original is deleted only when this file had no error and the signed
                        // file is at a different full path, so signing in place never deletes the
                        // result.
                        if (CheckBox2.Checked)
                        {
                            // signed in place (same name, same folder): the original is the signed file
                            if (!errore && Path.GetFullPath(ListBox1.Items[k].ToString()) != Path.GetFullPath(CheckBox4.Checked ? exefolder + nomesis + estensione : percorsofirmato))
                            {
                                if (System.IO.File.Exists(ListBox1.Items[k].ToString()))
                                    System.IO.File.Delete(ListBox1.Items[k].ToString());
                                else
                                {
                                    Interaction.MsgBox(nomeoriginale + estensione + " :" + lang("impoxel"), MsgBoxStyle.OkOnly, null);
                                }
                            }
                        }
                        // A failed file does not stop the loop; the remaining files are still
                        // signed.
                        if (errore)
                            errori = true;


                    }
                    // The queue is cleared only when every file succeeded, so after any failure
                    // all files stay listed for another attempt.
                    if (!errori)
                    {
                        ListBox1.Items.Clear();
                        Interaction.MsgBox(lang("successcert"), MsgBoxStyle.OkOnly, null);
                    }
                }

            }
        }



        private void Button2_Click(System.Object sender, System.EventArgs e)
        {
            int i;
            try
            {
                // The last filter entry takes its label from the language file.
                OpenFileDialog1.Filter = "SIS/SISX (*.sis *.sisx)|*.sis;*.sisx|SIS (*.sis)|*.sis|SISX (*.sisx)|*.sisx|" + lang("tuttifile") + " (*.*)|*.*";
                OpenFileDialog1.Multiselect = true;
                if (OpenFileDialog1.ShowDialog() == DialogResult.OK)
                {
                    // Every selected name is appended, including names already in the queue.
                    var loopTo = OpenFileDialog1.FileNames.Length - 1;
                    for (i = 0; i <= loopTo; i++)
                        ListBox1.Items.Add(OpenFileDialog1.FileNames[i]);
                }
            }
            catch (Exception)
            {
                Interaction.MsgBox(lang("erropening"), MsgBoxStyle.OkOnly, null);
            }
        }

        private void Button4_Click_1(System.Object sender, System.EventArgs e)
        {
            // timer is reset here, along with the progress flags below, so the browser sequence
            // restarts from the beginning.
            TopMost = true;
            timer = 0;
            string keys;
            StreamReader sre;
            if (TextBox2.Text.Trim().CompareTo("") == 0)
            {
                Interaction.MsgBox(lang("userobb"), MsgBoxStyle.Information, null);
            }
            else if (TextBox3.Text.Trim().CompareTo("") == 0)
            {
                Interaction.MsgBox(lang("passobb"), MsgBoxStyle.Information, null);
            }
            else if (Operators.ConditionalCompareObjectEqual(profilix.SelectedItem, "", false))
            {
                Interaction.MsgBox(lang("selectprofile"), MsgBoxStyle.Critical, null);
            }
            else
            {
                // presenta e memorizza in user.txt
                try
                {
                    keys = "";
                    if (System.IO.File.Exists(exefolder + "user.txt"))
                    {
                        sre = new StreamReader(exefolder + "user.txt");
                        keys = sre.ReadToEnd();
                        sre.Close();
                    }
                    // This is a plain substring test: a "user,pass" pair that appears inside a
                    // longer line also counts as already stored. Read or write errors are ignored,
                    // and the INI is still written below.
                    if (!keys.Contains(TextBox2.Text + "," + TextBox3.Text))
                        System.IO.File.AppendAllText(exefolder + "user.txt", TextBox2.Text + "," + TextBox3.Text + Environment.NewLine);
                }
                catch (Exception)
                {
                }
                // scrive in ini
                INIAccess.INIWrite(sPath, "Personal", "user", TextBox2.Text);
                INIAccess.INIWrite(sPath, "Personal", "pass", TextBox3.Text);
                // The login is saved before this check, so it is kept even when no profile exists
                // yet.
                if (Operators.ConditionalCompareObjectLess(searchprofile(), 1, false))
                {
                    Interaction.MsgBox(lang("firstcreate"), MsgBoxStyle.Critical, null);
                }
                else
                {
                    WebBrowser1.Navigate("https://www.symbiansigned.com/app/page");
                    statox.Text = Conversions.ToString(lang("aprohome"));
                    // ok and ok2 are cleared so the browser steps run again from the first page.
                    ProgressBar1.Value = 10;
                    ok = false;
                    ok2 = false;
                }
            }
        }

        private void Form1_Load(System.Object sender, System.EventArgs e)
        {
            string a;
            string b;
            Random rnd;


            label33.Text = "";

            // The window's designer Text serves as a format string, with {0} and {1} replaced by
            // the major and minor version.
            Text = string.Format(Text, MyProject.Application.Info.Version.Major, MyProject.Application.Info.Version.Minor);


            Timer1.Interval = 2000;

            WebBrowser1.ScriptErrorsSuppressed = true;
            WebBrowser2.Visible = false;

            AllowDrop = true;

            if (!System.IO.Directory.Exists(exefolder + "lang"))
            {
                try
                {
                    System.IO.Directory.CreateDirectory(exefolder + "lang\\");
                }
                catch (Exception)
                {
                }
            }
            a = INIAccess.INIRead(sPath, "Language", "current").Trim();
            // The single | evaluates both sides. An empty or missing saved language falls back to
            // the first file in lang, which is written to the INI and then read back.
            if (a.CompareTo("") == 0 | !System.IO.File.Exists(exefolder + "lang/" + a))
            {
                // The "null" string from firstlang means the lang folder is empty, so the program
                // cannot show any texts and closes.
                if (Operators.ConditionalCompareObjectEqual(firstlang(), "null", false))
                {
                    Interaction.MsgBox("There isn't any language file in GenialSiS folder\\lang. Please check and try again.", MsgBoxStyle.OkOnly, null);
                    Close();
                    return;
                }
                INIAccess.INIWrite(sPath, "Language", "current", Conversions.ToString(firstlang()));
                a = INIAccess.INIRead(sPath, "Language", "current").Trim();
            }
            if (!System.IO.File.Exists(exefolder + "lang\\" + a))
            {
                Interaction.MsgBox("Language file " + a.Trim() + " not found!", MsgBoxStyle.Critical, null);
                Close();
            }
            else
            {

                // readimpo fills the fields before readformlang translates them, and readlang
                // fills the list before the current language is selected in it.
                readimpo();
                readlang();
                readformlang();
                readprofile();
                readprofilex();

                // l'utente ha scelto una lingua?
                language.SelectedItem = currentlang;

                // migrazione da versioni precedenti
                try
                {
                    // The source paths are relative to the current directory, not exefolder. All
                    // four moves share one try, so if profiles\default is missing or a target
                    // already exists, the first failure skips the remaining moves.
                    if (System.IO.File.Exists("genialcert.csr"))
                        System.IO.File.Move("genialcert.csr", exefolder + "profiles\\default\\genialcert.csr");
                    if (System.IO.File.Exists("genialcert.cer"))
                        System.IO.File.Move("genialcert.cer", exefolder + "profiles\\default\\genialcert.cer");
                    if (System.IO.File.Exists("genialcert.key"))
                        System.IO.File.Move("genialcert.key", exefolder + "profiles\\default\\genialcert.key");
                    if (System.IO.File.Exists("chiave.txt"))
                        System.IO.File.Move("chiave.txt", exefolder + "profiles\\default\\chiave.txt");
                }
                catch (Exception)
                {
                }

                // caricamento spunte
                if (INIAccess.INIRead(sPath, "Personal", "checkbox2").Trim().Contains("True"))
                    CheckBox2.CheckState = CheckState.Checked;
                else if (INIAccess.INIRead(sPath, "Personal", "checkbox2").Trim().Contains("False"))
                    CheckBox2.CheckState = CheckState.Unchecked;
                else
                {
                    CheckBox2.CheckState = CheckState.Unchecked;
                }

                if (INIAccess.INIRead(sPath, "Personal", "checkbox3").Trim().Contains("True"))
                    CheckBox3.CheckState = CheckState.Checked;
                else if (INIAccess.INIRead(sPath, "Personal", "checkbox3").Trim().Contains("False"))
                    CheckBox3.CheckState = CheckState.Unchecked;
                else
                {
                    CheckBox3.CheckState = CheckState.Checked;
                }

                if (INIAccess.INIRead(sPath, "Personal", "checkbox4").Trim().Contains("True"))
                    CheckBox4.CheckState = CheckState.Checked;
                else if (INIAccess.INIRead(sPath, "Personal", "checkbox4").Trim().Contains("False"))
                    CheckBox4.CheckState = CheckState.Unchecked;
                else
                {
                    CheckBox4.CheckState = CheckState.Unchecked;
                }

                if (INIAccess.INIRead(sPath, "Personal", "autoupdate").Trim().Contains("True"))
                    autoupdate.CheckState = CheckState.Checked;
                else if (INIAccess.INIRead(sPath, "Personal", "autoupdate").Trim().Contains("False"))
                    autoupdate.CheckState = CheckState.Unchecked;
                else
                {
                    autoupdate.CheckState = CheckState.Checked;
                }




                // See if something was passed on the command line
                if (MyProject.Application.CommandLineArgs.Count > 0)
                {
                    b = MyProject.Application.CommandLineArgs[0];
                    // One argument signs with "nn" as the profile. Two arguments set the profile
                    // paths from the second one first. With more than two, nothing is signed. In
                    // every case the window closes afterwards without checking for updates.
                    if (MyProject.Application.CommandLineArgs.Count == 1)
                        certifica(b, "nn");
                    if (MyProject.Application.CommandLineArgs.Count == 2)
                    {
                        keyperc = "profiles\\" + MyProject.Application.CommandLineArgs[1] + "\\genialcert.key";
                        cerperc = "profiles\\" + MyProject.Application.CommandLineArgs[1] + "\\genialcert.cer";
                        chiaveper = "profiles\\" + MyProject.Application.CommandLineArgs[1] + "\\chiave.txt";
                        csrperc = "profiles\\" + MyProject.Application.CommandLineArgs[1] + "\\genialcert.csr";
                        certifica(b, MyProject.Application.CommandLineArgs[1]);
                    }
                    Close();
                    update = false;// arg a riga di comando
                }
                else
                {
                    update = true; // no
                }


                if (update)
                {
                    if (autoupdate.Checked) // utente vuole spuntato
                    {

                        // The update check runs only when autoupdate is ticked and a connection is
                        // found.
                        if (ConnectionState.ConnessioneInternet()) // me ne accerto
                        { // tutto ok

                            // aggiorna controllo della versione, con numero casuale variabile
                            rnd = new Random();
                            WebBrowser2.Navigate("http://updates.example/genialsis/ver.php?v=" + Conversions.ToString(MyProject.Application.Info.Version.Major) + "." + Conversions.ToString(MyProject.Application.Info.Version.Minor) + "&lang=" + currentlang + "&rnd=" + Conversions.ToString(rnd.Next()));

                        }



                    }
                    else
                    {
                        update = false;
                    }
                }


                // imposto il form non ridimensionabile...
                FormBorderStyle = FormBorderStyle.FixedSingle;

                updatebanner();
            }
        }



        /// <summary>
        /// Shows the banner browser only when a connection is found and clears the label otherwise.
        /// The return value is always null.
        /// </summary>
        public object updatebanner()
        {
            if (ConnectionState.ConnessioneInternet()) // c'è internet up
            {
                Label36.Text = "Sponsored By";
                WebBrowser3.Navigate("http://updates.example/genialsis/sponsor.php?lang=" + currentlang);
                WebBrowser3.Visible = true;
            }
            else // no internet, down
            {
                WebBrowser3.Visible = false;
                Label36.Text = "";
            }

            return default;
        }
    }
}
