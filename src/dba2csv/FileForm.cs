/*
 * Lets the user choose an archive to convert, then hands control back to the main window. Every
 * path back goes through BackToForm1, which hides this window and shows Form1. The choice reaches
 * Form1 only through Globals.FilePath and Globals.FileName, which are set before Form1 is shown.
 * While Form1 is hidden, the window is hidden rather than closed, so MyProject.Forms keeps handing
 * out this same instance.
 */
using System;
using System.IO;

namespace dba2csv;

/// <summary>
/// The Add File window: Browse picks a Date Book archive and hands it to Form1; Cancel, or
/// closing the window, goes back to Form1 with nothing changed.
/// </summary>
[Microsoft.VisualBasic.CompilerServices.DesignerGenerated]
public class FileForm : System.Windows.Forms.Form
{
    [System.Diagnostics.DebuggerNonUserCode]
    protected override void Dispose(bool disposing)
    {
        if ((disposing) && (components != null))
        {
            components.Dispose();
        }
        base.Dispose(disposing);
    }

    [System.Diagnostics.DebuggerStepThrough]
    private void InitializeComponent()
    {
        this.Label1 = new System.Windows.Forms.Label();
        this.ButtonBrowse = new System.Windows.Forms.Button();
        this.ButtonCancel = new System.Windows.Forms.Button();
        this.SuspendLayout();
        // 
        // Label1
        // 
        this.Label1.AutoSize = true;
        this.Label1.Location = new System.Drawing.Point(12, 15);
        this.Label1.Name = "Label1";
        this.Label1.TabIndex = 0;
        this.Label1.Text = "Choose the Date Book archive (.dba) to convert.";
        // 
        // ButtonBrowse
        // 
        this.ButtonBrowse.Location = new System.Drawing.Point(12, 45);
        this.ButtonBrowse.Name = "ButtonBrowse";
        this.ButtonBrowse.Size = new System.Drawing.Size(100, 28);
        this.ButtonBrowse.TabIndex = 1;
        this.ButtonBrowse.Text = "Browse";
        // 
        // ButtonCancel
        // 
        this.ButtonCancel.Location = new System.Drawing.Point(124, 45);
        this.ButtonCancel.Name = "ButtonCancel";
        this.ButtonCancel.Size = new System.Drawing.Size(100, 28);
        this.ButtonCancel.TabIndex = 2;
        this.ButtonCancel.Text = "Cancel";
        // 
        // FileForm
        // 
        this.AutoScaleDimensions = new System.Drawing.SizeF(7F, 15F);
        this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
        this.ClientSize = new System.Drawing.Size(340, 90);
        this.Controls.Add(this.ButtonCancel);
        this.Controls.Add(this.ButtonBrowse);
        this.Controls.Add(this.Label1);
        this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
        this.MaximizeBox = false;
        this.Name = "FileForm";
        this.Text = "Add File";
        this.ResumeLayout(false);
        this.PerformLayout();
    }
    internal virtual System.Windows.Forms.Label Label1{ get; set; }
    /// <summary>
    /// Assigning a button moves the Click handler from the old button to the new one.
    /// InitializeComponent's assignment is what wires ButtonBrowse_Click, and a button that is
    /// replaced stops raising it.
    /// </summary>
    internal virtual System.Windows.Forms.Button ButtonBrowse
    {
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        get
        {
            return _ButtonBrowse;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            EventHandler handler = this.ButtonBrowse_Click;
            if (_ButtonBrowse != null)
            {
                _ButtonBrowse.Click -= handler;
            }
            _ButtonBrowse = value;
            if (_ButtonBrowse != null)
            {
                _ButtonBrowse.Click += handler;
            }
        }
    }
    /// <summary>
    /// Wired the same way as ButtonBrowse: whichever button is assigned is the only one that runs
    /// ButtonCancel_Click.
    /// </summary>
    internal virtual System.Windows.Forms.Button ButtonCancel
    {
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        get
        {
            return _ButtonCancel;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            EventHandler handler = this.ButtonCancel_Click;
            if (_ButtonCancel != null)
            {
                _ButtonCancel.Click -= handler;
            }
            _ButtonCancel = value;
            if (_ButtonCancel != null)
            {
                _ButtonCancel.Click += handler;
            }
        }
    }

    private System.ComponentModel.IContainer components;
    private System.Windows.Forms.Button _ButtonBrowse;
    private System.Windows.Forms.Button _ButtonCancel;

    public FileForm()
    {
        this.FormClosing += FileForm_FormClosing;
        // This call is required by the designer.
        InitializeComponent();
    }

    /// <summary>
    /// Runs Form1's own file dialog. A chosen file becomes Globals.FilePath, and showing Form1
    /// again starts its conversion in Form1_VisibleChanged.
    /// </summary>
    private void ButtonBrowse_Click(object sender, EventArgs e)
    {
        // The dialog belongs to Form1, so its filter and name are set again on every click instead
        // of keeping what Form1 left there. The empty name makes the box start blank rather than
        // showing an earlier choice.
        System.Windows.Forms.OpenFileDialog dialog = MyProject.Forms.Form1.OpenFileDialog1;
        dialog.Filter = "Date Book archives (*.dba)|*.dba|All files (*.*)|*.*";
        dialog.FileName = string.Empty;
        // Only OK moves on; if the dialog is cancelled, this window stays up and both globals keep
        // their earlier values.
        if (dialog.ShowDialog() == System.Windows.Forms.DialogResult.OK)
        {
            Globals.FilePath = dialog.FileName;
            // FilePath keeps the full path and FileName only its last part, so C:\Data\diary.dba
            // gives diary.dba.
            Globals.FileName = Path.GetFileName(dialog.FileName);
            BackToForm1();
        }
    }

    private void ButtonCancel_Click(object sender, EventArgs e)
    {
        BackToForm1();
    }

    /// <summary>
    /// Closing the window by hand only hides it; Form1's own closing still closes it.
    /// </summary>
    private void FileForm_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
    {
        // When Form1 is up, the close goes ahead. Otherwise hiding keeps the form undisposed, and
        // MyProject.Forms, which makes a new form only for a null or disposed one, hands this same
        // instance back next time.
        if (!MyProject.Forms.Form1.Visible)
        {
            e.Cancel = true;
            BackToForm1();
        }
    }

    private void BackToForm1()
    {
        // Form1 comes from MyProject.Forms, so if it has been disposed, a new main window is made
        // and shown here.
        this.Hide();
        MyProject.Forms.Form1.Show();
    }
}
