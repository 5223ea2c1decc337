using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Xml.Serialization;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace dba2csv.Tests;

/// <summary>
/// Starts the main window as the program does, with Globals.AppFolder in a new temporary folder.
/// </summary>
internal static class App
{
    public static string Sample => Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "sample.dba");

    public static string NewFolder()
    {
        return Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString()) + Path.DirectorySeparatorChar;
    }

    /// <summary>
    /// A new main window from MyProject.Forms, shown; with a file path, its conversion done.
    /// </summary>
    public static Form1 Start(string folder = null, string filePath = null)
    {
        Globals.FilePath = null;
        MyProject.Forms.Form1.Dispose();
        Globals.AppFolder = folder ?? NewFolder();
        Globals.FilePath = filePath;
        Form1 form = MyProject.Forms.Form1;
        form.Show();
        Pump(form);
        return form;
    }

    public static Form1 Open(string filePath = null, bool allDay = false)
    {
        Globals.AllDayEvents = allDay;
        return Start(null, filePath ?? Sample);
    }

    /// <summary>
    /// Runs the message loop until the conversion has completed.
    /// </summary>
    public static void Pump(Form1 form)
    {
        DateTime until = DateTime.Now.AddSeconds(30);
        do
        {
            Application.DoEvents();
        }
        while (form.BackgroundWorker1.IsBusy && DateTime.Now < until);
        Application.DoEvents();
    }

    /// <summary>
    /// Writes the settings file that Save Settings writes, in a new app folder.
    /// </summary>
    public static string WriteSettings(Form1.Settings settings)
    {
        string folder = NewFolder();
        Directory.CreateDirectory(folder);
        using (StreamWriter writer = new StreamWriter(folder + StringTable.Get(-376801942)))
        {
            new XmlSerializer(typeof(Form1.Settings)).Serialize(writer, settings);
        }
        return folder;
    }

    public static string[] Lines(Form1 form)
    {
        return form.RichTextBox1.Text.Split('\n');
    }

    public static string[] Lines(Form1 form, string subject)
    {
        return Lines(form).Where(line => line.StartsWith(subject + ",")).ToArray();
    }

    public static string[] StartDates(Form1 form, string subject)
    {
        return Lines(form, subject).Select(line => line.Split(',')[1]).ToArray();
    }
}
