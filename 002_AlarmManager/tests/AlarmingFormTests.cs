/*
 * Drives the alarm screen on an STA thread, either by starting the program with an argument so
 * that it opens the screen itself or by showing the form directly, then checks its labels, its
 * timer and the lines the platform calls write to stderr.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using Alarm_Manager;
using Xunit;

public class AlarmingFormTests
{
    static string Label(Form f, string name) => ((Label)Ui.Field(f, name)).Text;
    static void Menu(Form f, string name) => ((MenuItem)Ui.Field(f, name)).PerformClick();

    [Fact]
    public void AnArgumentRingsTheToneUntilStop()
    {
        // Writes a version 1.03 file with no rows on, five snooze minutes and a tone, so the
        // screen opens with a countdown and loops that tone.
        MainFormTests.WriteCfg(1.03, new bool[4], new DateTime[4], 5, @"\Windows\BELL.WAV");
        AlarmingForm ringing = null;
        var told = Ui.Stderr(() => Ui.Sta(() => Ui.Program<AlarmingForm>(
            () => Ui.Call(typeof(MainForm), null, "Main", new object[] { new[] { "alarm" } }), f =>
            {
                ringing = f;
                Assert.Equal("Snooze after:", Label(f, "snooze_label"));
                Assert.True(((Timer)Ui.Field(f, "timer1")).Enabled);
                // Key 5 sets 300 seconds and the key's extra tick takes one off, so the label
                // reads 04 : 59; F8 then sets 900 seconds and reads 14 : 59.
                Ui.Key(f, Keys.D5);
                Assert.Equal("04 : 59", Label(f, "time_left_label"));
                Ui.Key(f, Keys.F8);
                Assert.Equal("14 : 59", Label(f, "time_left_label"));
                Menu(f, "menuItem2");
                Menu(f, "menuItem1");
            })));
        Assert.False(ringing.Visible);
        Assert.Contains("SetPowerRequirement: BKL1: to D0", told);
        Assert.Contains("ReleasePowerRequirement", told);
        Assert.Contains(@"PlaySoundW: play \Windows\BELL.WAV (file, async, loop)", told);
        // The trailing newline ends the line right after async, so this matches only a play
        // without the loop flag.
        Assert.Contains(@"PlaySoundW: play \Windows\BELL.WAV (file, async)" + "\n", told);
    }

    [Fact]
    public void TheCountdownRestartsThreeTimesThenStops()
    {
        MainForm.snooze_minutes = 1;
        var told = Ui.Stderr(() => Ui.Sta(() =>
        {
            using (var f = new AlarmingForm())
            {
                f.Show();
                // The ticks are called directly. Each 60 ticks is one expiry, so 180 ticks make
                // three; the label still shows 00 : 00 from before the reset, and the timer stays
                // on until the fourth.
                for (int i = 0; i < 180; i++) Ui.Call(typeof(AlarmingForm), f, "timer1_Tick", f, EventArgs.Empty);
                Assert.Equal(3, Ui.Field(f, "times_played"));
                Assert.Equal("00 : 00", Label(f, "time_left_label"));
                Assert.True(((Timer)Ui.Field(f, "timer1")).Enabled);
                for (int i = 0; i < 60; i++) Ui.Call(typeof(AlarmingForm), f, "timer1_Tick", f, EventArgs.Empty);
                Assert.Equal("STOPPED", Label(f, "time_left_label"));
                Assert.False(((Timer)Ui.Field(f, "timer1")).Enabled);
            }
        }));
        Assert.EndsWith("(file, async)", told.Split('\n').Last(l => l.StartsWith("PlaySoundW")));
    }

    [Fact]
    public void NoSnoozeLengthShowsNoSnooze()
    {
        MainForm.snooze_minutes = 0;
        Ui.Sta(() =>
        {
            using (var f = new AlarmingForm())
            {
                f.Show();
                Assert.Equal("NO SNOOZE", Label(f, "snooze_label"));
                Assert.False(((Timer)Ui.Field(f, "timer1")).Enabled);
            }
        });
    }
}
