/* Test helper: runs a test body on its own STA thread, answers from a WinForms timer the modal
 * dialogs that the program opens while the body runs, and reads what native stand-ins write to
 * stderr. Shared by the C# test projects. */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Threading;
using System.Windows.Forms;
using Xunit;

public class Ui
{
    public readonly List<string> Messages = new List<string>();
    readonly Queue<Action<Form>> replies = new Queue<Action<Form>>();
    readonly List<Form> answered = new List<Form>();
    Exception failure;

    public static void Sta(Action body)
    {
        Exception failed = null;
        var thread = new Thread(() => { try { body(); } catch (Exception ex) { failed = ex; } });
        thread.SetApartmentState(ApartmentState.STA);
        thread.Start();
        if (!thread.Join(60000)) throw new TimeoutException("the test's windows did not close");
        if (failed != null) throw new Exception(failed.ToString());
    }

    /// <summary>Runs body; each modal dialog it opens gets the next answer, in order.</summary>
    public void Answering(Action body, params Action<Form>[] answers)
    {
        foreach (var answer in answers) replies.Enqueue(answer);
        var timer = new System.Windows.Forms.Timer { Interval = 100 };
        timer.Tick += Tick;
        timer.Start();
        try { body(); } finally { timer.Stop(); }
        if (failure != null) throw new Exception(failure.ToString());
        Assert.Empty(replies);
    }

    void Tick(object sender, EventArgs e)
    {
        foreach (Form f in Application.OpenForms.Cast<Form>().ToList())
            if (f.Modal && f.Visible && !answered.Contains(f) && replies.Count > 0)
            {
                // A dialog object may show the same form again: it is answered once per showing.
                answered.Add(f);
                f.VisibleChanged += (s, a) => { if (!f.Visible) answered.Remove(f); };
                try { replies.Dequeue()(f); }
                catch (Exception ex) { failure = ex; f.Close(); }
                return;
            }
    }

    /// <summary>Notes a message box's text and answers it with result.</summary>
    public Action<Form> Reply(DialogResult result = DialogResult.OK)
    {
        return f => { Messages.Add((string)Field(f, "msgbox_text")); f.DialogResult = result; };
    }

    /// <summary>Types each of names in turn into a file dialog's name box and presses its Open or
    /// Save button: a folder's path opens the folder, "a" "b" chooses two of its files.</summary>
    public static Action<Form> Choose(params string[] names)
    {
        return f =>
        {
            foreach (var name in names)
            {
                Descendants(f).OfType<ComboBox>().First(c => c.DropDownStyle == ComboBoxStyle.DropDown).Text = name;
                Descendants(f).OfType<Button>().First(b => b.Text.Contains("Open") || b.Text.Contains("Save")).PerformClick();
            }
        };
    }

    /// <summary>Runs start, which runs the program's message loop; once a form of type T shows,
    /// runs steps on it, then closes it if it is still open.</summary>
    public static void Program<T>(Action start, Action<T> steps) where T : Form
    {
        Exception failed = null;
        var timer = new System.Windows.Forms.Timer { Interval = 100 };
        timer.Tick += (s, e) =>
        {
            var form = Application.OpenForms.OfType<T>().FirstOrDefault(f => f.Visible);
            if (form == null) return;
            timer.Stop();
            try { steps(form); } catch (Exception ex) { failed = ex; }
            if (!form.IsDisposed) form.Close();
        };
        timer.Start();
        start();
        timer.Stop();
        if (failed != null) throw new Exception(failed.ToString());
    }

    public static IEnumerable<Control> Descendants(Control parent)
    {
        foreach (Control c in parent.Controls)
        {
            yield return c;
            foreach (var d in Descendants(c)) yield return d;
        }
    }

    const BindingFlags All = BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Static;

    public static object Field(object o, string name)
    {
        for (var t = o.GetType(); ; t = t.BaseType)
        {
            var f = t.GetField(name, All);
            if (f != null) return f.GetValue(o);
            var p = t.GetProperty(name, All);
            if (p != null) return p.GetValue(o);
        }
    }

    public static object Call(Type type, object o, string method, params object[] args)
    {
        return type.GetMethod(method, All).Invoke(o, args);
    }

    /// <summary>Presses key in form as its message loop hands a key on: to the focused control,
    /// through the window's own key processing (command, input and dialog keys) first.</summary>
    public static void Key(Form form, Keys key)
    {
        Control c = form;
        while (c is ContainerControl && ((ContainerControl)c).ActiveControl != null) c = ((ContainerControl)c).ActiveControl;
        var m = Message.Create(c.Handle, 0x100 /* WM_KEYDOWN */, (IntPtr)key, IntPtr.Zero);
        if (c.PreProcessControlMessage(ref m) != PreProcessControlState.MessageProcessed)
            Call(typeof(Control), c, "WndProc", m);
    }

    [DllImport("libc")] static extern int dup(int fd);
    [DllImport("libc")] static extern int dup2(int fd, int to);
    [DllImport("libc")] static extern int close(int fd);

    /// <summary>Runs body and returns what was written to the process's stderr meanwhile.</summary>
    public static string Stderr(Action body)
    {
        var file = Path.GetTempFileName();
        int saved = dup(2);
        using (var fs = new FileStream(file, FileMode.Create))
            dup2((int)fs.SafeFileHandle.DangerousGetHandle(), 2);
        try { body(); }
        finally { dup2(saved, 2); close(saved); }
        return File.ReadAllText(file);
    }
}
