/*
 * Tests the conversion of a Date Book archive into CSV rows through the main form, reading the
 * rows, category list, progress bar, labels and menu states back from the form after each step.
 * Most tests convert the sample with the designer defaults, then change an option and call
 * recalculate, pumping messages where the background worker has to run again. Globals holds static
 * state shared by every test, so a test that changes a global, such as the all-day switch, sets it
 * back before it ends.
 */
using System;
using System.IO;
using System.Linq;
using Xunit;

namespace dba2csv.Tests;

/// <summary>
/// tests/data/sample.dba through Form1, with the designer's options: recurrences simulated (30),
/// UK daylight time on, no offset, no date range, all categories.
/// </summary>
public class ConversionTests
{
    [Fact]
    public void AddFileConvertsTheArchive()
    {
        Form1 form = App.Open();

        string[] lines = App.Lines(form);
        Assert.Equal("Subject,Start Date,Start Time,End Date,End Time,All Day Event,Description,Private", lines[0]);
        // The output is one header row plus one row per occurrence: with 30 simulated recurrences
        // the 9 entries expand to 121 occurrences, the same count the status label reports.
        Assert.Equal(1 + 121, lines.Length);
        // A field holding a comma is wrapped in quotes and any quote inside it is doubled, so the
        // subject and the description each stay one CSV field.
        Assert.Contains("\"Dentist, Dr Smith\",03/05/2010,09:30 AM,03/05/2010,10:00 AM,False,\"Bring the \"\"blue\"\" card\",False", lines);
        Assert.Equal(new object[] { "Business", "Personal" }, form.ListBox1.Items.Cast<object>());
        Assert.Equal(100, form.ProgressBar1.Value);
        Assert.Contains("9 entries, 121 occurrences", form.Label6.Text);
        Assert.True(form.SaveToolStripMenuItem.Enabled);
        // The sample logs no warnings, so the warnings button stays off, unlike with the malformed
        // files further down.
        Assert.False(form.btnWarnings.Enabled);
    }

    [Fact]
    public void AddFileWindowCancelGoesBackWithNothingChanged()
    {
        Form1 form = App.Start();
        form.OpenToolStripMenuItem.PerformClick();
        // The main window hides while the file window is up and comes back whether that window is
        // left by Cancel or closed.
        Assert.False(form.Visible);
        Assert.True(MyProject.Forms.FileForm.Visible);

        MyProject.Forms.FileForm.ButtonCancel.PerformClick();
        Assert.True(form.Visible);
        Assert.False(MyProject.Forms.FileForm.Visible);
        form.OpenToolStripMenuItem.PerformClick();
        // Closing the file window hides it without disposing it, so it can be opened again.
        MyProject.Forms.FileForm.Close();
        Assert.True(form.Visible);
        Assert.False(MyProject.Forms.FileForm.IsDisposed);
        // Neither way of leaving converts anything, so the output stays empty.
        Assert.Equal("", form.RichTextBox1.Text);
    }

    [Fact]
    public void ASecondFileIsConvertedInsteadOfTheFirst()
    {
        Form1 form = App.Open();
        string path = Path.GetTempFileName();
        File.WriteAllText(path, "Subject,Start Date");

        form.OpenToolStripMenuItem.PerformClick();
        // Opening the file window starts no conversion; the path set here is converted only once
        // the window is left by Cancel.
        Assert.False(form.BackgroundWorker1.IsBusy);
        Globals.FilePath = path;
        MyProject.Forms.FileForm.ButtonCancel.PerformClick();
        App.Pump(form);

        // The header-only output of the second file replaces the 122 lines the sample produced.
        Assert.Single(App.Lines(form));
        Assert.Empty(form.ListBox1.Items);
    }

    [Fact]
    public void RecurrencesFollowTheOptionThroughRecalculate()
    {
        Form1 form = App.Open();
        form.CheckBox1.Checked = false;
        form.recalculate();
        App.Pump(form);
        // With recurrences off, each of the 9 entries gives one row and Gym keeps only its first
        // date.
        Assert.Equal(1 + 9, App.Lines(form).Length);
        Assert.Equal(new[] { "06/01/2010" }, App.StartDates(form, "Gym"));

        form.CheckBox1.Checked = true;
        form.NumericUpDown2.Value = 2;
        form.recalculate();
        App.Pump(form);
        // With 2 recurrences, the 4 entries that do not repeat give one row each and the 5
        // repeating ones give two rows each: 1 + 4 + 10 = 15 lines.
        Assert.Equal(1 + 4 + 5 * 2, App.Lines(form).Length);
        Assert.Equal(new[] { "06/01/2010", "06/03/2010" }, App.StartDates(form, "Gym"));
    }

    [Fact]
    public void DateRangeOffsetAndCategoryApplyWithoutReconverting()
    {
        Form1 form = App.Open();
        form.CheckBox3.Checked = true;
        form.DateTimePicker1.Value = new DateTime(2010, 6, 1);
        form.DateTimePicker2.Value = new DateTime(2010, 6, 7);
        form.NumericUpDown1.Value = 1.5m;
        form.ListBox1.SelectedIndex = 0;
        // With the archive bytes cleared, the filters have to work on rows already converted; the
        // worker staying idle shows that recalculate did not convert again.
        Globals.FileBytes = null;

        form.recalculate();

        Assert.False(form.BackgroundWorker1.IsBusy);
        // The 1.5 hour offset moves Stand-up from 09:00 to 10:30 AM, the 1 to 7 June range keeps
        // three of its dates, and with the first category, Business, selected no other entry is
        // left.
        Assert.Equal(new[]
        {
            "Stand-up,06/01/2010,10:30 AM,06/01/2010,10:45 AM,False,,False",
            "Stand-up,06/05/2010,10:30 AM,06/05/2010,10:45 AM,False,,False",
            "Stand-up,06/07/2010,10:30 AM,06/07/2010,10:45 AM,False,,False",
        }, App.Lines(form).Skip(1));
    }

    [Fact]
    public void DaylightTimeFollowsTheOption()
    {
        Form1 form = App.Open();
        Assert.Equal("Stand-up,06/01/2010,09:00 AM,06/01/2010,09:15 AM,False,,False", App.Lines(form, "Stand-up")[0]);
        // With daylight time on, the Clocks forward end, which falls after the change, gains an
        // hour while its start does not, so 12:30 to 01:30 becomes 12:30 to 02:30; the Clocks back
        // row shows 01:30 at both ends.
        Assert.Equal("Clocks forward,03/28/2010,12:30 AM,03/28/2010,02:30 AM,False,,False", App.Lines(form, "Clocks forward")[0]);
        Assert.Equal("Clocks back,10/31/2010,01:30 AM,10/31/2010,01:30 AM,False,,False", App.Lines(form, "Clocks back")[0]);
        Assert.Equal("Holiday,04/12/2010,12:00 AM,04/12/2010,12:00 AM,False,,True", App.Lines(form, "Holiday")[0]);

        form.DSTCheckBox.Checked = false;
        form.recalculate();
        App.Pump(form);
        // Turning daylight time off moves summer times back one hour, from 09:00 to 08:00, and
        // takes the extra hour off the Clocks forward end.
        Assert.Equal("Stand-up,06/01/2010,08:00 AM,06/01/2010,08:15 AM,False,,False", App.Lines(form, "Stand-up")[0]);
        Assert.Equal("Clocks forward,03/28/2010,12:30 AM,03/28/2010,01:30 AM,False,,False", App.Lines(form, "Clocks forward")[0]);
    }

    [Fact]
    public void AllDayOptionWritesUntimedEntriesAsAllDay()
    {
        Form1 form = App.Open();
        form.NumericUpDown1.Value = -2;
        form.recalculate();
        // The -2 hour offset leaves the untimed Holiday at midnight, while a timed entry such as
        // Stand-up moves from 09:00 to 07:00.
        Assert.Equal("Holiday,04/12/2010,12:00 AM,04/12/2010,12:00 AM,False,,True", App.Lines(form, "Holiday")[0]);

        form.AllDayToolStripMenuItem.PerformClick();
        form.recalculate();
        // With all-day on, the untimed entry loses both times and is marked as an all-day event;
        // the trailing True belongs to the Private column.
        Assert.Equal("Holiday,04/12/2010,,04/12/2010,,True,,True", App.Lines(form, "Holiday")[0]);
        Assert.Equal("Stand-up,06/01/2010,07:00 AM,06/01/2010,07:15 AM,False,,False", App.Lines(form, "Stand-up")[0]);
        // Reset because the all-day switch is static and would otherwise carry into later tests.
        Globals.AllDayEvents = false;
    }

    [Fact]
    public void CloseFileClearsTheOutput()
    {
        Form1 form = App.Open();
        form.CloseToolStripMenuItem.PerformClick();
        Assert.Equal("", form.RichTextBox1.Text);
        Assert.False(form.SaveToolStripMenuItem.Enabled);
        Assert.False(form.Button2.Enabled);
        // Closing drops the loaded archive bytes as well as the output and the save options.
        Assert.Null(Globals.FileBytes);
    }

    [Fact]
    public void AFileThatIsNotAnArchiveIsLogged()
    {
        string path = Path.GetTempFileName();
        File.WriteAllText(path, "Subject,Start Date");
        Form1 form = App.Open(path);

        // Only the header is written and the category list stays empty; the failure is written to
        // the log in the app folder and turns on the warnings button.
        Assert.Equal(1, App.Lines(form).Length);
        Assert.Empty(form.ListBox1.Items);
        Assert.True(form.btnWarnings.Enabled);
        string log = File.ReadAllText(Globals.AppFolder + StringTable.Get(-376801906));
        Assert.Contains(path + ", header: not a Date Book archive", log);
    }

    [Fact]
    public void UnreadableDataIsLoggedAndTheRecordsBeforeItStand()
    {
        byte[] sample = File.ReadAllBytes(App.Sample);
        string path = Path.GetTempFileName();
        // Cutting off the last 100 bytes ends the data early: records read before the cut, such as
        // Leap birthday, are still written, while Clocks back, which lies past the cut, is not.
        File.WriteAllBytes(path, sample.Take(sample.Length - 100).ToArray());
        Form1 form = App.Open(path);
        Assert.Contains("Leap birthday", form.RichTextBox1.Text);
        Assert.Empty(App.Lines(form, "Clocks back"));

        // The byte at the first offset where these eight bytes are followed by a 6 is set to 7,
        // which gives a field a type the reader rejects.
        int categoryField = Enumerable.Range(0, sample.Length).First(i => sample.Skip(i).Take(8).SequenceEqual(new byte[] { 1, 0, 0, 0, 1, 0, 0, 0 }) && sample[i + 8] == 6);
        sample[categoryField] = 7;
        File.WriteAllBytes(path, sample);
        form = App.Open(path);
        // Reading stops at the bad field, so only the two rows before it are written, one of them
        // Holiday, and the last log line names record 3, field 11, the type found and the type
        // expected.
        Assert.Equal(1 + 2, App.Lines(form).Length);
        Assert.Single(App.Lines(form, "Holiday"));

        string[] log = File.ReadAllLines(Globals.AppFolder + StringTable.Get(-376801906));
        Assert.Contains(path + ", record 3: field 11 has type 7 where 1 belongs", log.Last());
    }

    [Fact]
    public void RepeatBrandsFollowTheirRules()
    {
        Form1 form = App.Open();

        // Daily, every 2 days to 7 June, 3 June left out.
        Assert.Equal(new[] { "06/01/2010", "06/05/2010", "06/07/2010" }, App.StartDates(form, "Stand-up"));
        // Weekly, Tuesdays and Thursdays of every second week.
        Assert.Equal(new[] { "06/01/2010", "06/03/2010", "06/15/2010", "06/17/2010", "06/29/2010", "07/01/2010" }, App.StartDates(form, "Gym").Take(6));
        // Monthly by day, the last Tuesday.
        Assert.Equal(new[] { "01/26/2010", "02/23/2010", "03/30/2010", "04/27/2010", "05/25/2010", "06/29/2010" }, App.StartDates(form, "Club night").Take(6));
        // Monthly by date, the 31st or the month's last day.
        Assert.Equal(new[] { "01/31/2010", "02/28/2010", "03/31/2010", "04/30/2010" }, App.StartDates(form, "Rent").Take(4));
        // Rent uses the full 30 simulated recurrences of the designer default.
        Assert.Equal(30, App.StartDates(form, "Rent").Length);
        // Yearly from 29 February, to the end of 2031 that means no end.
        string[] birthdays = App.StartDates(form, "Leap birthday");
        Assert.Equal(new[] { "02/29/2008", "02/28/2009", "02/28/2010", "02/28/2011", "02/29/2012" }, birthdays.Take(5));
        // A yearly series from 2008 to 2031 has 24 dates, fewer than 30, so the end of 2031 stops
        // the series before the recurrence count does; in years without 29 February the date falls
        // on the 28th.
        Assert.Equal("02/28/2031", birthdays.Last());
    }
}
