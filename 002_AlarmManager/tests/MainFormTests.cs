using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Alarm_Manager;
using Xunit;

public class MainFormTests
{
    static readonly string Cfg = Path.Combine(Path.GetDirectoryName(typeof(MainForm).Assembly.Location), "alarms.cfg");
    static readonly DateTime Later = DateTime.Now.AddMinutes(2);
    static readonly DateTime Earlier = DateTime.Now.AddMinutes(-2);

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
            Assert.Equal(1.03, r.ReadDouble());
            var on = Enumerable.Range(0, 4).Select(i => r.ReadBoolean()).ToArray();
            var times = Enumerable.Range(0, 4).Select(i => new DateTime(r.ReadInt64())).ToArray();
            var snooze = r.ReadInt16();
            r.ReadInt16();
            return (on, times, snooze, r.ReadString());
        }
    }

    /// <summary>Starts the program as the device does, with args, and runs steps on the form of type T.</summary>
    static void Start<T>(string[] args, Action<T> steps) where T : Form
    {
        Ui.Sta(() => Ui.Program<T>(() => Ui.Call(typeof(MainForm), null, "Main", new object[] { args }), steps));
    }

    static void Reset(bool[] on, DateTime[] times)
    {
        MainForm.snooze_minutes = 5;
        MainForm.AudioFile = @"\Windows\TimerSound.wav";
        WriteCfg(1.03, on, times, 5, MainForm.AudioFile);
    }

    static AlarmPickerControl[] Rows(MainForm f) => Ui.Descendants(f).OfType<AlarmPickerControl>().ToArray();
    static string Label(Form f, string name) => ((Label)Ui.Field(f, name)).Text;
    static void Menu(Form f, string name) => ((MenuItem)Ui.Field(f, name)).PerformClick();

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
            Assert.Equal("First Alarm: " + Earlier.ToString("HH:mm") + "(Tomorrow)", Label(f, "Next_Alarm"));
        });
    }

    [Fact]
    public void AFileSavedWithAnotherVersionIsIgnored()
    {
        Reset(new bool[4], Times);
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
            foreach (var k in new[] { Keys.D0, Keys.D7, Keys.D3, Keys.D0 }) Ui.Key(row, k);
            Assert.Equal("07:30", row.Value.ToString("HH:mm"));
            // Back on the hour, 7 then 2 makes 72, which is no hour: the 2 alone is kept.
            Ui.Key(row, Keys.Left);
            Ui.Key(row, Keys.D2);
            Assert.Equal("02:30", row.Value.ToString("HH:mm"));
            Ui.Key(row, Keys.Right);
            Ui.Key(row, Keys.D4);
            Assert.Equal("02:04", row.Value.ToString("HH:mm"));
            Ui.Key(row, Keys.Enter);
            Assert.True(row.Checked);
            Rows(f)[0].Focus();
            Ui.Key(row, Keys.Up);
            Assert.True(Rows(f)[3].Focused);
            Ui.Key(Rows(f)[3], Keys.Down);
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
            Ui.Key(Rows(f)[1], Keys.Enter);
            Assert.Equal("First Alarm: " + Earlier.ToString("HH:mm") + "(Tomorrow)", Label(f, "Next_Alarm"));
            Ui.Key(Rows(f)[0], Keys.Enter);
            Assert.Equal("First Alarm: " + Later.ToString("HH:mm"), Label(f, "Next_Alarm"));
        }));
        var tomorrow = Earlier.AddDays(1);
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
            Menu(f, "snooze_15");
            Assert.Equal(5, ReadCfg().snooze);
            Ui.Key(Rows(f)[2], Keys.Enter);
            Assert.Equal(15, ReadCfg().snooze);
        });
    }

    [Fact]
    public void ToneListsTheWindowsWavFilesPlaysAndSetsOne()
    {
        Reset(new bool[4], Times);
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
                    Assert.Subset(list.Items.Cast<ListViewItem>().Select(i => i.Text).ToHashSet(), names.ToHashSet());
                    list.Items.Cast<ListViewItem>().First(i => i.Text == "TESTHORN.WAV").Selected = true;
                    Menu(tones, "Play");
                    Menu(tones, "SelectIt");
                });
                Assert.Equal(@"\Windows\TESTHORN.WAV", MainForm.AudioFile);
                Assert.Equal(@"\Windows\TESTHORN.WAV", ReadCfg().tone);
                dialogs.Answering(() => Menu(f, "select_tone"), tones => Menu(tones, "CancelDialog"));
                Assert.Equal(@"\Windows\TESTHORN.WAV", MainForm.AudioFile);
            }));
        }
        finally
        {
            foreach (var n in names) File.Delete("/Windows/" + n);
        }
        Assert.Contains(@"PlaySoundW: play \Windows\TESTHORN.WAV (file, async)", told);
    }

    [Fact]
    public void AboutAndHelpCloseByTheirMenuItem()
    {
        Reset(new bool[4], Times);
        Start<MainForm>(new string[0], f =>
        {
            var dialogs = new Ui();
            string[] titles = new string[2];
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
        Start<MainForm>(new string[0], f => { form = f; Menu(f, "menu_close"); });
        Assert.True(form.IsDisposed);
    }
}
