// FormSelectTemplateOptions (CreateFromTemplateShared opens it when a new quote comes from a template with options, 009's
// FormLISelect to change the options of a quote made from one): the template and its options as a tree of check boxes. OK
// writes the checks back into TemplateInfo.Selected (and the roll-up choice into RolledUp); the callers then add the
// selected options' lines. An option marked not selectable keeps its check; an option can only be checked under a checked
// parent. When changing a quote's options the roll-up choice stays as the quote has it (its contract adjustment lines were
// made that way).
using System;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
    public class FormSelectTemplateOptions : Form
    {
        private readonly TemplateInfo m_oTemplateInfo;
        private readonly TreeView treeOptions;
        private readonly CheckBox chkRolledUp;
        private readonly Button btnOK;
        private readonly Button btnCancel;
        private bool m_bSettingChecks;

        public FormSelectTemplateOptions(TemplateInfo templateInfo, clsApplicationObject appObject)
            : this(templateInfo, appObject, false)
        {
        }

        /// <summary>The line items toolbar's Template button: the options of the quote's own template, changed in place
        /// (read only when the quote is).</summary>
        public FormSelectTemplateOptions(TemplateInfo templateInfo, bool readOnly, ZALDETIA.CommonLibrary.Quotation.clsQuotation quote,
            clsApplicationObject appObject, WeltaRia.ProgrammingPoints.LineItemControlSettings settings, bool useReturnService)
            : this(templateInfo, appObject, true)
        {
            treeOptions.Enabled = !readOnly;
            btnOK.Enabled = !readOnly;
        }

        public FormSelectTemplateOptions(TemplateInfo templateInfo, clsApplicationObject appObject, bool changingOptions)
        {
            m_oTemplateInfo = templateInfo;

            treeOptions = new TreeView();
            treeOptions.Name = "treeOptions";
            treeOptions.CheckBoxes = true;
            treeOptions.HideSelection = false;
            treeOptions.Location = new System.Drawing.Point(12, 12);
            treeOptions.Size = new Size(360, 260);
            treeOptions.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            treeOptions.BeforeCheck += new TreeViewCancelEventHandler(treeOptions_BeforeCheck);
            treeOptions.AfterCheck += new TreeViewEventHandler(treeOptions_AfterCheck);

            chkRolledUp = new CheckBox();
            chkRolledUp.Name = "chkRolledUp";
            chkRolledUp.Text = "Roll up contract adjustments";
            chkRolledUp.AutoSize = true;
            chkRolledUp.Location = new System.Drawing.Point(12, 282);
            chkRolledUp.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
            chkRolledUp.Checked = templateInfo.RolledUp;
            chkRolledUp.Enabled = !changingOptions;

            btnOK = new Button();
            btnOK.Name = "btnOK";
            btnOK.Text = "OK";
            btnOK.Location = new System.Drawing.Point(216, 310);
            btnOK.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            btnOK.Click += new EventHandler(btnOK_Click);

            btnCancel = new Button();
            btnCancel.Name = "btnCancel";
            btnCancel.Text = "Cancel";
            btnCancel.DialogResult = DialogResult.Cancel;
            btnCancel.Location = new System.Drawing.Point(297, 310);
            btnCancel.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;

            ClientSize = new Size(384, 345);
            Controls.Add(treeOptions);
            Controls.Add(chkRolledUp);
            Controls.Add(btnOK);
            Controls.Add(btnCancel);
            AcceptButton = btnOK;
            CancelButton = btnCancel;
            FormBorderStyle = FormBorderStyle.SizableToolWindow;
            StartPosition = FormStartPosition.CenterParent;
            ShowInTaskbar = false;
            Name = "FormSelectTemplateOptions";
            Text = (appObject != null ? appObject.AppConfig.SystemNameTemplateSingular + " " : string.Empty) + "Options";
            if (appObject != null && appObject.AppConfig.ApplicationIconActual != null)
                Icon = appObject.AppConfig.ApplicationIconActual;

            m_bSettingChecks = true;
            treeOptions.Nodes.Add(CreateNode(templateInfo));
            m_bSettingChecks = false;
            treeOptions.ExpandAll();
        }

        private static TreeNode CreateNode(TemplateInfo info)
        {
            TreeNode node = new TreeNode(info.ToString() ?? string.Empty);
            node.Tag = info;
            node.Checked = info.Selected;
            if (!info.Selectable)
                node.ForeColor = SystemColors.GrayText;
            foreach (TemplateInfo option in info.Options)
                node.Nodes.Add(CreateNode(option));
            return node;
        }

        private void treeOptions_BeforeCheck(object sender, TreeViewCancelEventArgs e)
        {
            if (m_bSettingChecks)
                return;
            // An option that is not selectable keeps its check, and so do those under an unchecked one that is not.
            if (!((TemplateInfo)e.Node.Tag).Selectable)
                e.Cancel = true;
            for (TreeNode parent = e.Node.Parent; parent != null && !e.Node.Checked; parent = parent.Parent)
            {
                if (!parent.Checked && !((TemplateInfo)parent.Tag).Selectable)
                    e.Cancel = true;
            }
        }

        private void treeOptions_AfterCheck(object sender, TreeViewEventArgs e)
        {
            if (m_bSettingChecks)
                return;
            m_bSettingChecks = true;
            if (e.Node.Checked)
            {
                // Checking an option checks the options above it.
                for (TreeNode parent = e.Node.Parent; parent != null; parent = parent.Parent)
                    parent.Checked = true;
            }
            else
            {
                // Unchecking an option unchecks those below it that may change.
                UncheckChildren(e.Node);
            }
            m_bSettingChecks = false;
        }

        private static void UncheckChildren(TreeNode node)
        {
            foreach (TreeNode child in node.Nodes)
            {
                if (((TemplateInfo)child.Tag).Selectable)
                    child.Checked = false;
                UncheckChildren(child);
            }
        }

        private static void SaveChecks(TreeNode node)
        {
            ((TemplateInfo)node.Tag).Selected = node.Checked;
            foreach (TreeNode child in node.Nodes)
                SaveChecks(child);
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            foreach (TreeNode node in treeOptions.Nodes)
                SaveChecks(node);
            if (chkRolledUp.Enabled)
                m_oTemplateInfo.SetRolledUp(chkRolledUp.Checked);
            DialogResult = DialogResult.OK;
        }
    }
}
