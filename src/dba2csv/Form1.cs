/*
 * Main window of a desktop converter. It reads a chosen file's bytes, converts them on a
 * BackgroundWorker through Globals.ConvertFile, and renders the text into RichTextBox1 through
 * Globals.ShowResults. The option controls feed Globals and two fields. Changing an option after
 * output exists turns the Adjust button red, and recalculate then either reruns the worker or only
 * re-renders. Control passes from OpenToolStripMenuItem_Click to FileForm, back through
 * Form1_VisibleChanged to prepareUI, then to the worker and finally
 * BackgroundWorker1_RunWorkerCompleted, which unlocks the controls that prepareUI locked. The
 * output box can be written to disk in two text variants, and six option values round-trip through
 * an XML settings file.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Xml.Serialization;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace dba2csv;

/// <summary>
/// Each control is exposed as a virtual property. Most setters attach that control's event handler
/// when the instance is assigned. Because of this, InitializeComponent's assignments are what wire
/// the events, and no separate wiring step exists.
/// </summary>
[Microsoft.VisualBasic.CompilerServices.DesignerGenerated]
public class Form1 : System.Windows.Forms.Form
{
    /// <summary>
    /// Standard form disposal. Controls in the Controls collection are disposed by base.Dispose.
    /// Only the components container, which owns ToolTip1, is disposed here.
    /// </summary>
    [System.Diagnostics.DebuggerNonUserCode]
    protected override void Dispose(bool disposing)
    {
        // components is assigned only in InitializeComponent. It can be null only if disposal
        // happens before that ran. When disposing is false (finalizer path), managed members are
        // left alone.
        if ((disposing) && (components != null))
        {
            components.Dispose();
        }
        // The base call comes last so the container is released before the form and its child
        // controls go away.
        base.Dispose(disposing);
    }

    /// <summary>
    /// Builds every control and sets its layout and defaults. It also fixes these start states: the
    /// save items, Close File, Save buttons and Adjust are disabled, the Simulate and DST boxes are
    /// checked, and the recurrence count is 30. NumericUpDown1 allows -14 to 14 in steps of 0.5
    /// with one decimal place. NumericUpDown2 keeps the control's default 0 to 100 range. Handlers
    /// are live as soon as each property is assigned, so the value assignments here already run
    /// them. They only touch the Adjust flag when the output box has text, which it has not yet.
    /// DSTCheckBox's handler does set Globals.ConvertDst to true here.
    /// </summary>
    [System.Diagnostics.DebuggerStepThrough]
    private void InitializeComponent()
    {
        this.components = new System.ComponentModel.Container();
        System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(Form1));
        this.OpenFileDialog1 = new System.Windows.Forms.OpenFileDialog();
        this.MenuStrip1 = new System.Windows.Forms.MenuStrip();
        this.FileToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
        this.OpenToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
        this.SaveToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
        this.SaveForOutlookToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
        this.SaveSettingsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
        this.CloseToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
        this.ExitToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
        this.GetActivationCodeToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
        this.DeleteLicenceToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
        this.DeleteLogToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
        this.HelpToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
        this.HelpOnlineToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
        this.AboutToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
        this.OptionsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
        this.AllDayToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
        this.ProgressBar1 = new System.Windows.Forms.ProgressBar();
        this.Label1 = new System.Windows.Forms.Label();
        this.NumericUpDown1 = new System.Windows.Forms.NumericUpDown();
        this.Buttonadjust = new System.Windows.Forms.Button();
        this.SaveFileDialog1 = new System.Windows.Forms.SaveFileDialog();
        this.Label2 = new System.Windows.Forms.Label();
        this.CheckBox1 = new System.Windows.Forms.CheckBox();
        this.Label3 = new System.Windows.Forms.Label();
        this.NumericUpDown2 = new System.Windows.Forms.NumericUpDown();
        this.Label4 = new System.Windows.Forms.Label();
        this.Label5 = new System.Windows.Forms.Label();
        this.CheckBox2 = new System.Windows.Forms.CheckBox();
        this.RichTextBox1 = new System.Windows.Forms.RichTextBox();
        this.Label6 = new System.Windows.Forms.Label();
        this.BackgroundWorker1 = new System.ComponentModel.BackgroundWorker();
        this.DateTimePicker1 = new System.Windows.Forms.DateTimePicker();
        this.DateTimePicker2 = new System.Windows.Forms.DateTimePicker();
        this.Label7 = new System.Windows.Forms.Label();
        this.CheckBox3 = new System.Windows.Forms.CheckBox();
        this.ListBox1 = new System.Windows.Forms.ListBox();
        this.btnWarnings = new System.Windows.Forms.Button();
        this.Label8 = new System.Windows.Forms.Label();
        this.Label9 = new System.Windows.Forms.Label();
        this.DSTCheckBox = new System.Windows.Forms.CheckBox();
        this.ToolTip1 = new System.Windows.Forms.ToolTip(this.components);
        this.Panel1 = new System.Windows.Forms.Panel();
        this.Button3 = new System.Windows.Forms.Button();
        this.Button2 = new System.Windows.Forms.Button();
        this.Button1 = new System.Windows.Forms.Button();
        this.Label10 = new System.Windows.Forms.Label();
        this.MenuStrip1.SuspendLayout();
        ((System.ComponentModel.ISupportInitialize)this.NumericUpDown1).BeginInit();
        ((System.ComponentModel.ISupportInitialize)this.NumericUpDown2).BeginInit();
        this.Panel1.SuspendLayout();
        this.SuspendLayout();
        // 
        // OpenFileDialog1
        // 
        this.OpenFileDialog1.FileName = "OpenFileDialog1";
        // 
        // MenuStrip1
        // 
        this.MenuStrip1.BackgroundImage = global::dba2csv.Properties.Resources.blanco;
        this.MenuStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] { this.FileToolStripMenuItem, this.GetActivationCodeToolStripMenuItem, this.OptionsToolStripMenuItem, this.HelpToolStripMenuItem });
        this.MenuStrip1.Location = new System.Drawing.Point(0, 0);
        this.MenuStrip1.Name = "MenuStrip1";
        this.MenuStrip1.Padding = new System.Windows.Forms.Padding(7, 2, 0, 2);
        this.MenuStrip1.Size = new System.Drawing.Size(877, 24);
        this.MenuStrip1.TabIndex = 1;
        this.MenuStrip1.Text = "MenuStrip1";
        // 
        // FileToolStripMenuItem
        // 
        this.FileToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] { this.OpenToolStripMenuItem, this.SaveToolStripMenuItem, this.SaveForOutlookToolStripMenuItem, this.SaveSettingsToolStripMenuItem, this.CloseToolStripMenuItem, this.ExitToolStripMenuItem });
        this.FileToolStripMenuItem.Name = "FileToolStripMenuItem";
        this.FileToolStripMenuItem.Size = new System.Drawing.Size(35, 20);
        this.FileToolStripMenuItem.Text = "File";
        // 
        // OpenToolStripMenuItem
        // 
        this.OpenToolStripMenuItem.Name = "OpenToolStripMenuItem";
        this.OpenToolStripMenuItem.Size = new System.Drawing.Size(179, 22);
        this.OpenToolStripMenuItem.Text = "Add File";
        // 
        // SaveToolStripMenuItem
        // 
        this.SaveToolStripMenuItem.Enabled = false;
        this.SaveToolStripMenuItem.Name = "SaveToolStripMenuItem";
        this.SaveToolStripMenuItem.Size = new System.Drawing.Size(179, 22);
        this.SaveToolStripMenuItem.Text = "Save for Google";
        // 
        // SaveForOutlookToolStripMenuItem
        // 
        this.SaveForOutlookToolStripMenuItem.Enabled = false;
        this.SaveForOutlookToolStripMenuItem.Name = "SaveForOutlookToolStripMenuItem";
        this.SaveForOutlookToolStripMenuItem.Size = new System.Drawing.Size(179, 22);
        this.SaveForOutlookToolStripMenuItem.Text = "Save for Outlook";
        // 
        // SaveSettingsToolStripMenuItem
        // 
        this.SaveSettingsToolStripMenuItem.Name = "SaveSettingsToolStripMenuItem";
        this.SaveSettingsToolStripMenuItem.Size = new System.Drawing.Size(179, 22);
        this.SaveSettingsToolStripMenuItem.Text = "Save Settings";
        // 
        // CloseToolStripMenuItem
        // 
        this.CloseToolStripMenuItem.Enabled = false;
        this.CloseToolStripMenuItem.Name = "CloseToolStripMenuItem";
        this.CloseToolStripMenuItem.Size = new System.Drawing.Size(179, 22);
        this.CloseToolStripMenuItem.Text = "Close File";
        // 
        // ExitToolStripMenuItem
        // 
        this.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem";
        this.ExitToolStripMenuItem.Size = new System.Drawing.Size(179, 22);
        this.ExitToolStripMenuItem.Text = "Exit";
        // 
        // GetActivationCodeToolStripMenuItem
        // 
        this.GetActivationCodeToolStripMenuItem.Font = new System.Drawing.Font("Segoe UI", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
        this.GetActivationCodeToolStripMenuItem.ForeColor = System.Drawing.Color.Red;
        this.GetActivationCodeToolStripMenuItem.Name = "GetActivationCodeToolStripMenuItem";
        this.GetActivationCodeToolStripMenuItem.Size = new System.Drawing.Size(71, 20);
        this.GetActivationCodeToolStripMenuItem.Text = "Register";
        // 
        // DeleteLicenceToolStripMenuItem
        // 
        this.DeleteLicenceToolStripMenuItem.Name = "DeleteLicenceToolStripMenuItem";
        this.DeleteLicenceToolStripMenuItem.Size = new System.Drawing.Size(181, 22);
        this.DeleteLicenceToolStripMenuItem.Text = "Delete Licence.txt";
        this.DeleteLicenceToolStripMenuItem.Visible = false;
        // 
        // DeleteLogToolStripMenuItem
        // 
        this.DeleteLogToolStripMenuItem.Name = "DeleteLogToolStripMenuItem";
        this.DeleteLogToolStripMenuItem.Size = new System.Drawing.Size(181, 22);
        this.DeleteLogToolStripMenuItem.Text = "Delete Log.txt";
        // 
        // HelpToolStripMenuItem
        // 
        this.HelpToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] { this.HelpOnlineToolStripMenuItem, this.DeleteLicenceToolStripMenuItem, this.DeleteLogToolStripMenuItem, this.AboutToolStripMenuItem });
        this.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem";
        this.HelpToolStripMenuItem.Size = new System.Drawing.Size(40, 20);
        this.HelpToolStripMenuItem.Text = "Help";
        // 
        // HelpOnlineToolStripMenuItem
        // 
        this.HelpOnlineToolStripMenuItem.Name = "HelpOnlineToolStripMenuItem";
        this.HelpOnlineToolStripMenuItem.Size = new System.Drawing.Size(181, 22);
        this.HelpOnlineToolStripMenuItem.Text = "Help Online";
        // 
        // AboutToolStripMenuItem
        // 
        this.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem";
        this.AboutToolStripMenuItem.Size = new System.Drawing.Size(181, 22);
        this.AboutToolStripMenuItem.Text = "About Diary 2 Calendar";
        // 
        // OptionsToolStripMenuItem
        // 
        this.OptionsToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] { this.AllDayToolStripMenuItem });
        this.OptionsToolStripMenuItem.Name = "OptionsToolStripMenuItem";
        this.OptionsToolStripMenuItem.Size = new System.Drawing.Size(56, 20);
        this.OptionsToolStripMenuItem.Text = "Options";
        // 
        // AllDayToolStripMenuItem
        // 
        this.AllDayToolStripMenuItem.Name = "AllDayToolStripMenuItem";
        this.AllDayToolStripMenuItem.Size = new System.Drawing.Size(172, 22);
        this.AllDayToolStripMenuItem.Text = "All ";
        // 
        // ProgressBar1
        // 
        this.ProgressBar1.Location = new System.Drawing.Point(22, 485);
        this.ProgressBar1.Margin = new System.Windows.Forms.Padding(4);
        this.ProgressBar1.Name = "ProgressBar1";
        this.ProgressBar1.Size = new System.Drawing.Size(830, 15);
        this.ProgressBar1.TabIndex = 5;
        // 
        // Label1
        // 
        this.Label1.AutoSize = true;
        this.Label1.BackColor = System.Drawing.Color.Transparent;
        this.Label1.Font = new System.Drawing.Font("Segoe UI", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
        this.Label1.Location = new System.Drawing.Point(402, 144);
        this.Label1.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
        this.Label1.Name = "Label1";
        this.Label1.Size = new System.Drawing.Size(166, 16);
        this.Label1.TabIndex = 10;
        this.Label1.Text = "Apply Offset to UK Time";
        this.ToolTip1.SetToolTip(this.Label1, "Allows to compensate for inaccurate GMT dates stored in the file (if any)");
        // 
        // NumericUpDown1
        // 
        this.NumericUpDown1.DecimalPlaces = 1;
        this.NumericUpDown1.Increment = new decimal(new int[] { 5, 0, 0, 65536 });
        this.NumericUpDown1.Location = new System.Drawing.Point(570, 143);
        this.NumericUpDown1.Margin = new System.Windows.Forms.Padding(4);
        this.NumericUpDown1.Maximum = new decimal(new int[] { 14, 0, 0, 0 });
        this.NumericUpDown1.Minimum = new decimal(new int[] { 14, 0, 0, -2147483648 });
        this.NumericUpDown1.Name = "NumericUpDown1";
        this.NumericUpDown1.Size = new System.Drawing.Size(50, 21);
        this.NumericUpDown1.TabIndex = 9;
        this.ToolTip1.SetToolTip(this.NumericUpDown1, "Allows to compensate for inaccurate GMT dates stored in the file (if any)");
        // 
        // Buttonadjust
        // 
        this.Buttonadjust.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(224)))), ((int)(((byte)(224)))), ((int)(((byte)(224)))));
        this.Buttonadjust.Enabled = false;
        this.Buttonadjust.Font = new System.Drawing.Font("Segoe UI", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
        this.Buttonadjust.Location = new System.Drawing.Point(665, 89);
        this.Buttonadjust.Margin = new System.Windows.Forms.Padding(4);
        this.Buttonadjust.Name = "Buttonadjust";
        this.Buttonadjust.Size = new System.Drawing.Size(189, 30);
        this.Buttonadjust.TabIndex = 11;
        this.Buttonadjust.Text = "Adjust Date Range";
        this.ToolTip1.SetToolTip(this.Buttonadjust, resources.GetString("Buttonadjust.ToolTip"));
        this.Buttonadjust.UseVisualStyleBackColor = false;
        // 
        // Label2
        // 
        this.Label2.AutoSize = true;
        this.Label2.BackColor = System.Drawing.Color.Transparent;
        this.Label2.Font = new System.Drawing.Font("Segoe UI", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
        this.Label2.Location = new System.Drawing.Point(18, 90);
        this.Label2.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
        this.Label2.Name = "Label2";
        this.Label2.Size = new System.Drawing.Size(190, 16);
        this.Label2.TabIndex = 13;
        this.Label2.Text = "Simulate Monthly Recurrences";
        this.ToolTip1.SetToolTip(this.Label2, "Simulate simple recurring events, also known as \"parent events\"");
        // 
        // CheckBox1
        // 
        this.CheckBox1.AutoSize = true;
        this.CheckBox1.Checked = true;
        this.CheckBox1.CheckState = System.Windows.Forms.CheckState.Checked;
        this.CheckBox1.Location = new System.Drawing.Point(225, 90);
        this.CheckBox1.Margin = new System.Windows.Forms.Padding(4);
        this.CheckBox1.Name = "CheckBox1";
        this.CheckBox1.Size = new System.Drawing.Size(15, 14);
        this.CheckBox1.TabIndex = 3;
        this.ToolTip1.SetToolTip(this.CheckBox1, "Simulate simple recurring events, also known as \"parent events\"");
        this.CheckBox1.UseVisualStyleBackColor = true;
        // 
        // Label3
        // 
        this.Label3.AutoSize = true;
        this.Label3.BackColor = System.Drawing.Color.Transparent;
        this.Label3.Font = new System.Drawing.Font("Segoe UI", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
        this.Label3.Location = new System.Drawing.Point(18, 124);
        this.Label3.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
        this.Label3.Name = "Label3";
        this.Label3.Size = new System.Drawing.Size(162, 16);
        this.Label3.TabIndex = 15;
        this.Label3.Text = "Number of Recurrences";
        this.ToolTip1.SetToolTip(this.Label3, "Number of Instances to be Printed. Initially set to 60 as GCal imports only up t" +
                "o 61");
        // 
        // NumericUpDown2
        // 
        this.NumericUpDown2.Location = new System.Drawing.Point(225, 127);
        this.NumericUpDown2.Margin = new System.Windows.Forms.Padding(4);
        this.NumericUpDown2.Name = "NumericUpDown2";
        this.NumericUpDown2.Size = new System.Drawing.Size(59, 21);
        this.NumericUpDown2.TabIndex = 4;
        this.ToolTip1.SetToolTip(this.NumericUpDown2, "Number of Instances to be Printed. Initially set to 60 as GCal imports only up t" +
                "o 61");
        this.NumericUpDown2.Value = new decimal(new int[] { 30, 0, 0, 0 });
        // 
        // Label4
        // 
        this.Label4.AutoSize = true;
        this.Label4.BackColor = System.Drawing.Color.Transparent;
        this.Label4.Font = new System.Drawing.Font("Segoe UI", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
        this.Label4.Location = new System.Drawing.Point(17, 143);
        this.Label4.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
        this.Label4.Name = "Label4";
        this.Label4.Size = new System.Drawing.Size(104, 16);
        this.Label4.TabIndex = 18;
        this.Label4.Text = "Number of Days";
        // 
        // Label5
        // 
        this.Label5.AutoSize = true;
        this.Label5.BackColor = System.Drawing.Color.Transparent;
        this.Label5.Font = new System.Drawing.Font("Segoe UI", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
        this.Label5.Location = new System.Drawing.Point(402, 89);
        this.Label5.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
        this.Label5.Name = "Label5";
        this.Label5.Size = new System.Drawing.Size(151, 16);
        this.Label5.TabIndex = 19;
        this.Label5.Text = "Convert to UK Daylight Time";
        this.ToolTip1.SetToolTip(this.Label5, "When ticked, the import process from the file to Google calendar will convert GM" +
                "T time to UK daylight time. Useful when used with Outlook's Import/Export functi" +
                "on");
        // 
        // CheckBox2
        // 
        this.CheckBox2.AutoSize = true;
        this.CheckBox2.Location = new System.Drawing.Point(570, 89);
        this.CheckBox2.Margin = new System.Windows.Forms.Padding(4);
        this.CheckBox2.Name = "CheckBox2";
        this.CheckBox2.Size = new System.Drawing.Size(15, 14);
        this.CheckBox2.TabIndex = 8;
        this.ToolTip1.SetToolTip(this.CheckBox2, "When ticked, the import process from the file to Google calendar will convert GM" +
                "T time to UK daylight time. Useful when used with Outlook's Import/Export functi" +
                "on");
        this.CheckBox2.UseVisualStyleBackColor = true;
        // 
        // RichTextBox1
        // 
        this.RichTextBox1.Location = new System.Drawing.Point(24, 237);
        this.RichTextBox1.Margin = new System.Windows.Forms.Padding(4);
        this.RichTextBox1.Name = "RichTextBox1";
        this.RichTextBox1.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical;
        this.RichTextBox1.Size = new System.Drawing.Size(829, 238);
        this.RichTextBox1.TabIndex = 13;
        this.RichTextBox1.Text = "";
        // 
        // Label6
        // 
        this.Label6.AutoSize = true;
        this.Label6.BackColor = System.Drawing.Color.Transparent;
        this.Label6.Font = new System.Drawing.Font("Segoe UI", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
        this.Label6.Location = new System.Drawing.Point(21, 523);
        this.Label6.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
        this.Label6.Name = "Label6";
        this.Label6.Size = new System.Drawing.Size(43, 16);
        this.Label6.TabIndex = 21;
        this.Label6.Text = "Status";
        // 
        // BackgroundWorker1
        // 
        this.BackgroundWorker1.WorkerReportsProgress = true;
        this.BackgroundWorker1.WorkerSupportsCancellation = true;
        // 
        // DateTimePicker1
        // 
        this.DateTimePicker1.Location = new System.Drawing.Point(134, 178);
        this.DateTimePicker1.Margin = new System.Windows.Forms.Padding(4);
        this.DateTimePicker1.MaxDate = new System.DateTime(2012, 12, 31, 0, 0, 0, 0);
        this.DateTimePicker1.MinDate = new System.DateTime(1968, 6, 11, 0, 0, 0, 0);
        this.DateTimePicker1.Name = "DateTimePicker1";
        this.DateTimePicker1.ShowUpDown = true;
        this.DateTimePicker1.Size = new System.Drawing.Size(217, 21);
        this.DateTimePicker1.TabIndex = 6;
        this.DateTimePicker1.Value = new System.DateTime(1968, 6, 11, 0, 0, 0, 0);
        // 
        // DateTimePicker2
        // 
        this.DateTimePicker2.Location = new System.Drawing.Point(134, 209);
        this.DateTimePicker2.Margin = new System.Windows.Forms.Padding(4);
        this.DateTimePicker2.MaxDate = new System.DateTime(2012, 12, 31, 0, 0, 0, 0);
        this.DateTimePicker2.MinDate = new System.DateTime(1968, 6, 11, 0, 0, 0, 0);
        this.DateTimePicker2.Name = "DateTimePicker2";
        this.DateTimePicker2.ShowUpDown = true;
        this.DateTimePicker2.Size = new System.Drawing.Size(217, 21);
        this.DateTimePicker2.TabIndex = 7;
        this.DateTimePicker2.Value = new System.DateTime(2012, 12, 31, 0, 0, 0, 0);
        // 
        // Label7
        // 
        this.Label7.AutoSize = true;
        this.Label7.Font = new System.Drawing.Font("Segoe UI", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
        this.Label7.Location = new System.Drawing.Point(357, 182);
        this.Label7.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
        this.Label7.Name = "Label7";
        this.Label7.Size = new System.Drawing.Size(0, 13);
        this.Label7.TabIndex = 24;
        // 
        // CheckBox3
        // 
        this.CheckBox3.AutoSize = true;
        this.CheckBox3.BackColor = System.Drawing.Color.Transparent;
        this.CheckBox3.Font = new System.Drawing.Font("Segoe UI", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
        this.CheckBox3.Location = new System.Drawing.Point(24, 180);
        this.CheckBox3.Margin = new System.Windows.Forms.Padding(4);
        this.CheckBox3.Name = "CheckBox3";
        this.CheckBox3.Size = new System.Drawing.Size(99, 20);
        this.CheckBox3.TabIndex = 5;
        this.CheckBox3.Text = "Date Start";
        this.ToolTip1.SetToolTip(this.CheckBox3, "Allows to set up a range of dates to filter events to be imported from the file.\r" +
                "\nInitial setting is all recorded events in file.");
        this.CheckBox3.UseVisualStyleBackColor = false;
        // 
        // ListBox1
        // 
        this.ListBox1.FormattingEnabled = true;
        this.ListBox1.ItemHeight = 15;
        this.ListBox1.Location = new System.Drawing.Point(665, 158);
        this.ListBox1.Margin = new System.Windows.Forms.Padding(4);
        this.ListBox1.Name = "ListBox1";
        this.ListBox1.ScrollAlwaysVisible = true;
        this.ListBox1.Size = new System.Drawing.Size(186, 64);
        this.ListBox1.TabIndex = 12;
        this.ToolTip1.SetToolTip(this.ListBox1, "Listbox identifying all categories registered in the file");
        // 
        // btnWarnings
        // 
        this.btnWarnings.BackColor = System.Drawing.SystemColors.ButtonFace;
        this.btnWarnings.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
        this.btnWarnings.Location = new System.Drawing.Point(648, 512);
        this.btnWarnings.Margin = new System.Windows.Forms.Padding(4);
        this.btnWarnings.Name = "btnWarnings";
        this.btnWarnings.Size = new System.Drawing.Size(203, 26);
        this.btnWarnings.TabIndex = 14;
        this.btnWarnings.Text = "Messages";
        this.ToolTip1.SetToolTip(this.btnWarnings, "Click to open: if imported messages have warning or \"C\" are present.");
        this.btnWarnings.UseVisualStyleBackColor = false;
        // 
        // Label8
        // 
        this.Label8.AutoSize = true;
        this.Label8.BackColor = System.Drawing.Color.Transparent;
        this.Label8.Font = new System.Drawing.Font("Segoe UI", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
        this.Label8.Location = new System.Drawing.Point(405, 201);
        this.Label8.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
        this.Label8.Name = "Label8";
        this.Label8.Size = new System.Drawing.Size(108, 16);
        this.Label8.TabIndex = 29;
        this.Label8.Text = "Diary Settings Missing?";
        this.ToolTip1.SetToolTip(this.Label8, "When ticked, the file is read in its original format and import will be similar t" +
                "o Outlook's own import tool");
        // 
        // Label9
        // 
        this.Label9.AutoSize = true;
        this.Label9.BackColor = System.Drawing.Color.Transparent;
        this.Label9.Font = new System.Drawing.Font("Segoe UI", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
        this.Label9.Location = new System.Drawing.Point(662, 138);
        this.Label9.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
        this.Label9.Name = "Label9";
        this.Label9.Size = new System.Drawing.Size(84, 16);
        this.Label9.TabIndex = 30;
        this.Label9.Text = "Categories";
        // 
        // DSTCheckBox
        // 
        this.DSTCheckBox.AutoSize = true;
        this.DSTCheckBox.Checked = true;
        this.DSTCheckBox.CheckState = System.Windows.Forms.CheckState.Checked;
        this.DSTCheckBox.Location = new System.Drawing.Point(570, 200);
        this.DSTCheckBox.Margin = new System.Windows.Forms.Padding(4);
        this.DSTCheckBox.Name = "DSTCheckBox";
        this.DSTCheckBox.Size = new System.Drawing.Size(15, 14);
        this.DSTCheckBox.TabIndex = 10;
        this.ToolTip1.SetToolTip(this.DSTCheckBox, "When ticked, the file is read in its original format and import will be similar t" +
                "o Outlook's own import tool");
        this.DSTCheckBox.UseVisualStyleBackColor = true;
        // 
        // Panel1
        // 
        this.Panel1.BackgroundImage = global::dba2csv.Properties.Resources.blanco;
        this.Panel1.Controls.Add(this.Button3);
        this.Panel1.Controls.Add(this.Button2);
        this.Panel1.Controls.Add(this.Button1);
        this.Panel1.Location = new System.Drawing.Point(22, 37);
        this.Panel1.Margin = new System.Windows.Forms.Padding(4);
        this.Panel1.Name = "Panel1";
        this.Panel1.Size = new System.Drawing.Size(830, 40);
        this.Panel1.TabIndex = 32;
        // 
        // Button3
        // 
        this.Button3.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
        this.Button3.BackColor = System.Drawing.SystemColors.ButtonFace;
        this.Button3.Enabled = false;
        this.Button3.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
        this.Button3.Font = new System.Drawing.Font("Segoe UI", 11.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
        this.Button3.Location = new System.Drawing.Point(560, 4);
        this.Button3.Margin = new System.Windows.Forms.Padding(4);
        this.Button3.Name = "Button3";
        this.Button3.Size = new System.Drawing.Size(266, 31);
        this.Button3.TabIndex = 2;
        this.Button3.Text = "Save for Outlook";
        this.Button3.UseVisualStyleBackColor = false;
        // 
        // Button2
        // 
        this.Button2.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
        this.Button2.BackColor = System.Drawing.SystemColors.ButtonFace;
        this.Button2.Enabled = false;
        this.Button2.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
        this.Button2.Font = new System.Drawing.Font("Segoe UI", 11.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
        this.Button2.Location = new System.Drawing.Point(282, 4);
        this.Button2.Margin = new System.Windows.Forms.Padding(4);
        this.Button2.Name = "Button2";
        this.Button2.Size = new System.Drawing.Size(266, 31);
        this.Button2.TabIndex = 1;
        this.Button2.Text = "Save For Google";
        this.Button2.UseVisualStyleBackColor = false;
        // 
        // Button1
        // 
        this.Button1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
        this.Button1.BackColor = System.Drawing.SystemColors.ButtonFace;
        this.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
        this.Button1.Font = new System.Drawing.Font("Segoe UI", 11.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
        this.Button1.Location = new System.Drawing.Point(4, 4);
        this.Button1.Margin = new System.Windows.Forms.Padding(4);
        this.Button1.Name = "Button1";
        this.Button1.Size = new System.Drawing.Size(266, 31);
        this.Button1.TabIndex = 0;
        this.Button1.Text = "Add file";
        this.Button1.UseVisualStyleBackColor = false;
        // 
        // Label10
        // 
        this.Label10.BackColor = System.Drawing.Color.Transparent;
        this.Label10.Font = new System.Drawing.Font("Segoe UI", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
        this.Label10.ForeColor = System.Drawing.Color.Black;
        this.Label10.Location = new System.Drawing.Point(413, 0);
        this.Label10.Name = "Label10";
        this.Label10.Size = new System.Drawing.Size(438, 26);
        this.Label10.TabIndex = 33;
        this.Label10.Text = "Label10";
        this.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        // 
        // Form1
        // 
        this.AutoScaleDimensions = new System.Drawing.SizeF(7F, 15F);
        this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
        this.AutoSize = true;
        this.BackgroundImage = global::dba2csv.Properties.Resources.blanco;
        this.ClientSize = new System.Drawing.Size(877, 546);
        this.Controls.Add(this.Label10);
        this.Controls.Add(this.Panel1);
        this.Controls.Add(this.DSTCheckBox);
        this.Controls.Add(this.Label9);
        this.Controls.Add(this.Label8);
        this.Controls.Add(this.btnWarnings);
        this.Controls.Add(this.ListBox1);
        this.Controls.Add(this.CheckBox3);
        this.Controls.Add(this.Label7);
        this.Controls.Add(this.DateTimePicker2);
        this.Controls.Add(this.DateTimePicker1);
        this.Controls.Add(this.Label6);
        this.Controls.Add(this.RichTextBox1);
        this.Controls.Add(this.CheckBox2);
        this.Controls.Add(this.Label5);
        this.Controls.Add(this.Label4);
        this.Controls.Add(this.NumericUpDown2);
        this.Controls.Add(this.Label3);
        this.Controls.Add(this.CheckBox1);
        this.Controls.Add(this.Label2);
        this.Controls.Add(this.Buttonadjust);
        this.Controls.Add(this.NumericUpDown1);
        this.Controls.Add(this.Label1);
        this.Controls.Add(this.ProgressBar1);
        this.Controls.Add(this.MenuStrip1);
        this.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
        this.Icon = (System.Drawing.Icon)resources.GetObject("$this.Icon");
        this.MainMenuStrip = this.MenuStrip1;
        this.Margin = new System.Windows.Forms.Padding(4);
        this.MaximizeBox = false;
        this.Name = "Form1";
        this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
        this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
        this.Text = "Diary 2 Calendar";
        this.MenuStrip1.ResumeLayout(false);
        this.MenuStrip1.PerformLayout();
        ((System.ComponentModel.ISupportInitialize)this.NumericUpDown1).EndInit();
        ((System.ComponentModel.ISupportInitialize)this.NumericUpDown2).EndInit();
        this.Panel1.ResumeLayout(false);
        this.ResumeLayout(false);
        this.PerformLayout();
    }

    /// <summary>
    /// Plain auto-properties like this one carry no event wiring. Replacing the instance changes
    /// nothing else.
    /// </summary>
    internal virtual System.Windows.Forms.OpenFileDialog OpenFileDialog1{ get; set; }
    internal virtual System.Windows.Forms.MenuStrip MenuStrip1{ get; set; }
    internal virtual System.Windows.Forms.ToolStripMenuItem FileToolStripMenuItem{ get; set; }
    /// <summary>
    /// Add File menu item. Its Click goes to OpenToolStripMenuItem_Click, which Button1 also uses,
    /// so both entry points behave the same.
    /// </summary>
    internal virtual System.Windows.Forms.ToolStripMenuItem OpenToolStripMenuItem
    {
        // Synchronized on an instance accessor locks on the form object for the call. Every wired
        // property here uses the same pattern.
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        get
        {
            return _OpenToolStripMenuItem;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            // Reassigning the control moves the Click handler off the old instance and onto the
            // new one, so it is never attached twice.
            EventHandler handler = this.OpenToolStripMenuItem_Click;
            // On the first assignment from InitializeComponent the backing field is still null, so
            // there is nothing to detach.
            if (_OpenToolStripMenuItem != null)
            {
                _OpenToolStripMenuItem.Click -= handler;
            }
            _OpenToolStripMenuItem = value;
            // Assigning null leaves the field empty and attaches nothing. The old control keeps no
            // handler from this form.
            if (_OpenToolStripMenuItem != null)
            {
                _OpenToolStripMenuItem.Click += handler;
            }
        }
    }

    /// <summary>
    /// Close File item. It is enabled only after a conversion completes, and its handler clears the
    /// output and the loaded file state in Globals.
    /// </summary>
    internal virtual System.Windows.Forms.ToolStripMenuItem CloseToolStripMenuItem
    {
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        get
        {
            return _CloseToolStripMenuItem;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            EventHandler handler = this.CloseToolStripMenuItem_Click;
            if (_CloseToolStripMenuItem != null)
            {
                _CloseToolStripMenuItem.Click -= handler;
            }
            _CloseToolStripMenuItem = value;
            if (_CloseToolStripMenuItem != null)
            {
                _CloseToolStripMenuItem.Click += handler;
            }
        }
    }

    /// <summary>
    /// Exit item. Its handler closes the form, which in turn closes FileForm through
    /// Form1_FormClosing.
    /// </summary>
    internal virtual System.Windows.Forms.ToolStripMenuItem ExitToolStripMenuItem
    {
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        get
        {
            return _ExitToolStripMenuItem;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            EventHandler handler = this.ExitToolStripMenuItem_Click;
            if (_ExitToolStripMenuItem != null)
            {
                _ExitToolStripMenuItem.Click -= handler;
            }
            _ExitToolStripMenuItem = value;
            if (_ExitToolStripMenuItem != null)
            {
                _ExitToolStripMenuItem.Click += handler;
            }
        }
    }

    internal virtual System.Windows.Forms.ProgressBar ProgressBar1{ get; set; }
    internal virtual System.Windows.Forms.Label Label1{ get; set; }
    /// <summary>
    /// Offset control. Value changes go to NumericUpDown1_ValueChanged, which only raises the
    /// pending flag. The value reaches Globals.GmtAdjust in recalculate or
    /// BackgroundWorker1_DoWork.
    /// </summary>
    internal virtual System.Windows.Forms.NumericUpDown NumericUpDown1
    {
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        get
        {
            return _NumericUpDown1;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            EventHandler handler = this.NumericUpDown1_ValueChanged;
            if (_NumericUpDown1 != null)
            {
                _NumericUpDown1.ValueChanged -= handler;
            }
            _NumericUpDown1 = value;
            if (_NumericUpDown1 != null)
            {
                _NumericUpDown1.ValueChanged += handler;
            }
        }
    }

    /// <summary>
    /// The Adjust button is both the action and the pending indicator. When enabled and red, the
    /// current options differ from what produced the shown output.
    /// </summary>
    internal virtual System.Windows.Forms.Button Buttonadjust
    {
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        get
        {
            return _Buttonadjust;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            EventHandler handler = this.Buttonadjust_Click;
            if (_Buttonadjust != null)
            {
                _Buttonadjust.Click -= handler;
            }
            _Buttonadjust = value;
            if (_Buttonadjust != null)
            {
                _Buttonadjust.Click += handler;
            }
        }
    }

    /// <summary>
    /// Save for Google item. Button2 shares its handler, so both ask about pending changes before
    /// writing.
    /// </summary>
    internal virtual System.Windows.Forms.ToolStripMenuItem SaveToolStripMenuItem
    {
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        get
        {
            return _SaveToolStripMenuItem;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            EventHandler handler = this.SaveToolStripMenuItem_Click;
            if (_SaveToolStripMenuItem != null)
            {
                _SaveToolStripMenuItem.Click -= handler;
            }
            _SaveToolStripMenuItem = value;
            if (_SaveToolStripMenuItem != null)
            {
                _SaveToolStripMenuItem.Click += handler;
            }
        }
    }

    /// <summary>
    /// Only SaveForOutlook and SaveForGoogle use this dialog. They set its filter each time before
    /// showing it.
    /// </summary>
    internal virtual System.Windows.Forms.SaveFileDialog SaveFileDialog1
    {
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        get;
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set;
    }

    internal virtual System.Windows.Forms.Label Label2{ get; set; }
    /// <summary>
    /// Simulate recurrences checkbox. Toggling it is one of the three changes that make recalculate
    /// run a full conversion instead of a re-render.
    /// </summary>
    internal virtual System.Windows.Forms.CheckBox CheckBox1
    {
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        get
        {
            return _CheckBox1;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            EventHandler handler = this.CheckBox1_CheckedChanged;
            if (_CheckBox1 != null)
            {
                _CheckBox1.CheckedChanged -= handler;
            }
            _CheckBox1 = value;
            if (_CheckBox1 != null)
            {
                _CheckBox1.CheckedChanged += handler;
            }
        }
    }

    internal virtual System.Windows.Forms.Label Label3{ get; set; }
    /// <summary>
    /// Recurrence count. It is compared as a decimal against Globals.LastNumRecur and passed to
    /// ConvertFile as an int through numrecur.
    /// </summary>
    internal virtual System.Windows.Forms.NumericUpDown NumericUpDown2
    {
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        get
        {
            return _NumericUpDown2;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            EventHandler handler = this.NumericUpDown2_ValueChanged;
            if (_NumericUpDown2 != null)
            {
                _NumericUpDown2.ValueChanged -= handler;
            }
            _NumericUpDown2 = value;
            if (_NumericUpDown2 != null)
            {
                _NumericUpDown2.ValueChanged += handler;
            }
        }
    }

    internal virtual System.Windows.Forms.Label Label4{ get; set; }
    internal virtual System.Windows.Forms.Label Label5{ get; set; }
    /// <summary>
    /// This checkbox only controls whether the output box can be edited. The text a user types
    /// there is what both save methods write.
    /// </summary>
    internal virtual System.Windows.Forms.CheckBox CheckBox2
    {
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        get
        {
            return _CheckBox2;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            EventHandler handler = this.CheckBox2_CheckedChanged;
            if (_CheckBox2 != null)
            {
                _CheckBox2.CheckedChanged -= handler;
            }
            _CheckBox2 = value;
            if (_CheckBox2 != null)
            {
                _CheckBox2.CheckedChanged += handler;
            }
        }
    }

    internal virtual System.Windows.Forms.ToolStripMenuItem HelpToolStripMenuItem{ get; set; }
    /// <summary>
    /// Help Online item. Its handler starts an external process only when a network connection is
    /// reported.
    /// </summary>
    internal virtual System.Windows.Forms.ToolStripMenuItem HelpOnlineToolStripMenuItem
    {
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        get
        {
            return _HelpOnlineToolStripMenuItem;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            EventHandler handler = this.HelpOnlineToolStripMenuItem_Click;
            if (_HelpOnlineToolStripMenuItem != null)
            {
                _HelpOnlineToolStripMenuItem.Click -= handler;
            }
            _HelpOnlineToolStripMenuItem = value;
            if (_HelpOnlineToolStripMenuItem != null)
            {
                _HelpOnlineToolStripMenuItem.Click += handler;
            }
        }
    }

    /// <summary>
    /// About item. Its handler reads a file version from a path under the Program Files folder and
    /// shows it.
    /// </summary>
    internal virtual System.Windows.Forms.ToolStripMenuItem AboutToolStripMenuItem
    {
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        get
        {
            return _AboutToolStripMenuItem;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            EventHandler handler = this.AboutToolStripMenuItem_Click;
            if (_AboutToolStripMenuItem != null)
            {
                _AboutToolStripMenuItem.Click -= handler;
            }
            _AboutToolStripMenuItem = value;
            if (_AboutToolStripMenuItem != null)
            {
                _AboutToolStripMenuItem.Click += handler;
            }
        }
    }

    internal virtual System.Windows.Forms.RichTextBox RichTextBox1{ get; set; }
    internal virtual System.Windows.Forms.Label Label6{ get; set; }
    /// <summary>
    /// The worker that runs the conversion. Its DoWork runs off the UI thread. ProgressChanged and
    /// RunWorkerCompleted are delivered back on the UI thread, where the progress bar and result
    /// controls are touched.
    /// </summary>
    internal virtual System.ComponentModel.BackgroundWorker BackgroundWorker1
    {
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        get
        {
            return _BackgroundWorker1;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            // All three worker events move together with the worker instance.
            System.ComponentModel.ProgressChangedEventHandler progressChanged = this.backgroundWorker1_ProgressChanged;
            System.ComponentModel.RunWorkerCompletedEventHandler runWorkerCompleted = this.BackgroundWorker1_RunWorkerCompleted;
            System.ComponentModel.DoWorkEventHandler doWork = this.BackgroundWorker1_DoWork;
            if (_BackgroundWorker1 != null)
            {
                _BackgroundWorker1.ProgressChanged -= progressChanged;
                _BackgroundWorker1.RunWorkerCompleted -= runWorkerCompleted;
                _BackgroundWorker1.DoWork -= doWork;
            }
            _BackgroundWorker1 = value;
            if (_BackgroundWorker1 != null)
            {
                _BackgroundWorker1.ProgressChanged += progressChanged;
                _BackgroundWorker1.RunWorkerCompleted += runWorkerCompleted;
                _BackgroundWorker1.DoWork += doWork;
            }
        }
    }

    /// <summary>
    /// Save Settings item. It writes the six persisted option values to the XML settings file in
    /// the app folder.
    /// </summary>
    internal virtual System.Windows.Forms.ToolStripMenuItem SaveSettingsToolStripMenuItem
    {
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        get
        {
            return _SaveSettingsToolStripMenuItem;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            EventHandler handler = this.SaveSettingsToolStripMenuItem_Click;
            if (_SaveSettingsToolStripMenuItem != null)
            {
                _SaveSettingsToolStripMenuItem.Click -= handler;
            }
            _SaveSettingsToolStripMenuItem = value;
            if (_SaveSettingsToolStripMenuItem != null)
            {
                _SaveSettingsToolStripMenuItem.Click += handler;
            }
        }
    }

    /// <summary>
    /// Start date of the filter. Its handler keeps it no later than the end date and raises the
    /// pending flag only while the filter is on.
    /// </summary>
    internal virtual System.Windows.Forms.DateTimePicker DateTimePicker1
    {
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        get
        {
            return _DateTimePicker1;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            EventHandler handler = this.DateTimePicker1_ValueChanged;
            if (_DateTimePicker1 != null)
            {
                _DateTimePicker1.ValueChanged -= handler;
            }
            _DateTimePicker1 = value;
            if (_DateTimePicker1 != null)
            {
                _DateTimePicker1.ValueChanged += handler;
            }
        }
    }

    /// <summary>
    /// End date of the filter, kept no earlier than the start date by its handler.
    /// </summary>
    internal virtual System.Windows.Forms.DateTimePicker DateTimePicker2
    {
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        get
        {
            return _DateTimePicker2;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            EventHandler handler = this.DateTimePicker2_ValueChanged;
            if (_DateTimePicker2 != null)
            {
                _DateTimePicker2.ValueChanged -= handler;
            }
            _DateTimePicker2 = value;
            if (_DateTimePicker2 != null)
            {
                _DateTimePicker2.ValueChanged += handler;
            }
        }
    }

    internal virtual System.Windows.Forms.Label Label7{ get; set; }
    /// <summary>
    /// Date filter checkbox. Its handler enables or disables both date pickers and raises the
    /// pending flag.
    /// </summary>
    internal virtual System.Windows.Forms.CheckBox CheckBox3
    {
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        get
        {
            return _CheckBox3;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            EventHandler handler = this.CheckBox3_CheckedChanged;
            if (_CheckBox3 != null)
            {
                _CheckBox3.CheckedChanged -= handler;
            }
            _CheckBox3 = value;
            if (_CheckBox3 != null)
            {
                _CheckBox3.CheckedChanged += handler;
            }
        }
    }

    /// <summary>
    /// Category list. Its items are appended in the same order as Globals.Categories, and a
    /// selection sets Globals.CategoryFilter.
    /// </summary>
    internal virtual System.Windows.Forms.ListBox ListBox1
    {
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        get
        {
            return _ListBox1;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            EventHandler handler = this.ListBox1_SelectedIndexChanged;
            if (_ListBox1 != null)
            {
                _ListBox1.SelectedIndexChanged -= handler;
            }
            _ListBox1 = value;
            if (_ListBox1 != null)
            {
                _ListBox1.SelectedIndexChanged += handler;
            }
        }
    }

    /// <summary>
    /// Hidden by default. Form1_Load shows it only when the licence file exists, and a successful
    /// delete hides it again.
    /// </summary>
    internal virtual System.Windows.Forms.ToolStripMenuItem DeleteLicenceToolStripMenuItem
    {
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        get
        {
            return _DeleteLicenceToolStripMenuItem;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            EventHandler handler = this.DeleteLicenceToolStripMenuItem_Click;
            if (_DeleteLicenceToolStripMenuItem != null)
            {
                _DeleteLicenceToolStripMenuItem.Click -= handler;
            }
            _DeleteLicenceToolStripMenuItem = value;
            if (_DeleteLicenceToolStripMenuItem != null)
            {
                _DeleteLicenceToolStripMenuItem.Click += handler;
            }
        }
    }

    /// <summary>
    /// Messages button. It opens the log file in the app folder with its associated program, and is
    /// enabled only while that file exists.
    /// </summary>
    internal virtual System.Windows.Forms.Button btnWarnings
    {
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        get
        {
            return _btnWarnings;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            EventHandler handler = this.btnWarnings_Click;
            if (_btnWarnings != null)
            {
                _btnWarnings.Click -= handler;
            }
            _btnWarnings = value;
            if (_btnWarnings != null)
            {
                _btnWarnings.Click += handler;
            }
        }
    }

    /// <summary>
    /// Delete log item. It is enabled together with btnWarnings whenever the log file is found.
    /// </summary>
    internal virtual System.Windows.Forms.ToolStripMenuItem DeleteLogToolStripMenuItem
    {
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        get
        {
            return _DeleteLogToolStripMenuItem;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            EventHandler handler = this.DeleteLogToolStripMenuItem_Click;
            if (_DeleteLogToolStripMenuItem != null)
            {
                _DeleteLogToolStripMenuItem.Click -= handler;
            }
            _DeleteLogToolStripMenuItem = value;
            if (_DeleteLogToolStripMenuItem != null)
            {
                _DeleteLogToolStripMenuItem.Click += handler;
            }
        }
    }

    /// <summary>
    /// Save for Outlook item. Button3 shares its handler.
    /// </summary>
    internal virtual System.Windows.Forms.ToolStripMenuItem SaveForOutlookToolStripMenuItem
    {
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        get
        {
            return _SaveForOutlookToolStripMenuItem;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            EventHandler handler = this.SaveForOutlookToolStripMenuItem_Click;
            if (_SaveForOutlookToolStripMenuItem != null)
            {
                _SaveForOutlookToolStripMenuItem.Click -= handler;
            }
            _SaveForOutlookToolStripMenuItem = value;
            if (_SaveForOutlookToolStripMenuItem != null)
            {
                _SaveForOutlookToolStripMenuItem.Click += handler;
            }
        }
    }

    internal virtual System.Windows.Forms.Label Label8{ get; set; }
    internal virtual System.Windows.Forms.Label Label9{ get; set; }
    /// <summary>
    /// Daylight conversion checkbox. It is the third value recalculate compares to decide on a full
    /// rerun, and its handler also writes Globals.ConvertDst directly.
    /// </summary>
    internal virtual System.Windows.Forms.CheckBox DSTCheckBox
    {
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        get
        {
            return _DSTCheckBox;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            EventHandler handler = this.DSTCheckBox_CheckedChanged;
            if (_DSTCheckBox != null)
            {
                _DSTCheckBox.CheckedChanged -= handler;
            }
            _DSTCheckBox = value;
            if (_DSTCheckBox != null)
            {
                _DSTCheckBox.CheckedChanged += handler;
            }
        }
    }

    /// <summary>
    /// Created with the components container so it is disposed with it. The tooltips themselves are
    /// assigned in InitializeComponent.
    /// </summary>
    internal virtual System.Windows.Forms.ToolTip ToolTip1
    {
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        get;
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set;
    }

    /// <summary>
    /// Container for the three large action buttons. Moving it moves all three together.
    /// </summary>
    internal virtual System.Windows.Forms.Panel Panel1
    {
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        get
        {
            return _Panel1;
        }

        // Panel1 has no events wired.
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _Panel1 = value;
        }
    }

    /// <summary>
    /// Large Save for Outlook button. It is disabled until the first conversion completes, like the
    /// matching menu item.
    /// </summary>
    internal virtual System.Windows.Forms.Button Button3
    {
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        get
        {
            return _Button3;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            // Button3 shares the Save for Outlook handler.
            EventHandler handler = this.SaveForOutlookToolStripMenuItem_Click;
            if (_Button3 != null)
            {
                _Button3.Click -= handler;
            }
            _Button3 = value;
            if (_Button3 != null)
            {
                _Button3.Click += handler;
            }
        }
    }

    /// <summary>
    /// Large Save for Google button. prepareUI disables it during a run and
    /// BackgroundWorker1_RunWorkerCompleted enables it again.
    /// </summary>
    internal virtual System.Windows.Forms.Button Button2
    {
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        get
        {
            return _Button2;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            // Button2 shares the Save for Google handler.
            EventHandler handler = this.SaveToolStripMenuItem_Click;
            if (_Button2 != null)
            {
                _Button2.Click -= handler;
            }
            _Button2 = value;
            if (_Button2 != null)
            {
                _Button2.Click += handler;
            }
        }
    }

    /// <summary>
    /// Large Add file button. It stays enabled at start so a file can be chosen before any
    /// conversion.
    /// </summary>
    internal virtual System.Windows.Forms.Button Button1
    {
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        get
        {
            return _Button1;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            // Button1 shares the Add File menu handler.
            EventHandler handler = this.OpenToolStripMenuItem_Click;
            if (_Button1 != null)
            {
                _Button1.Click -= handler;
            }
            _Button1 = value;
            if (_Button1 != null)
            {
                _Button1.Click += handler;
            }
        }
    }

    /// <summary>
    /// Register menu item. Form1_Load hides and disables it once Globals.IsRegistered reports true.
    /// </summary>
    internal virtual System.Windows.Forms.ToolStripMenuItem GetActivationCodeToolStripMenuItem
    {
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        get
        {
            return _GetActivationCodeToolStripMenuItem;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            EventHandler handler = this.GetActivationCodeToolStripMenuItem_Click;
            if (_GetActivationCodeToolStripMenuItem != null)
            {
                _GetActivationCodeToolStripMenuItem.Click -= handler;
            }
            _GetActivationCodeToolStripMenuItem = value;
            if (_GetActivationCodeToolStripMenuItem != null)
            {
                _GetActivationCodeToolStripMenuItem.Click += handler;
            }
        }
    }

    internal virtual System.Windows.Forms.Label Label10{ get; set; }
    internal virtual System.Windows.Forms.ToolStripMenuItem OptionsToolStripMenuItem{ get; set; }
    /// <summary>
    /// All-day option item. Its checked state mirrors Globals.AllDayEvents and is set both from
    /// stored settings and by its own handler.
    /// </summary>
    internal virtual System.Windows.Forms.ToolStripMenuItem AllDayToolStripMenuItem
    {
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        get
        {
            return _AllDayToolStripMenuItem;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            EventHandler handler = this.AllDayToolStripMenuItem_Click;
            if (_AllDayToolStripMenuItem != null)
            {
                _AllDayToolStripMenuItem.Click -= handler;
            }
            _AllDayToolStripMenuItem = value;
            if (_AllDayToolStripMenuItem != null)
            {
                _AllDayToolStripMenuItem.Click += handler;
            }
        }
    }

    /// <summary>
    /// Holds non-control components such as ToolTip1 so Dispose can release them together.
    /// </summary>
    private System.ComponentModel.IContainer components;
    /// <summary>
    /// Backing fields below are written only through the matching property setters, which keeps
    /// handler attachment and the stored instance in step.
    /// </summary>
    private System.Windows.Forms.ToolStripMenuItem _OpenToolStripMenuItem;
    private System.Windows.Forms.ToolStripMenuItem _CloseToolStripMenuItem;
    private System.Windows.Forms.ToolStripMenuItem _ExitToolStripMenuItem;
    private System.Windows.Forms.NumericUpDown _NumericUpDown1;
    private System.Windows.Forms.Button _Buttonadjust;
    private System.Windows.Forms.ToolStripMenuItem _SaveToolStripMenuItem;
    private System.Windows.Forms.CheckBox _CheckBox1;
    private System.Windows.Forms.NumericUpDown _NumericUpDown2;
    private System.Windows.Forms.CheckBox _CheckBox2;
    private System.Windows.Forms.ToolStripMenuItem _HelpOnlineToolStripMenuItem;
    private System.Windows.Forms.ToolStripMenuItem _AboutToolStripMenuItem;
    private System.Windows.Forms.ToolStripMenuItem _SaveSettingsToolStripMenuItem;
    private System.Windows.Forms.DateTimePicker _DateTimePicker1;
    private System.Windows.Forms.DateTimePicker _DateTimePicker2;
    private System.Windows.Forms.CheckBox _CheckBox3;
    private System.Windows.Forms.ListBox _ListBox1;
    private System.Windows.Forms.ToolStripMenuItem _DeleteLicenceToolStripMenuItem;
    private System.Windows.Forms.Button _btnWarnings;
    private System.Windows.Forms.ToolStripMenuItem _DeleteLogToolStripMenuItem;
    private System.Windows.Forms.ToolStripMenuItem _SaveForOutlookToolStripMenuItem;
    private System.Windows.Forms.CheckBox _DSTCheckBox;
    private System.Windows.Forms.Panel _Panel1;
    private System.Windows.Forms.Button _Button3;
    private System.Windows.Forms.Button _Button2;
    private System.Windows.Forms.Button _Button1;
    private System.Windows.Forms.ToolStripMenuItem _GetActivationCodeToolStripMenuItem;
    private System.Windows.Forms.ToolStripMenuItem _AllDayToolStripMenuItem;
    
    /// <summary>
    /// Backing field for BackgroundWorker1. Its setter moves all three worker events together.
    /// </summary>
    private System.ComponentModel.BackgroundWorker _BackgroundWorker1;
    /// <summary>
    /// The worker of the current run, as passed to ConvertFile.
    /// </summary>
    private System.ComponentModel.BackgroundWorker worker;
    /// <summary>
    /// Snapshot of CheckBox1 and NumericUpDown2 taken when a conversion or recalculation starts.
    /// </summary>
    private bool SimRecur;
    /// <summary>
    /// Integer copy of NumericUpDown2, passed to Globals.ConvertFile. Convert.ToInt32 on the
    /// control's whole-number value gives, for example, 30 from 30.
    /// </summary>
    private int numrecur;
    
    /// <summary>
    /// Lifecycle handlers are attached before InitializeComponent. None of them fire until the form
    /// is loaded or shown, so the controls exist by then.
    /// </summary>
    public Form1()
    {
        // Closing this window also closes FileForm through Form1_FormClosing.
        this.FormClosing += Form1_FormClosing;
        this.Load += Form1_Load;
        this.VisibleChanged += Form1_VisibleChanged;
        this.Shown += Form1_Shown;
        // This call is required by the designer.
        InitializeComponent();
    }

    /// <summary>
    /// Startup setup. It restores saved options when the licence and settings files exist, applies
    /// registration state, and creates a trial licence on first run. It then sets the log-dependent
    /// controls and the enabled state of the date pickers.
    /// </summary>
    private void Form1_Load(object sender, EventArgs e)
    {
        // Replaces the grey background set in the designer. Color.Empty is also the value every
        // handler uses to mean no pending changes.
        Buttonadjust.BackColor = System.Drawing.Color.Empty;
        // Stored settings and the registration check are used only when the licence file exists in
        // the app folder.
        bool licenceExists = MyProject.Computer.FileSystem.FileExists(Globals.AppFolder + StringTable.Get(-376801977));
        if (licenceExists)
        {
            // The delete licence item is only offered when there is a licence file to delete.
            DeleteLicenceToolStripMenuItem.Visible = true;
            // Settings load only if the settings file is present. Otherwise the designer defaults
            // remain.
            if (MyProject.Computer.FileSystem.FileExists(Globals.AppFolder + StringTable.Get(-376801942)))
            {
                // The serializer maps the XML using the element names declared on the nested
                // Settings class.
                XmlSerializer serializer = new XmlSerializer(typeof(Settings));
                StreamReader reader = new StreamReader(Globals.AppFolder + StringTable.Get(-376801942));
                Settings settings = (Settings)serializer.Deserialize(reader);
                // Closing the reader releases the file, so SaveSettingsToolStripMenuItem_Click can
                // overwrite it later in the session.
                reader.Close();
                // The stored float becomes the control's decimal. A value outside -14..14 makes
                // the NumericUpDown throw.
                NumericUpDown1.Value = new decimal(settings.gmtadjust);
                // Assigning Checked raises CheckBox1_CheckedChanged. MarkAdjustNeeded then does
                // nothing because the output box is still empty at load.
                CheckBox1.Checked = settings.simrecur;
                // The stored count must lie inside NumericUpDown2's range, 0 to 100 by default, or
                // the assignment throws.
                NumericUpDown2.Value = new decimal(settings.numrecur);
                // This fires CheckBox3_CheckedChanged, which already sets the pickers' enabled
                // state. The block at the end of this method repeats it for the case where no
                // settings were loaded.
                CheckBox3.Checked = settings.datefilter;
                // The start date is set first while the end picker still holds its default of
                // 2012-12-31, its maximum. That way the start-before-end clamp in
                // DateTimePicker1_ValueChanged cannot cut a saved start date.
                DateTimePicker1.Value = settings.firstdate;
                // If the saved end date is earlier than the saved start,
                // DateTimePicker2_ValueChanged raises the end to the start. For example, start 10
                // and end 5 of the same month both end up as day 10.
                DateTimePicker2.Value = settings.lastdate;
            }
            // IsRegistered returns a value that Conversions.ToBoolean turns into a bool.
            // Registration is only checked when a licence file exists.
            if (Conversions.ToBoolean(Globals.IsRegistered()))
            {
                this.Text = StringTable.Get(-376802018);
                GetActivationCodeToolStripMenuItem.Enabled = false;
                GetActivationCodeToolStripMenuItem.Visible = false;
            }
        }
        else
        {
            // First run, with no licence file: create the app folder, then write a trial licence.
            try
            {
                // CreateDirectory also succeeds when the folder already exists, so only real
                // failures reach the catch.
                MyProject.Computer.FileSystem.CreateDirectory(Globals.AppFolder);
            }
            catch (Exception)
            {
                // A failure here is reported, but the licence is still attempted.
                Interaction.MsgBox(StringTable.Get(-376801995), MsgBoxStyle.Critical, null);
            }
            int created = Conversions.ToInteger(Globals.CreateLicence(Globals.TrialInfo));
        }
        // The Messages button and the log delete item are usable only while the log file exists.
        if (MyProject.Computer.FileSystem.FileExists(Globals.AppFolder + StringTable.Get(-376801906)))
        {
            // The log file is written by the conversion, so its presence decides whether there is
            // anything to open or delete.
            btnWarnings.Enabled = true;
            DeleteLogToolStripMenuItem.Enabled = true;
        }
        else
        {
            btnWarnings.Enabled = false;
            DeleteLogToolStripMenuItem.Enabled = false;
        }
        // The date pickers follow the date filter checkbox. CheckBox3_CheckedChanged repeats this
        // on every toggle.
        if (CheckBox3.Checked)
        {
            // With the filter off, both pickers stay disabled and their values are still copied
            // into Globals, where the DateFilter flag decides whether they apply.
            DateTimePicker1.Enabled = true;
            DateTimePicker2.Enabled = true;
        }
        else
        {
            DateTimePicker1.Enabled = false;
            DateTimePicker2.Enabled = false;
        }
    }

    /// <summary>
    /// This fires on both hide and show. On show, whenever Globals.FilePath is non-empty, it reloads
    /// the file bytes and starts a fresh conversion.
    /// </summary>
    private void Form1_VisibleChanged(object sender, EventArgs e)
    {
        try
        {
            // The all-day flag comes from the stored application settings. If reading or
            // converting it fails, a message is shown and Globals.AllDayEvents keeps its previous
            // value.
            Globals.AllDayEvents = Conversions.ToBoolean(MySettings.Default[StringTable.Get(-376801870)]);
            // The menu check mark is set to match the loaded value, so the menu and
            // Globals.AllDayEvents agree after every show or hide.
            if (Globals.AllDayEvents)
            {
                AllDayToolStripMenuItem.Checked = true;
            }
            else
            {
                AllDayToolStripMenuItem.Checked = false;
            }
        }
        catch (Exception)
        {
            // Only a failure to read or convert the all-day setting lands here. The conversion
            // block below still runs.
            Interaction.MsgBox(StringTable.Get(-376801885), MsgBoxStyle.OkOnly, null);
        }
        try
        {
            // Hiding the form also raises this event, with Visible false. That is why
            // OpenToolStripMenuItem_Click's Hide starts nothing, and only the later Show with a
            // chosen file path converts.
            if (this.Visible && !string.IsNullOrEmpty(Globals.FilePath))
            {
                // The whole file is read into memory on the UI thread before the worker starts. A
                // read failure goes to the catch below and no conversion begins.
                Globals.FileBytes = MyProject.Computer.FileSystem.ReadAllBytes(Globals.FilePath);
                // Marks the run as a new file, so the category list is rebuilt when it completes.
                Globals.NewFile = true;
                // Seed the last-run baseline so the first Adjust press compares against what this
                // run used.
                Globals.LastSimRecur = CheckBox1.Checked;
                // The last-run count is kept as the control's decimal, so recalculate compares
                // decimal with decimal.
                Globals.LastNumRecur = NumericUpDown2.Value;
                Globals.LastDst = DSTCheckBox.Checked;
                // ConvertDst is set here as well as in recalculate, so a fresh file uses the
                // current checkbox state.
                Globals.ConvertDst = DSTCheckBox.Checked;
                // Reset the category filter and clear the list before the new file's categories
                // are added. Otherwise old entries would stay and their indexes would no longer
                // match Globals.Categories.
                Globals.CategoryFilter = 0;
                ListBox1.Items.Clear();
                prepareUI();
                // If the worker were still busy, RunWorkerAsync would throw, and the catch below
                // would show its message.
                BackgroundWorker1.RunWorkerAsync();
            }
        }
        catch (Exception ex)
        {
            Interaction.MsgBox(ex.Message, MsgBoxStyle.Critical, null);
        }
    }

    private void Form1_Shown(object sender, EventArgs e)
    {
    }

    /// <summary>
    /// Closing this form also closes FileForm, so that form does not stay open on its own.
    /// </summary>
    private void Form1_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
    {
        // FileForm is the default instance from MyProject.Forms, the same one
        // OpenToolStripMenuItem_Click shows.
        MyProject.Forms.FileForm.Close();
    }

    /// <summary>
    /// Opens the file form and hides this one. When this form becomes visible again,
    /// Form1_VisibleChanged starts the conversion.
    /// </summary>
    private void OpenToolStripMenuItem_Click(object sender, EventArgs e)
    {
        // FileForm is shown first, so one window stays on screen. The user returns to this form
        // from there, which triggers the conversion in Form1_VisibleChanged.
        MyProject.Forms.FileForm.Show();
        this.Hide();
    }

    private void Buttonadjust_Click(object sender, EventArgs e)
    {
        // Pressing Adjust applies every pending option change at once.
        recalculate();
    }

    /// <summary>
    /// Applies pending option changes. For example, if only the offset changed from 0 to 1.5,
    /// changed is false: Globals.GmtAdjust becomes 1.5 and ShowResults redraws at once. If the
    /// recurrence count changed from 30 to 40, a full conversion runs on the worker. Every current
    /// value is copied into Globals on both paths before either runs.
    /// </summary>
    public object recalculate()
    {
        // A recalculation is never a new file, so the completion handler leaves the category list
        // as it is instead of appending it again.
        Globals.NewFile = false;
        // The non-short-circuit | evaluates all three comparisons. A full rerun is needed only
        // when recurrence, recurrence count or daylight conversion differ from the last run. Date
        // range, offset and category changes are applied by ShowResults from Globals without
        // reconverting.
        bool changed = CheckBox1.Checked != Globals.LastSimRecur
            | NumericUpDown2.Value != Globals.LastNumRecur
            | DSTCheckBox.Checked != Globals.LastDst;

        // Record these values as the baseline before starting, so the next recalculate compares
        // against this run.
        Globals.LastSimRecur = CheckBox1.Checked;
        Globals.LastNumRecur = NumericUpDown2.Value;
        Globals.LastDst = DSTCheckBox.Checked;
        SimRecur = CheckBox1.Checked;
        // BackgroundWorker1_DoWork copies the same values again at the start of the run, so both
        // paths read identical inputs.
        numrecur = Convert.ToInt32(NumericUpDown2.Value);
        Globals.DateFilter = CheckBox3.Checked;
        // Date strips the time of day, so the range compares whole days and a picker edited at a
        // later hour still yields midnight.
        Globals.FirstDate = DateTimePicker1.Value.Date;
        Globals.LastDate = DateTimePicker2.Value.Date;
        // The offset moves from decimal to double without loss for half steps such as -3.5 or 5.5.
        Globals.GmtAdjust = Convert.ToDouble(NumericUpDown1.Value);
        Globals.ConvertDst = DSTCheckBox.Checked;

        // The unchanged path re-renders at once and clears the pending flag. The changed path
        // leaves that to BackgroundWorker1_RunWorkerCompleted.
        if (changed)
        {
            // prepareUI must run before RunWorkerAsync, so the file and save actions are locked
            // for the whole run.
            prepareUI();
            BackgroundWorker1.RunWorkerAsync();
        }
        else
        {
            // The flag is cleared here because no completion handler will run on this path.
            Buttonadjust.Enabled = false;
            Buttonadjust.BackColor = System.Drawing.Color.Empty;
            // ShowResults works from the data the last conversion left in Globals, applying the
            // date range, offset and category filter that were just set.
            Globals.ShowResults();
        }
        // Always returns 1; callers get no signal of success or failure.
        return 1;
    }

    /// <summary>
    /// Locks file and save actions for the length of a conversion.
    /// BackgroundWorker1_RunWorkerCompleted unlocks them again.
    /// </summary>
    public void prepareUI()
    {
        // Value is set to 0 before the range is set, so it is valid under both the old and the new
        // bounds.
        ProgressBar1.Value = 0;
        // Minimum and Maximum match the percentages reported through
        // backgroundWorker1_ProgressChanged.
        ProgressBar1.Minimum = 0;
        ProgressBar1.Maximum = 100;
        // Adjust is hidden during the run so it cannot start a second conversion. The completion
        // handler shows it again.
        Buttonadjust.Visible = false;
        OpenToolStripMenuItem.Enabled = false;
        Button1.Enabled = false;
        Button2.Enabled = false;
        Button3.Enabled = false;
        CloseToolStripMenuItem.Enabled = false;
        SaveToolStripMenuItem.Enabled = false;
        SaveForOutlookToolStripMenuItem.Enabled = false;
        // The Messages button is disabled during the run because the log may be rewritten.
        // Completion enables it again only if the log file exists.
        btnWarnings.Enabled = false;
        // The status line is built from the file name without its folder or extension, placed
        // between two fixed strings.
        Label6.Text = StringTable.Get(-376802239) + Path.GetFileNameWithoutExtension(Globals.FilePath) + StringTable.Get(-376802185);
    }

    private void ExitToolStripMenuItem_Click(object sender, EventArgs e)
    {
        // Close raises FormClosing, which also closes FileForm.
        Close();
    }

    private void CloseToolStripMenuItem_Click(object sender, EventArgs e)
    {
        // The output text is cleared first, so the offset reset below cannot raise the pending
        // flag through MarkAdjustNeeded.
        RichTextBox1.Text = string.Empty;
        Buttonadjust.Enabled = false;
        CloseToolStripMenuItem.Enabled = false;
        // Resetting the offset fires NumericUpDown1_ValueChanged. Because the box is already
        // empty, the Adjust button stays off.
        NumericUpDown1.Value = decimal.Zero;
        ProgressBar1.Value = 0;
        SaveToolStripMenuItem.Enabled = false;
        SaveForOutlookToolStripMenuItem.Enabled = false;
        Button2.Enabled = false;
        Button3.Enabled = false;
        // With the path empty, a later show of this form starts no conversion until a new file is
        // chosen.
        Globals.FilePath = string.Empty;
        Globals.FileName = string.Empty;
        Globals.FileBytes = null;
    }

    /// <summary>
    /// The Adjust button doubles as a "pending changes" flag, shown in red. It is raised only once
    /// output exists, because before the first conversion there is nothing to adjust.
    /// </summary>
    private void MarkAdjustNeeded()
    {
        // Example: changing the recurrence count before any file is converted leaves the button
        // grey, and the same change after a conversion turns it red.
        if (RichTextBox1.Text != string.Empty)
        {
            Buttonadjust.Enabled = true;
            Buttonadjust.BackColor = System.Drawing.Color.Red;
        }
    }

    private void NumericUpDown1_ValueChanged(object sender, EventArgs e)
    {
        // Offset changes need only a re-render, which recalculate decides by comparison. This
        // handler only raises the flag.
        MarkAdjustNeeded();
    }

    private void CheckBox1_CheckedChanged(object sender, EventArgs e)
    {
        // A recurrence toggle later makes recalculate run a full conversion, because it differs
        // from Globals.LastSimRecur.
        MarkAdjustNeeded();
    }

    private void NumericUpDown2_ValueChanged(object sender, EventArgs e)
    {
        // A count change likewise forces a full conversion on the next recalculate, because it
        // differs from Globals.LastNumRecur.
        MarkAdjustNeeded();
    }

    /// <summary>
    /// This checkbox makes the output box editable and highlights its label. It does not raise the
    /// pending flag.
    /// </summary>
    private void CheckBox2_CheckedChanged(object sender, EventArgs e)
    {
        // Checking shows a notice first, then allows editing. The red label marks that edits in
        // the box will be saved as typed.
        if (CheckBox2.Checked)
        {
            Interaction.MsgBox(StringTable.Get(-376802206), MsgBoxStyle.OkOnly, null);
            RichTextBox1.ReadOnly = false;
            Label5.ForeColor = System.Drawing.Color.Red;
        }
        // Two separate checks instead of else. Only one can match, because Checked does not change
        // between them.
        if (!CheckBox2.Checked)
        {
            RichTextBox1.ReadOnly = true;
            Label5.ForeColor = System.Drawing.Color.Black;
        }
    }

    private void CheckBox3_CheckedChanged(object sender, EventArgs e)
    {
        // Toggling the filter is always flagged when output exists, even though the pickers are
        // only enabled or disabled here.
        MarkAdjustNeeded();
        if (CheckBox3.Checked)
        {
            DateTimePicker1.Enabled = true;
            DateTimePicker2.Enabled = true;
        }
        else
        {
            DateTimePicker1.Enabled = false;
            DateTimePicker2.Enabled = false;
        }
    }

    /// <summary>
    /// Keeps the start no later than the end. Assigning the value re-enters this handler once, and
    /// that second pass finds no conflict.
    /// </summary>
    private void DateTimePicker1_ValueChanged(object sender, EventArgs e)
    {
        // Example: start moved to the 20th while the end is the 15th. The start is set back to the
        // 15th, and the handler runs again with equal dates.
        if (DateTimePicker1.Value > DateTimePicker2.Value)
        {
            DateTimePicker1.Value = DateTimePicker2.Value;
        }
        // Non-short-circuit &. A date change counts as pending only when output exists and the
        // date filter is on.
        if (RichTextBox1.Text != string.Empty & CheckBox3.Checked)
        {
            Buttonadjust.Enabled = true;
            Buttonadjust.BackColor = System.Drawing.Color.Red;
        }
    }

    /// <summary>
    /// Mirror of the start picker: the end is never earlier than the start.
    /// </summary>
    private void DateTimePicker2_ValueChanged(object sender, EventArgs e)
    {
        // Example: end moved to the 3rd while the start is the 8th. The end becomes the 8th,
        // leaving a one-day range.
        if (DateTimePicker2.Value < DateTimePicker1.Value)
        {
            DateTimePicker2.Value = DateTimePicker1.Value;
        }
        // Same condition as in the start picker's handler: pending only when output exists and the
        // filter is on.
        if (RichTextBox1.Text != string.Empty & CheckBox3.Checked)
        {
            Buttonadjust.Enabled = true;
            Buttonadjust.BackColor = System.Drawing.Color.Red;
        }
    }

    private void AboutToolStripMenuItem_Click(object sender, EventArgs e)
    {
        try
        {
            // Missing files, unreadable version data or a null FileVersion all end in the catch
            // below with a fixed message.
            FileInfo programFile = MyProject.Computer.FileSystem.GetFileInfo(MyProject.Computer.FileSystem.SpecialDirectories.ProgramFiles + StringTable.Get(-376802099));
            string version = FileVersionInfo.GetVersionInfo(programFile.FullName).FileVersion.ToString();
            // The version number sits between two fixed strings in the message.
            Interaction.MsgBox(StringTable.Get(-376802072) + version + StringTable.Get(-376802160), MsgBoxStyle.OkOnly, null);
        }
        catch (Exception)
        {
            Interaction.MsgBox(StringTable.Get(-376802131), MsgBoxStyle.OkOnly, null);
        }
    }

    private void HelpOnlineToolStripMenuItem_Click(object sender, EventArgs e)
    {
        // IsAvailable only reports that some network connection exists. It does not check that the
        // target can be reached.
        if (MyProject.Computer.Network.IsAvailable)
        {
            // Process.Start is given a program name and an argument string, both taken from the
            // string table.
            Process.Start(StringTable.Get(-376802442), StringTable.Get(-376802459));
        }
        else
        {
            // Without a network, only a notice is shown and nothing is started.
            Interaction.MsgBox(StringTable.Get(-376802554), MsgBoxStyle.OkOnly, null);
        }
    }

    /// <summary>
    /// ProgressPercentage must stay within the bar's 0..100 range set in prepareUI, or assigning
    /// Value throws.
    /// </summary>
    public void backgroundWorker1_ProgressChanged(object sender, System.ComponentModel.ProgressChangedEventArgs e)
    {
        // Runs on the UI thread because BackgroundWorker raises ProgressChanged there.
        ProgressBar1.Value = e.ProgressPercentage;
    }

    /// <summary>
    /// Runs on the UI thread after the conversion. It renders the results, then restores every
    /// control that prepareUI locked.
    /// </summary>
    private void BackgroundWorker1_RunWorkerCompleted(object sender, System.ComponentModel.RunWorkerCompletedEventArgs e)
    {
        // An exception thrown in BackgroundWorker1_DoWork arrives here as e.Error. The message is
        // shown and the method continues, rendering and unlocking as on success.
        if (e.Error != null)
        {
            Interaction.MsgBox(e.Error.Message, MsgBoxStyle.Critical, null);
        }
        // FinishConversion runs before ShowResults on every outcome, including after an error.
        Globals.FinishConversion();
        Globals.ShowResults();
        // Categories are appended only after a new file, because the list was cleared only in that
        // case.
        if (Globals.NewFile)
        {
            // After a recalculation NewFile is false, so existing list entries are kept and not
            // duplicated.
            updatecategorybox();
        }
        OpenToolStripMenuItem.Enabled = true;
        CloseToolStripMenuItem.Enabled = true;
        SaveToolStripMenuItem.Enabled = true;
        SaveForOutlookToolStripMenuItem.Enabled = true;
        Button1.Enabled = true;
        Button2.Enabled = true;
        Button3.Enabled = true;
        Buttonadjust.Visible = true;
        // The worker just converted with the current options, so nothing is pending: Adjust is
        // shown but disabled and grey.
        Buttonadjust.Enabled = false;
        Buttonadjust.BackColor = System.Drawing.Color.Empty;
        // The box becomes read-only again after each run.
        RichTextBox1.ReadOnly = true;
        // A log written during the run makes the Messages button available.
        if (MyProject.Computer.FileSystem.FileExists(Globals.AppFolder + StringTable.Get(-376801906)))
        {
            // Visible is set too because DeleteLogToolStripMenuItem_Click hides the item after a
            // delete.
            btnWarnings.Enabled = true;
            DeleteLogToolStripMenuItem.Enabled = true;
            DeleteLogToolStripMenuItem.Visible = true;
        }
    }

    /// <summary>
    /// The ListBox index must equal the Globals.Categories index. ListBox1_SelectedIndexChanged
    /// maps a selection back by position.
    /// </summary>
    public void updatecategorybox()
    {
        // Runs from 0 to Count - 1. An empty category list adds nothing and leaves the ListBox
        // empty.
        for (int index = 0; index <= Globals.Categories.Count - 1; index++)
        {
            Category category = Globals.Categories[index];
            // Items are appended without clearing. Only Form1_VisibleChanged clears the list, just
            // before a new file's run.
            ListBox1.Items.Add(category.GetName());
        }
    }

    private void BackgroundWorker1_DoWork(object sender, System.ComponentModel.DoWorkEventArgs e)
    {
        // Keep the worker so ConvertFile can report progress and see cancellation through it.
        worker = (System.ComponentModel.BackgroundWorker)sender;
        // Copy the current control values into the fields and Globals that ConvertFile reads, so
        // this run uses the same inputs as recalculate.
        SimRecur = CheckBox1.Checked;
        numrecur = Convert.ToInt32(NumericUpDown2.Value);
        Globals.DateFilter = CheckBox3.Checked;
        Globals.FirstDate = DateTimePicker1.Value.Date;
        Globals.LastDate = DateTimePicker2.Value.Date;
        Globals.GmtAdjust = Convert.ToDouble(NumericUpDown1.Value);
        // Keep the caller's culture so it can be restored once the conversion returns.
        System.Globalization.CultureInfo previousCulture = System.Threading.Thread.CurrentThread.CurrentCulture;
        // Conversion runs under a fixed culture so dates and numbers in the output keep one format
        // whatever the user's regional settings are. The previous culture is put back straight
        // after.
        System.Threading.Thread.CurrentThread.CurrentCulture = new System.Globalization.CultureInfo(StringTable.Get(-376802356));
        // The DoWork event args are passed on, so ConvertFile works with the same event object as
        // this handler.
        Globals.ConvertFile(worker, SimRecur, numrecur, e);
        System.Threading.Thread.CurrentThread.CurrentCulture = previousCulture;
    }

    /// <summary>
    /// Saves only these six values. Category and all-day choices are not included.
    /// </summary>
    private void SaveSettingsToolStripMenuItem_Click(object sender, EventArgs e)
    {
        // A fresh object is filled from the controls. Values not set here keep their type
        // defaults.
        Settings settings = new Settings();
        // The decimal offset goes through double to the float the settings file stores. Steps of
        // 0.5 survive this exactly.
        settings.gmtadjust = (float)Convert.ToDouble(NumericUpDown1.Value);
        settings.simrecur = CheckBox1.Checked;
        // NumericUpDown2 holds whole numbers in its default range, so this conversion gives 0 to
        // 100.
        settings.numrecur = Convert.ToInt32(NumericUpDown2.Value);
        settings.datefilter = CheckBox3.Checked;
        // Only the date part is stored, matching what recalculate and DoWork copy into Globals.
        settings.firstdate = DateTimePicker1.Value.Date;
        settings.lastdate = DateTimePicker2.Value.Date;
        try
        {
            XmlSerializer serializer = new XmlSerializer(typeof(Settings));
            // StreamWriter with only a path overwrites any existing settings file instead of
            // appending to it.
            StreamWriter writer = new StreamWriter(Globals.AppFolder + StringTable.Get(-376801942));
            // Element names come from the XmlRoot and XmlElement attributes on Settings. Renaming
            // them stops existing settings files from loading in Form1_Load.
            serializer.Serialize(writer, settings);
            writer.Close();
            // The confirmation appears only after the writer is closed, so the file is complete
            // when the user sees it.
            Interaction.MsgBox(StringTable.Get(-376802312), MsgBoxStyle.OkOnly, null);
        }
        catch (Exception)
        {
            // Any failure to create the serializer, open the file or write it shows the app folder
            // path between two fixed strings.
            Interaction.MsgBox(StringTable.Get(-376802403) + Globals.AppFolder + StringTable.Get(-376802690), MsgBoxStyle.Critical, null);
        }
    }

    /// <summary>
    /// SelectedIndex is -1 when the list is cleared or has nothing selected. There is then no
    /// category to apply.
    /// </summary>
    private void ListBox1_SelectedIndexChanged(object sender, EventArgs e)
    {
        // Clearing the list in Form1_VisibleChanged fires this event with -1, which returns here
        // without touching the filter.
        if (ListBox1.SelectedIndex < 0)
        {
            return;
        }
        // Uses the list position as the Globals.Categories index, which holds because
        // updatecategorybox adds items in list order.
        Category category = Globals.Categories[ListBox1.SelectedIndex];
        // Filtering by category needs no reconversion. It is only flagged as pending for
        // ShowResults.
        Globals.CategoryFilter = category.GetId();
        // Unlike MarkAdjustNeeded, this raises the flag without checking for output, although a
        // selection is only possible once categories have been listed.
        Buttonadjust.Enabled = true;
        Buttonadjust.BackColor = System.Drawing.Color.Red;
    }

    private void DeleteLicenceToolStripMenuItem_Click(object sender, EventArgs e)
    {
        // The third MsgBox argument is the dialog title. Only Yes continues.
        MsgBoxResult answer = Interaction.MsgBox(StringTable.Get(-376802720), MsgBoxStyle.YesNo, StringTable.Get(-376802764));
        if (answer == MsgBoxResult.Yes)
        {
            try
            {
                // FileSystem.DeleteFile throws if the file is missing or locked. The catch then
                // shows the app folder path, and the menu item stays visible.
                MyProject.Computer.FileSystem.DeleteFile(Globals.AppFolder + StringTable.Get(-376801977));
                // The item is hidden only after a successful delete. Form1_Load shows it again on
                // a later start if a licence file exists.
                DeleteLicenceToolStripMenuItem.Visible = false;
                Interaction.MsgBox(StringTable.Get(-376802615), MsgBoxStyle.OkOnly, null);
            }
            catch (Exception)
            {
                Interaction.MsgBox(StringTable.Get(-376802660) + Globals.AppFolder + StringTable.Get(-376802951), MsgBoxStyle.Critical, null);
            }
        }
    }

    private void btnWarnings_Click(object sender, EventArgs e)
    {
        try
        {
            // Process.Start with a file path opens the log with the program associated with its
            // type. If that fails, the message below includes the folder so the file can be found
            // by hand.
            Process.Start(Globals.AppFolder + StringTable.Get(-376801906));
        }
        catch (Exception)
        {
            Interaction.MsgBox(StringTable.Get(-376802974) + Globals.AppFolder + StringTable.Get(-376802857), MsgBoxStyle.OkOnly, null);
        }
    }

    private void DeleteLogToolStripMenuItem_Click(object sender, EventArgs e)
    {
        // The same confirm-then-delete pattern as the licence item, using its own strings.
        MsgBoxResult answer = Interaction.MsgBox(StringTable.Get(-376802882), MsgBoxStyle.YesNo, StringTable.Get(-376803258));
        if (answer == MsgBoxResult.Yes)
        {
            try
            {
                // On failure the item remains visible and the message shows the app folder.
                MyProject.Computer.FileSystem.DeleteFile(Globals.AppFolder + StringTable.Get(-376801906));
                // The item stays hidden until a later run writes a new log and
                // BackgroundWorker1_RunWorkerCompleted shows it again.
                DeleteLogToolStripMenuItem.Visible = false;
                Interaction.MsgBox(StringTable.Get(-376803300), MsgBoxStyle.OkOnly, null);
            }
            catch (Exception)
            {
                Interaction.MsgBox(StringTable.Get(-376803321) + Globals.AppFolder + StringTable.Get(-376803092), MsgBoxStyle.Critical, null);
            }
        }
    }

    /// <summary>
    /// When the all-day option is off, a notice is shown first, but the save still goes ahead.
    /// </summary>
    private void SaveForOutlookToolStripMenuItem_Click(object sender, EventArgs e)
    {
        // The notice only informs the user. Nothing returns early here.
        if (!Globals.AllDayEvents)
        {
            Interaction.MsgBox(StringTable.Get(-376803178), MsgBoxStyle.OkOnly, null);
        }
        // Pending changes: Yes recalculates and then saves, No saves the current output, and
        // Cancel does nothing.
        if (Buttonadjust.Enabled)
        {
            // DefaultButton2 makes No the default, so pressing Enter saves the current output
            // without recalculating.
            MsgBoxResult answer = Interaction.MsgBox(StringTable.Get(-376803382), MsgBoxStyle.YesNoCancel | MsgBoxStyle.Critical | MsgBoxStyle.DefaultButton2, StringTable.Get(-376803439));
            if (answer == MsgBoxResult.Yes)
            {
                // On the unchanged path recalculate re-renders at once and the worker is idle, so
                // the wait loop below is skipped.
                recalculate();
                // A changed run converts on the worker: its output is in the box once it completes.
                while (BackgroundWorker1.IsBusy)
                {
                    // DoEvents keeps this thread processing messages. The worker's progress and
                    // completion events are delivered on this thread, so without this pumping the
                    // loop would wait on itself.
                    System.Windows.Forms.Application.DoEvents();
                }
                SaveForOutlook();
            }
            // Cancel matches neither branch, so nothing is saved.
            if (answer == MsgBoxResult.No)
            {
                SaveForOutlook();
            }
        }
        else
        {
            SaveForOutlook();
        }
    }

    /// <summary>
    /// Writes the shown output after two plain text substitutions. The box itself is left
    /// unchanged.
    /// </summary>
    public object SaveForOutlook()
    {
        // All three fixed strings come from the string table. The first is the delimiter placed on
        // both sides of the search and replacement texts.
        string quote = StringTable.Get(-376803453);
        // Wrapping the search text in the delimiter means only delimited occurrences match, not
        // the same text inside longer values.
        string search = quote + StringTable.Get(-376803397) + quote;
        string replacement = quote + StringTable.Get(-376803405) + quote;
        // The text is copied out of the box, so both substitutions change only this string and the
        // displayed output stays as it was.
        string text = RichTextBox1.Text;
        // InStr returns a 1-based position and 0 when the text is not found.
        if (Strings.InStr(text, search, CompareMethod.Binary) != 0)
        {
            // Start 1 and count -1 replace every occurrence.
            text = Strings.Replace(text, search, replacement, 1, -1, CompareMethod.Binary);
        }
        // This second substitution runs on the result of the first, so it also sees any text the
        // first one produced.
        if (Strings.InStr(text, StringTable.Get(-376803413), CompareMethod.Binary) != 0)
        {
            text = Strings.Replace(text, StringTable.Get(-376803413), StringTable.Get(-376803421), 1, -1, CompareMethod.Binary);
        }
        try
        {
            // Both save methods set the same filter before each dialog.
            SaveFileDialog1.Filter = StringTable.Get(-376803749);
            System.Windows.Forms.DialogResult result = SaveFileDialog1.ShowDialog();
            // A cancelled dialog or an empty name writes nothing, yet still returns 1.
            if (result == System.Windows.Forms.DialogResult.OK && SaveFileDialog1.FileName != string.Empty)
            {
                // UTF-8 written without a byte order mark.
                System.Text.UTF8Encoding encoding = new System.Text.UTF8Encoding(false);
                // Passing false as the append argument replaces any existing file with this text.
                MyProject.Computer.FileSystem.WriteAllText(SaveFileDialog1.FileName, text, false, encoding);
            }
        }
        catch (Exception)
        {
            Interaction.MsgBox(StringTable.Get(-376803732), MsgBoxStyle.OkOnly, null);
            // 0 signals a failed write. The click handlers shown ignore the returned value.
            return 0;
        }
        return 1;
    }

    private void SaveToolStripMenuItem_Click(object sender, EventArgs e)
    {
        if (Buttonadjust.Enabled)
        {
            // The same three-way prompt as in SaveForOutlookToolStripMenuItem_Click, using the
            // same strings.
            MsgBoxResult answer = Interaction.MsgBox(StringTable.Get(-376803382), MsgBoxStyle.YesNoCancel | MsgBoxStyle.Critical | MsgBoxStyle.DefaultButton2, StringTable.Get(-376803439));
            if (answer == MsgBoxResult.Yes)
            {
                recalculate();
                // A changed run converts on the worker: its output is in the box once it completes.
                while (BackgroundWorker1.IsBusy)
                {
                    // Waits for a full conversion started by recalculate, as the Outlook save
                    // handler does.
                    System.Windows.Forms.Application.DoEvents();
                }
                SaveForGoogle();
            }
            // No saves the output as it stands, with the pending options still unapplied and the
            // Adjust button still red.
            if (answer == MsgBoxResult.No)
            {
                SaveForGoogle();
            }
        }
        else
        {
            SaveForGoogle();
        }
    }

    /// <summary>
    /// Writes the output box unchanged, with no substitutions. The dialog is shown before the try
    /// block, so only the write failure is caught.
    /// </summary>
    public object SaveForGoogle()
    {
        // The dialog comes before the text is read, so edits are captured as they stand when the
        // user confirms.
        SaveFileDialog1.Filter = StringTable.Get(-376803749);
        System.Windows.Forms.DialogResult result = SaveFileDialog1.ShowDialog();
        string text = RichTextBox1.Text;
        try
        {
            // A cancelled dialog or empty file name skips the write and returns 1, as in
            // SaveForOutlook.
            if (result == System.Windows.Forms.DialogResult.OK && SaveFileDialog1.FileName != string.Empty)
            {
                // No encoding is passed here, unlike SaveForOutlook, so the library default is
                // used.
                MyProject.Computer.FileSystem.WriteAllText(SaveFileDialog1.FileName, text, false);
            }
        }
        catch (Exception)
        {
            // Only a failure inside WriteAllText can reach this message.
            Interaction.MsgBox(StringTable.Get(-376803732), MsgBoxStyle.OkOnly, null);
            return 0;
        }
        return 1;
    }

    /// <summary>
    /// Also sets Globals.ConvertDst at once, not only on the next run.
    /// </summary>
    private void DSTCheckBox_CheckedChanged(object sender, EventArgs e)
    {
        MarkAdjustNeeded();
        // recalculate sets the same global again and compares the box with Globals.LastDst, so a
        // DST change always triggers a full conversion there.
        Globals.ConvertDst = DSTCheckBox.Checked;
    }

    /// <summary>
    /// Registration needs the licence file. Without it, the user is shown the app folder path.
    /// </summary>
    private void GetActivationCodeToolStripMenuItem_Click(object sender, EventArgs e)
    {
        // The check uses the same licence file name as Form1_Load and
        // DeleteLicenceToolStripMenuItem_Click.
        if (MyProject.Computer.FileSystem.FileExists(Globals.AppFolder + StringTable.Get(-376801977)))
        {
            // RegisterForm is the default instance from MyProject.Forms, shown without closing or
            // hiding this form.
            MyProject.Forms.RegisterForm.Show();
        }
        else
        {
            // The app folder path is appended so the user can see where the licence file is
            // expected.
            Interaction.MsgBox(StringTable.Get(-376803820) + Globals.AppFolder, MsgBoxStyle.Critical, null);
        }
    }

    /// <summary>
    /// Flips the all-day setting and marks the output as pending, even when there is no output yet.
    /// </summary>
    private void AllDayToolStripMenuItem_Click(object sender, EventArgs e)
    {
        // Only Globals.AllDayEvents and the check mark change here. Form1_VisibleChanged reloads
        // both from stored application settings each time the form is shown or hidden.
        if (Globals.AllDayEvents)
        {
            Globals.AllDayEvents = false;
            AllDayToolStripMenuItem.Checked = false;
        }
        else
        {
            Globals.AllDayEvents = true;
            AllDayToolStripMenuItem.Checked = true;
        }
        // The flag is raised so the next Adjust press redraws with the new all-day choice,
        // although this toggle is not one of the three values that force a full conversion.
        Buttonadjust.Enabled = true;
        Buttonadjust.BackColor = System.Drawing.Color.Red;
    }

    /// <summary>
    /// Root and element names fix the XML layout of the settings file. Form1_Load and
    /// SaveSettingsToolStripMenuItem_Click both depend on it.
    /// </summary>
    [XmlRoot(ElementName = "Class_Settings")]
    public class Settings
    {
        /// <summary>
        /// XmlSerializer needs a public parameterless constructor.
        /// </summary>
        public Settings()
        {
        }

        /// <summary>
        /// Offset stored as a float. Form1_Load converts it to a decimal for NumericUpDown1, where
        /// it must lie between -14 and 14.
        /// </summary>
        [XmlElement(ElementName = "Property_gmtadjust")]
        public float gmtadjust { get; set; }

        /// <summary>
        /// Restored into CheckBox1, whose CheckedChanged handler runs on assignment.
        /// </summary>
        [XmlElement(ElementName = "Property_simrecur")]
        public bool simrecur { get; set; }

        /// <summary>
        /// Must be within NumericUpDown2's range when loaded, or the assignment in Form1_Load
        /// throws.
        /// </summary>
        [XmlElement(ElementName = "Property_numrecur")]
        public int numrecur { get; set; }

        /// <summary>
        /// Restores the filter checkbox, which in turn enables or disables both date pickers.
        /// </summary>
        [XmlElement(ElementName = "Property_datefilter")]
        public bool datefilter { get; set; }

        /// <summary>
        /// XmlSerializer writes DateTime as an XML date-time value. It is written from Value.Date
        /// and loaded into DateTimePicker1, whose range limits it must respect.
        /// </summary>
        [XmlElement(ElementName = "Property_firstdate")]
        public DateTime firstdate { get; set; }

        /// <summary>
        /// Loaded after firstdate, so the end picker's clamp compares it against the restored start
        /// date.
        /// </summary>
        [XmlElement(ElementName = "Property_lastdate")]
        public DateTime lastdate { get; set; }
    }
}
