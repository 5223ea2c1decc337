/*
 * Runs the program's entry point and checks the main window's art, title and menus. Then checks
 * that stored settings and the all-day choice reach the controls at start and each time the window
 * is shown.
 */
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Xunit;

namespace dba2csv.Tests;

public class ProgramTests
{
    [Fact]
    public void StartOpensTheMainWindowWithItsPlaceholderArt()
    {
        Globals.FilePath = null;
        // Disposed so that the window checked is the one Main opens and not one left by an earlier
        // test.
        MyProject.Forms.Form1.Dispose();
        Globals.AppFolder = App.NewFolder();
        Form1 shown = null;
        string[] menus = null;
        EventHandler close = null;
        // Program.Main blocks in the message loop, so the checks run from the first Idle event.
        // The handler removes itself first so it runs only once, reads the menu texts while the
        // window is still open, then closes the window so Main returns.
        close = (sender, e) =>
        {
            Application.Idle -= close;
            shown = MyProject.Forms.Form1;
            Assert.True(shown.Visible);
            menus = shown.MenuStrip1.Items.Cast<ToolStripItem>().Select(item => item.Text).ToArray();
            shown.Close();
        };
        Application.Idle += close;

        Program.Main();

        Assert.Equal("Diary 2 Calendar", shown.Text);
        Assert.NotNull(shown.BackgroundImage);
        Assert.NotNull(shown.Panel1.BackgroundImage);
        Assert.NotNull(shown.MenuStrip1.BackgroundImage);
        Assert.NotNull(shown.Icon);
        Assert.Equal(new[] { "File", "Register", "Options", "Help" }, menus);
        Assert.True(shown.IsDisposed);
    }

    [Fact]
    public void StoredSettingsAreWhatTheControlsShowAtStart()
    {
        Form1.Settings stored = new Form1.Settings
        {
            gmtadjust = 1.5f,
            simrecur = false,
            numrecur = 12,
            datefilter = true,
            firstdate = new DateTime(2010, 1, 1),
            lastdate = new DateTime(2010, 12, 31),
        };
        string folder = App.WriteSettings(stored);
        Globals.AppFolder = folder;
        // A licence has to exist for the stored settings to be applied at start; CreateLicence
        // returns 1 when it writes one.
        Assert.Equal(1, Globals.CreateLicence(Globals.TrialInfo));

        Form1 form = App.Start(folder);

        Assert.Equal(1.5m, form.NumericUpDown1.Value);
        Assert.False(form.CheckBox1.Checked);
        Assert.Equal(12m, form.NumericUpDown2.Value);
        Assert.True(form.CheckBox3.Checked);
        // With the date filter on, the first date picker is enabled.
        Assert.True(form.DateTimePicker1.Enabled);
        Assert.Equal(stored.firstdate, form.DateTimePicker1.Value);
        Assert.Equal(stored.lastdate, form.DateTimePicker2.Value);
        Assert.True(form.DeleteLicenceToolStripMenuItem.Available);
    }

    [Fact]
    public void AllDayChoiceIsStoredAndReadBackWhenShownAgain()
    {
        Globals.AllDayEvents = false;
        Form1 form = App.Start();
        Assert.False(form.AllDayToolStripMenuItem.Checked);

        form.AllDayToolStripMenuItem.PerformClick();
        // Reload reads the stored settings back, which shows the click saved the choice and did
        // not only tick the menu item.
        MySettings.Default.Reload();
        Assert.True(MySettings.Default.AllDayEvents);
        form.Hide();
        form.AllDayToolStripMenuItem.Checked = false;
        // Showing the window again rereads the setting, so the menu item unticked by hand is
        // ticked once more.
        form.Show();
        Assert.True(form.AllDayToolStripMenuItem.Checked);

        form.AllDayToolStripMenuItem.PerformClick();
        form.Hide();
        form.Show();
        Assert.False(form.AllDayToolStripMenuItem.Checked);
        // Unticking clears the stored choice, so the next showing leaves the item unticked, and it
        // turns the static switch off too.
        Assert.False(Globals.AllDayEvents);
    }
}
