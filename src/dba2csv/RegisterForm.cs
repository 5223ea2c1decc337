/*
 * Shows the licence file and lets the user add an activation code to it. Load fills the read-only
 * box from Globals.LicenceFile. Register trims the typed code and tests it against the file's
 * first line with ActivationCheck.Accepts. Only an accepted code is appended as a new line, which
 * gives the layout Globals.IsRegistered reads: the licence text first, codes after it. Each
 * attempt's outcome is written to LabelStatus.
 */
using System;
using System.IO;

namespace dba2csv;

/// <summary>
/// The Register window: shows the licence file's text, which a user quotes to get an activation
/// code, and adds a code that the activation check accepts to the licence file.
/// </summary>
[Microsoft.VisualBasic.CompilerServices.DesignerGenerated]
public class RegisterForm : System.Windows.Forms.Form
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
        this.TextBoxLicence = new System.Windows.Forms.TextBox();
        this.Label1 = new System.Windows.Forms.Label();
        this.TextBoxCode = new System.Windows.Forms.TextBox();
        this.ButtonRegister = new System.Windows.Forms.Button();
        this.ButtonClose = new System.Windows.Forms.Button();
        this.LabelStatus = new System.Windows.Forms.Label();
        this.SuspendLayout();
        // 
        // TextBoxLicence
        // 
        this.TextBoxLicence.Location = new System.Drawing.Point(12, 12);
        this.TextBoxLicence.Multiline = true;
        this.TextBoxLicence.Name = "TextBoxLicence";
        this.TextBoxLicence.ReadOnly = true;
        this.TextBoxLicence.Size = new System.Drawing.Size(360, 60);
        this.TextBoxLicence.TabIndex = 0;
        // 
        // Label1
        // 
        this.Label1.AutoSize = true;
        this.Label1.Location = new System.Drawing.Point(12, 84);
        this.Label1.Name = "Label1";
        this.Label1.TabIndex = 1;
        this.Label1.Text = "Activation code";
        // 
        // TextBoxCode
        // 
        this.TextBoxCode.Location = new System.Drawing.Point(120, 81);
        this.TextBoxCode.Name = "TextBoxCode";
        this.TextBoxCode.Size = new System.Drawing.Size(252, 21);
        this.TextBoxCode.TabIndex = 2;
        // 
        // ButtonRegister
        // 
        this.ButtonRegister.Location = new System.Drawing.Point(160, 112);
        this.ButtonRegister.Name = "ButtonRegister";
        this.ButtonRegister.Size = new System.Drawing.Size(100, 28);
        this.ButtonRegister.TabIndex = 3;
        this.ButtonRegister.Text = "Register";
        // 
        // ButtonClose
        // 
        this.ButtonClose.Location = new System.Drawing.Point(272, 112);
        this.ButtonClose.Name = "ButtonClose";
        this.ButtonClose.Size = new System.Drawing.Size(100, 28);
        this.ButtonClose.TabIndex = 4;
        this.ButtonClose.Text = "Close";
        // 
        // LabelStatus
        // 
        this.LabelStatus.AutoSize = true;
        this.LabelStatus.Location = new System.Drawing.Point(12, 150);
        this.LabelStatus.Name = "LabelStatus";
        this.LabelStatus.TabIndex = 5;
        // 
        // RegisterForm
        // 
        this.AutoScaleDimensions = new System.Drawing.SizeF(7F, 15F);
        this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
        this.ClientSize = new System.Drawing.Size(384, 176);
        this.Controls.Add(this.LabelStatus);
        this.Controls.Add(this.ButtonClose);
        this.Controls.Add(this.ButtonRegister);
        this.Controls.Add(this.TextBoxCode);
        this.Controls.Add(this.Label1);
        this.Controls.Add(this.TextBoxLicence);
        this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
        this.MaximizeBox = false;
        this.Name = "RegisterForm";
        this.Text = "Register";
        this.ResumeLayout(false);
        this.PerformLayout();
    }
    internal virtual System.Windows.Forms.TextBox TextBoxLicence{ get; set; }
    internal virtual System.Windows.Forms.Label Label1{ get; set; }
    internal virtual System.Windows.Forms.TextBox TextBoxCode{ get; set; }
    internal virtual System.Windows.Forms.Label LabelStatus{ get; set; }
    /// <summary>
    /// Assigning a button moves the Click handler from the old button to the new one, so only the
    /// assigned button runs ButtonRegister_Click.
    /// </summary>
    internal virtual System.Windows.Forms.Button ButtonRegister
    {
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        get
        {
            return _ButtonRegister;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            EventHandler handler = this.ButtonRegister_Click;
            if (_ButtonRegister != null)
            {
                _ButtonRegister.Click -= handler;
            }
            _ButtonRegister = value;
            if (_ButtonRegister != null)
            {
                _ButtonRegister.Click += handler;
            }
        }
    }
    internal virtual System.Windows.Forms.Button ButtonClose
    {
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        get
        {
            return _ButtonClose;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            EventHandler handler = this.ButtonClose_Click;
            if (_ButtonClose != null)
            {
                _ButtonClose.Click -= handler;
            }
            _ButtonClose = value;
            if (_ButtonClose != null)
            {
                _ButtonClose.Click += handler;
            }
        }
    }

    private System.ComponentModel.IContainer components;
    private System.Windows.Forms.Button _ButtonRegister;
    private System.Windows.Forms.Button _ButtonClose;

    public RegisterForm()
    {
        this.Load += RegisterForm_Load;
        // This call is required by the designer.
        InitializeComponent();
    }

    private void RegisterForm_Load(object sender, EventArgs e)
    {
        // The licence file must already exist here, as written by Globals.CreateLicence. The box
        // shows the whole file, including any codes added before.
        TextBoxLicence.Text = File.ReadAllText(Globals.LicenceFile);
    }

    /// <summary>
    /// An empty code is asked for and a refused one changes nothing; an accepted code is added to
    /// the licence file, so that Globals.IsRegistered is true from the next start.
    /// </summary>
    private void ButtonRegister_Click(object sender, EventArgs e)
    {
        // Spaces around a pasted code are dropped, so a code made only of spaces counts as empty.
        string code = TextBoxCode.Text.Trim();
        if (code.Length == 0)
        {
            LabelStatus.Text = "An activation code is needed.";
        }
        else if (!ActivationCheck.Accepts(File.ReadAllLines(Globals.LicenceFile)[0], code))
        {
            // Only the file's first line is passed as the licence text, the same line IsRegistered
            // passes to the check.
            LabelStatus.Text = "This activation code is refused.";
        }
        else
        {
            // The first line stays as it is and the code goes on a line of its own. A file holding
            // just the licence line L becomes L followed by the code, and IsRegistered then tests
            // that code against L. The same accepted code entered twice is appended twice.
            File.AppendAllText(Globals.LicenceFile, code + Environment.NewLine);
            LabelStatus.Text = "Registered: the next start is the registered program.";
        }
    }

    private void ButtonClose_Click(object sender, EventArgs e)
    {
        // Unlike FileForm, this window has no FormClosing handler, so Close really closes it
        // instead of hiding it.
        Close();
    }
}
