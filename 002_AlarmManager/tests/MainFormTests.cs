/*
 * Writes the alarms.cfg file beside the program, starts MainForm through its Main entry on an STA
 * thread, and checks what the window shows, what it saves back and the run-at-time requests it
 * reports on stderr. WriteCfg and ReadCfg share one byte layout. Reset sets MainForm's static
 * snooze and tone to match the file it writes. The times come from Now, so one row falls later
 * today and one earlier. A Ui instance answers the dialogs the window opens, in order.
 */
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Alarm_Manager;
using Xunit;

public class MainFormTests
{
    /// <summary>
    /// The window loads its rows, snooze and tone from this file on start.
    /// </summary>
    static readonly string Cfg = Path.Combine(Path.GetDirectoryName(typeof(MainForm).Assembly.Location), "alarms.cfg");
    // Halfway from midnight to now and from now to midnight: both fall today at any hour.
    static readonly DateTime Now = AwayFromMidnight();
    /// <summary>
    /// At 10:00, Earlier is 05:00 and Later is 17:00; Earlier has already passed today, so an alarm
    /// at that time rings tomorrow.
    /// </summary>
    static readonly DateTime Earlier = Now.Date.AddTicks(Now.TimeOfDay.Ticks / 2);
    static readonly DateTime Later = Now.AddTicks((Now.Date.AddDays(1) - Now).Ticks / 2);

    /// <summary>Now, after waiting out a day's last two minutes, so Later stays ahead meanwhile.</summary>
    static DateTime AwayFromMidnight()
    {
        // At 23:59:30, for example, it sleeps about 31 seconds.
        if (DateTime.Now.TimeOfDay > new TimeSpan(23, 58, 0))
            System.Threading.Thread.Sleep(DateTime.Today.AddDays(1) - DateTime.Now + TimeSpan.FromSeconds(1));
        return DateTime.Now;
    }

    /// <summary>
    /// The order is version, four enabled flags, four times as ticks, snooze minutes, a second
    /// short and the tone as a length-prefixed string. ReadCfg reads the same order, so the two
    /// must change together.
    /// </summary>
    internal static void WriteCfg(double version, bool[] on, DateTime[] times, short snooze, string tone)
    {
        using (var w = new BinaryWriter(File.Create(Cfg)))
        {
            w.Write(version);
            foreach (var b in on) w.Write(b);
            foreach (var t in times) w.Write(t.Ticks);
            w.Write(snooze);
            w.Write((short)3);
            w.Write(tone);
        }
    }

    static (bool[] on, DateTime[] times, short snooze, string tone) ReadCfg()
    {
        using (var r = new BinaryReader(File.OpenRead(Cfg)))
        {
            // A file the window saved with any version other than 1.03 fails the test here.
            Assert.Equal(1.03, r.ReadDouble());
            var on = Enumerable.Range(0, 4).Select(i => r.ReadBoolean()).ToArray();
            var times = Enumerable.Range(0, 4).Select(i => new DateTime(r.ReadInt64())).ToArray();
            var snooze = r.ReadInt16();
            // The short after the snooze minutes is skipped without a check.
            r.ReadInt16();
            return (on, times, snooze, r.ReadString());
        }
    }

    /// <summary>Starts the program as the device does, with args, and runs steps on the form of type T.</summary>
    static void Start<T>(string[] args, Action<T> steps) where T : Form
    {
        // Main runs the message loop; Ui.Program waits for a visible T, runs steps on it, then
        // closes it if it is still open.
        Ui.Sta(() => Ui.Program<T>(() => Ui.Call(typeof(MainForm), null, "Main", new object[] { args }), steps));
    }

    static void Reset(bool[] on, DateTime[] times)
    {
        // The statics are set as well as written, because a file the window ignores leaves them as
        // set here; the version 1.02 test relies on that.
        MainForm.snooze_minutes = 5;
        MainForm.AudioFile = @"\Windows\TimerSound.wav";
        WriteCfg(1.03, on, times, 5, MainForm.AudioFile);
    }

    static AlarmPickerControl[] Rows(MainForm f) => Ui.Descendants(f).OfType<AlarmPickerControl>().ToArray();
    /// <summary>
    /// The row is focused first, because the key goes to the focused control.
    /// </summary>
    static void Press(MainForm f, int row, Keys key) { Rows(f)[row].Focus(); Ui.Key(f, key); }
    static string Label(Form f, string name) => ((Label)Ui.Field(f, name)).Text;
    static void Menu(Form f, string name) => ((MenuItem)Ui.Field(f, name)).PerformClick();

    /// <summary>
    /// Row 0 is later today and row 1 has already passed, so which alarm comes first depends on
    /// which rows are on.
    /// </summary>
    static readonly DateTime[] Times = { Later, Earlier, DateTime.Today.AddHours(6), DateTime.Today.AddHours(7) };

    [Fact]
    public void TheAlarmScreenOpensWithTheSavedRowsSnoozeAndTone()
    {
        WriteCfg(1.03, new[] { false, true, false, false }, Times, 7, @"\Windows\BELL.WAV");
        Start<MainForm>(new string[0], f =>
        {
            Assert.StartsWith("NOW : ", Label(f, "current_time"));
            var rows = Rows(f);
            Assert.Equal(new[] { false, true, false, false }, rows.Select(r => r.Checked));
            Assert.Equal(Times, rows.Select(r => r.Value));
            Assert.Equal(7, MainForm.snooze_minutes);
            Assert.Equal(@"\Windows\BELL.WAV", MainForm.AudioFile);
            // Row 1, the only row on, has passed today, so it is scheduled for tomorrow.
            Assert.Equal("First Alarm: " + Earlier.ToString("HH:mm") + "(Tomorrow)", Label(f, "Next_Alarm"));
            // Left alone, the window's timer writes the time again.
            ((Label)Ui.Field(f, "current_time")).Text = "";
            // Waits up to 12 seconds, pumping messages every 50 ms, for the label to be written
            // again.
            for (var end = DateTime.Now.AddSeconds(12); Label(f, "current_time") == "" && DateTime.Now < end; System.Threading.Thread.Sleep(50))
                Application.DoEvents();
            Assert.StartsWith("NOW : ", Label(f, "current_time"));
        });
    }

    [Fact]
    public void AFileSavedWithAnotherVersionIsIgnored()
    {
        Reset(new bool[4], Times);
        // The file is overwritten with version 1.02 and every row on; the rows stay off and snooze
        // stays at 5 from Reset.
        WriteCfg(1.02, new[] { true, true, true, true }, Times, 15, @"\Windows\BELL.WAV");
        Start<MainForm>(new string[0], f =>
        {
            Assert.All(Rows(f), r => Assert.False(r.Checked));
            Assert.Equal(5, MainForm.snooze_minutes);
            Assert.Equal("NO ALARMS", Label(f, "Next_Alarm"));
        });
    }

    [Fact]
    public void KeysEditTheRowsAndMoveBetweenThem()
    {
        Reset(new bool[4], Times);
        Start<MainForm>(new string[0], f =>
        {
            var row = Rows(f)[0];
            Assert.True(row.Focused);
            // Four digits fill the hour and then the minutes: 0 7 3 0 gives 07:30.
            foreach (var k in new[] { Keys.D0, Keys.D7, Keys.D3, Keys.D0 }) Ui.Key(f, k);
            Assert.Equal("07:30", row.Value.ToString("HH:mm"));
            // Back on the hour, 7 then 2 makes 72, which is no hour: the 2 alone is kept.
            Ui.Key(f, Keys.Left);
            Ui.Key(f, Keys.D2);
            Assert.Equal("02:30", row.Value.ToString("HH:mm"));
            // Right moves to the minutes, and 4 alone gives 04.
            Ui.Key(f, Keys.Right);
            Ui.Key(f, Keys.D4);
            Assert.Equal("02:04", row.Value.ToString("HH:mm"));
            Ui.Key(f, Keys.Enter);
            Assert.True(row.Checked);
            // Up from the first row wraps to the last, and Down from the last wraps back to the
            // first.
            Ui.Key(f, Keys.Up);
            Assert.True(Rows(f)[3].Focused);
            Ui.Key(f, Keys.Down);
            Assert.True(Rows(f)[0].Focused);
        });
    }

    [Fact]
    public void EveryChangeSchedulesTheNextAlarmTodayElseTomorrowAndSaves()
    {
        Reset(new bool[4], Times);
        var exe = typeof(MainForm).Assembly.Location;
        string told = null;
        Start<MainForm>(new string[0], f => told = Ui.Stderr(() =>
        {
            // Turning on row 1 schedules Earlier for tomorrow; turning on row 0 then makes Later
            // today the first alarm.
            Press(f, 1, Keys.Enter);
            Assert.Equal("First Alarm: " + Earlier.ToString("HH:mm") + "(Tomorrow)", Label(f, "Next_Alarm"));
            Press(f, 0, Keys.Enter);
            Assert.Equal("First Alarm: " + Later.ToString("HH:mm"), Label(f, "Next_Alarm"));
        }));
        var tomorrow = Earlier.AddDays(1);
        // Each change clears the program's run request before it sets the next. Only the time up
        // to the minutes is compared, so the seconds don't matter.
        Assert.Contains("__CeClearRunAppAtTime: " + exe + "\n__CeRunAppAtTime: " + exe + " at " +
            tomorrow.ToString("yyyy-MM-dd ") + Earlier.ToString("HH:mm:"), told);
        Assert.Contains("__CeClearRunAppAtTime: " + exe + "\n__CeRunAppAtTime: " + exe + " at " +
            Later.ToString("yyyy-MM-dd HH:mm:"), told);
        Assert.Equal(new[] { true, true, false, false }, ReadCfg().on);
    }

    [Fact]
    public void ClearAllAlarmsUnchecksEveryRowAndClearsTheRequests()
    {
        Reset(new[] { true, true, true, true }, Times);
        string told = null;
        Start<MainForm>(new string[0], f => told = Ui.Stderr(() =>
        {
            Menu(f, "menu_clear_alarms");
            Assert.All(Rows(f), r => Assert.False(r.Checked));
            Assert.Equal("NO ALARMS", Label(f, "Next_Alarm"));
        }));
        // Clearing covers the fixed install path as well as the path the tests run from.
        Assert.Contains(@"__CeClearRunAppAtTime: \Program Files\Alarm Manager\Alarm Manager.Exe", told);
        Assert.Contains("__CeClearRunAppAtTime: " + typeof(MainForm).Assembly.Location, told);
        Assert.Equal(new bool[4], ReadCfg().on);
    }

    [Fact]
    public void ASnoozeChoiceIsKeptOnTheNextSave()
    {
        Reset(new bool[4], Times);
        Start<MainForm>(new string[0], f =>
        {
            // Choosing 15 minutes is not saved by itself; the row change that follows saves it.
            Menu(f, "snooze_15");
            Assert.Equal(5, ReadCfg().snooze);
            Press(f, 2, Keys.Enter);
            Assert.Equal(15, ReadCfg().snooze);
        });
    }

    [Fact]
    public void ToneListsTheWindowsWavFilesPlaysAndSetsOne()
    {
        Reset(new bool[4], Times);
        // Two empty WAV files are made in /Windows so the tone list has known entries; the finally
        // block removes them.
        Directory.CreateDirectory("/Windows");
        var names = new[] { "TESTBELL.WAV", "TESTHORN.WAV" };
        foreach (var n in names) File.WriteAllBytes("/Windows/" + n, new byte[0]);
        string told = null;
        try
        {
            Start<MainForm>(new string[0], f => told = Ui.Stderr(() =>
            {
                var dialogs = new Ui();
                dialogs.Answering(() => Menu(f, "select_tone"), tones =>
                {
                    var list = (ListView)Ui.Field(tones, "tones");
                    // The rows a user sees: the item under each pixel down the list's left edge.
                    var shown = Enumerable.Range(0, list.ClientSize.Height).Select(y => list.GetItemAt(2, y)?.Text);
                    // Both test files must be among the rows shown.
                    Assert.Subset(shown.ToHashSet(), names.ToHashSet());
                    Highlight(tones, "TESTHORN.WAV");
                    Menu(tones, "Play");
                    Menu(tones, "SelectIt");
                });
                Assert.Equal(@"\Windows\TESTHORN.WAV", MainForm.AudioFile);
                Assert.Equal(@"\Windows\TESTHORN.WAV", ReadCfg().tone);
                // Enter plays the highlighted tone and sets it in one step.
                dialogs.Answering(() => Menu(f, "select_tone"), tones =>
                {
                    Highlight(tones, "TESTBELL.WAV");
                    Ui.Key(tones, Keys.Enter);
                    Assert.Equal(@"\Windows\TESTBELL.WAV", Ui.Field(tones, "SelectedTone"));
                });
                Assert.Equal(@"\Windows\TESTBELL.WAV", ReadCfg().tone);
                dialogs.Answering(() => Menu(f, "select_tone"), tones => Menu(tones, "CancelDialog"));
                Assert.Equal(@"\Windows\TESTBELL.WAV", MainForm.AudioFile);
            }));
        }
        finally
        {
            foreach (var n in names) File.Delete("/Windows/" + n);
        }
        // Each tone was played once without looping, first by Play and then by Enter.
        foreach (var n in names) Assert.Contains(@"PlaySoundW: play \Windows\" + n + " (file, async)", told);
    }

    static void Highlight(Form tones, string name)
    {
        // Home selects the first item, then Down is pressed until name is selected, at most once
        // per item; if name is missing, the last item stays selected.
        var list = (ListView)Ui.Field(tones, "tones");
        list.Focus();
        Ui.Key(tones, Keys.Home);
        for (int i = 0; i < list.Items.Count && list.SelectedItems.Cast<ListViewItem>().FirstOrDefault()?.Text != name; i++)
            Ui.Key(tones, Keys.Down);
    }

    [Fact]
    public void AboutAndHelpCloseByTheirMenuItem()
    {
        Reset(new bool[4], Times);
        Start<MainForm>(new string[0], f =>
        {
            var dialogs = new Ui();
            string[] titles = new string[2];
            // The About and Help dialogs open in that order, and each closes by its own menuItem1.
            dialogs.Answering(() => { Menu(f, "menuItem5"); Menu(f, "menu_Help"); },
                about => { titles[0] = about.Text; Menu(about, "menuItem1"); },
                help => { titles[1] = help.Text; Menu(help, "menuItem1"); });
            Assert.Equal(new[] { "About", "Help" }, titles);
        });
    }

    [Fact]
    public void CloseEndsTheProgram()
    {
        Reset(new bool[4], Times);
        MainForm form = null;
        // The Close item ends Main, which leaves the window disposed.
        Start<MainForm>(new string[0], f => { form = f; Menu(f, "menu_close"); });
        Assert.True(form.IsDisposed);
    }
}
