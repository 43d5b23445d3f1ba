/*
 * Exposes the form's controls through properties whose setters move event handlers from the old
 * control to the new one, and signs a package file by running a command-line signing tool.
 * certifica checks that the tool, key and certificate exist under exefolder and reads an optional
 * password line. It then builds the output name from the input name and an optional profile, runs
 * the tool with redirected streams, and matches the tool's output text to choose an error message
 * or success. On success it may delete the source file, then closes the form. lang fetches
 * localized strings through INIAccess, using readimpo's result.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Text;
using System.Text.RegularExpressions;
using System.Windows.Forms;

using Microsoft.VisualBasic;

namespace GenialSiS
{
	public partial class Form1: System.Windows.Forms.Form
	{
		/// <summary>
		/// Labels have no handlers, so the setter only stores the field. MethodImpl Synchronized on
		/// an instance setter locks the form instance for the assignment, and DebuggerNonUserCode
		/// lets the debugger step over both accessors.
		/// </summary>
		internal virtual Label Label31
		{
			[DebuggerNonUserCode()]
			get
            {
                return _Label31;
			} [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode()]
			set
            {
                _Label31 = value;
			}

		}
		/// <summary>
		/// The setter detaches Click and SelectedIndexChanged from the old combo box before storing
		/// the new one and attaching them to it. Reassigning therefore never leaves a handler
		/// subscribed twice or left on a discarded control, and assigning null leaves nothing
		/// hooked.
		/// </summary>
		internal virtual ComboBox profilix
		{
			[DebuggerNonUserCode()]
			get
            {
                return _profilix;
			} [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode()]
			set
            {
                // The null check matters on the first assignment, when no previous control exists
                // to unhook.
                if (_profilix != null) {
                    _profilix.Click -= profilix_Click;
                    _profilix.SelectedIndexChanged -= profilix_SelectedIndexChanged;
                }

                _profilix = value;
                if (_profilix != null) {
                    _profilix.Click += profilix_Click;
                    _profilix.SelectedIndexChanged += profilix_SelectedIndexChanged;
                }
			}
		}
		internal virtual Label Label32
		{
			[DebuggerNonUserCode()]
			get
            {
                return _Label32;
			} [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode()]
			set
            {
                _Label32 = value;
			}

		}
		/// <summary>
		/// The same detach-then-attach order applies to the Tick handler, so swapping timers never
		/// leaves a stopped timer driving Timer2_Tick.
		/// </summary>
		internal virtual Timer Timer2
		{
			[DebuggerNonUserCode()]
			get
            {
                return _Timer2;
			} [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode()]
			set
            {
                if (_Timer2 != null) {
                    _Timer2.Tick -= Timer2_Tick;
                }

                _Timer2 = value;
                if (_Timer2 != null) {
                    _Timer2.Tick += Timer2_Tick;
                }
			}
		}
		internal virtual Label Label35
		{
			[DebuggerNonUserCode()]
			get
            {
                return _Label35;
			} [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode()]
			set
            {
                _Label35 = value;
			}

		}
		internal virtual Label Label34
		{
			[DebuggerNonUserCode()]
			get
            {
                return _Label34;
			} [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode()]
			set
            {
                _Label34 = value;
			}

		}
		internal virtual Label Label17
		{
			[DebuggerNonUserCode()]
			get
            {
                return _Label17;
			} [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode()]
			set
            {
                _Label17 = value;
			}

		}
		internal virtual ToolStripStatusLabel Label11
		{
			[DebuggerNonUserCode()]
			get
            {
                return _Label11;
			} [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode()]
			set
            {
                _Label11 = value;
			}

		}
		internal virtual Label Label30
		{
			[DebuggerNonUserCode()]
			get
            {
                return _Label30;
			} [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode()]
			set
            {
                _Label30 = value;
			}

		}
		/// <summary>
		/// CheckedChanged follows the checkbox instance, so autoupdate_CheckedChanged fires only
		/// for the control currently stored here.
		/// </summary>
		internal virtual CheckBox autoupdate
		{
			[DebuggerNonUserCode()]
			get
            {
                return _autoupdate;
			} [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode()]
			set
            {
                if (_autoupdate != null) {
                    _autoupdate.CheckedChanged -= autoupdate_CheckedChanged;
                }

                _autoupdate = value;
                if (_autoupdate != null) {
                    _autoupdate.CheckedChanged += autoupdate_CheckedChanged;
                }
			}
		}
		/// <summary>
		/// DocumentCompleted is moved with the browser instance; a replaced browser stops calling
		/// WebBrowser3_DocumentCompleted.
		/// </summary>
		internal virtual WebBrowser WebBrowser3
		{
			[DebuggerNonUserCode()]
			get
            {
                return _WebBrowser3;
			} [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode()]
			set
            {
                if (_WebBrowser3 != null) {
                    _WebBrowser3.DocumentCompleted -= WebBrowser3_DocumentCompleted;
                }

                _WebBrowser3 = value;
                if (_WebBrowser3 != null) {
                    _WebBrowser3.DocumentCompleted += WebBrowser3_DocumentCompleted;
                }
			}
		}
		/// <summary>
		/// Like profilix, both Click and SelectedIndexChanged are moved together, so the two
		/// handlers always follow the same control.
		/// </summary>
		internal virtual ComboBox userlist
		{
			[DebuggerNonUserCode()]
			get
            {
                return _userlist;
			} [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode()]
			set
            {
                if (_userlist != null) {
                    _userlist.Click -= userlist_Click;
                    _userlist.SelectedIndexChanged -= userlist_SelectedIndexChanged;
                }

                _userlist = value;
                if (_userlist != null) {
                    _userlist.Click += userlist_Click;
                    _userlist.SelectedIndexChanged += userlist_SelectedIndexChanged;
                }
			}
		}
		internal virtual Button Button12
		{
			[DebuggerNonUserCode()]
			get
            {
                return _Button12;
			} [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode()]
			set
            {
                if (_Button12 != null) {
                    _Button12.Click -= Button12_Click;
                }

                _Button12 = value;
                if (_Button12 != null) {
                    _Button12.Click += Button12_Click;
                }
			}
		}
		internal virtual Button Button13
		{
			[DebuggerNonUserCode()]
			get
            {
                return _Button13;
			} [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode()]
			set
            {
                if (_Button13 != null) {
                    _Button13.Click -= Button13_Click;
                }

                _Button13 = value;
                if (_Button13 != null) {
                    _Button13.Click += Button13_Click;
                }
			}
		}
		internal virtual ToolStrip ToolStrip1
		{
			[DebuggerNonUserCode()]
			get
            {
                return _ToolStrip1;
			} [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode()]
			set
            {
                _ToolStrip1 = value;
			}

		}
		/// <summary>
		/// Status text written throughout the certificate request flow with localized strings from
		/// lang.
		/// </summary>
		internal virtual ToolStripLabel statox
		{
			[DebuggerNonUserCode()]
			get
            {
                return _statox;
			} [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode()]
			set
            {
                _statox = value;
			}

		}
		/// <summary>
		/// Countdown text cleared to an empty string whenever Timer2 is stopped and ora2 reset.
		/// </summary>
		internal virtual ToolStripLabel label33
		{
			[DebuggerNonUserCode()]
			get
            {
                return _label33;
			} [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode()]
			set
            {
                _label33 = value;
			}

		}
		/// <summary>
		/// Progress is set to fixed steps by the request flow, from 0 on failure up to 100 after
		/// the download is requested.
		/// </summary>
		internal virtual ToolStripProgressBar ProgressBar1
		{
			[DebuggerNonUserCode()]
			get
            {
                return _ProgressBar1;
			} [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode()]
			set
            {
                _ProgressBar1 = value;
			}

		}
		internal virtual PictureBox PictureBox1
		{
			[DebuggerNonUserCode()]
			get
            {
                return _PictureBox1;
			} [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode()]
			set
            {
                if (_PictureBox1 != null) {
                    _PictureBox1.Click -= PictureBox1_Click_1;
                }

                _PictureBox1 = value;
                if (_PictureBox1 != null) {
                    _PictureBox1.Click += PictureBox1_Click_1;
                }
			}
		}
		internal virtual Label Label36
		{
			[DebuggerNonUserCode()]
			get
            {
                return _Label36;
			} [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode()]
			set
            {
                _Label36 = value;
			}

		}
		internal virtual PictureBox PictureBox2
		{
			[DebuggerNonUserCode()]
			get
            {
                return _PictureBox2;
			} [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode()]
			set
            {
                if (_PictureBox2 != null) {
                    _PictureBox2.Click -= PictureBox2_Click;
                }

                _PictureBox2 = value;
                if (_PictureBox2 != null) {
                    _PictureBox2.Click += PictureBox2_Click;
                }
			}
		}
		internal virtual TabPage TabPage6
		{
			[DebuggerNonUserCode()]
			get
            {
                return _TabPage6;
			} [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode()]
			set
            {
                _TabPage6 = value;
			}

		}
		internal virtual Button Button17
		{
			[DebuggerNonUserCode()]
			get
            {
                return _Button17;
			} [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode()]
			set
            {
                if (_Button17 != null) {
                    _Button17.Click -= Button17_Click;
                }

                _Button17 = value;
                if (_Button17 != null) {
                    _Button17.Click += Button17_Click;
                }
			}
		}
		internal virtual Button Button18
		{
			[DebuggerNonUserCode()]
			get
            {
                return _Button18;
			} [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode()]
			set
            {
                if (_Button18 != null) {
                    _Button18.Click -= Button18_Click;
                }

                _Button18 = value;
                if (_Button18 != null) {
                    _Button18.Click += Button18_Click;
                }
			}
		}
		internal virtual Button Button19
		{
			[DebuggerNonUserCode()]
			get
            {
                return _Button19;
			} [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode()]
			set
            {
                if (_Button19 != null) {
                    _Button19.Click -= Button19_Click;
                }

                _Button19 = value;
                if (_Button19 != null) {
                    _Button19.Click += Button19_Click;
                }
			}
		}
		internal virtual Button Button16
		{
			[DebuggerNonUserCode()]
			get
            {
                return _Button16;
			} [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode()]
			set
            {
                if (_Button16 != null) {
                    _Button16.Click -= Button16_Click;
                }

                _Button16 = value;
                if (_Button16 != null) {
                    _Button16.Click += Button16_Click;
                }
			}
		}
		/// <summary>
		/// Holds the file paths for the open-signing flow; Button19 adds entries, Button18 removes
		/// the selected one and Button17 clears them all.
		/// </summary>
		internal virtual ListBox ListBox2
		{
			[DebuggerNonUserCode()]
			get
            {
                return _ListBox2;
			} [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode()]
			set
            {
                _ListBox2 = value;
			}

		}
		/// <summary>
		/// Unlike the other buttons here, this setter attaches no Click handler, so assigning
		/// Button20 wires nothing.
		/// </summary>
		internal virtual Button Button20
		{
			[DebuggerNonUserCode()]
			get
            {
                return _Button20;
			} [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode()]
			set
            {
                _Button20 = value;
			}

		}
		/// <summary>
		/// Button21_Click is attached here, and its body is empty.
		/// </summary>
		internal virtual Button Button21
		{
			[DebuggerNonUserCode()]
			get
            {
                return _Button21;
			} [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode()]
			set
            {
                if (_Button21 != null) {
                    _Button21.Click -= Button21_Click;
                }

                _Button21 = value;
                if (_Button21 != null) {
                    _Button21.Click += Button21_Click;
                }
			}
		}
		internal virtual Label Label37
		{
			[DebuggerNonUserCode()]
			get
            {
                return _Label37;
			} [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode()]
			set
            {
                _Label37 = value;
			}

		}
		/// <summary>
		/// Read by Button16_Click, which requires the trimmed text to be exactly 15 digits before
		/// the open-signing flow starts.
		/// </summary>
		internal virtual TextBox imeios
		{
			[DebuggerNonUserCode()]
			get
            {
                return _imeios;
			} [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode()]
			set
            {
                _imeios = value;
			}

		}
		internal virtual Label Label38
		{
			[DebuggerNonUserCode()]
			get
            {
                return _Label38;
			} [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode()]
			set
            {
                _Label38 = value;
			}

		}
		/// <summary>
		/// Its DocumentCompleted handler fills the open-signing form, so the subscription must
		/// follow whichever browser instance is stored here.
		/// </summary>
		internal virtual WebBrowser WebBrowser4
		{
			[DebuggerNonUserCode()]
			get
            {
                return _WebBrowser4;
			} [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode()]
			set
            {
                if (_WebBrowser4 != null) {
                    _WebBrowser4.DocumentCompleted -= WebBrowser4_DocumentCompleted;
                }

                _WebBrowser4 = value;
                if (_WebBrowser4 != null) {
                    _WebBrowser4.DocumentCompleted += WebBrowser4_DocumentCompleted;
                }
			}
		}
		/// <summary>
		/// Read by Button16_Click, which refuses to start while the trimmed text is empty.
		/// </summary>
		internal virtual TextBox emailos
		{
			[DebuggerNonUserCode()]
			get
            {
                return _emailos;
			} [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode()]
			set
            {
                _emailos = value;
			}

		}
		internal virtual Label Label39
		{
			[DebuggerNonUserCode()]
			get
            {
                return _Label39;
			} [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode()]
			set
            {
                _Label39 = value;
			}

		}
		/// <summary>
		/// Timer3_Tick finishes the open-signing form after the delay that
		/// WebBrowser4_DocumentCompleted starts.
		/// </summary>
		internal virtual Timer Timer3
		{
			[DebuggerNonUserCode()]
			get
            {
                return _Timer3;
			} [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode()]
			set
            {
                if (_Timer3 != null) {
                    _Timer3.Tick -= Timer3_Tick;
                }

                _Timer3 = value;
                if (_Timer3 != null) {
                    _Timer3.Tick += Timer3_Tick;
                }
			}
		}
		internal virtual Label Label41
		{
			[DebuggerNonUserCode()]
			get
            {
                return _Label41;
			} [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode()]
			set
            {
                _Label41 = value;
			}

		}
		internal virtual Label Label40
		{
			[DebuggerNonUserCode()]
			get
            {
                return _Label40;
			} [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode()]
			set
            {
                _Label40 = value;
			}

		}
		
		/// <summary>
		/// Certifica il nomefile ricevuto con i file pem letti
		/// </summary>
		/// <param name="nomefile">file da firmare</param>
		/// <param name="prof">profilo da aggiungere al nome del file firmato</param>
		/// <remarks>recupera o profilo</remarks>
		public void certifica(string nomefile, string prof = "nn")
		{
			string risposta;
			string avvisivarii;
			
			string[] variisis;
			string[] partisis;
			string nomeesis;
			string estensione;
			Process myProcess;
			int countarray;
			string percorso;
			// chiaveinser stays empty when no password file is found or it cannot be read, so the
			// tool's argument list then ends at the key path.
			string chiaveinser = "";
			
			percorso = "";
			StreamReader stream;
			StreamReader myErrorReader;
			StreamWriter myStreamWriter;
			StreamReader myStreamReader;
			int c;
			
			//CREIAMO IL PROCESS SIGNSIS

			
			if (! File.Exists(exefolder + "signsis.exe")) {
				// Prerequisites are checked in order and only the first missing file is reported;
				// the tool runs only when signsis.exe, the key file and the certificate file all
				// exist under exefolder.
				Interaction.MsgBox(lang("signsisexe"), MsgBoxStyle.Critical);
			} else if (! File.Exists(exefolder + keyperc)) {
				Interaction.MsgBox(lang("keyfile"), MsgBoxStyle.Critical);
			} else if (! File.Exists(exefolder + cerperc)) {
				Interaction.MsgBox(lang("cerfile"), MsgBoxStyle.Critical);
			} else {
				// The first line of the optional password file is trimmed and prefixed with a
				// space so it can be appended as a trailing argument. A file with no first line
				// still yields a single space, and any read error is swallowed, leaving
				// chiaveinser empty.
				try {
					if (File.Exists(exefolder + chiaveper)) {
						stream = new StreamReader(exefolder + chiaveper);
						chiaveinser = " " + (stream.ReadLine() ?? "").Trim();
						stream.Close();
					}
				} catch (Exception) {
				}
				
				// The tool runs without a window and with all three standard streams redirected.
				// Redirection requires UseShellExecute to be false.
				myProcess = new Process();
				myProcess.StartInfo.FileName = exefolder + "signsis.exe";
				myProcess.StartInfo.UseShellExecute = false;
				myProcess.StartInfo.CreateNoWindow = true;
				myProcess.StartInfo.RedirectStandardInput = true;
				myProcess.StartInfo.RedirectStandardOutput = true;
				myProcess.StartInfo.RedirectStandardError = true;
				// With exefolder as the working directory, the relative cerperc and keyperc paths
				// in the arguments resolve against exefolder, matching the File.Exists checks
				// above.
				myProcess.StartInfo.WorkingDirectory = exefolder;
				
				//verifichiamo se si tratta di un file .sis oppure sisx
				countarray = nomefile.Split('\\', '/').Length - 1;
				
				// countarray is the index of the last path segment, found by splitting on both
				// slash kinds. For example, C:\apps\game_unsigned.sisx splits into 3 parts, so
				// countarray is 2 and variisis[2] is the file name.
				variisis = nomefile.Split('\\', '/');
				
				// The test only requires .sis or .sisx somewhere in the name, in any case.
				// Regex.Split with a capture group keeps the matched extension as element 1.
				// Because .sisx is listed first, game.SISX splits into game, .SISX and an empty
				// string rather than matching .SIS and leaving X behind.
				if (Regex.Match(variisis[countarray], "(\\.sis|\\.sisx)", RegexOptions.IgnoreCase).Success) {
					partisis = Regex.Split(variisis[countarray], "(\\.sisx|\\.sis)", RegexOptions.IgnoreCase);
					
					estensione = partisis[1];
					
					nomeesis = partisis[0];
				} else {
					// A name without either extension is kept whole, and .sis is appended to the
					// output name.
					nomeesis = variisis[countarray];
					estensione = ".sis";
				}
				
				//Is the SIS file present.
				if (! File.Exists(nomefile)) {
					Interaction.MsgBox(lang("thefile") + " " + nomeesis + estensione + " " + lang("doesnotexists"), MsgBoxStyle.OkOnly);
				} else {
					//verifichiamo se il file è già firmato e lo sistemiamo per bene
					if (nomeesis.Contains("unsigned")) {
						// Output name rules: an unsigned in the name is replaced by signed,
						// otherwise _signed is appended, and any profile other than the default nn
						// is added after an underscore. For example, game_unsigned with profile
						// dev gives game_signed_dev, and game with nn gives game_signed.
						if (prof == "nn") {
							//Non c'è il profilo
							nomeesis = nomeesis.Replace("unsigned", "signed");
						} else {
							//abbiamo il profilo
							nomeesis = nomeesis.Replace("unsigned", "signed") + "_" + prof;
						}
					} else {
						if (prof == "nn") {
							//Non c'è il profilo
							nomeesis += "_signed";
						} else {
							//abbiamo il profilo
							nomeesis = nomeesis + "_signed_" + prof;
						}
					}
					
					//path and sistx file
					variisis = nomefile.Split('\\', '/');
					
					//recompose path
					percorso = "";
					
					// Rebuilds the directory from every segment before the file name, joined with
					// backslashes, so forward slashes in the input come out as backslashes. For a
					// bare file name the loop runs zero times, so the tool writes the output
					// relative to its working directory, exefolder.
					for (c = 0; c <= countarray - 1; c++) {
						percorso += variisis[c] + "\\";
					}
					
					percorso = percorso + nomeesis + estensione;
					
					// The arguments are the flags -o -s -v, then the quoted input, output,
					// certificate and key paths, then the optional password with its leading
					// space.
					myProcess.StartInfo.Arguments = "-o -s -v \"" + nomefile + "\" " + "\"" + percorso + "\" " + "\"" + cerperc + "\" " + "\"" + keyperc + "\"" + chiaveinser;
					try {
						// If the process cannot start, a message is shown and the method returns
						// before any stream is touched.
						myProcess.Start();
					} catch (Exception) {
						Interaction.MsgBox(lang("processerror"), MsgBoxStyle.OkOnly);
						return;
					}
					
					// Standard input is closed straight away, so any read the tool makes from it
					// reaches end of stream immediately.
					myStreamWriter = myProcess.StandardInput;
					myStreamWriter.AutoFlush = true;
					myStreamReader = myProcess.StandardOutput;
					myErrorReader = myProcess.StandardError;
					myStreamWriter.Close();
					
					// Standard error is drained asynchronously while standard output is read to
					// the end on this thread. Reading both pipes synchronously one after the other
					// can deadlock if the tool fills the pipe that is not being read.
					var avvisi = myErrorReader.ReadToEndAsync();
					risposta = myStreamReader.ReadToEnd();
					avvisivarii = avvisi.Result;
					
					// ReadToEnd returns only once the output pipe closes. The 5 second wait then
					// bounds the exit, and the process is killed if it is still running.
					if (! myProcess.WaitForExit(5000)) {
						myProcess.Kill();
					}
					
					myStreamReader.Close();
					myErrorReader.Close();
					myProcess.Close();
					
					// Success means none of these phrases appears in standard output; the first
					// phrase that matches decides the message. Both the signature-verification
					// text and bad password map to signaterror, and each failure sets the
					// form-wide errore flag.
					if (risposta.Contains("file I/O fault")) {
						Interaction.MsgBox(lang("errcertifing"), MsgBoxStyle.OkOnly);
						errore = true;
					} else if (risposta.Contains("is not a SIS file")) {
						Interaction.MsgBox(lang("isnotsis"), MsgBoxStyle.OkOnly);
						errore = true;
					} else if (risposta.Contains("Could not verify signature with known algorithm")) {
						Interaction.MsgBox(lang("signaterror"), MsgBoxStyle.OkOnly);
						errore = true;
					} else if (risposta.Contains("bad password")) {
						Interaction.MsgBox(lang("signaterror"), MsgBoxStyle.OkOnly);
						errore = true;
					} else {
						//all right
						if (CheckBox2.Checked) {
							//vogliamo eliminare il file originale?
							if (! errore && File.Exists(percorso)) {
								// The source file is deleted only when CheckBox2 is ticked, errore
								// is false and the output file exists. Because this method never
								// resets errore, a failure from an earlier call still blocks the
								// delete.
								if (File.Exists(nomefile)) {
									File.Delete(nomefile);
								} else {
									// Reached when the output exists but the source has vanished
									// since the earlier existence check.
									Interaction.MsgBox(nomeesis + estensione + " :" + lang("impoxel"), MsgBoxStyle.OkOnly);
								}
							}
						}
						// The form closes after every run whose output matched no error phrase,
						// whether or not a delete happened.
						Close();
					}
				}
			}
		}
		
		// FUNZIONI E SUBROUTINE
		
		private string ByteArrayToString(byte[] arrInput)
		{
			int i;
			// Each byte becomes two uppercase hex digits that are lower-cased at the end; for
			// example, {0x0A, 0xFF} gives 0aff. The builder's initial capacity is the byte count,
			// half the final length, so it may need to grow.
			System.Text.StringBuilder sOutput = new System.Text.StringBuilder(arrInput.Length);
			for (i = 0; i <= arrInput.Length - 1; i++) {
				sOutput.Append(arrInput[i].ToString("X2"));
			}
			return sOutput.ToString().ToLower();
		}
		
		public object lang(string Title)
		{
			// readimpo's result, trimmed, is INIRead's first argument, with section Strings and
			// the trimmed Title as key. The result is returned as object, so callers convert it
			// with Conversions.ToString or string concatenation.
			return INIAccess.INIRead(readimpo().ToString().Trim(), "Strings", Title.Trim());
		}
	}
	
}
