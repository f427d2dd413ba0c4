using System;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CenterpointUI;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.CenterpointResources;

namespace WeltaRia
{
    /// <summary>
    /// Shows a project's data (the project questions) from the project tree, in 174's ProjectDataControl.
    /// Written from its caller (ProjectControl.OnViewProject): the dialog locks the project for editing
    /// unless another user holds it (ReadOnly then), and on OK reports whether the data changed.
    /// </summary>
    public class FormViewProjectData : Form
    {
        private ProjectDataControl projectDataControl;
        private Button btnOK;
        private Button btnCancel;

        public FormViewProjectData(clsApplicationObject appObject, ProjectData project)
        {
            projectDataControl = new ProjectDataControl();
            projectDataControl.AppObject = appObject;
            projectDataControl.ProjectConfig = appObject.ProjectQuestions;
            projectDataControl.ProjectInfo = project;
            projectDataControl.Dock = DockStyle.Fill;

            btnOK = new Button { Text = "OK", DialogResult = DialogResult.OK, Anchor = AnchorStyles.Bottom | AnchorStyles.Right };
            btnCancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Anchor = AnchorStyles.Bottom | AnchorStyles.Right };
            btnOK.Click += btnOK_Click;
            Panel buttons = new Panel { Dock = DockStyle.Bottom, Height = 40 };
            buttons.Controls.Add(btnOK);
            buttons.Controls.Add(btnCancel);

            Controls.Add(projectDataControl);
            Controls.Add(buttons);
            // The form scales its controls as a designer's form does: the project data control takes its layout (the
            // positions and sizes of its questions, its preferred size) only when it is scaled.
            AutoScaleDimensions = new SizeF(6F, 13F);
            AutoScaleMode = AutoScaleMode.Font;
            Text = Strings.Project + " " + project.ProjectName;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MinimizeBox = MaximizeBox = false;
            StartPosition = FormStartPosition.CenterParent;
            AcceptButton = btnOK;
            CancelButton = btnCancel;

            // Initialize(true) takes the project's lock (ReadOnly when someone else holds it) and the dirty baseline.
            projectDataControl.Initialize(true);
            Size pref = projectDataControl.PreferredSize();
            ClientSize = new Size(pref.Width, pref.Height + buttons.Height);
            btnCancel.Location = new System.Drawing.Point(ClientSize.Width - btnCancel.Width - 10, 8);
            btnOK.Location = new System.Drawing.Point(btnCancel.Left - btnOK.Width - 6, 8);
            btnOK.Enabled = !ReadOnly;
        }

        /// <summary>The project as shown (and edited) in the dialog.</summary>
        public ProjectData ProjectInfo { get { return projectDataControl.ProjectInfo; } }

        /// <summary>True when the dialog showed the project without taking it for editing.</summary>
        public bool ReadOnly { get { return projectDataControl.ReadOnly; } }

        /// <summary>Set on OK when the project's data differs from what was opened.</summary>
        public bool ProjectDirty { get; private set; }

        private void btnOK_Click(object sender, EventArgs e)
        {
            if (!projectDataControl.AllRequiredAnswered())
            {
                DialogResult = DialogResult.None;
                return;
            }
            ProjectDirty = projectDataControl.IsDirty();
        }
    }
}
