/*
 * Checks GenialSiS's window: the texts and choices it restores at start, its language files, the
 * settings it writes back to genialsis.ini, the registry entry for files, the user list, and the
 * making and importing of profiles. Each test starts from Reset, so genialsis.ini, user.txt and
 * the profiles folder are gone and the program runs from Folder. Settings are read back either
 * from the ini through App.Ini or by starting the window a second time. Message, file and input
 * boxes are answered in the order they appear, and the tests assert on the texts they showed.
 */
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Microsoft.Win32;
using Xunit;
using static App;

public class WindowTests
{
    /// <summary>
    /// xUnit makes a new instance for each test, so Reset runs before every one.
    /// </summary>
    public WindowTests() => Reset();

    [Fact]
    public void TheWindowOpensInEnglishWithTheSavedChoices()
    {
        // Profiles are the folder names under profiles, and both combo boxes list them as alpha,
        // beta. The ini picks beta in profili and alpha in profilix, and fills TextBox2 from user
        // and imeios from the imei under [OpenSigned].
        Directory.CreateDirectory(Path.Combine(Folder, "profiles", "alpha"));
        Directory.CreateDirectory(Path.Combine(Folder, "profiles", "beta"));
        File.WriteAllText(Path.Combine(Folder, "genialsis.ini"),
            "[Personal]\nuser=bob\npass=pw\nprofile=beta\nprofilex=alpha\n[OpenSigned]\nimei=123456789012345\n");
        Start(new string[0], f =>
        {
            // With no [Language] entry saved, English.ini is chosen and the texts come from it.
            Assert.Equal("GenialSiS v1.0", f.Text);
            Assert.Equal("Sign", C<Button>(f, "Button3").Text);
            Assert.Equal("Options", C<TabPage>(f, "TabPage2").Text);
            Assert.Equal("English.ini", C<ComboBox>(f, "language").SelectedItem);
            Assert.Equal(new object[] { "alpha", "beta" }, C<ComboBox>(f, "profili").Items.Cast<object>());
            Assert.Equal("beta", C<ComboBox>(f, "profili").SelectedItem);
            Assert.Equal("alpha", C<ComboBox>(f, "profilix").SelectedItem);
            Assert.Equal("bob", C<TextBox>(f, "TextBox2").Text);
            Assert.Equal("123456789012345", C<TextBox>(f, "imeios").Text);
        });
    }

    [Fact]
    public void WithoutALanguageFileItSaysSoAndCloses()
    {
        var lang = Path.Combine(Folder, "lang");
        // The lang folder is moved aside so that no language file is found; Main runs directly on
        // an STA thread and has to return once its one message is answered, which shows that the
        // program closes.
        Directory.Move(lang, lang + ".away");
        var dialogs = new Ui();
        try
        {
            Ui.Sta(() => dialogs.Answering(() => Ui.Call(typeof(GenialSiS.Form1).Assembly.GetType("GenialSiS.My.MyApplication"),
                null, "Main", new object[] { new string[0] }), dialogs.Reply()));
        }
        finally
        {
            Directory.Delete(lang, true);
            Directory.Move(lang + ".away", lang);
        }
        Assert.StartsWith("There isn't any language file", dialogs.Messages.Single());
    }

    [Fact]
    public void ASecondLanguageRewritesTheTextsAndTheMessages()
    {
        var file = Path.Combine(Folder, "lang", "Zz.ini");
        // A minimal language file: [Strings] holds the texts that lang gives to messages, and
        // [Interface] holds control texts keyed by control name. Choosing it rewrites Button3 at
        // once and saves the choice as current under [Language].
        File.WriteAllText(file, "[Strings]\ncompleted=Fatto.\n[Interface]\nButton3=Firma\n");
        try
        {
            Start(new string[0], f =>
            {
                C<ComboBox>(f, "language").SelectedItem = "Zz.ini";
                Assert.Equal("Firma", C<Button>(f, "Button3").Text);
                Assert.Equal("Fatto.", f.lang("completed"));
                Assert.Equal("Zz.ini", Ini("Language", "current"));
            });
        }
        finally
        {
            // Deleted in finally so that later tests see the same language list whether this test
            // passes or fails.
            File.Delete(file);
        }
    }

    [Fact]
    public void TheOpacityAndTheOptionBoxesAreSavedAndRestored()
    {
        Start(new string[0], f =>
        {
            // CheckBox3 and autoupdate start checked, while CheckBox2 and CheckBox4 start
            // unchecked.
            Assert.True(C<CheckBox>(f, "CheckBox3").Checked);
            Assert.True(C<CheckBox>(f, "autoupdate").Checked);
            C<TrackBar>(f, "TrackBar1").Value = 60;
            // Setting Value from code does not raise Scroll, so OnScroll is called by reflection,
            // as a drag of the bar would call it.
            Ui.Call(typeof(TrackBar), C<TrackBar>(f, "TrackBar1"), "OnScroll", System.EventArgs.Empty);
            foreach (var box in new[] { "CheckBox2", "CheckBox3", "CheckBox4", "autoupdate" })
                C<CheckBox>(f, box).Checked = !C<CheckBox>(f, box).Checked;
        });
        Start(new string[0], f =>
        {
            // The second start reads what the first one saved: 60 on the bar gives an Opacity of
            // 0.6, checked to two decimals, and each box is the reverse of its start, so true,
            // false, true, false.
            Assert.Equal(60, C<TrackBar>(f, "TrackBar1").Value);
            Assert.Equal(0.6, f.Opacity, 2);
            Assert.Equal(new[] { true, false, true, false },
                new[] { "CheckBox2", "CheckBox3", "CheckBox4", "autoupdate" }.Select(b => C<CheckBox>(f, b).Checked));
        });
    }

    [Fact]
    public void TheCertifyWithEntryIsAddedAndRemoved()
    {
        Profile("p1");
        // Button14 writes, for the profile chosen in profili, a command key under
        // HKEY_CLASSES_ROOT\*\shell whose value is the program's full path, "%L" for the file, and
        // the profile name in quotes; Button15 removes the key again.
        var command = @"*\shell\Certify with (p1)\command";
        Start(new string[0], f =>
        {
            C<ComboBox>(f, "profili").SelectedItem = "p1";
            Assert.Equal(new[] { "Completed." }, Says(f, "Button14"));
            Assert.Equal(Path.GetFullPath(Application.ExecutablePath) + " \"%L\" \"p1\"",
                Registry.ClassesRoot.OpenSubKey(command).GetValue(""));
            Assert.Equal(new[] { "Completed." }, Says(f, "Button15"));
            Assert.Null(Registry.ClassesRoot.OpenSubKey(command));
        });
    }

    [Fact]
    public void UsersAreSavedPickedAndDeleted()
    {
        Start(new string[0], f =>
        {
            // Button13 appends each user and password to user.txt as one name,password line, in
            // the order they are saved.
            foreach (var user in new[] { "ann,one", "bob,two", "cat,three" })
            {
                C<TextBox>(f, "TextBox2").Text = user.Split(',')[0];
                C<TextBox>(f, "TextBox3").Text = user.Split(',')[1];
                Click(f, "Button13");
            }
            Assert.Equal("ann,one\nbob,two\ncat,three\n", File.ReadAllText(Path.Combine(Folder, "user.txt")));
            var users = C<ComboBox>(f, "userlist");
            // Picking an entry in userlist puts its password into TextBox3 and saves its name as
            // user under [Personal]; Button12 then deletes the picked line from both user.txt and
            // the list.
            users.SelectedItem = "bob,two";
            Assert.Equal("two", C<TextBox>(f, "TextBox3").Text);
            Assert.Equal("bob", Ini("Personal", "user"));
            Click(f, "Button12");
            Assert.Equal("ann,one\ncat,three\n", File.ReadAllText(Path.Combine(Folder, "user.txt")));
            Assert.Equal(new object[] { "ann,one", "cat,three" }, users.Items.Cast<object>());
        });
    }

    [Fact]
    public void ImportMakesAProfileOfACertificateAndAKey()
    {
        // Chosen from a folder that stays, where the file dialog opens next time.
        var source = Path.Combine(Path.GetTempPath(), "genialsis-" + System.Guid.NewGuid().ToString("N"));
        Directory.CreateDirectory(source);
        // Profile makes a key, a certificate and chiave.txt under profiles/source; only their
        // copies in the temp folder serve as the import's source.
        foreach (var file in Directory.GetFiles(Profile("source")))
            File.Copy(file, Path.Combine(source, Path.GetFileName(file)));
        Start(new string[0], f =>
        {
            var dialogs = new Ui();
            C<TextBox>(f, "pwdkey").Text = "secret";
            // Replies go in the order the boxes appear: Button8's file dialog takes the key,
            // Button10's takes the certificate, and Button9 asks for the profile name and then
            // reports the result.
            dialogs.Answering(() => { Click(f, "Button8"); Click(f, "Button10"); Click(f, "Button9"); },
                Ui.Choose(Path.Combine(source, "genialcert.key")), Ui.Choose(Path.Combine(source, "genialcert.cer")),
                Input("imported1"), dialogs.Reply());
            Assert.Equal(new[] { "Import done." }, dialogs.Messages);
            // Again into the same profile, with another password.
            C<TextBox>(f, "pwdkey").Text = "other";
            // Importing into an existing name asks first; Yes lets the new password replace
            // chiave.txt, while the key and the certificate stay equal to the sources.
            dialogs.Answering(() => Click(f, "Button9"), Input("imported1"), dialogs.Reply(DialogResult.Yes), dialogs.Reply());
            Assert.Equal("Import done.", dialogs.Messages.Last());
        });
        foreach (var file in new[] { "genialcert.key", "genialcert.cer" })
            Assert.Equal(File.ReadAllText(Path.Combine(source, file)), File.ReadAllText(Path.Combine(Folder, "profiles", "imported1", file)));
        Assert.Equal("other", File.ReadAllText(Path.Combine(Folder, "profiles", "imported1", "chiave.txt")));
        // The imported profile becomes the chosen one in genialsis.ini.
        Assert.Equal("imported1", Ini("Personal", "profile"));
    }

    [Fact]
    public void CreateMakesARequestProfileForAValidImei()
    {
        Start(new string[0], f =>
        {
            // Button1 checks the IMEI in str: an empty one and one that is not 15 digits each get
            // their own message, while a 15-digit IMEI asks for a name and adds the new profile to
            // profilix.
            Assert.Equal(new[] { "Enter the IMEI." }, Says(f, "Button1"));
            C<TextBox>(f, "str").Text = "12345";
            Assert.Equal(new[] { "The IMEI is 15 digits." }, Says(f, "Button1"));
            C<TextBox>(f, "str").Text = "123456789012345";
            var dialogs = new Ui();
            dialogs.Answering(() => Click(f, "Button1"), Input("request1"), dialogs.Reply());
            Assert.Equal(new[] { "Completed." }, dialogs.Messages);
            Assert.Contains("request1", C<ComboBox>(f, "profilix").Items.Cast<object>());
        });
        // The key opens with chiave.txt; the certificate and the request are the key's.
        var dir = "profiles/request1/genialcert.";
        // dir is a prefix, not a folder: the key, cer and csr files share it. These relative paths
        // work because Reset set the current directory to Folder and Run also uses Folder.
        Assert.Contains("ENCRYPTED", File.ReadAllText(dir + "key"));
        // One modulus shared by the key, the certificate and the request shows that they hold the
        // same key pair; the request's subject also carries the IMEI.
        var modulus = Run("openssl", "rsa -noout -modulus -in " + dir + "key -passin pass:" + File.ReadAllText("profiles/request1/chiave.txt"));
        Assert.StartsWith("Modulus=", modulus);
        Assert.Equal(modulus, Run("openssl", "x509 -noout -modulus -in " + dir + "cer"));
        Assert.Equal(modulus, Run("openssl", "req -noout -modulus -in " + dir + "csr"));
        Assert.Contains("123456789012345", Run("openssl", "req -noout -subject -in " + dir + "csr"));
    }

    [Fact]
    public void OpenSignedChecksTheImeiTheEmailAndTheFiles()
    {
        Start(new string[0], f =>
        {
            // Button16 reports in turn: no IMEI; then, with a 15-digit IMEI but no email, only the
            // general error; a short IMEI with an email gives the length message; and a valid pair
            // with an empty list asks for a file. By then the email has been saved under
            // [OpenSigned].
            Assert.Equal(new[] { "Enter the IMEI." }, Says(f, "Button16"));
            C<TextBox>(f, "imeios").Text = "123456789012345";
            Assert.Equal(new[] { "An error occurred." }, Says(f, "Button16"));
            C<TextBox>(f, "emailos").Text = "me@example.org";
            C<TextBox>(f, "imeios").Text = "1234";
            Assert.Equal(new[] { "The IMEI is 15 digits." }, Says(f, "Button16"));
            C<TextBox>(f, "imeios").Text = "123456789012345";
            Assert.Equal(new[] { "Add a file first." }, Says(f, "Button16"));
            Assert.Equal("me@example.org", Ini("OpenSigned", "email"));
        });
    }
}
