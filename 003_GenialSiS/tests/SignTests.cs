/*
 * Drives GenialSiS's signing and unsigning through its window and its command line, then checks
 * the results with App.SignedFrom or by their bytes. Each test gets its own work folder in the
 * temp path, while the constructor resets the program's folder and gives it one profile, p1,
 * chosen in genialsis.ini. Inputs reach the list through Button2's file dialog or through Drop,
 * and message boxes are answered through Ui so that each click returns. Two tests overwrite the
 * signsis.exe beside the program with a shell script; Reset copies the one from Stubs back before
 * the next test.
 */
using System.IO;
using System.Linq;
using System.Windows.Forms;
using GenialSiS;
using Xunit;
using static App;

public class SignTests
{
    /// <summary>
    /// xUnit builds a new instance for each test, so each test writes into its own folder; the N
    /// format gives 32 hex digits with no hyphens.
    /// </summary>
    readonly string work = Path.Combine(Path.GetTempPath(), "genialsis-" + System.Guid.NewGuid().ToString("N"));

    public SignTests()
    {
        // Reset must run first because it deletes the profiles folder and genialsis.ini, which
        // would otherwise take away the profile and the ini written after it. p1's key is
        // encrypted with the default password secret, which Profile also writes to chiave.txt.
        Reset();
        Directory.CreateDirectory(work);
        Profile("p1");
        File.WriteAllText(Path.Combine(Folder, "genialsis.ini"), "[Personal]\nprofile=p1\n");
    }

    /// <summary>
    /// Returns a path in the work folder and writes the file only when content is passed, so
    /// W(name) alone just names an expected output or an existing input.
    /// </summary>
    string W(string name, byte[] content = null)
    {
        var path = Path.Combine(work, name);
        if (content != null) File.WriteAllBytes(path, content);
        return path;
    }

    /// <summary>signsis.exe beside the program, rewritten: one that fails with a message that the
    /// callers don't know, one that writes much to its output before it signs.</summary>
    static readonly string Tool = Path.Combine(Folder, "signsis.exe");
    /// <summary>
    /// Exits with status 1 after a text that no check matches, so the tests expect only the general
    /// "An error occurred.".
    /// </summary>
    const string Failing = "#!/bin/sh\necho out of memory\nexit 1\n";
    /// <summary>
    /// head -c takes 200000 zero bytes and tr turns each into v, so 200000 characters come out
    /// before exec replaces the shell with the signsis.exe in Stubs, which gets the same arguments
    /// and gives the exit status.
    /// </summary>
    static readonly string Verbose = "#!/bin/sh\nhead -c 200000 /dev/zero | tr '\\0' v\nexec \"" + Path.Combine(Stubs, "signsis.exe") + "\" \"$@\"\n";

    /// <summary>
    /// Signs the Unsigned bytes into the work folder with p1's certificate, key and password; the
    /// profile paths are relative and resolve because Run starts the tool in Folder.
    /// </summary>
    string Signed(string name)
    {
        var path = W(name);
        Run(Path.Combine(Stubs, "signsis.exe"), "\"" + W("source.sis", Unsigned) + "\" \"" + path + "\" profiles/p1/genialcert.cer profiles/p1/genialcert.key secret");
        return path;
    }

    /// <summary>
    /// OnDragDrop is protected, so it is called by reflection on the list with a FileDrop
    /// DataObject, raising the list's DragDrop event as a drop of these files would.
    /// </summary>
    static void Drop(Form1 f, params string[] files)
    {
        var list = C<ListBox>(f, "ListBox1");
        var data = new DataObject(DataFormats.FileDrop, files);
        Ui.Call(typeof(Control), list, "OnDragDrop", new DragEventArgs(data, 0, 0, 0, DragDropEffects.All, DragDropEffects.All));
    }

    [Fact]
    public void SignSignsTheListWithTheChosenProfile()
    {
        var a = W("a.sis", Unsigned);
        var b = W("app_unsigned.sisx", Unsigned);
        W("x.sis", Unsigned);
        Start(new string[0], f =>
        {
            var list = C<ListBox>(f, "ListBox1");
            var dialogs = new Ui();
            // Button2's file dialog is answered with two names from the work folder; notes.txt is
            // dropped with b but left out of the list, which keeps the order in which the files
            // came.
            dialogs.Answering(() => Click(f, "Button2"), Ui.Choose(work, "\"a.sis\" \"x.sis\""));
            Drop(f, b, W("notes.txt", Unsigned));
            Assert.Equal(new object[] { a, W("x.sis"), b }, list.Items.Cast<object>());
            // Button6 takes off the selected item, here x.sis at index 1.
            list.SelectedIndex = 1;
            Click(f, "Button6");
            Assert.Equal(new object[] { a, b }, list.Items.Cast<object>());
            // Signing empties the list; Button7 then clears a list that was filled by a drop.
            Assert.Equal(new[] { "The files were signed." }, Says(f, "Button3"));
            Assert.Empty(list.Items);
            Drop(f, a);
            Click(f, "Button7");
            Assert.Empty(list.Items);
        });
        // Output names come from the input: a.sis gives a_signed_p1.sis, and app_unsigned.sisx
        // gives app_signed_p1.sisx, with _unsigned turned into _signed and the extension kept.
        // With the option boxes as they start, a.sis stays.
        Assert.True(SignedFrom(W("a_signed_p1.sis"), Unsigned));
        Assert.True(SignedFrom(W("app_signed_p1.sisx"), Unsigned));
        Assert.True(File.Exists(a));
    }

    [Fact]
    public void TheOptionsDeleteTheOriginalAndWriteBesideTheProgram()
    {
        var a = W("a.sis", Unsigned);
        Start(new string[0], f =>
        {
            // CheckBox2 deletes the original and CheckBox4 writes the output into Folder; the
            // current directory is moved to work so that the output can't land in Folder through a
            // relative path.
            C<CheckBox>(f, "CheckBox2").Checked = true;
            C<CheckBox>(f, "CheckBox4").Checked = true;
            Drop(f, a);
            System.Environment.CurrentDirectory = work;
            Assert.Equal(new[] { "The files were signed." }, Says(f, "Button3"));
        });
        Assert.False(File.Exists(a));
        Assert.True(SignedFrom(Path.Combine(Folder, "a_signed_p1.sis"), Unsigned));
        // Reset does not remove this file, so it is deleted here for the tests that follow.
        File.Delete(Path.Combine(Folder, "a_signed_p1.sis"));
    }

    [Fact]
    public void SignChecksItsInputsAndReportsSignsisAnswers()
    {
        var a = W("a.sis", Unsigned);
        Start(new string[0], f =>
        {
            // Each step keeps the faults of the earlier ones and adds one, so each message shows
            // which check runs first: the profile before signsis.exe, signsis.exe before the
            // certificate, and the certificate before the key password.
            Assert.Equal(new[] { "Add a file first." }, Says(f, "Button3"));
            Drop(f, W("text.sis", new byte[] { 1, 2, 3, 4, 5 }), W("b.sis", Unsigned));
            // A bad file gives its own message, then the general error; the list keeps both
            // entries.
            Assert.Equal(new[] { "text.sis :is not a SIS file.", "An error occurred." }, Says(f, "Button3", 2));
            Assert.Equal(2, C<ListBox>(f, "ListBox1").Items.Count);
            Click(f, "Button7");
            Drop(f, W("gone.sis", Unsigned));
            // The file is deleted after it is listed, so its existence is checked when signing
            // starts.
            File.Delete(W("gone.sis"));
            Assert.Equal(new[] { "The file gone.sis does not exist." }, Says(f, "Button3"));
            Click(f, "Button7");
            Drop(f, a);
            File.WriteAllText(Path.Combine(Folder, "profiles", "p1", "chiave.txt"), "wrong");
            Assert.Equal(new[] { "a.sis :wrong key password, or the signature failed.", "An error occurred." }, Says(f, "Button3", 2));
            File.Delete(Path.Combine(Folder, "profiles", "p1", "genialcert.cer"));
            Assert.Equal(new[] { "The profile's certificate (genialcert.cer) is missing." }, Says(f, "Button3"));
            File.Delete(Path.Combine(Folder, "signsis.exe"));
            Assert.Equal(new[] { "signsis.exe is missing from the GenialSiS folder." }, Says(f, "Button3"));
            C<ComboBox>(f, "profili").SelectedIndex = -1;
            Assert.Equal(new[] { "Choose a profile first." }, Says(f, "Button3"));
        });
    }

    [Fact]
    public void SignDeletesAnOriginalOnlyWhenASignedCopyStands()
    {
        var a = W("a.sis", Unsigned);
        var b = W("b_unsigned.sis", Unsigned);
        Start(new string[0], f =>
        {
            C<CheckBox>(f, "CheckBox2").Checked = true;
            // With CheckBox3 off the output keeps the input's name, so b's own path ends up
            // holding the signed copy, and deleting the original must leave that copy in place;
            // after the failing run, a must still exist.
            C<CheckBox>(f, "CheckBox3").Checked = false;
            File.WriteAllText(Tool, Failing);
            Drop(f, a);
            Assert.Equal(new[] { "An error occurred." }, Says(f, "Button3"));
            Click(f, "Button7");
            File.WriteAllText(Tool, Verbose);
            Drop(f, b);
            Assert.Equal(new[] { "The files were signed." }, Says(f, "Button3"));
        });
        Assert.True(File.Exists(a));
        Assert.True(SignedFrom(b, Unsigned));
    }

    [Fact]
    public void UnsignDeletesAnOriginalOnlyWhenAnUnsignedCopyStands()
    {
        // Each click shows two boxes and Last takes the result. With CheckBox3 off, the unsigned
        // output replaces a at its own path, so a ends up holding the Unsigned bytes, while b
        // stays after the failing run.
        var a = Signed("a_signed.sis");
        var b = Signed("b.sis");
        Start(new string[0], f =>
        {
            C<CheckBox>(f, "CheckBox2").Checked = true;
            C<CheckBox>(f, "CheckBox3").Checked = false;
            File.WriteAllText(Tool, Failing);
            Drop(f, b);
            Assert.Equal("An error occurred.", Says(f, "Button11", 2).Last());
            Click(f, "Button7");
            File.WriteAllText(Tool, Verbose);
            Drop(f, a);
            Assert.Equal("The signatures were removed.", Says(f, "Button11", 2).Last());
        });
        Assert.True(File.Exists(b));
        Assert.Equal(Unsigned, File.ReadAllBytes(a));
    }

    [Fact]
    public void UnsignTakesTheSignatureOffThroughCmd()
    {
        // An unsigned a.sis, dropped at the end to get the not-signed error.
        W("a.sis", Unsigned);
        var signed = Signed("a_signed_p1.sis");
        Start(new string[0], f =>
        {
            Drop(f, signed);
            var dialogs = new Ui();
            // Answering No to the first question leaves the list as it was.
            dialogs.Answering(() => Click(f, "Button11"), dialogs.Reply(DialogResult.No));
            Assert.Single(C<ListBox>(f, "ListBox1").Items);
            dialogs.Answering(() => Click(f, "Button11"), dialogs.Reply(DialogResult.Yes), dialogs.Reply());
            Assert.Equal("The signatures were removed.", dialogs.Messages.Last());
            Drop(f, W("a.sis"));
            dialogs.Answering(() => Click(f, "Button11"), dialogs.Reply(DialogResult.Yes), dialogs.Reply(), dialogs.Reply());
            // Messages collect over all three calls: 1 from the first, plus 2 from the second and
            // the question of the third, make 4, so Skip(4) leaves the third run's two results.
            Assert.Equal(new[] { "a.sis :is not signed: there is no signature to remove.", "An error occurred." }, dialogs.Messages.Skip(4));
        });
        // _signed in the name becomes _unsigned: a_signed_p1.sis gives a_unsigned_p1.sis.
        Assert.Equal(Unsigned, File.ReadAllBytes(W("a_unsigned_p1.sis")));
    }

    [Fact]
    public void TheCommandLineSignsWithTheNamedOrTheChosenProfileAndCloses()
    {
        // Run waits for the process to exit, so these calls return only once the program closes by
        // itself. With p1 named, the output gets the _signed_p1 suffix; with no profile named, the
        // output is b_signed.sis, with no profile part.
        var mono = "mono";
        Run(mono, "GenialSiS.exe \"" + W("a.sis", Unsigned) + "\" p1");
        Assert.True(SignedFrom(W("a_signed_p1.sis"), Unsigned));
        Run(mono, "GenialSiS.exe \"" + W("b.sis", Unsigned) + "\"");
        Assert.True(SignedFrom(W("b_signed.sis"), Unsigned));
    }
}
