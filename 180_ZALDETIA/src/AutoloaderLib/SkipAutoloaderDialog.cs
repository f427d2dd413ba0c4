/*
 * Asks the user whether to run or skip the autoloader and returns true to skip.
 * RunSkipAutoloaderDialog chooses an owner, creating a tiny temporary form when none is given.
 * RunSkipAutoloaderDialogForOwner then either shows the modal dialog, moving onto the owner's UI
 * thread with Invoke when needed, or, when running is not allowed, only shows a message and
 * reports skip. The button handlers set the flag that the caller reads after ShowDialog returns.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.AutoloaderLib.Resources;

namespace ZALDETIA.AutoloaderLib
{
    public class SkipAutoloaderDialog : Form
    {
        #region private variables
        private Button butSkipAutoloader;
        private System.ComponentModel.IContainer components = null;
        private Label lblSkipAutoloader;
        private Button butRunAutoloader;
        /// <summary>
        /// Starts true, so the dialog reports skip unless the Run button was clicked.
        /// </summary>
        private bool _SkipAutoloader = true;
        #endregion

        public SkipAutoloaderDialog()
        {
            InitializeComponent();
        }

        #region public properties
        public bool SkipAutoloader
        {
            get
            {
                return _SkipAutoloader;
            }
        }
        #endregion

        #region events

        private void butRunAutoloader_Click(object sender, EventArgs e)
        {
            // Both buttons have DialogResult.OK, so a click both sets the flag and closes the
            // modal dialog.
            _SkipAutoloader = false;
        }

        private void butSkipAutoloader_Click(object sender, EventArgs e)
        {
            _SkipAutoloader = true;
        }

        private void SkipAutoloaderDialog_Shown(object sender, EventArgs e)
        {
            // Focus starts on Skip, so pressing Enter chooses to skip.
            butSkipAutoloader.Focus();
        }
        #endregion

        #region public methods
        public static bool RunSkipAutoloaderDialog(bool allowRunAutoloader)
        {
            return RunSkipAutoloaderDialog(allowRunAutoloader, null);
        }

        public static bool RunSkipAutoloaderDialog(bool allowRunAutoloader, Form owner)
        {
            //bSkipAutoloader defaults to true in the case of an invoke failure
            bool bSkipAutoloader = true;
            if (owner == null)
            {
                // A 1x1 topmost temporary form acts as the owner so the dialog has a parent
                // window. The using block disposes it once the dialog returns, and the dialog is
                // centered on the screen, not on this form.
                using (Form tmp = new Form())
                {
                    tmp.Size = new Size(1, 1);
                    tmp.StartPosition = FormStartPosition.Manual;

                    Rectangle rect = SystemInformation.VirtualScreen;
                    tmp.Location = new Point(rect.Bottom + 10, rect.Right + 10);

                    tmp.Show();
                    tmp.Focus();
                    tmp.BringToFront();
                    tmp.TopMost = true;
                    bSkipAutoloader = RunSkipAutoloaderDialogForOwner(allowRunAutoloader, tmp, FormStartPosition.CenterScreen);
                }
            }
            else
            {
                bSkipAutoloader = RunSkipAutoloaderDialogForOwner(allowRunAutoloader, owner, FormStartPosition.CenterParent);
            }
            return bSkipAutoloader;

        }

        private static bool RunSkipAutoloaderDialogForOwner(bool allowRunAutoloader, Form owner, FormStartPosition startPos)
        {
            bool bSkipAutoloader = true;
            if (allowRunAutoloader)
            {
                if (owner.InvokeRequired)
                {
                    // Invoke runs the delegate synchronously on the owner's thread, so the
                    // captured local is already set when this method reads it.
                    owner.Invoke
                        (new MethodInvoker(delegate()
                        {
                            using (SkipAutoloaderDialog osad = new SkipAutoloaderDialog())
                            {
                                osad.StartPosition = startPos;
                                osad.ShowDialog(owner);
                                bSkipAutoloader = osad.SkipAutoloader;
                            }
                        })
                        );
                }
                else
                {
                    using (SkipAutoloaderDialog osad = new SkipAutoloaderDialog())
                    {
                        osad.StartPosition = startPos;
                        osad.ShowDialog(owner);
                        bSkipAutoloader = osad.SkipAutoloader;
                    }
                }
            }
            else
            {
                // When running is not allowed, no choice is offered: the message is shown and the
                // method returns true.
                if (owner.InvokeRequired)
                {
                    owner.Invoke
                        (new MethodInvoker(delegate()
                        {
                            MessageBox.Show(owner, Strings.SkipAutoloaderIsSetToTrue, "AutoloaderManager.CheckForUpdates");
                        })
                        );
                }
                else
                {
                    MessageBox.Show(owner, Strings.SkipAutoloaderIsSetToTrue, "AutoloaderManager.CheckForUpdates");
                }
            }
            return bSkipAutoloader;
        }
        #endregion

        #region Windows Form Designer generated code

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer layout: a topmost fixed dialog with no control box, so the two buttons are the
        /// normal way to close it.
        /// </summary>
        private void InitializeComponent()
        {
            this.lblSkipAutoloader = new System.Windows.Forms.Label();
            this.butSkipAutoloader = new System.Windows.Forms.Button();
            this.butRunAutoloader = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // lblSkipAutoloader
            // 
            this.lblSkipAutoloader.Location = new System.Drawing.Point(12, 9);
            this.lblSkipAutoloader.Name = "lblSkipAutoloader";
            this.lblSkipAutoloader.Size = new System.Drawing.Size(334, 32);
            this.lblSkipAutoloader.TabIndex = 0;
            this.lblSkipAutoloader.Text = "The SkipAutoloader flag is set. Do you want to run or skip autoloader?";
            // 
            // butSkipAutoloader
            // 
            this.butSkipAutoloader.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.butSkipAutoloader.Location = new System.Drawing.Point(179, 44);
            this.butSkipAutoloader.Name = "butSkipAutoloader";
            this.butSkipAutoloader.Size = new System.Drawing.Size(94, 23);
            this.butSkipAutoloader.TabIndex = 2;
            this.butSkipAutoloader.Text = "Skip Autoloader";
            this.butSkipAutoloader.UseVisualStyleBackColor = true;
            this.butSkipAutoloader.Click += new System.EventHandler(this.butSkipAutoloader_Click);
            // 
            // butRunAutoloader
            // 
            this.butRunAutoloader.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.butRunAutoloader.Location = new System.Drawing.Point(79, 44);
            this.butRunAutoloader.Name = "butRunAutoloader";
            this.butRunAutoloader.Size = new System.Drawing.Size(94, 23);
            this.butRunAutoloader.TabIndex = 1;
            this.butRunAutoloader.Text = "Run Autoloader";
            this.butRunAutoloader.UseVisualStyleBackColor = true;
            this.butRunAutoloader.Click += new System.EventHandler(this.butRunAutoloader_Click);
            // 
            // SkipAutoloaderDialog
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(349, 80);
            this.ControlBox = false;
            this.Controls.Add(this.butRunAutoloader);
            this.Controls.Add(this.butSkipAutoloader);
            this.Controls.Add(this.lblSkipAutoloader);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "SkipAutoloaderDialog";
            this.ShowIcon = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "AutoloaderManager.CheckForUpdates";
            this.TopMost = true;
            this.Shown += new System.EventHandler(this.SkipAutoloaderDialog_Shown);
            this.ResumeLayout(false);

        }
        #endregion
    }
}
