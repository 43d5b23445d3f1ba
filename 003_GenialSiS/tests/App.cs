using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using GenialSiS;

/// <summary>Starts GenialSiS as its MyApplication does, in the folder it runs from (this one).</summary>
public static class App
{
    public static readonly string Folder = AppDomain.CurrentDomain.BaseDirectory;
    public static readonly string Stubs = Path.Combine(Folder, "../../../../../stubs");
    public static readonly byte[] Unsigned = { 0x7A, 0x1A, 0x20, 0x10, 1, 2, 3 };

    /// <summary>Clears what earlier tests left; signsis.exe and makekeys.exe are installed beside
    /// the program; the program runs from its own folder.</summary>
    public static void Reset()
    {
        foreach (var file in new[] { "genialsis.ini", "user.txt" })
            File.Delete(Path.Combine(Folder, file));
        if (Directory.Exists(Path.Combine(Folder, "profiles")))
            Directory.Delete(Path.Combine(Folder, "profiles"), true);
        foreach (var tool in new[] { "signsis.exe", "makekeys.exe" })
            File.Copy(Path.Combine(Stubs, tool), Path.Combine(Folder, tool), true);
        Environment.CurrentDirectory = Folder;
    }

    public static void Start(string[] args, Action<Form1> steps)
    {
        var main = typeof(Form1).Assembly.GetType("GenialSiS.My.MyApplication");
        Ui.Sta(() => Ui.Program(() => Ui.Call(main, null, "Main", new object[] { args }), steps));
    }

    public static T C<T>(Form1 form, string name) => (T)Ui.Field(form, name);

    /// <summary>Shows the button's page, as a user would, and clicks it.</summary>
    public static void Click(Form1 form, string name)
    {
        var button = C<Button>(form, name);
        C<TabControl>(form, "TabControl1").SelectedTab = (TabPage)button.Parent;
        button.PerformClick();
    }

    /// <summary>Clicks a button and answers each message box it shows with OK; returns their texts.</summary>
    public static string[] Says(Form1 form, string button, int boxes = 1)
    {
        var dialogs = new Ui();
        dialogs.Answering(() => Click(form, button), Enumerable.Range(0, boxes).Select(i => dialogs.Reply()).ToArray());
        return dialogs.Messages.ToArray();
    }

    /// <summary>Answers an input box with text.</summary>
    public static Action<Form> Input(string text) => f =>
    {
        Ui.Descendants(f).OfType<TextBox>().First().Text = text;
        Ui.Descendants(f).OfType<Button>().First(b => b.Text.Contains("OK")).PerformClick();
    };

    public static string Run(string exe, string args)
    {
        var info = new ProcessStartInfo(exe, args) { UseShellExecute = false, RedirectStandardOutput = true, WorkingDirectory = Folder };
        using (var p = Process.Start(info))
        {
            var output = p.StandardOutput.ReadToEnd();
            p.WaitForExit();
            return output;
        }
    }

    /// <summary>A profile with a key encrypted with password, its certificate and chiave.txt.</summary>
    public static string Profile(string name, string password = "secret")
    {
        var dir = Path.Combine(Folder, "profiles", name);
        Directory.CreateDirectory(dir);
        Run("openssl", "genrsa -aes256 -passout pass:" + password + " -out profiles/" + name + "/genialcert.key 2048");
        Run("openssl", "req -new -x509 -key profiles/" + name + "/genialcert.key -passin pass:" + password + " -subj /CN=" + name + " -days 1 -out profiles/" + name + "/genialcert.cer");
        File.WriteAllText(Path.Combine(dir, "chiave.txt"), password);
        return dir;
    }

    public static string Ini(string section, string key) =>
        File.ReadAllText(Path.Combine(Folder, "genialsis.ini")).Split('\n')
            .SkipWhile(l => l.Trim() != "[" + section + "]").Skip(1).TakeWhile(l => !l.StartsWith("["))
            .Where(l => l.StartsWith(key + "=")).Select(l => l.Substring(key.Length + 1).Trim()).FirstOrDefault();

    /// <summary>True when file is source with a signature appended that signsis -u takes off.</summary>
    public static bool SignedFrom(string file, byte[] source)
    {
        var back = file + ".back";
        Run(Path.Combine(Stubs, "signsis.exe"), "-u \"" + file + "\" \"" + back + "\"");
        return File.Exists(back) && File.ReadAllBytes(back).SequenceEqual(source) && File.ReadAllBytes(file).Length > source.Length;
    }
}
