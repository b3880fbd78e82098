/*
 * Shows a fixed-size, always-on-top About window whose constructor builds the controls and then
 * writes the running assembly's version into a label. Two link labels send clicks to handlers that
 * either run the update check or open the vendor web address. Both handlers pass any exception to
 * ModuleError.dealWithError instead of letting it escape the event.
 */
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
            // InitializeComponent must run first because Label1 is only created there; reading it
            // earlier would throw a NullReferenceException.
            InitializeComponent();
            Version version = Assembly.GetExecutingAssembly().GetName().Version;
            this.Label1.Text = version.Major + "." + version.Minor + "." + version.Build + "." + version.Revision;
        }

        [DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            try
            {
                // The null check guards against components never having been assigned;
                // base.Dispose in the finally block still releases the child controls.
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
        /// Handlers are attached to the backing fields directly, so the property setters below play
        /// no part during construction.
        /// </summary>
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
            this.GroupBox2.Location = new System.Drawing.Point(12, 12);
            this.GroupBox2.Name = "GroupBox2";
            this.GroupBox2.Size = new System.Drawing.Size(224, 186);
            this.GroupBox2.TabIndex = 48;
            this.GroupBox2.TabStop = false;
            this.GroupBox2.Text = "About OPTi-Docs™";

            this.Label1.AutoSize = true;
            this.Label1.Location = new System.Drawing.Point(105, 103);
            this.Label1.Name = "Label1";
            this.Label1.Size = new System.Drawing.Size(39, 13);
            this.Label1.TabIndex = 26;
            this.Label1.Text = "Label1";

            this._LinkLabel1.Anchor = AnchorStyles.Top;
            this._LinkLabel1.AutoSize = true;
            this._LinkLabel1.Location = new System.Drawing.Point(45, 155);
            this._LinkLabel1.Name = "LinkLabel1";
            this._LinkLabel1.Size = new System.Drawing.Size(131, 13);
            this._LinkLabel1.TabIndex = 25;
            this._LinkLabel1.TabStop = true;
            this._LinkLabel1.Text = "www.example-vendor.example";

            this.Label2.Anchor = AnchorStyles.Top;
            this.Label2.AutoSize = true;
            this.Label2.Location = new System.Drawing.Point(63, 103);
            this.Label2.Name = "Label2";
            this.Label2.Size = new System.Drawing.Size(48, 13);
            this.Label2.TabIndex = 23;
            this.Label2.Text = "Version: ";

            this.PictureBox2.Anchor = AnchorStyles.Top;
            this.PictureBox2.Image = Resources.OPTiDInstallerLogo;
            this.PictureBox2.Location = new System.Drawing.Point(10, 19);
            this.PictureBox2.Name = "PictureBox2";
            this.PictureBox2.Size = new System.Drawing.Size(203, 63);
            this.PictureBox2.SizeMode = PictureBoxSizeMode.Zoom;
            this.PictureBox2.TabIndex = 22;
            this.PictureBox2.TabStop = false;

            this._llCheckForUpdates.Anchor = AnchorStyles.Top;
            this._llCheckForUpdates.AutoSize = true;
            this._llCheckForUpdates.Location = new System.Drawing.Point(62, 133);
            this._llCheckForUpdates.Name = "llCheckForUpdates";
            this._llCheckForUpdates.Size = new System.Drawing.Size(96, 13);
            this._llCheckForUpdates.TabIndex = 21;
            this._llCheckForUpdates.TabStop = true;
            this._llCheckForUpdates.Text = "Check for Updates";


            this.AutoScaleDimensions = new SizeF(6f, 13f);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.BackColor = SystemColors.ControlLightLight;
            this.ClientSize = new System.Drawing.Size(248, 211);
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
                // Detaches the handler from the outgoing control before storing the new one, so a
                // replaced link label stops raising clicks into this form. A freshly built
                // delegate still unsubscribes because delegates compare by target and method.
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
                // Failures in the update check are caught here so a click cannot tear down the
                // form.
                ModuleCheckForUpdates.checkUpdates();
            }
            catch (Exception ex)
            {
                ModuleError.dealWithError(ref ex);
            }
        }

        private void LinkLabel1_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            try
            {
                // Starting a URL asks the shell to open it in the default browser; if that fails,
                // the catch handles it.
                Process.Start("http://www.example-vendor.example");
            }
            catch (Exception ex)
            {
                ModuleError.dealWithError(ref ex);
            }
        }
    }
}
