/*
 * Holds the main window's control fields, its shared state and its setup and teardown. The
 * constructor sets the state fields, builds the ini path next to the executable and stores four
 * relative profile file paths. It then calls InitializeComponent, so anything that runs during
 * that call already sees those values. The Load handler is attached first, and Form1_Load runs
 * later when the form is loaded. Dispose releases the components container, when there is one,
 * before the base form cleans up.
 */
namespace GenialSiS
{
    [Microsoft.VisualBasic.CompilerServices.DesignerGenerated]
    public partial class Form1 : System.Windows.Forms.Form
    {
        /// <summary>
        /// Variabile di progettazione necessaria.
        /// </summary>
        private System.ComponentModel.IContainer components;

        /// <summary>
        /// Each control field has no initializer, so it stays null until it is assigned, and any
        /// use before that throws a NullReferenceException.
        /// </summary>
        private System.Windows.Forms.Button _Button1;
        private System.Windows.Forms.TextBox _str;
        private System.Windows.Forms.Label _Label1;
        private System.Windows.Forms.OpenFileDialog _OpenFileDialog1;
        private System.Windows.Forms.TabControl _TabControl1;
        private System.Windows.Forms.TabPage _TabPage1;
        private System.Windows.Forms.TabPage _TabPage3;
        private System.Windows.Forms.Button _Button2;
        private System.Windows.Forms.Button _Button3;
        private System.Windows.Forms.TabPage _TabPage4;
        private System.Windows.Forms.WebBrowser _WebBrowser1;
        private System.Windows.Forms.Label _Label5;
        private System.Windows.Forms.Label _Label4;
        private System.Windows.Forms.TextBox _TextBox3;
        private System.Windows.Forms.TextBox _TextBox2;
        private System.Windows.Forms.Button _Button4;
        private System.Windows.Forms.TabPage _TabPage2;
        private System.Windows.Forms.Label _Label9;
        private System.Windows.Forms.Label _Label12;
        private System.Windows.Forms.CheckBox _CheckBox3;
        private System.Windows.Forms.CheckBox _CheckBox2;
        private System.Windows.Forms.CheckBox _CheckBox4;
        private System.Windows.Forms.WebBrowser _WebBrowser2;
        private System.Windows.Forms.Button _Button5;
        private System.Windows.Forms.ListBox _ListBox1;
        private System.Windows.Forms.Button _Button6;
        private System.Windows.Forms.Button _Button7;
        private System.Windows.Forms.TabPage _TabPage5;
        private System.Windows.Forms.Button _Button8;
        private System.Windows.Forms.Label _Label2;
        private System.Windows.Forms.Label _Label6;
        private System.Windows.Forms.TextBox _key;
        private System.Windows.Forms.Label _Label16;
        private System.Windows.Forms.TextBox _csr;
        private System.Windows.Forms.Button _Button10;
        private System.Windows.Forms.Label _Label15;
        private System.Windows.Forms.TextBox _pwdkey;
        private System.Windows.Forms.Button _Button9;
        private System.Windows.Forms.Label _Label19;
        private System.Windows.Forms.Label _Label21;
        private System.Windows.Forms.Button _Button11;
        private System.Windows.Forms.Label _Label22;
        private System.Windows.Forms.Label _Label20;
        private System.Windows.Forms.Label _Label25;
        private System.Windows.Forms.Label _Label24;
        private System.Windows.Forms.Label _Label23;
        private System.Windows.Forms.Label _Label10;
        private System.Windows.Forms.Label _Label29;
        private System.Windows.Forms.Label _Label28;
        private System.Windows.Forms.Label _Label27;
        private System.Windows.Forms.Label _Label26;
        private System.Windows.Forms.Label _Label18;
        private System.Windows.Forms.ComboBox _language;
        private System.Windows.Forms.Label _Label7;
        private System.Windows.Forms.Label _Label8;
        private System.Windows.Forms.Button _Button15;
        private System.Windows.Forms.Button _Button14;
        private System.Windows.Forms.TrackBar _TrackBar1;
        private System.Windows.Forms.Label _Label3;
        private System.Windows.Forms.Label _Label13;
        private System.Windows.Forms.CheckBox _debugx;
        private System.Windows.Forms.Label _Label14;
        private System.Windows.Forms.ComboBox _profili;
        private System.Windows.Forms.Timer _Timer1;
        private System.Windows.Forms.Label _Label31;
        private System.Windows.Forms.ComboBox _profilix;
        private System.Windows.Forms.Label _Label32;
        private System.Windows.Forms.Timer _Timer2;
        private System.Windows.Forms.Label _Label35;
        private System.Windows.Forms.Label _Label34;
        private System.Windows.Forms.Label _Label17;
        /// <summary>
        /// Despite its name, this field is a ToolStripStatusLabel, not a Label, so it belongs
        /// inside a status strip rather than directly on the form.
        /// </summary>
        private System.Windows.Forms.ToolStripStatusLabel _Label11;
        private System.Windows.Forms.Label _Label30;
        private System.Windows.Forms.CheckBox _autoupdate;
        private System.Windows.Forms.WebBrowser _WebBrowser3;
        private System.Windows.Forms.ComboBox _userlist;
        private System.Windows.Forms.Button _Button12;
        private System.Windows.Forms.Button _Button13;
        private System.Windows.Forms.ToolStrip _ToolStrip1;
        private System.Windows.Forms.ToolStripLabel _statox;
        private System.Windows.Forms.ToolStripLabel _label33;
        private System.Windows.Forms.ToolStripProgressBar _ProgressBar1;
        private System.Windows.Forms.PictureBox _PictureBox1;
        private System.Windows.Forms.Label _Label36;
        private System.Windows.Forms.PictureBox _PictureBox2;
        private System.Windows.Forms.TabPage _TabPage6;
        private System.Windows.Forms.Button _Button17;
        private System.Windows.Forms.Button _Button18;
        private System.Windows.Forms.Button _Button19;
        private System.Windows.Forms.Button _Button16;
        private System.Windows.Forms.ListBox _ListBox2;
        private System.Windows.Forms.Button _Button20;
        private System.Windows.Forms.Button _Button21;
        private System.Windows.Forms.Label _Label37;
        private System.Windows.Forms.TextBox _imeios;
        private System.Windows.Forms.Label _Label38;
        private System.Windows.Forms.WebBrowser _WebBrowser4;
        private System.Windows.Forms.TextBox _emailos;
        private System.Windows.Forms.Label _Label39;
        private System.Windows.Forms.Timer _Timer3;
        private System.Windows.Forms.Label _Label41;
        private System.Windows.Forms.Label _Label40;

        /// <summary>
        /// mycert, l and stringaos are public, so code outside the form can read or change them;
        /// the other state fields can change only from inside Form1.
        /// </summary>
        public string mycert;
        private bool ok;
        private bool errore;
        private bool ok2;
        private string nomeprofx;
        private bool update;
        public int l;
        public string stringaos;
        private int ora2;
        private int timer;
        private CReg objReg;
        private string currentlang;
        private bool fatto;
        private string exefolder;
        private string sValue;
        private string chiaveper;
        private string keyperc;
        private string cerperc;
        private string csrperc;
        private string sPath;
        private bool certificax;

        /// <summary>
        /// Field values are assigned here rather than at their declarations, and
        /// InitializeComponent comes last, so every value below is set before it runs.
        /// </summary>
        public Form1()
        {
            // Subscribing in the constructor attaches Form1_Load once per instance, and it fires
            // when the form is first loaded, not during construction.
            Load += new System.EventHandler(Form1_Load);
            ok = false;
            errore = false;
            ok2 = false;
            update = false;
            ora2 = 0;
            // A single CReg instance is created per form and kept in objReg for the form's
            // lifetime.
            objReg = new CReg();
            fatto = false;
            // Appending DirectorySeparatorChar lets later code join a file name with plain
            // concatenation; for an executable at <dir>\prog.exe, exefolder becomes "<dir>\" and
            // sPath becomes "<dir>\genialsis.ini".
            exefolder = System.IO.Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath) + System.IO.Path.DirectorySeparatorChar;
            sValue = "";
            // These four profile paths are relative, use hard-coded backslashes rather than
            // DirectorySeparatorChar, and are not joined with exefolder here, so they all point
            // into the same profiles\default folder.
            chiaveper = "profiles\\default\\chiave.txt";
            keyperc = "profiles\\default\\genialcert.key";
            cerperc = "profiles\\default\\genialcert.cer";
            csrperc = "profiles\\default\\genialcert.csr";
            // sPath is the only path fully built in the constructor, because exefolder already
            // ends with a separator.
            sPath = exefolder + "genialsis.ini";
            // The designer setup runs after all the state above, so no field it might read is
            // still at its default value.
            InitializeComponent();
        }

        /// <summary>
        /// Pulire le risorse in uso.
        /// </summary>
        /// <param name="disposing">ha valore true se le risorse gestite devono essere eliminate, false in caso contrario.</param>
        [System.Diagnostics.DebuggerNonUserCode]
        protected override void Dispose(bool disposing)
        {
            // The components container can be null when it was never created, and this check
            // avoids a NullReferenceException; managed components are released only when disposing
            // is true.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            // The base form always gets its cleanup, whether or not disposing is true or
            // components existed.
            base.Dispose(disposing);
        }
    }
    
}
