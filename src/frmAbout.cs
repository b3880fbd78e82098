namespace OPTiDocs
{
    using Microsoft.VisualBasic.CompilerServices;
    using System;
    using System.ComponentModel;
    using System.Drawing;
    using System.Diagnostics;
    using System.Windows.Forms;
    using System.Reflection;
    using OPTiDocs.My.Resources;

    [DesignerGenerated()]
    public class frmAbout : Form
    {
        private IContainer components;
        private LinkLabel _LinkLabel1;
        private LinkLabel _llCheckForUpdates;

        public frmAbout()
        {
            InitializeComponent();
            string str;
            string str2;
            string str3;
            string str4;
            int num = Assembly.GetExecutingAssembly().GetName().Version.Major;
            str2 = num.ToString();
            num = Assembly.GetExecutingAssembly().GetName().Version.Minor;
            str3 = num.ToString();
            num = Assembly.GetExecutingAssembly().GetName().Version.Build;
            str = num.ToString();
            num = Assembly.GetExecutingAssembly().GetName().Version.Revision;
            str4 = num.ToString();
            this.Label1.Text = (str2 + "." + str3 + "." + str + "." + str4);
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

        [DebuggerStepThrough()]
        void InitializeComponent()
        {
            this.GroupBox2 = new GroupBox();
            this.Label1 = new Label();
            this._LinkLabel1 = new LinkLabel();
            this.Label2 = new Label();
            this.PictureBox2 = new PictureBox();
            this._llCheckForUpdates = new LinkLabel();
            this.GroupBox2.SuspendLayout();
            this._LinkLabel1.LinkClicked += new LinkLabelLinkClickedEventHandler(LinkLabel1_LinkClicked);
            ((System.ComponentModel.ISupportInitialize)this.PictureBox2).BeginInit();
            this._llCheckForUpdates.LinkClicked += new LinkLabelLinkClickedEventHandler(llCheckForUpdates_LinkClicked);
            this.SuspendLayout();
            this.GroupBox2.Controls.Add(this.Label1);
            this.GroupBox2.Controls.Add(this._LinkLabel1);
            this.GroupBox2.Controls.Add(this.Label2);
            this.GroupBox2.Controls.Add(this.PictureBox2);
            this.GroupBox2.Controls.Add(this._llCheckForUpdates);
            System.Drawing.Point point = new System.Drawing.Point(12, 12);
            this.GroupBox2.Location = point;
            this.GroupBox2.Name = "GroupBox2";
            System.Drawing.Size size = new System.Drawing.Size(0xe0, 0xba);
            this.GroupBox2.Size = size;
            this.GroupBox2.TabIndex = 0x30;
            this.GroupBox2.TabStop = false;
            this.GroupBox2.Text = "About OPTi-Docs™";

            this.Label1.AutoSize = true;
            point = new System.Drawing.Point(0x69, 0x67);
            this.Label1.Location = point;
            this.Label1.Name = "Label1";
            size = new System.Drawing.Size(0x27, 13);
            this.Label1.Size = size;
            this.Label1.TabIndex = 0x1a;
            this.Label1.Text = "Label1";

            this._LinkLabel1.Anchor = AnchorStyles.Top;
            this._LinkLabel1.AutoSize = true;
            point = new System.Drawing.Point(0x2d, 0x9b);
            this._LinkLabel1.Location = point;
            this._LinkLabel1.Name = "LinkLabel1";
            size = new System.Drawing.Size(0x83, 13);
            this._LinkLabel1.Size = size;
            this._LinkLabel1.TabIndex = 0x19;
            this._LinkLabel1.TabStop = true;
            this._LinkLabel1.Text = "www.example-vendor.example";

            this.Label2.Anchor = AnchorStyles.Top;
            this.Label2.AutoSize = true;
            point = new System.Drawing.Point(0x3f, 0x67);
            this.Label2.Location = point;
            this.Label2.Name = "Label2";
            size = new System.Drawing.Size(0x30, 13);
            this.Label2.Size = size;
            this.Label2.TabIndex = 0x17;
            this.Label2.Text = "Version: ";

            this.PictureBox2.Anchor = AnchorStyles.Top;
            this.PictureBox2.Image = Resources.OPTiDInstallerLogo;
            point = new System.Drawing.Point(10, 0x13);
            this.PictureBox2.Location = point;
            this.PictureBox2.Name = "PictureBox2";
            size = new System.Drawing.Size(0xcb, 0x3f);
            this.PictureBox2.Size = size;
            this.PictureBox2.SizeMode = PictureBoxSizeMode.Zoom;
            this.PictureBox2.TabIndex = 0x16;
            this.PictureBox2.TabStop = false;

            this._llCheckForUpdates.Anchor = AnchorStyles.Top;
            this._llCheckForUpdates.AutoSize = true;
            point = new System.Drawing.Point(0x3e, 0x85);
            this._llCheckForUpdates.Location = point;
            this._llCheckForUpdates.Name = "llCheckForUpdates";
            size = new System.Drawing.Size(0x60, 13);
            this._llCheckForUpdates.Size = size;
            this._llCheckForUpdates.TabIndex = 0x15;
            this._llCheckForUpdates.TabStop = true;
            this._llCheckForUpdates.Text = "Check for Updates";


            SizeF ef = new SizeF(6f, 13f);
            this.AutoScaleDimensions = ef;
            this.AutoScaleMode = AutoScaleMode.Font;
            this.BackColor = SystemColors.ControlLightLight;
            size = new System.Drawing.Size(0xf8, 0xd3);
            this.ClientSize = size;
            this.Controls.Add(this.GroupBox2);
            this.FormBorderStyle = FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmAbout";
            this.ShowIcon = false;
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "OPTi-Docs™ Notification";
            this.TopMost = true;
            this.GroupBox2.ResumeLayout(false);
            this.GroupBox2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)this.PictureBox2).EndInit();
            this.ResumeLayout(false);
        }

        internal virtual GroupBox GroupBox2 { get; set; }

        internal virtual LinkLabel LinkLabel1
        {
            get
            {
                return this._LinkLabel1;
            }
            set
            {
                LinkLabelLinkClickedEventHandler handler = new LinkLabelLinkClickedEventHandler(this.LinkLabel1_LinkClicked);
                if (this._LinkLabel1 != null)
                {
                    this._LinkLabel1.LinkClicked -= handler;
                }
                this._LinkLabel1 = value;
                if (this._LinkLabel1 != null)
                {
                    this._LinkLabel1.LinkClicked += handler;
                }
            }
        }

        internal virtual PictureBox PictureBox2 { get; set; }

        internal virtual LinkLabel llCheckForUpdates
        {
            get
            {
                return this._llCheckForUpdates;
            }
            set
            {
                LinkLabelLinkClickedEventHandler handler = new LinkLabelLinkClickedEventHandler(this.llCheckForUpdates_LinkClicked);
                if (this._llCheckForUpdates != null)
                {
                    this._llCheckForUpdates.LinkClicked -= handler;
                }
                this._llCheckForUpdates = value;
                if (this._llCheckForUpdates != null)
                {
                    this._llCheckForUpdates.LinkClicked += handler;
                }
            }
        }

        internal virtual Label Label1 { get; set; }

        internal virtual Label Label2 { get; set; }

        private void llCheckForUpdates_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            try
            {
                ModuleCheckForUpdates.checkUpdates();
            }
            catch (Exception exception1)
            {
                ProjectData.SetProjectError(exception1);
                Exception ex = exception1;
                ModuleError.dealWithError(ref ex);
                ProjectData.ClearProjectError();
            }
        }

        private void LinkLabel1_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            try
            {
                Process.Start("http://www.example-vendor.example");
            }
            catch (Exception exception1)
            {
                ProjectData.SetProjectError(exception1);
                Exception ex = exception1;
                ModuleError.dealWithError(ref ex);
                ProjectData.ClearProjectError();
            }
        }
    }
}
