using System;
using System.Windows.Forms;

namespace dba2csv;

/// <summary>
/// The program's start: runs the default instance of the main window.
/// </summary>
public static class Program
{
    [STAThread]
    public static void Main()
    {
        Application.Run(MyProject.Forms.Form1);
    }
}
