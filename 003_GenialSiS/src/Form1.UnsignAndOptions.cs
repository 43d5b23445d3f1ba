/*
 * Removes signatures from SIS/SISX packages and handles the main form's other options. It also
 * registers or removes a per-profile Explorer context-menu entry, saves checkbox and opacity
 * settings to the INI file at sPath, and keeps a list of user,password lines in user.txt. The
 * unsign handler runs signsis.exe once per listed file through a hidden cmd.exe with all three
 * streams redirected. It judges each result from the tool's output text and from whether the
 * expected output file exists. Handlers share form-level state such as exefolder, the errore flag
 * and the tick counters timer and ora2. After every add or delete, updateuser rebuilds the user
 * list from user.txt.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Diagnostics;
using System.IO;
using System.Text.RegularExpressions;
using System.Windows.Forms;

namespace GenialSiS
{
	public partial class Form1 : System.Windows.Forms.Form
	{
		/// <summary>
		/// Unsigns each path in ListBox1 in order. A missing source file or a failed process start
		/// aborts the rest of the batch. Other per-file problems only set errore and move on to the
		/// next file. The list is cleared and the completion message shown only when no file in the
		/// batch set errore.
		/// </summary>
		private void Button11_Click(object sender, EventArgs e)
		{
			Array folders = null;
			string extension = null;
			Array pathParts = null;
			string fileName = null;
			int index = 0;
			int lastIndex = 0;
			string outputPath = null;
			string keyOption = null;
			StreamReader keyReader = default(StreamReader);
			string command = null;
			int partIndex = 0;
			Array nameParts = null;
			string errorLine = null;
			string originalName = null;
			string output = null;
			StreamReader errorReader = default(StreamReader);
			StreamWriter inputWriter = default(StreamWriter);
			StreamReader outputReader = default(StreamReader);
			bool anyError = false;
			if ((ListBox1.Items.Count < 1))
			{
				Interaction.MsgBox(lang("selectafile"), MsgBoxStyle.Critical, null);
				return;
			}
			
			// The confirmation warns about deletion up front because CheckBox2 can delete the
			// source files later in the loop.
			if (Interaction.MsgBox(lang("deletesure") + "\r" + lang("areyousure"), MsgBoxStyle.YesNo, null) == MsgBoxResult.No)
			{
				return;
			}
			keyOption = "";
			outputPath = "";
			if ((ListBox1.Items.Count < 1))
			{
				Interaction.MsgBox(lang("selectafile"), MsgBoxStyle.Critical, null);
				return;
			}
			
			// exefolder is joined to file names with plain concatenation, so it has to end with a
			// path separator for these checks and the command line to work.
			if (!File.Exists(exefolder + "signsis.exe"))
			{
				Interaction.MsgBox(lang("signsisexe"), MsgBoxStyle.Critical, null);
				return;
			}
			
			if (!File.Exists(exefolder + keyperc))
			{
				Interaction.MsgBox(lang("keyfile"), MsgBoxStyle.Critical, null);
				return;
			}
			
			if (!File.Exists(exefolder + cerperc))
			{
				Interaction.MsgBox(lang("cerfile"), MsgBoxStyle.Critical, null);
				return;
			}
			
			try
			{
				// Optional extra text read from the chiaveper file, trimmed and prefixed with a
				// space. A read failure is swallowed and keyOption stays empty.
				if (File.Exists(exefolder + chiaveper))
				{
					keyReader = new StreamReader(exefolder + chiaveper);
					keyOption = " " + keyReader.ReadToEnd().Trim();
					keyReader.Close();
				}
				
			}
			catch (Exception)
			{
			}
			
			
			// With 3 items loopTo is 2, so indices 0, 1 and 2 are processed.
			int loopTo = checked(ListBox1.Items.Count - 1);
			for (index = 0; (index <= loopTo); index++)
			{
				// errore is reset for each file, while anyError collects the result across the
				// whole batch.
				errore = false;
				
				var process = new Process();
				process.StartInfo.FileName = "cmd.exe";
				process.StartInfo.UseShellExecute = false;
				process.StartInfo.CreateNoWindow = true;
				process.StartInfo.RedirectStandardInput = true;
				process.StartInfo.RedirectStandardOutput = true;
				process.StartInfo.RedirectStandardError = true;
				// The working directory matters in CheckBox4 mode: the output name is passed
				// without a folder, so signsis writes it here.
				process.StartInfo.WorkingDirectory = exefolder;
				try
				{
					process.Start();
				}
				catch (Exception)
				{
					Interaction.MsgBox(lang("processerror"), MsgBoxStyle.OkOnly, null);
					return;
				}
				
				
				inputWriter = process.StandardInput;
				inputWriter.AutoFlush = true;
				
				outputReader = process.StandardOutput;
				errorReader = process.StandardError;
				
				// Splitting on both separators handles either style. "C:\apps\game.sisx" gives 3
				// parts, so lastIndex is 2 and the name part is "game.sisx".
				lastIndex = checked(ListBox1.Items[index].ToString().Split('\\', '/').Length - 1);
				pathParts = ListBox1.Items[index].ToString().Split('\\', '/');
				if (Regex.Match(Conversions.ToString(pathParts.GetValue(lastIndex)), "(\\.sis|\\.sisx)", RegexOptions.IgnoreCase).Success)
				{
					// Regex.Split with a capturing group keeps the matched extension in the
					// result. "game.SISX" gives ["game", ".SISX", ""], so index 1 holds the
					// extension in its original case. The alternation tries .sisx first, so
					// ".sisx" is never cut as ".sis" plus "x".
					nameParts = Regex.Split(Conversions.ToString(pathParts.GetValue(lastIndex)), "(\\.sisx|\\.sis)", RegexOptions.IgnoreCase);
					extension = Conversions.ToString(nameParts.GetValue(1));
					fileName = Conversions.ToString(nameParts.GetValue(0));
				}
				else
				{
					// A name with no .sis/.sisx part is used whole, and ".sis" is appended for the
					// output file.
					fileName = Conversions.ToString(pathParts.GetValue(lastIndex));
					extension = ".sis";
				}
				
				
				if (!File.Exists(ListBox1.Items[index].ToString()))
				{
					Interaction.MsgBox(lang("thefile") + " " + fileName + extension + " " + lang("doesnotexists"), MsgBoxStyle.OkOnly, null);
					inputWriter.Close();
					process.Close();
					return;
				}
				
				
				// originalName keeps the source name for the error messages below, because
				// fileName is changed next.
				originalName = fileName;
				// A name containing "signed" becomes "unsigned" only when CheckBox3 is checked;
				// otherwise it keeps its name. Any other name gets "_unsigned", so "game" becomes
				// "game_unsigned.sisx".
				if (fileName.Contains("signed"))
				{
					if (CheckBox3.Checked)
					{
						fileName = fileName.Replace("signed", "unsigned");
					}
					
				}
				else
				{
					fileName = fileName + "_unsigned";
				}
				
				
				folders = ListBox1.Items[index].ToString().Split('\\', '/');
				outputPath = "";
				
				// Rebuilds the source folder from every part before the file name, each followed
				// by a backslash. "C:\apps\game.sisx" yields "C:\apps\".
				int loopTo1 = checked(lastIndex - 1);
				for (partIndex = 0; (partIndex <= loopTo1); partIndex++)
				{
					outputPath = outputPath + folders.GetValue(partIndex).ToString() + "\\";
				}
				
				outputPath = outputPath + fileName + extension;
				// CheckBox4 passes only the bare output name, so the file lands in exefolder.
				// Otherwise the full outputPath next to the source is used.
				if (CheckBox4.Checked)
				{
					command = "\"" + exefolder + "signsis.exe\" -o -u -v \"" + ListBox1.Items[index].ToString() + "\" \"" + fileName + extension + "\"" + Environment.NewLine;
				}
				else
				{
					command = "\"" + exefolder + "signsis.exe\" -o -u -v \"" + ListBox1.Items[index].ToString() + "\" \"" + outputPath + "\"" + Environment.NewLine;
				}
				
				
				inputWriter.Write(command);
				// Sending "exit" after the command makes cmd end, which lets the ReadToEnd calls
				// below reach end of stream.
				inputWriter.Write("exit" + Environment.NewLine);
				
				// Standard error is drained asynchronously while standard output is read
				// synchronously. This stops either pipe from filling up and blocking the child
				// process.
				var errorText = errorReader.ReadToEndAsync();
				
				output = outputReader.ReadToEnd();
				errorLine = errorText.Result;
				
				// Both streams have ended by now, so the process normally exits at once. The
				// 5-second cap and Kill cover a process that does not.
				if (!(process.WaitForExit(5000)))
					process.Kill();
				
				
				inputWriter.Close();
				outputReader.Close();
				errorReader.Close();
				process.Close();
				
				
				// Each known phrase in signsis output shows its own message and marks the file as
				// failed. More than one phrase can fire for the same file.
				if (output.Contains("file I/O fault"))
				{
					Interaction.MsgBox(originalName + extension + " :" + lang("errdecert"), MsgBoxStyle.OkOnly, null);
					errore = true;
				}
				
				if (output.Contains("is not a SIS file"))
				{
					Interaction.MsgBox(originalName + extension + " :" + lang("errdecertnotsis"), MsgBoxStyle.OkOnly, null);
					errore = true;
				}
				
				if (output.Contains("not signed"))
				{
					Interaction.MsgBox(originalName + extension + " :" + lang("alsigned"), MsgBoxStyle.OkOnly, null);
					errore = true;
				}
				
				// The output file's existence is checked in the same place the command wrote it. A
				// missing file counts as a failure even when no phrase matched.
				if (CheckBox4.Checked)
				{
					if (!File.Exists(exefolder + fileName + extension))
					{
						Interaction.MsgBox(lang("generror"), MsgBoxStyle.OkOnly, null);
						errore = true;
					}
					
				}
				else
				{
					if (!File.Exists(outputPath))
					{
						Interaction.MsgBox(lang("generror"), MsgBoxStyle.OkOnly, null);
						errore = true;
					}
					
				}
				
				// Example: with CheckBox3 cleared, "x_signed.sis" keeps its name in the same
				// folder, so both full paths are equal and the source is not deleted.
				if (CheckBox2.Checked)
				{
					// unsigned in place (same name, same folder): the original is the unsigned file
					if (!errore && Path.GetFullPath(ListBox1.Items[index].ToString()) != Path.GetFullPath(CheckBox4.Checked ? exefolder + fileName + extension : outputPath))
					{
						// If the source disappeared during the run, a message is shown but the
						// file is not counted as a failure.
						if (File.Exists(ListBox1.Items[index].ToString()))
						{
							File.Delete(ListBox1.Items[index].ToString());
						}
						else
						{
							Interaction.MsgBox(originalName + extension + " :" + lang("impoxel"), MsgBoxStyle.OkOnly, null);
						}
						
					}
					
				}
				
				if (errore)
					anyError = true;
				
			}
			
			if (!anyError)
			{
				ListBox1.Items.Clear();
				Interaction.MsgBox(lang("decomp"), MsgBoxStyle.OkOnly, null);
			}
		}
		
		private void Label20_Click(object sender, EventArgs e)
		{
		}
		
		/// <summary>
		/// Calls writeimpo first, then readformlang and updatebanner, so the form's texts and
		/// banner follow the newly selected language.
		/// </summary>
		private void language_SelectedIndexChanged(object sender, EventArgs e)
		{
			writeimpo();
			readformlang();
			updatebanner();
		}
		
		private void language_Click(object sender, EventArgs e)
		{
			readlang();
		}
		
		/// <summary>
		/// Opens the web page in the default browser through the shell.
		/// </summary>
		private void Label8_Click(object sender, EventArgs e)
		{
			Process.Start("http://www.maker.example");
		}
		
		/// <summary>
		/// Removes the selected profile's context-menu entries from HKEY_CLASSES_ROOT under .sis,
		/// .sisx and *. Each command subkey is removed before the menu key that holds it. The menu
		/// name comes from lang("certwith"), so removal only matches entries created while the same
		/// language was active.
		/// </summary>
		private void Button15_Click(object sender, EventArgs e)
		{
			string keyPath = null;
			string menuName = null;
			if (Operators.ConditionalCompareObjectEqual(profili.SelectedItem, "", false))
			{
				Interaction.MsgBox(lang("selectprofile"), MsgBoxStyle.Critical, null);
				return;
			}
			
			// "NT 6.0" in the version string identifies Windows Vista / Server 2008. On it, the
			// user must confirm before the registry is touched.
			if (Environment.OSVersion.VersionString.Contains("NT 6.0"))
			{
				if ((Interaction.MsgBox(lang("vista"), MsgBoxStyle.YesNo, null) == MsgBoxResult.No))
				{
					return;
				}
				
			}
			
			
			menuName = lang("certwith") + " (" + profili.SelectedItem + ")";
			
			keyPath = @".sis\shell\" + menuName + @"\command";
			objReg.DeleteSubKey(objReg.HkeyClassesRoot, keyPath);
			keyPath = @".sis\shell\" + menuName;
			objReg.DeleteSubKey(objReg.HkeyClassesRoot, keyPath);
			
			keyPath = @".sis\shell\" + menuName + @"\command";
			objReg.DeleteSubKey(objReg.HkeyClassesRoot, keyPath);
			keyPath = @".sis\shell\" + menuName;
			objReg.DeleteSubKey(objReg.HkeyClassesRoot, keyPath);
			
			keyPath = @".sisx\shell\" + menuName + @"\command";
			objReg.DeleteSubKey(objReg.HkeyClassesRoot, keyPath);
			keyPath = @".sisx\shell\" + menuName;
			objReg.DeleteSubKey(objReg.HkeyClassesRoot, keyPath);
			
			keyPath = @".sisx\shell\" + menuName + @"\command";
			objReg.DeleteSubKey(objReg.HkeyClassesRoot, keyPath);
			keyPath = @".sisx\shell\" + menuName;
			objReg.DeleteSubKey(objReg.HkeyClassesRoot, keyPath);
			
			keyPath = @"*\shell\" + menuName + @"\command";
			objReg.DeleteSubKey(objReg.HkeyClassesRoot, keyPath);
			
			keyPath = @".*\shell\" + menuName;
			objReg.DeleteSubKey(objReg.HkeyClassesRoot, keyPath);
			
			keyPath = @"*\shell\" + menuName + @"\command";
			objReg.DeleteSubKey(objReg.HkeyClassesRoot, keyPath);
			
			keyPath = @"*\shell\" + menuName;
			objReg.DeleteSubKey(objReg.HkeyClassesRoot, keyPath);
			
			
			Interaction.MsgBox(lang("completed"), MsgBoxStyle.Information, null);
		}
		
		/// <summary>
		/// Adds a context-menu entry for every file type ("*"). It runs this program with the
		/// clicked file and the profile name as two quoted arguments: for profile "Main" the
		/// command is the executable path followed by "%L" "Main". %L is the shell's long-path
		/// placeholder.
		/// </summary>
		private void Button14_Click(object sender, EventArgs e)
		{
			string keyPath = null;
			string menuName = null;
			if (Operators.ConditionalCompareObjectEqual(profili.SelectedItem, "", false))
			{
				Interaction.MsgBox(lang("selectprofile"), MsgBoxStyle.Critical, null);
				return;
			}
			
			
			if (Operators.ConditionalCompareObjectEqual(profili.SelectedItem, "", false))
			{
				Interaction.MsgBox(lang("selectprofile"), MsgBoxStyle.Critical, null);
				return;
			}
			
			if (!File.Exists(exefolder + "signsis.exe"))
			{
				Interaction.MsgBox(lang("signsisexe"), MsgBoxStyle.Critical, null);
				return;
			}
			
			if (!File.Exists(exefolder + keyperc))
			{
				Interaction.MsgBox(lang("keyfile"), MsgBoxStyle.Critical, null);
				return;
			}
			
			if (!File.Exists(exefolder + cerperc))
			{
				Interaction.MsgBox(lang("cerfile"), MsgBoxStyle.Critical, null);
				return;
			}
			
			if (Environment.OSVersion.VersionString.Contains("NT 6.0"))
			{
				if ((Interaction.MsgBox(lang("vista"), MsgBoxStyle.YesNo, null) == MsgBoxResult.No))
				{
					return;
				}
				
			}
			
			
			menuName = lang("certwith") + " (" + profili.SelectedItem + ")";
			
			// Keys are created one level at a time before the default value (empty value name) of
			// the command key is written.
			keyPath = @"*\shell";
			objReg.CreateSubKey(objReg.HkeyClassesRoot, keyPath);
			keyPath = @"*\shell\" + menuName;
			objReg.CreateSubKey(objReg.HkeyClassesRoot, keyPath);
			keyPath = @"*\shell\" + menuName + @"\command";
			objReg.CreateSubKey(objReg.HkeyClassesRoot, keyPath);
			objReg.WriteValue(objReg.HkeyClassesRoot, keyPath, "", Path.GetFullPath(Application.ExecutablePath) + " " + "\"%L\"" + " " + "\"" + profili.SelectedItem + "\"");
			
			
			Interaction.MsgBox(lang("completed"), MsgBoxStyle.Information, null);
		}
		
		/// <summary>
		/// The track bar value is a percentage: 80 gives Opacity 0.8, saved as "opa" under
		/// Personal.
		/// </summary>
		private void TrackBar1_Scroll_1(object sender, EventArgs e)
		{
			Opacity = TrackBar1.Value / 100d;
			INIAccess.INIWrite(sPath, "Personal", "opa", Conversions.ToString(TrackBar1.Value));
		}
		
		private void profili_SelectedIndexChanged(object sender, EventArgs e)
		{
			writeimpo();
		}
		
		private void profili_Click(object sender, EventArgs e)
		{
			readprofile();
		}
		
		private void CheckBox2_CheckedChanged(object sender, EventArgs e)
		{
			// Conversions.ToString saves the state as "True" or "False".
			INIAccess.INIWrite(sPath, "Personal", "checkbox2", Conversions.ToString(CheckBox2.Checked));
		}
		
		private void CheckBox4_CheckedChanged(object sender, EventArgs e)
		{
			INIAccess.INIWrite(sPath, "Personal", "checkbox4", Conversions.ToString(CheckBox4.Checked));
		}
		
		private void CheckBox3_CheckedChanged(object sender, EventArgs e)
		{
			INIAccess.INIWrite(sPath, "Personal", "checkbox3", Conversions.ToString(CheckBox3.Checked));
		}
		
		/// <summary>
		/// Counts ticks. On the second tick it stops and shows Form2 modally, owned by this form.
		/// The counter is reset so a later Start repeats the same delay.
		/// </summary>
		private void Timer1_Tick(object sender, EventArgs e)
		{
			timer = checked(timer + 1);
			if (timer == 2)
			{
				Timer1.Stop();
				My.MyProject.Forms.Form2.TextBox1.Focus();
				My.MyProject.Forms.Form2.ShowDialog(this);
				My.MyProject.Forms.Form2.TextBox1.Focus();
				timer = 0;
			}
		}
		
		private void profilix_SelectedIndexChanged(object sender, EventArgs e)
		{
			writeimpo();
		}
		
		private void profilix_Click(object sender, EventArgs e)
		{
			readprofilex();
		}
		
		/// <summary>
		/// Shows a countdown of 15 minus the ticks so far. At 15 ticks it submits the second form
		/// (index 1) of WebBrowser1's page and starts counting again. The timer itself keeps
		/// running; Form2 starts it after a captcha is sent.
		/// </summary>
		private void Timer2_Tick(object sender, EventArgs e)
		{
			ora2 = checked(ora2 + 1);
			label33.Text = Conversions.ToString(checked(15 - ora2));
			if (ora2 >= 15)
			{
				
				try
				{
					// Errors are ignored, such as when the page has not loaded or has fewer than
					// two forms.
					WebBrowser1.Document.Forms[1].InvokeMember("Submit");
				}
				catch (Exception)
				{
				}
				
				
				ora2 = 0;
				label33.Text = "0";
			}
			
		}
		
		private void autoupdate_CheckedChanged(object sender, EventArgs e)
		{
			INIAccess.INIWrite(sPath, "Personal", "autoupdate", Conversions.ToString(autoupdate.Checked));
		}
		
		private void PictureBox1_Click(object sender, EventArgs e)
		{
			Process.Start("http://www.sponsor.example");
		}
		
		/// <summary>
		/// If the banner page contains "nobanner", the banner browser is hidden and its label
		/// cleared.
		/// </summary>
		private void WebBrowser3_DocumentCompleted(object sender, WebBrowserDocumentCompletedEventArgs e)
		{
			if (WebBrowser3.DocumentText.Contains("nobanner"))
			{
				WebBrowser3.Visible = false;
				Label36.Text = "";
			}
			
		}
		
		/// <summary>
		/// The selected "user,pass" entry is split at commas. The first two parts are trimmed into
		/// TextBox2 and TextBox3 and saved to the INI file. An entry without a comma fails on index
		/// 1 and shows generror.
		/// </summary>
		private void userlist_SelectedIndexChanged(object sender, EventArgs e)
		{
			Array user = null;
			try
			{
				user = (Array)NewLateBinding.LateGet(userlist.SelectedItem, null, "Split", new object[] {","}, null, null, null);
				TextBox2.Text = Conversions.ToString(NewLateBinding.LateIndexGet(user, new object[] {0}, null)).Trim();
				TextBox3.Text = Conversions.ToString(NewLateBinding.LateIndexGet(user, new object[] {1}, null)).Trim();
				INIAccess.INIWrite(sPath, "Personal", "user", TextBox2.Text);
				INIAccess.INIWrite(sPath, "Personal", "pass", TextBox3.Text);
			}
			catch (Exception)
			{
				Interaction.MsgBox(lang("generror"), MsgBoxStyle.OkOnly, null);
			}
			
		}
		
		/// <summary>
		/// Rebuilds userlist from user.txt. Each non-blank line is added as its first two comma
		/// fields. A missing file leaves the list empty.
		/// </summary>
		public void updateuser()
		{
			userlist.Items.Clear();
			string list = "";
			try
			{
				if (File.Exists(exefolder + "user.txt"))
				{
					StreamReader reader = new StreamReader(exefolder + "user.txt");
					list = reader.ReadToEnd();
					reader.Close();
				}
				
			}
			catch (Exception)
			{
			}
			
			
			try
			{
				StreamReader reader;
				reader = new StreamReader(exefolder + "user.txt");
				string line = "";
				try
				{
					// ReadLine runs at least once. On an empty file it returns null, Trim throws,
					// and the inner catch ends reading with the list empty.
					do
					{
						line = reader.ReadLine();
						if (Operators.CompareString(line.Trim(), "", false) != 0)
						{
							// A line with more than two fields keeps only the first two. A line
							// with no comma throws here and stops reading the rest of the file.
							object user = line.Split(',');
							userlist.Items.Add(Operators.ConcatenateObject(Operators.ConcatenateObject(NewLateBinding.LateIndexGet(user, new object[] {0}, null), ","), NewLateBinding.LateIndexGet(user, new object[] {1}, null)));
						}
						
					} while (!(reader.Peek() == -1));
				}
				catch (Exception)
				{
				}
				finally
				{
					reader.Close();
				}
			}
			catch (Exception)
			{
			}
			
			try
			{
				// Re-selects the entry matching the user and password last saved to the INI file.
				string current = INIAccess.INIRead(sPath, "Personal", "user").Trim() + "," + INIAccess.INIRead(sPath, "Personal", "pass").Trim();
				userlist.SelectedItem = current;
			}
			catch (Exception)
			{
			}
			
		}
		
		private void userlist_Click(object sender, EventArgs e)
		{
			updateuser();
		}
		
		private void Button12_Click(object sender, EventArgs e)
		{
			int i = 0;
			string line = null;
			try
			{
				StreamReader sr = new StreamReader(exefolder + "user.txt");
				StreamWriter sw = new StreamWriter(exefolder + "temp.txt");
				do
				{
					i = checked(i + 1);
					line = sr.ReadLine();
					if ((i != userlist.SelectedIndex + 1))
						sw.WriteLine(line);
					
				} while (!(sr.Peek() == -1));
				sw.Close();
				sr.Close();
				
				// The old file is deleted before the rename because the target name must be free.
				FileSystem.Kill(exefolder + "user.txt");
				FileSystem.Rename(exefolder + "temp.txt", exefolder + "user.txt");
				
			}
			catch (Exception)
			{
				Interaction.MsgBox(lang("generror"), MsgBoxStyle.OkOnly, null);
			}
			
			
			updateuser();
			
			// Clears the leftover text once the last entry is gone.
			if (userlist.Items.Count < 1)
				userlist.Text = "";
			
		}
		
		/// <summary>
		/// Appends "user,pass" to user.txt unless that text already occurs in the file. This is a
		/// substring test, so an entry contained inside a longer line counts as present. The pair
		/// is saved as current either way, errors are ignored, and the list is refreshed.
		/// </summary>
		private void Button13_Click(object sender, EventArgs e)
		{
			string list = "";
			try
			{
				list = "";
				if (File.Exists(exefolder + "user.txt"))
				{
					StreamReader reader = new StreamReader(exefolder + "user.txt");
					list = reader.ReadToEnd();
					reader.Close();
				}
				
				if (!list.Contains(TextBox2.Text + "," + TextBox3.Text))
					File.AppendAllText(exefolder + "user.txt", TextBox2.Text + "," + TextBox3.Text + Environment.NewLine);
				
				INIAccess.INIWrite(sPath, "Personal", "user", TextBox2.Text);
				INIAccess.INIWrite(sPath, "Personal", "pass", TextBox3.Text);
				
			}
			catch (Exception)
			{
			}
			
			updateuser();
		}
		
		/// <summary>
		/// Opens a donation page in the default browser.
		/// </summary>
		private void PictureBox1_Click_1(object sender, EventArgs e)
		{
			Process.Start("https://www.paypal.com/cgi-bin/webscr?cmd=_xclick&business=donate%40maker%2eexample&item_name=GenialSiS&no_shipping=1&return=http%3a%2f%2fwww%2emaker%2eexample%2f&cn=Nota&tax=0&currency_code=EUR&lc=IT&bn=PP%2dDonationsBF&charset=UTF%2d8");
		}
		
		/// <summary>
		/// Opens the same donation page as PictureBox1_Click_1.
		/// </summary>
		private void PictureBox2_Click(object sender, EventArgs e)
		{
			Process.Start("https://www.paypal.com/cgi-bin/webscr?cmd=_xclick&business=donate%40maker%2eexample&item_name=GenialSiS&no_shipping=1&return=http%3a%2f%2fwww%2emaker%2eexample%2f&cn=Nota&tax=0&currency_code=EUR&lc=IT&bn=PP%2dDonationsBF&charset=UTF%2d8");
		}
	}
}
