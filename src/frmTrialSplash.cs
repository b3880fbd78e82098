/*
 * Shows a trial dialog that lets the user purchase, continue or activate with a licence key. Every
 * edit of the key box reruns a digit check that is the only path enabling the Activate button.
 * Activate writes the entered text under two current-user registry keys that the constructor
 * opened, shows a confirmation, clears Connect.flg and closes. Purchase opens the vendor site, and
 * Continue disposes the form.
 */
namespace OPTiDocs
{
    using Microsoft.VisualBasic;
    using Microsoft.VisualBasic.CompilerServices;
    using Microsoft.Win32;
    using System;
    using System.ComponentModel;
    using System.Diagnostics;
    using System.Drawing;
    using System.Windows.Forms;
    using OPTiDocs.My.Resources;

    [DesignerGenerated()]
    public class frmTrialSplash : Form
    {
        private IContainer components;
        private TextBox _TextBox1;
        private Button _Button1;
        private Button _Button2;
        private Button _Button3;
        private RegistryKey Regkey;
        private RegistryKey Regkeyx;

        public frmTrialSplash()
        {
            // CreateSubKey opens each key, or creates it if it is absent, and both stay open for
            // the form's lifetime so Button3_Click can write to them without reopening.
            this.Regkey = Registry.CurrentUser.CreateSubKey(@"Software\clkopd");
            this.Regkeyx = Registry.CurrentUser.CreateSubKey(@"Software\OPTi-Docs");
            InitializeComponent();
            // Activate starts disabled; afterwards only TextBox1_TextChanged changes its state.
            Button3.Enabled = false;
        }

        [DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (disposing && this.components != null)
                {
                    this.components.Dispose();
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        /// <summary>
        /// TextChanged is hooked before the placeholder text is assigned, so setting that text
        /// already runs the check, which leaves Activate disabled.
        /// </summary>
        [DebuggerStepThrough()]
        void InitializeComponent()
        {
            this.Label1 = new Label();
            this.ProgressBar1 = new ProgressBar();
            this._TextBox1 = new TextBox();
            this.Label2 = new Label();
            this._Button2 = new Button();
            this.PictureBox1 = new PictureBox();
            this._Button3 = new Button();
            this._Button1 = new Button();            
            this.TextBox1.TextChanged += new EventHandler(TextBox1_TextChanged);
            this.Button1.Click += new EventHandler(Button1_Click);
            this.Button2.Click += new EventHandler(Button2_Click);
            this.Button3.Click += new EventHandler(Button3_Click);
            ((System.ComponentModel.ISupportInitialize)this.PictureBox1).BeginInit();
            this.SuspendLayout();
            this.Label1.AutoSize = true;
            System.Drawing.Point point = new System.Drawing.Point(12, 130);
            this.Label1.Location = point;
            this.Label1.Name = "Label1";
            System.Drawing.Size size = new System.Drawing.Size(0x27, 13);
            this.Label1.Size = size;
            this.Label1.TabIndex = 0;
            this.Label1.Text = "Label1";
            point = new System.Drawing.Point(12, 0x95);
            this.ProgressBar1.Location = point;
            this.ProgressBar1.Maximum = 140;
            this.ProgressBar1.Name = "ProgressBar1";
            size = new System.Drawing.Size(0x160, 10);
            this.ProgressBar1.Size = size;
            this.ProgressBar1.TabIndex = 1;
            this.TextBox1.Font = new Font("Microsoft Sans Serif", 8.25f, FontStyle.Italic, GraphicsUnit.Point, 0);
            point = new System.Drawing.Point(12, 0xa5);
            this.TextBox1.Location = point;
            this.TextBox1.Name = "TextBox1";
            size = new System.Drawing.Size(0x160, 20);
            this.TextBox1.Size = size;
            this.TextBox1.TabIndex = 2;
            this.TextBox1.Text = "Enter licence key";
            this.TextBox1.TextAlign = HorizontalAlignment.Center;
            this.Label2.AutoSize = true;
            point = new System.Drawing.Point(0x38, 0xf5);
            this.Label2.Location = point;
            this.Label2.Name = "Label2";
            size = new System.Drawing.Size(0x114, 13);
            this.Label2.Size = size;
            this.Label2.TabIndex = 7;
            this.Label2.Text = "Copyright 2009, 2010 Northwind Software. All rights reserved.";
            this.Label2.TextAlign = ContentAlignment.MiddleCenter;
            this.Button2.DialogResult = DialogResult.OK;
            this.Button2.FlatAppearance.BorderColor = Color.Silver;
            this.Button2.FlatAppearance.MouseOverBackColor = Color.AliceBlue;
            this.Button2.FlatStyle = FlatStyle.Flat;
            this.Button2.Image = Resources.Cont;
            this.Button2.ImageAlign = ContentAlignment.MiddleLeft;
            point = new System.Drawing.Point(0xfe, 0xc4);
            this.Button2.Location = point;
            this.Button2.Name = "Button2";
            size = new System.Drawing.Size(110, 0x24);
            this.Button2.Size = size;
            this.Button2.TabIndex = 1;
            this.Button2.Text = "Continue";
            this.Button2.UseVisualStyleBackColor = true;
            this.PictureBox1.Image = Resources.OPTiDInstallerLogo;
            point = new System.Drawing.Point(-2, 0);
            this.PictureBox1.Location = point;
            this.PictureBox1.Name = "PictureBox1";
            size = new System.Drawing.Size(0x18b, 0x72);
            this.PictureBox1.Size = size;
            this.PictureBox1.SizeMode = PictureBoxSizeMode.StretchImage;
            this.PictureBox1.TabIndex = 9;
            this.PictureBox1.TabStop = false;
            this.Button3.DialogResult = DialogResult.OK;
            this.Button3.FlatAppearance.BorderColor = Color.Silver;
            this.Button3.FlatAppearance.MouseOverBackColor = Color.AliceBlue;
            this.Button3.FlatStyle = FlatStyle.Flat;
            this.Button3.Image = Resources.Activate;
            this.Button3.ImageAlign = ContentAlignment.MiddleLeft;
            point = new System.Drawing.Point(0x85, 0xc4);
            this.Button3.Location = point;
            this.Button3.Name = "Button3";
            size = new System.Drawing.Size(110, 0x24);
            this.Button3.Size = size;
            this.Button3.TabIndex = 3;
            this.Button3.Text = "Activate";
            this.Button3.UseVisualStyleBackColor = true;
            this.Button1.DialogResult = DialogResult.Cancel;
            this.Button1.FlatAppearance.BorderColor = Color.Silver;
            this.Button1.FlatAppearance.MouseOverBackColor = Color.AliceBlue;
            this.Button1.FlatStyle = FlatStyle.Flat;
            this.Button1.Image = Resources.Purchase;
            this.Button1.ImageAlign = ContentAlignment.MiddleLeft;
            point = new System.Drawing.Point(12, 0xc4);
            this.Button1.Location = point;
            this.Button1.Name = "Button1";
            size = new System.Drawing.Size(110, 0x24);
            this.Button1.Size = size;
            this.Button1.TabIndex = 4;
            this.Button1.Text = "Purchase";
            this.Button1.UseVisualStyleBackColor = true;
            SizeF ef = new SizeF(6f, 13f);
            this.AutoScaleDimensions = ef;
            this.AutoScaleMode = AutoScaleMode.Font;
            this.BackColor = SystemColors.ControlLightLight;
            this.CancelButton = this.Button2;
            size = new System.Drawing.Size(0x180, 0x110);
            this.ClientSize = size;
            this.Controls.Add(this.PictureBox1);
            this.Controls.Add(this.Label2);
            this.Controls.Add(this.Button3);
            this.Controls.Add(this.Button2);
            this.Controls.Add(this.Button1);
            this.Controls.Add(this.TextBox1);
            this.Controls.Add(this.ProgressBar1);
            this.Controls.Add(this.Label1);
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmTrialSplash";
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "OPTi-Docs 14 Day Trial Version";
            ((System.ComponentModel.ISupportInitialize)this.PictureBox1).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private void TextBox1_TextChanged(object sender, EventArgs e)
        {
            string str = this.TextBox1.Text;
            int num2 = 0;
            int num3 = 0;
            // Only characters that char.IsNumber accepts are counted and summed, so letters,
            // spaces or dashes in a key are ignored.
            foreach (char ch in str.ToCharArray())
            {
                if (char.IsNumber(ch))
                {
                    num3 += Conversions.ToInteger(Conversions.ToString(ch));
                    num2++;
                }
            }
            // Requires exactly eight digits whose sum leaves remainder 5 modulo 15. For example,
            // 12345678 gives eight digits summing to 36, and 36 % 15 is 6, so the button stays
            // disabled. Any ninth digit disables it regardless of the sum.
            if (((num3 % 15) == 5) & (num2 == 8))
            {
                this.Button3.Enabled = true;
            }
            else
            {
                this.Button3.Enabled = false;
            }
        }

        private void Button1_Click(object sender, EventArgs e)
        {
            Process.Start("http://www.example-vendor.example");
        }

        private void Button2_Click(object sender, EventArgs e)
        {
            // Because Button2 is the form's CancelButton, pressing Escape triggers this same click
            // and disposes the form.
            base.Dispose();
        }

        private void Button3_Click(object sender, EventArgs e)
        {
            // Both registry values receive the raw text, including any non-digit characters the
            // check skipped.
            this.Regkey.SetValue("License", this.TextBox1.Text);
            this.Regkeyx.SetValue("LicenseKey", this.TextBox1.Text);
            Interaction.MsgBox("Your trial has now been activated.", MsgBoxStyle.Information, "OPTi-Docs™" + Conversions.ToString(Strings.Chr(0x99)) + " Information");
            // Connect.flg is cleared only after both registry values have been written.
            Connect.flg = false;
            this.Close();
        }

        internal virtual Label Label1 { get; set; }

        internal virtual ProgressBar ProgressBar1 { get; set; }

        internal virtual TextBox TextBox1
        {
            get
            {
                return this._TextBox1;
            }
            set
            {
                // Unhooks the handler from the old text box before storing the new one and then
                // hooks the new one, so a replaced control stops triggering the key check. The
                // button properties below follow the same pattern.
                EventHandler handler = new EventHandler(this.TextBox1_TextChanged);
                if (this._TextBox1 != null)
                {
                    this._TextBox1.TextChanged -= handler;
                }
                this._TextBox1 = value;
                if (this._TextBox1 != null)
                {
                    this._TextBox1.TextChanged += handler;
                }
            }
        }

        internal virtual Button Button1
        {
            get
            {
                return this._Button1;
            }
            set
            {
                EventHandler handler = new EventHandler(this.Button1_Click);
                if (this._Button1 != null)
                {
                    this._Button1.Click -= handler;
                }
                this._Button1 = value;
                if (this._Button1 != null)
                {
                    this._Button1.Click += handler;
                }
            }
        }

        internal virtual Button Button2
        {
            get
            {
                return this._Button2;
            }
            set
            {
                EventHandler handler = new EventHandler(this.Button2_Click);
                if (this._Button2 != null)
                {
                    this._Button2.Click -= handler;
                }
                this._Button2 = value;
                if (this._Button2 != null)
                {
                    this._Button2.Click += handler;
                }
            }
        }

        internal virtual Button Button3
        {
            get
            {
                return this._Button3;
            }
            set
            {
                EventHandler handler = new EventHandler(this.Button3_Click);
                if (this._Button3 != null)
                {
                    this._Button3.Click -= handler;
                }
                this._Button3 = value;
                if (this._Button3 != null)
                {
                    this._Button3.Click += handler;
                }
            }
        }

        internal virtual Label Label2 { get; set; }

        internal virtual PictureBox PictureBox1 { get; set; }
    }
}
