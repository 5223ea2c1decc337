/*
 * Checks the trial licence written on first start, how the form changes once a licence exists, and
 * that neither the register window nor Globals.IsRegistered accepts a code here.
 * Globals.CreateLicence returns 1 when it writes the file and 0 when it cannot.
 */
using System;
using System.IO;
using Xunit;

namespace dba2csv.Tests;

public class LicenceTests
{
    [Fact]
    public void FirstStartWritesATrialLicenceThatIsNotRegistered()
    {
        string folder = App.WriteSettings(new Form1.Settings { numrecur = 12, firstdate = new DateTime(2010, 1, 1), lastdate = new DateTime(2010, 12, 31) });

        // No licence exists on this first start, so the trial licence is written and the stored
        // settings are not applied: the recurrence count stays at the designer's 30.
        Form1 form = App.Start(folder);

        Assert.Equal(Globals.TrialInfo + Environment.NewLine, File.ReadAllText(Globals.LicenceFile));
        Assert.False(Globals.IsRegistered());
        Assert.False(form.DeleteLicenceToolStripMenuItem.Available);
        Assert.Equal(30m, form.NumericUpDown2.Value);

        // The second start finds the licence, applies the stored count of 12 and shows the licence
        // menu items.
        form = App.Start(folder);
        Assert.Equal(12m, form.NumericUpDown2.Value);
        Assert.True(form.DeleteLicenceToolStripMenuItem.Available);
        Assert.True(form.GetActivationCodeToolStripMenuItem.Available);
        Assert.Equal("Diary 2 Calendar", form.Text);
    }

    [Fact]
    public void RegisterAsksForACodeAndRefusesOne()
    {
        Form1 form = App.Start();
        string licence = File.ReadAllText(Globals.LicenceFile);
        form.GetActivationCodeToolStripMenuItem.PerformClick();
        RegisterForm register = MyProject.Forms.RegisterForm;
        Assert.True(register.Visible);
        Assert.Equal(licence, register.TextBoxLicence.Text);

        register.ButtonRegister.PerformClick();
        // An empty code gets a message asking for one, a filled-in code is refused, and neither
        // case changes the licence file.
        Assert.Contains("needed", register.LabelStatus.Text);
        register.TextBoxCode.Text = "A1B2-C3D4-E5F6";
        register.ButtonRegister.PerformClick();
        Assert.Contains("refused", register.LabelStatus.Text);
        Assert.Equal(licence, File.ReadAllText(Globals.LicenceFile));
        register.ButtonClose.PerformClick();
        Assert.True(register.IsDisposed);

        // Appending that code to the licence file by hand does not register either.
        File.AppendAllText(Globals.LicenceFile, "A1B2-C3D4-E5F6" + Environment.NewLine);
        Assert.False(Globals.IsRegistered());
    }

    [Fact]
    public void CreateLicenceAnswersZeroWhereTheFolderCannotBeWritten()
    {
        Globals.AppFolder = App.NewFolder() + "missing" + Path.DirectorySeparatorChar;
        Assert.Equal(0, Globals.CreateLicence(Globals.TrialInfo));
        Assert.False(Globals.IsRegistered());
    }
}
