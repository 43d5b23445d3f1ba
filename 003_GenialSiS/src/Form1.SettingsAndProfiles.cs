/*
 * Keeps the window's settings in the INI file at sPath and keeps signing profiles as folders under
 * exefolder's profiles folder. readimpo and writeimpo move values between that INI and the
 * controls, and writeimpo also points keyperc, cerperc, chiaveper and csrperc at the chosen
 * profile's files, which signing reads later. readlang, readformlang and firstlang work on the
 * files in the lang folder, while readprofile and readprofilex fill the two profile lists from one
 * shared routine. Button1_Click creates a profile folder by running makekeys.exe twice and then
 * refreshes both lists.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Security.Cryptography;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace GenialSiS
{
    public partial class Form1 : System.Windows.Forms.Form
    {
        /// <summary>
        /// Reads genialsis.ini's saved choices back into the form (the first time only, so that a
        /// later lang() call leaves what the user typed) and returns the current language file.
        /// </summary>
        public object readimpo()
        {
            // currentlang is refreshed on every call, not only the first, so a language saved by
            // writeimpo is used by the next readformlang.
            currentlang = INIAccess.INIRead(sPath, "Language", "current").Trim();
            if (!fatto)
            {
                // The flag is set before the fields are filled, so every later call skips this
                // block and only returns the language path.
                fatto = true;
                TextBox2.Text = INIAccess.INIRead(sPath, "Personal", "user").Trim();
                TextBox3.Text = INIAccess.INIRead(sPath, "Personal", "pass").Trim();
                imeios.Text = INIAccess.INIRead(sPath, "OpenSigned", "imei").Trim();
                emailos.Text = INIAccess.INIRead(sPath, "OpenSigned", "email").Trim();
                var opa = INIAccess.INIRead(sPath, "Personal", "opa").Trim();
                // An empty value leaves the track bar and opacity as they are; a saved 80 gives
                // Opacity 80 / 100d = 0.8.
                if (opa != "")
                {
                    TrackBar1.Value = Conversions.ToInteger(opa);
                    Opacity = TrackBar1.Value / 100d;
                }
            }
            // exefolder is joined here without adding a separator, so it is expected to end in
            // one.
            return exefolder + "lang\\" + currentlang;
        }

        /// <summary>
        /// Saves the choices: language, the profiles chosen for signing and for the request, the
        /// Open Signed IMEI and e-mail. The signing files follow the chosen profile.
        /// </summary>
        public void writeimpo()
        {
            // With nothing selected, the value already saved is kept.
            if (language.SelectedItem != null)
                INIAccess.INIWrite(sPath, "Language", "current", language.SelectedItem.ToString());
            if (profili.SelectedItem != null)
            {
                INIAccess.INIWrite(sPath, "Personal", "profile", profili.SelectedItem.ToString());
                // These paths are relative and Button3_Click puts exefolder in front of them. If
                // no profile is selected, they keep their earlier values.
                keyperc = "profiles\\" + profili.SelectedItem + "\\genialcert.key";
                cerperc = "profiles\\" + profili.SelectedItem + "\\genialcert.cer";
                chiaveper = "profiles\\" + profili.SelectedItem + "\\chiave.txt";
                csrperc = "profiles\\" + profili.SelectedItem + "\\genialcert.csr";
            }
            if (profilix.SelectedItem != null)
                INIAccess.INIWrite(sPath, "Personal", "profilex", profilix.SelectedItem.ToString());
            // The IMEI and e-mail are written even when empty, so clearing a box also clears the
            // saved value.
            INIAccess.INIWrite(sPath, "OpenSigned", "imei", imeios.Text.Trim());
            INIAccess.INIWrite(sPath, "OpenSigned", "email", emailos.Text.Trim());
        }

        /// <summary>
        /// Lists only the bare file names, which is the same form that Language/current stores, so
        /// a saved name can be selected directly.
        /// </summary>
        public void readlang()
        {
            language.Items.Clear();
            foreach (var file in Directory.GetFiles(exefolder + "lang").OrderBy(f => f))
                language.Items.Add(Path.GetFileName(file));
        }

        /// <summary>Sets the texts of the window's controls from the language file's [Interface].</summary>
        public void readformlang()
        {
            // This call also fills the login and Open Signed fields if it is the first readimpo
            // call.
            var file = readimpo().ToString();
            // Recurses through every nested control, so controls inside containers are translated
            // too. The INI key is the control's Name.
            void texts(Control parent)
            {
                foreach (Control c in parent.Controls)
                {
                    var text = INIAccess.INIRead(file, "Interface", c.Name);
                    // An empty read leaves the designer's text in place.
                    if (text != "")
                        c.Text = text;
                    texts(c);
                }
            }
            texts(this);
        }

        public object firstlang()
        {
            var files = Directory.GetFiles(exefolder + "lang").OrderBy(f => f).ToArray();
            // Returns the string "null" when the folder has no files, and Form1_Load compares
            // against that string.
            return files.Length == 0 ? "null" : Path.GetFileName(files[0]);
        }

        public void readprofile()
        {
            readprofiles(profili, "profile");
        }

        public void readprofilex()
        {
            readprofiles(profilix, "profilex");
        }

        /// <summary>Lists the profile folders in list and picks the one saved under key.</summary>
        private void readprofiles(ComboBox list, string key)
        {
            // The list is cleared first so that repeated calls do not add duplicates.
            list.Items.Clear();
            if (Directory.Exists(exefolder + "profiles"))
                foreach (var folder in Directory.GetDirectories(exefolder + "profiles").OrderBy(f => f))
                    list.Items.Add(Path.GetFileName(folder));
            list.SelectedItem = INIAccess.INIRead(sPath, "Personal", key).Trim();
        }

        public int searchprofile()
        {
            // Counts the profile folders, or gives 0 when the profiles folder is missing.
            // Button4_Click_1 refuses to go on at 0.
            return Directory.Exists(exefolder + "profiles") ? Directory.GetDirectories(exefolder + "profiles").Length : 0;
        }

        /// <summary>
        /// Makes a certificate-request profile for the IMEI in str: a new key, encrypted with a
        /// random password kept in chiave.txt, its certificate genialcert.cer and the request
        /// genialcert.csr, by makekeys.exe.
        /// </summary>
        private void Button1_Click(object sender, EventArgs e)
        {
            // An empty IMEI and an IMEI that is not exactly 15 digits get different messages.
            if (Operators.CompareString(str.Text.Trim(), "", false) == 0)
                Interaction.MsgBox(lang("errimei"), Constants.vbCritical);
            else if (!Regex.Match(str.Text.Trim(), @"^[0-9]{15}$").Success)
                Interaction.MsgBox(lang("errnumimei"), Constants.vbCritical);
            else if (!File.Exists(exefolder + "makekeys.exe"))
                Interaction.MsgBox(lang("generror"), MsgBoxStyle.Critical);
            else
            {
                // InputBox returns an empty string on Cancel, and a blank name or Cancel ends the
                // handler without creating anything.
                var profilo = Interaction.InputBox(Conversions.ToString(lang("nomeprofilo")), "", "", -1, -1).Trim();
                if (profilo == "")
                    return;
                var folder = "profiles\\" + profilo + "\\";
                // An existing folder of the same name is reused, and its chiave.txt is overwritten
                // below.
                Directory.CreateDirectory(exefolder + folder);
                // The 16 random bytes become the key password through ByteArrayToString. The same
                // text is saved and is also passed to both makekeys.exe runs.
                var random = new byte[16];
                new RNGCryptoServiceProvider().GetBytes(random);
                var password = ByteArrayToString(random);
                File.WriteAllText(exefolder + folder + "chiave.txt", password);

                // A key and its self-signed certificate, then the request, with the IMEI as the name.
                var dname = " -dname \"CN=" + str.Text.Trim() + "\"";
                // The paths are relative because WorkingDirectory is set to exefolder below.
                var files = " \"" + folder + "genialcert.key\" \"" + folder + "genialcert.cer\"";
                // Runs makekeys.exe twice in this order: first to make the key and certificate,
                // then to make the request, using the same password, name, key and certificate.
                foreach (var arguments in new[] { "-cert -password " + password + dname + files,
                    "-req -password " + password + dname + files + " \"" + folder + "genialcert.csr\"" })
                {
                    var process = new Process();
                    process.StartInfo.FileName = exefolder + "makekeys.exe";
                    process.StartInfo.Arguments = arguments;
                    process.StartInfo.UseShellExecute = false;
                    process.StartInfo.CreateNoWindow = true;
                    process.StartInfo.RedirectStandardOutput = true;
                    process.StartInfo.WorkingDirectory = exefolder;
                    try
                    {
                        process.Start();
                        // Standard output is drained before waiting, so a full pipe cannot block
                        // the child process.
                        process.StandardOutput.ReadToEnd();
                        process.WaitForExit();
                    }
                    catch (Exception)
                    {
                        // Only a failure to start or to read stops the loop here. The exit code is
                        // not checked, and the result is judged by which files exist afterwards.
                        Interaction.MsgBox(lang("processerror"), MsgBoxStyle.OkOnly);
                        return;
                    }
                }
                // Both lists are refreshed so that the new profile folder appears in each.
                readprofile();
                readprofilex();
                // The run counts as a success only if all three of genialcert.key, .cer and .csr
                // were written.
                if (new[] { "key", "cer", "csr" }.All(x => File.Exists(exefolder + folder + "genialcert." + x)))
                    Interaction.MsgBox(lang("completed"), MsgBoxStyle.Information);
                else
                    Interaction.MsgBox(lang("generror"), MsgBoxStyle.Critical);
            }
        }
    }
}
