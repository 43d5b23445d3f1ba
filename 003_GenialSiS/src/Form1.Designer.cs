using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;

namespace GenialSiS
{
    public partial class Form1 : System.Windows.Forms.Form
    {
        // The whole window: the six pages, the tool strip, the banner and the donate pictures.
        // Each control is set through its property, which wires its handlers.
        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            components = new Container();
            TabControl1 = new TabControl();
            TabPage3 = new TabPage();
            TabPage4 = new TabPage();
            TabPage1 = new TabPage();
            TabPage5 = new TabPage();
            TabPage6 = new TabPage();
            TabPage2 = new TabPage();
            Label14 = new Label();
            profili = new ComboBox();
            ListBox1 = new ListBox();
            Button2 = new Button();
            Button6 = new Button();
            Button7 = new Button();
            Button3 = new Button();
            Button11 = new Button();
            Label13 = new Label();
            Label4 = new Label();
            TextBox2 = new TextBox();
            Label5 = new Label();
            TextBox3 = new TextBox();
            userlist = new ComboBox();
            Button13 = new Button();
            Button12 = new Button();
            Label31 = new Label();
            profilix = new ComboBox();
            Label32 = new Label();
            Button4 = new Button();
            WebBrowser1 = new WebBrowser();
            Label1 = new Label();
            str = new TextBox();
            Button1 = new Button();
            Label17 = new Label();
            Label2 = new Label();
            key = new TextBox();
            Button8 = new Button();
            Label6 = new Label();
            csr = new TextBox();
            Button10 = new Button();
            Label15 = new Label();
            pwdkey = new TextBox();
            Button9 = new Button();
            Label16 = new Label();
            Label37 = new Label();
            imeios = new TextBox();
            Label38 = new Label();
            emailos = new TextBox();
            Label39 = new Label();
            ListBox2 = new ListBox();
            Button19 = new Button();
            Button18 = new Button();
            Button17 = new Button();
            Button16 = new Button();
            Button20 = new Button();
            Button21 = new Button();
            Label40 = new Label();
            Label41 = new Label();
            WebBrowser4 = new WebBrowser();
            Label18 = new Label();
            language = new ComboBox();
            Label3 = new Label();
            TrackBar1 = new TrackBar();
            CheckBox2 = new CheckBox();
            CheckBox3 = new CheckBox();
            CheckBox4 = new CheckBox();
            autoupdate = new CheckBox();
            debugx = new CheckBox();
            Button14 = new Button();
            Button15 = new Button();
            Button5 = new Button();
            Label9 = new Label();
            Label12 = new Label();
            Label10 = new Label();
            Label7 = new Label();
            Label8 = new Label();
            Label19 = new Label();
            Label20 = new Label();
            Label21 = new Label();
            Label22 = new Label();
            Label23 = new Label();
            Label24 = new Label();
            Label25 = new Label();
            Label26 = new Label();
            Label27 = new Label();
            Label28 = new Label();
            Label29 = new Label();
            Label30 = new Label();
            Label34 = new Label();
            Label35 = new Label();
            PictureBox1 = new PictureBox();
            WebBrowser2 = new WebBrowser();
            Label36 = new Label();
            WebBrowser3 = new WebBrowser();
            PictureBox2 = new PictureBox();
            ToolStrip1 = new ToolStrip();
            statox = new ToolStripLabel();
            label33 = new ToolStripLabel();
            ProgressBar1 = new ToolStripProgressBar();
            Label11 = new ToolStripStatusLabel();
            Timer1 = new Timer(components);
            Timer2 = new Timer(components);
            Timer3 = new Timer(components);
            OpenFileDialog1 = new OpenFileDialog();
            TabControl1.SuspendLayout();
            TabPage3.SuspendLayout();
            TabPage4.SuspendLayout();
            TabPage1.SuspendLayout();
            TabPage5.SuspendLayout();
            TabPage6.SuspendLayout();
            TabPage2.SuspendLayout();
            ToolStrip1.SuspendLayout();
            SuspendLayout();
            // 
            // TabControl1
            // 
            TabControl1.Controls.Add(TabPage3);
            TabControl1.Controls.Add(TabPage4);
            TabControl1.Controls.Add(TabPage1);
            TabControl1.Controls.Add(TabPage5);
            TabControl1.Controls.Add(TabPage6);
            TabControl1.Controls.Add(TabPage2);
            TabControl1.Location = new Point(4, 4);
            TabControl1.Name = "TabControl1";
            TabControl1.SelectedIndex = 0;
            TabControl1.Size = new Size(552, 326);
            TabControl1.TabIndex = 0;
            // 
            // TabPage3
            // 
            TabPage3.Controls.Add(Label14);
            TabPage3.Controls.Add(profili);
            TabPage3.Controls.Add(ListBox1);
            TabPage3.Controls.Add(Button2);
            TabPage3.Controls.Add(Button6);
            TabPage3.Controls.Add(Button7);
            TabPage3.Controls.Add(Button3);
            TabPage3.Controls.Add(Button11);
            TabPage3.Controls.Add(Label13);
            TabPage3.Location = new Point(4, 22);
            TabPage3.Name = "TabPage3";
            TabPage3.Padding = new Padding(3);
            TabPage3.Size = new Size(544, 300);
            TabPage3.TabIndex = 0;
            TabPage3.Text = "TabPage3";
            TabPage3.UseVisualStyleBackColor = true;
            // 
            // TabPage4
            // 
            TabPage4.Controls.Add(Label4);
            TabPage4.Controls.Add(TextBox2);
            TabPage4.Controls.Add(Label5);
            TabPage4.Controls.Add(TextBox3);
            TabPage4.Controls.Add(userlist);
            TabPage4.Controls.Add(Button13);
            TabPage4.Controls.Add(Button12);
            TabPage4.Controls.Add(Label31);
            TabPage4.Controls.Add(profilix);
            TabPage4.Controls.Add(Label32);
            TabPage4.Controls.Add(Button4);
            TabPage4.Controls.Add(WebBrowser1);
            TabPage4.Location = new Point(4, 22);
            TabPage4.Name = "TabPage4";
            TabPage4.Padding = new Padding(3);
            TabPage4.Size = new Size(544, 300);
            TabPage4.TabIndex = 1;
            TabPage4.Text = "TabPage4";
            TabPage4.UseVisualStyleBackColor = true;
            // 
            // TabPage1
            // 
            TabPage1.Controls.Add(Label1);
            TabPage1.Controls.Add(str);
            TabPage1.Controls.Add(Button1);
            TabPage1.Controls.Add(Label17);
            TabPage1.Location = new Point(4, 22);
            TabPage1.Name = "TabPage1";
            TabPage1.Padding = new Padding(3);
            TabPage1.Size = new Size(544, 300);
            TabPage1.TabIndex = 2;
            TabPage1.Text = "TabPage1";
            TabPage1.UseVisualStyleBackColor = true;
            // 
            // TabPage5
            // 
            TabPage5.Controls.Add(Label2);
            TabPage5.Controls.Add(key);
            TabPage5.Controls.Add(Button8);
            TabPage5.Controls.Add(Label6);
            TabPage5.Controls.Add(csr);
            TabPage5.Controls.Add(Button10);
            TabPage5.Controls.Add(Label15);
            TabPage5.Controls.Add(pwdkey);
            TabPage5.Controls.Add(Button9);
            TabPage5.Controls.Add(Label16);
            TabPage5.Location = new Point(4, 22);
            TabPage5.Name = "TabPage5";
            TabPage5.Padding = new Padding(3);
            TabPage5.Size = new Size(544, 300);
            TabPage5.TabIndex = 3;
            TabPage5.Text = "TabPage5";
            TabPage5.UseVisualStyleBackColor = true;
            // 
            // TabPage6
            // 
            TabPage6.Controls.Add(Label37);
            TabPage6.Controls.Add(imeios);
            TabPage6.Controls.Add(Label38);
            TabPage6.Controls.Add(emailos);
            TabPage6.Controls.Add(Label39);
            TabPage6.Controls.Add(ListBox2);
            TabPage6.Controls.Add(Button19);
            TabPage6.Controls.Add(Button18);
            TabPage6.Controls.Add(Button17);
            TabPage6.Controls.Add(Button16);
            TabPage6.Controls.Add(Button20);
            TabPage6.Controls.Add(Button21);
            TabPage6.Controls.Add(Label40);
            TabPage6.Controls.Add(Label41);
            TabPage6.Controls.Add(WebBrowser4);
            TabPage6.Location = new Point(4, 22);
            TabPage6.Name = "TabPage6";
            TabPage6.Padding = new Padding(3);
            TabPage6.Size = new Size(544, 300);
            TabPage6.TabIndex = 4;
            TabPage6.Text = "TabPage6";
            TabPage6.UseVisualStyleBackColor = true;
            // 
            // TabPage2
            // 
            TabPage2.Controls.Add(Label18);
            TabPage2.Controls.Add(language);
            TabPage2.Controls.Add(Label3);
            TabPage2.Controls.Add(TrackBar1);
            TabPage2.Controls.Add(CheckBox2);
            TabPage2.Controls.Add(CheckBox3);
            TabPage2.Controls.Add(CheckBox4);
            TabPage2.Controls.Add(autoupdate);
            TabPage2.Controls.Add(debugx);
            TabPage2.Controls.Add(Button14);
            TabPage2.Controls.Add(Button15);
            TabPage2.Controls.Add(Button5);
            TabPage2.Controls.Add(Label9);
            TabPage2.Controls.Add(Label12);
            TabPage2.Controls.Add(Label10);
            TabPage2.Controls.Add(Label7);
            TabPage2.Controls.Add(Label8);
            TabPage2.Controls.Add(Label19);
            TabPage2.Controls.Add(Label20);
            TabPage2.Controls.Add(Label21);
            TabPage2.Controls.Add(Label22);
            TabPage2.Controls.Add(Label23);
            TabPage2.Controls.Add(Label24);
            TabPage2.Controls.Add(Label25);
            TabPage2.Controls.Add(Label26);
            TabPage2.Controls.Add(Label27);
            TabPage2.Controls.Add(Label28);
            TabPage2.Controls.Add(Label29);
            TabPage2.Controls.Add(Label30);
            TabPage2.Controls.Add(Label34);
            TabPage2.Controls.Add(Label35);
            TabPage2.Controls.Add(PictureBox1);
            TabPage2.Controls.Add(WebBrowser2);
            TabPage2.Location = new Point(4, 22);
            TabPage2.Name = "TabPage2";
            TabPage2.Padding = new Padding(3);
            TabPage2.Size = new Size(544, 300);
            TabPage2.TabIndex = 5;
            TabPage2.Text = "TabPage2";
            TabPage2.UseVisualStyleBackColor = true;
            // 
            // Label14
            // 
            Label14.Location = new Point(8, 12);
            Label14.Name = "Label14";
            Label14.Size = new Size(80, 16);
            Label14.TabIndex = 1;
            Label14.Text = "Label14";
            // 
            // profili
            // 
            profili.DropDownStyle = ComboBoxStyle.DropDownList;
            profili.Location = new Point(90, 8);
            profili.Name = "profili";
            profili.Size = new Size(200, 21);
            profili.TabIndex = 2;
            // 
            // ListBox1
            // 
            ListBox1.AllowDrop = true;
            ListBox1.HorizontalScrollbar = true;
            ListBox1.Location = new Point(8, 40);
            ListBox1.Name = "ListBox1";
            ListBox1.Size = new Size(400, 212);
            ListBox1.TabIndex = 3;
            // 
            // Button2
            // 
            Button2.Location = new Point(420, 40);
            Button2.Name = "Button2";
            Button2.Size = new Size(120, 24);
            Button2.TabIndex = 4;
            Button2.Text = "Button2";
            Button2.UseVisualStyleBackColor = true;
            // 
            // Button6
            // 
            Button6.Location = new Point(420, 70);
            Button6.Name = "Button6";
            Button6.Size = new Size(120, 24);
            Button6.TabIndex = 5;
            Button6.Text = "Button6";
            Button6.UseVisualStyleBackColor = true;
            // 
            // Button7
            // 
            Button7.Location = new Point(420, 100);
            Button7.Name = "Button7";
            Button7.Size = new Size(120, 24);
            Button7.TabIndex = 6;
            Button7.Text = "Button7";
            Button7.UseVisualStyleBackColor = true;
            // 
            // Button3
            // 
            Button3.Location = new Point(420, 190);
            Button3.Name = "Button3";
            Button3.Size = new Size(120, 28);
            Button3.TabIndex = 7;
            Button3.Text = "Button3";
            Button3.UseVisualStyleBackColor = true;
            // 
            // Button11
            // 
            Button11.Location = new Point(420, 224);
            Button11.Name = "Button11";
            Button11.Size = new Size(120, 28);
            Button11.TabIndex = 8;
            Button11.Text = "Button11";
            Button11.UseVisualStyleBackColor = true;
            // 
            // Label13
            // 
            Label13.Location = new Point(8, 258);
            Label13.Name = "Label13";
            Label13.Size = new Size(532, 16);
            Label13.TabIndex = 9;
            Label13.Text = "Label13";
            // 
            // Label4
            // 
            Label4.Location = new Point(8, 12);
            Label4.Name = "Label4";
            Label4.Size = new Size(80, 16);
            Label4.TabIndex = 10;
            Label4.Text = "Label4";
            // 
            // TextBox2
            // 
            TextBox2.Location = new Point(90, 8);
            TextBox2.Name = "TextBox2";
            TextBox2.Size = new Size(150, 20);
            TextBox2.TabIndex = 11;
            // 
            // Label5
            // 
            Label5.Location = new Point(8, 40);
            Label5.Name = "Label5";
            Label5.Size = new Size(80, 16);
            Label5.TabIndex = 12;
            Label5.Text = "Label5";
            // 
            // TextBox3
            // 
            TextBox3.Location = new Point(90, 36);
            TextBox3.Name = "TextBox3";
            TextBox3.PasswordChar = '*';
            TextBox3.Size = new Size(150, 20);
            TextBox3.TabIndex = 13;
            // 
            // userlist
            // 
            userlist.DropDownStyle = ComboBoxStyle.DropDownList;
            userlist.Location = new Point(250, 8);
            userlist.Name = "userlist";
            userlist.Size = new Size(180, 21);
            userlist.TabIndex = 14;
            // 
            // Button13
            // 
            Button13.Location = new Point(440, 8);
            Button13.Name = "Button13";
            Button13.Size = new Size(100, 24);
            Button13.TabIndex = 15;
            Button13.Text = "Button13";
            Button13.UseVisualStyleBackColor = true;
            // 
            // Button12
            // 
            Button12.Location = new Point(440, 36);
            Button12.Name = "Button12";
            Button12.Size = new Size(100, 24);
            Button12.TabIndex = 16;
            Button12.Text = "Button12";
            Button12.UseVisualStyleBackColor = true;
            // 
            // Label31
            // 
            Label31.Location = new Point(8, 68);
            Label31.Name = "Label31";
            Label31.Size = new Size(80, 16);
            Label31.TabIndex = 17;
            Label31.Text = "Label31";
            // 
            // profilix
            // 
            profilix.DropDownStyle = ComboBoxStyle.DropDownList;
            profilix.Location = new Point(90, 64);
            profilix.Name = "profilix";
            profilix.Size = new Size(150, 21);
            profilix.TabIndex = 18;
            // 
            // Label32
            // 
            Label32.Location = new Point(250, 68);
            Label32.Name = "Label32";
            Label32.Size = new Size(180, 16);
            Label32.TabIndex = 19;
            // 
            // Button4
            // 
            Button4.Location = new Point(440, 64);
            Button4.Name = "Button4";
            Button4.Size = new Size(100, 24);
            Button4.TabIndex = 20;
            Button4.Text = "Button4";
            Button4.UseVisualStyleBackColor = true;
            // 
            // WebBrowser1
            // 
            WebBrowser1.Location = new Point(8, 96);
            WebBrowser1.MinimumSize = new Size(20, 20);
            WebBrowser1.Name = "WebBrowser1";
            WebBrowser1.Size = new Size(532, 180);
            WebBrowser1.TabIndex = 21;
            // 
            // Label1
            // 
            Label1.Location = new Point(8, 12);
            Label1.Name = "Label1";
            Label1.Size = new Size(80, 16);
            Label1.TabIndex = 22;
            Label1.Text = "Label1";
            // 
            // str
            // 
            str.Location = new Point(90, 8);
            str.Name = "str";
            str.Size = new Size(200, 20);
            str.TabIndex = 23;
            // 
            // Button1
            // 
            Button1.Location = new Point(300, 6);
            Button1.Name = "Button1";
            Button1.Size = new Size(120, 24);
            Button1.TabIndex = 24;
            Button1.Text = "Button1";
            Button1.UseVisualStyleBackColor = true;
            // 
            // Label17
            // 
            Label17.Location = new Point(8, 44);
            Label17.Name = "Label17";
            Label17.Size = new Size(532, 60);
            Label17.TabIndex = 25;
            Label17.Text = "Label17";
            // 
            // Label2
            // 
            Label2.Location = new Point(8, 12);
            Label2.Name = "Label2";
            Label2.Size = new Size(110, 16);
            Label2.TabIndex = 26;
            Label2.Text = "Label2";
            // 
            // key
            // 
            key.Location = new Point(120, 8);
            key.Name = "key";
            key.Size = new Size(300, 20);
            key.TabIndex = 27;
            // 
            // Button8
            // 
            Button8.Location = new Point(430, 6);
            Button8.Name = "Button8";
            Button8.Size = new Size(40, 24);
            Button8.TabIndex = 28;
            Button8.Text = "Button8";
            Button8.UseVisualStyleBackColor = true;
            // 
            // Label6
            // 
            Label6.Location = new Point(8, 40);
            Label6.Name = "Label6";
            Label6.Size = new Size(110, 16);
            Label6.TabIndex = 29;
            Label6.Text = "Label6";
            // 
            // csr
            // 
            csr.Location = new Point(120, 36);
            csr.Name = "csr";
            csr.Size = new Size(300, 20);
            csr.TabIndex = 30;
            // 
            // Button10
            // 
            Button10.Location = new Point(430, 34);
            Button10.Name = "Button10";
            Button10.Size = new Size(40, 24);
            Button10.TabIndex = 31;
            Button10.Text = "Button10";
            Button10.UseVisualStyleBackColor = true;
            // 
            // Label15
            // 
            Label15.Location = new Point(8, 68);
            Label15.Name = "Label15";
            Label15.Size = new Size(110, 16);
            Label15.TabIndex = 32;
            Label15.Text = "Label15";
            // 
            // pwdkey
            // 
            pwdkey.Location = new Point(120, 64);
            pwdkey.Name = "pwdkey";
            pwdkey.Size = new Size(150, 20);
            pwdkey.TabIndex = 33;
            // 
            // Button9
            // 
            Button9.Location = new Point(120, 96);
            Button9.Name = "Button9";
            Button9.Size = new Size(150, 28);
            Button9.TabIndex = 34;
            Button9.Text = "Button9";
            Button9.UseVisualStyleBackColor = true;
            // 
            // Label16
            // 
            Label16.Location = new Point(8, 136);
            Label16.Name = "Label16";
            Label16.Size = new Size(532, 32);
            Label16.TabIndex = 35;
            Label16.Text = "Label16";
            // 
            // Label37
            // 
            Label37.Location = new Point(8, 12);
            Label37.Name = "Label37";
            Label37.Size = new Size(80, 16);
            Label37.TabIndex = 36;
            Label37.Text = "Label37";
            // 
            // imeios
            // 
            imeios.Location = new Point(90, 8);
            imeios.Name = "imeios";
            imeios.Size = new Size(200, 20);
            imeios.TabIndex = 37;
            // 
            // Label38
            // 
            Label38.Location = new Point(8, 40);
            Label38.Name = "Label38";
            Label38.Size = new Size(80, 16);
            Label38.TabIndex = 38;
            Label38.Text = "Label38";
            // 
            // emailos
            // 
            emailos.Location = new Point(90, 36);
            emailos.Name = "emailos";
            emailos.Size = new Size(200, 20);
            emailos.TabIndex = 39;
            // 
            // Label39
            // 
            Label39.Location = new Point(300, 12);
            Label39.Name = "Label39";
            Label39.Size = new Size(240, 44);
            Label39.TabIndex = 40;
            // 
            // ListBox2
            // 
            ListBox2.Location = new Point(8, 68);
            ListBox2.Name = "ListBox2";
            ListBox2.Size = new Size(400, 134);
            ListBox2.TabIndex = 41;
            // 
            // Button19
            // 
            Button19.Location = new Point(420, 68);
            Button19.Name = "Button19";
            Button19.Size = new Size(120, 24);
            Button19.TabIndex = 42;
            Button19.Text = "Button19";
            Button19.UseVisualStyleBackColor = true;
            // 
            // Button18
            // 
            Button18.Location = new Point(420, 98);
            Button18.Name = "Button18";
            Button18.Size = new Size(120, 24);
            Button18.TabIndex = 43;
            Button18.Text = "Button18";
            Button18.UseVisualStyleBackColor = true;
            // 
            // Button17
            // 
            Button17.Location = new Point(420, 128);
            Button17.Name = "Button17";
            Button17.Size = new Size(120, 24);
            Button17.TabIndex = 44;
            Button17.Text = "Button17";
            Button17.UseVisualStyleBackColor = true;
            // 
            // Button16
            // 
            Button16.Location = new Point(420, 174);
            Button16.Name = "Button16";
            Button16.Size = new Size(120, 28);
            Button16.TabIndex = 45;
            Button16.Text = "Button16";
            Button16.UseVisualStyleBackColor = true;
            // 
            // Button20
            // 
            Button20.Location = new Point(420, 208);
            Button20.Name = "Button20";
            Button20.Size = new Size(56, 24);
            Button20.TabIndex = 46;
            Button20.Text = "Button20";
            Button20.UseVisualStyleBackColor = true;
            // 
            // Button21
            // 
            Button21.Location = new Point(484, 208);
            Button21.Name = "Button21";
            Button21.Size = new Size(56, 24);
            Button21.TabIndex = 47;
            Button21.Text = "Button21";
            Button21.UseVisualStyleBackColor = true;
            // 
            // Label40
            // 
            Label40.Location = new Point(8, 208);
            Label40.Name = "Label40";
            Label40.Size = new Size(200, 16);
            Label40.TabIndex = 48;
            // 
            // Label41
            // 
            Label41.Location = new Point(210, 208);
            Label41.Name = "Label41";
            Label41.Size = new Size(200, 16);
            Label41.TabIndex = 49;
            // 
            // WebBrowser4
            // 
            WebBrowser4.Location = new Point(8, 236);
            WebBrowser4.MinimumSize = new Size(20, 20);
            WebBrowser4.Name = "WebBrowser4";
            WebBrowser4.Size = new Size(532, 40);
            WebBrowser4.TabIndex = 50;
            // 
            // Label18
            // 
            Label18.Location = new Point(8, 12);
            Label18.Name = "Label18";
            Label18.Size = new Size(110, 16);
            Label18.TabIndex = 51;
            Label18.Text = "Label18";
            // 
            // language
            // 
            language.DropDownStyle = ComboBoxStyle.DropDownList;
            language.Location = new Point(120, 8);
            language.Name = "language";
            language.Size = new Size(150, 21);
            language.TabIndex = 52;
            // 
            // Label3
            // 
            Label3.Location = new Point(8, 44);
            Label3.Name = "Label3";
            Label3.Size = new Size(110, 16);
            Label3.TabIndex = 53;
            Label3.Text = "Label3";
            // 
            // TrackBar1
            // 
            TrackBar1.Location = new Point(120, 36);
            TrackBar1.Maximum = 100;
            TrackBar1.Minimum = 20;
            TrackBar1.Name = "TrackBar1";
            TrackBar1.Size = new Size(200, 45);
            TrackBar1.TabIndex = 54;
            TrackBar1.TickFrequency = 10;
            TrackBar1.Value = 100;
            // 
            // CheckBox2
            // 
            CheckBox2.Location = new Point(8, 88);
            CheckBox2.Name = "CheckBox2";
            CheckBox2.Size = new Size(320, 20);
            CheckBox2.TabIndex = 55;
            CheckBox2.Text = "CheckBox2";
            CheckBox2.UseVisualStyleBackColor = true;
            // 
            // CheckBox3
            // 
            CheckBox3.Location = new Point(8, 110);
            CheckBox3.Name = "CheckBox3";
            CheckBox3.Size = new Size(320, 20);
            CheckBox3.TabIndex = 56;
            CheckBox3.Text = "CheckBox3";
            CheckBox3.UseVisualStyleBackColor = true;
            // 
            // CheckBox4
            // 
            CheckBox4.Location = new Point(8, 132);
            CheckBox4.Name = "CheckBox4";
            CheckBox4.Size = new Size(320, 20);
            CheckBox4.TabIndex = 57;
            CheckBox4.Text = "CheckBox4";
            CheckBox4.UseVisualStyleBackColor = true;
            // 
            // autoupdate
            // 
            autoupdate.Location = new Point(8, 154);
            autoupdate.Name = "autoupdate";
            autoupdate.Size = new Size(320, 20);
            autoupdate.TabIndex = 58;
            autoupdate.Text = "autoupdate";
            autoupdate.UseVisualStyleBackColor = true;
            // 
            // debugx
            // 
            debugx.Location = new Point(8, 176);
            debugx.Name = "debugx";
            debugx.Size = new Size(320, 20);
            debugx.TabIndex = 59;
            debugx.Text = "debugx";
            debugx.UseVisualStyleBackColor = true;
            // 
            // Button14
            // 
            Button14.Location = new Point(340, 86);
            Button14.Name = "Button14";
            Button14.Size = new Size(200, 24);
            Button14.TabIndex = 60;
            Button14.Text = "Button14";
            Button14.UseVisualStyleBackColor = true;
            // 
            // Button15
            // 
            Button15.Location = new Point(340, 114);
            Button15.Name = "Button15";
            Button15.Size = new Size(200, 24);
            Button15.TabIndex = 61;
            Button15.Text = "Button15";
            Button15.UseVisualStyleBackColor = true;
            // 
            // Button5
            // 
            Button5.Location = new Point(340, 152);
            Button5.Name = "Button5";
            Button5.Size = new Size(200, 24);
            Button5.TabIndex = 62;
            Button5.Text = "Button5";
            Button5.UseVisualStyleBackColor = true;
            // 
            // Label9
            // 
            Label9.Location = new Point(280, 12);
            Label9.Name = "Label9";
            Label9.Size = new Size(260, 16);
            Label9.TabIndex = 63;
            // 
            // Label12
            // 
            Label12.Location = new Point(340, 44);
            Label12.Name = "Label12";
            Label12.Size = new Size(200, 16);
            Label12.TabIndex = 64;
            // 
            // Label10
            // 
            Label10.Location = new Point(8, 204);
            Label10.Name = "Label10";
            Label10.Size = new Size(100, 16);
            Label10.TabIndex = 65;
            Label10.Text = "Label10";
            // 
            // Label7
            // 
            Label7.Cursor = Cursors.Hand;
            Label7.Location = new Point(8, 222);
            Label7.Name = "Label7";
            Label7.Size = new Size(200, 16);
            Label7.TabIndex = 66;
            Label7.Text = "Label7";
            // 
            // Label8
            // 
            Label8.Cursor = Cursors.Hand;
            Label8.Location = new Point(8, 240);
            Label8.Name = "Label8";
            Label8.Size = new Size(200, 16);
            Label8.TabIndex = 67;
            Label8.Text = "Label8";
            // 
            // Label19
            // 
            Label19.Cursor = Cursors.Hand;
            Label19.Location = new Point(210, 240);
            Label19.Name = "Label19";
            Label19.Size = new Size(200, 16);
            Label19.TabIndex = 68;
            Label19.Text = "Label19";
            // 
            // Label20
            // 
            Label20.Location = new Point(210, 222);
            Label20.Name = "Label20";
            Label20.Size = new Size(200, 16);
            Label20.TabIndex = 69;
            // 
            // Label21
            // 
            Label21.Location = new Point(8, 258);
            Label21.Name = "Label21";
            Label21.Size = new Size(130, 16);
            Label21.TabIndex = 70;
            // 
            // Label22
            // 
            Label22.Location = new Point(140, 258);
            Label22.Name = "Label22";
            Label22.Size = new Size(130, 16);
            Label22.TabIndex = 71;
            // 
            // Label23
            // 
            Label23.Location = new Point(272, 258);
            Label23.Name = "Label23";
            Label23.Size = new Size(130, 16);
            Label23.TabIndex = 72;
            // 
            // Label24
            // 
            Label24.Location = new Point(404, 258);
            Label24.Name = "Label24";
            Label24.Size = new Size(130, 16);
            Label24.TabIndex = 73;
            // 
            // Label25
            // 
            Label25.Location = new Point(8, 274);
            Label25.Name = "Label25";
            Label25.Size = new Size(130, 16);
            Label25.TabIndex = 74;
            // 
            // Label26
            // 
            Label26.Location = new Point(140, 274);
            Label26.Name = "Label26";
            Label26.Size = new Size(130, 16);
            Label26.TabIndex = 75;
            // 
            // Label27
            // 
            Label27.Location = new Point(272, 274);
            Label27.Name = "Label27";
            Label27.Size = new Size(130, 16);
            Label27.TabIndex = 76;
            // 
            // Label28
            // 
            Label28.Location = new Point(404, 274);
            Label28.Name = "Label28";
            Label28.Size = new Size(130, 16);
            Label28.TabIndex = 77;
            // 
            // Label29
            // 
            Label29.Location = new Point(8, 290);
            Label29.Name = "Label29";
            Label29.Size = new Size(130, 16);
            Label29.TabIndex = 78;
            // 
            // Label30
            // 
            Label30.Location = new Point(140, 290);
            Label30.Name = "Label30";
            Label30.Size = new Size(130, 16);
            Label30.TabIndex = 79;
            // 
            // Label34
            // 
            Label34.Location = new Point(272, 290);
            Label34.Name = "Label34";
            Label34.Size = new Size(130, 16);
            Label34.TabIndex = 80;
            // 
            // Label35
            // 
            Label35.Location = new Point(404, 290);
            Label35.Name = "Label35";
            Label35.Size = new Size(130, 16);
            Label35.TabIndex = 81;
            // 
            // PictureBox1
            // 
            PictureBox1.Cursor = Cursors.Hand;
            PictureBox1.Image = Resources.paypal_donation;
            PictureBox1.Location = new Point(440, 204);
            PictureBox1.Name = "PictureBox1";
            PictureBox1.Size = new Size(100, 30);
            PictureBox1.SizeMode = PictureBoxSizeMode.Zoom;
            PictureBox1.TabIndex = 82;
            // 
            // WebBrowser2
            // 
            WebBrowser2.Location = new Point(420, 0);
            WebBrowser2.MinimumSize = new Size(20, 20);
            WebBrowser2.Name = "WebBrowser2";
            WebBrowser2.Size = new Size(20, 20);
            WebBrowser2.TabIndex = 83;
            WebBrowser2.Visible = false;
            // 
            // Label36
            // 
            Label36.Location = new Point(8, 338);
            Label36.Name = "Label36";
            Label36.Size = new Size(90, 16);
            Label36.TabIndex = 84;
            // 
            // WebBrowser3
            // 
            WebBrowser3.Location = new Point(100, 336);
            WebBrowser3.MinimumSize = new Size(20, 20);
            WebBrowser3.Name = "WebBrowser3";
            WebBrowser3.ScrollBarsEnabled = false;
            WebBrowser3.Size = new Size(340, 60);
            WebBrowser3.TabIndex = 85;
            // 
            // PictureBox2
            // 
            PictureBox2.Cursor = Cursors.Hand;
            PictureBox2.Image = Resources.paypal_donation;
            PictureBox2.Location = new Point(450, 338);
            PictureBox2.Name = "PictureBox2";
            PictureBox2.Size = new Size(100, 30);
            PictureBox2.SizeMode = PictureBoxSizeMode.Zoom;
            PictureBox2.TabIndex = 86;
            // 
            // ToolStrip1
            // 
            ToolStrip1.Dock = DockStyle.Bottom;
            ToolStrip1.GripStyle = ToolStripGripStyle.Hidden;
            ToolStrip1.Items.AddRange(new ToolStripItem[] { statox, label33, ProgressBar1, Label11 });
            ToolStrip1.Location = new Point(0, 401);
            ToolStrip1.Name = "ToolStrip1";
            ToolStrip1.Size = new Size(560, 25);
            ToolStrip1.TabIndex = 87;
            // 
            // statox
            // 
            statox.Name = "statox";
            statox.Size = new Size(200, 22);
            // 
            // label33
            // 
            label33.Name = "label33";
            label33.Size = new Size(30, 22);
            // 
            // ProgressBar1
            // 
            ProgressBar1.Name = "ProgressBar1";
            ProgressBar1.Size = new Size(150, 22);
            // 
            // Label11
            // 
            Label11.Name = "Label11";
            Label11.Size = new Size(0, 22);
            // 
            // Timer2
            // 
            Timer2.Interval = 1000;
            // 
            // Timer3
            // 
            Timer3.Interval = 2000;
            // 
            // OpenFileDialog1
            // 
            OpenFileDialog1.FileName = "";
            // 
            // Form1
            // 
            AutoScaleDimensions = new SizeF(6.0f, 13.0f);
            AutoScaleMode = AutoScaleMode.Font;
            ClientSize = new Size(560, 426);
            Controls.Add(TabControl1);
            Controls.Add(Label36);
            Controls.Add(WebBrowser3);
            Controls.Add(PictureBox2);
            Controls.Add(ToolStrip1);
            MaximizeBox = false;
            Name = "Form1";
            StartPosition = FormStartPosition.CenterScreen;
            Text = "GenialSiS v{0}.{1}";
            TabControl1.ResumeLayout(false);
            TabPage3.ResumeLayout(false);
            TabPage3.PerformLayout();
            TabPage4.ResumeLayout(false);
            TabPage4.PerformLayout();
            TabPage1.ResumeLayout(false);
            TabPage1.PerformLayout();
            TabPage5.ResumeLayout(false);
            TabPage5.PerformLayout();
            TabPage6.ResumeLayout(false);
            TabPage6.PerformLayout();
            TabPage2.ResumeLayout(false);
            TabPage2.PerformLayout();
            ToolStrip1.ResumeLayout(false);
            ToolStrip1.PerformLayout();
            ResumeLayout(false);
            PerformLayout();
        }
    }
}
