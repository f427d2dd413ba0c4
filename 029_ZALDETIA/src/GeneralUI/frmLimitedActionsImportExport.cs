/*
 * Moves the server's limited action records to and from an XML file. Export fetches the records
 * through the remote data access object, writes each as attributes of a numbered child element
 * under a Configuration root, and saves the text to a chosen file. Import reads a chosen file,
 * turns each child of the root into a record, and hands the whole list to the save call; because
 * parsing ends before saving begins, a file that fails to parse saves nothing. Both paths report
 * failures in the shared error dialog.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using System.Xml;

using Errhandler = ZALDETIA.Errorhandler;

namespace ZALDETIA.GeneralUI
{
    public class frmLimitedActionsImportExport : Form
    {
        private HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";
        /// <summary>
        /// Supplies the remote data access used for both fetch and save; set once by the
        /// constructor.
        /// </summary>
        private ZALDETIA.ApplicationObject.clsApplicationObject m_oAppObj;

        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Panel pnlBottom;
        private System.Windows.Forms.Button btnClose;
        private System.Windows.Forms.Button btnImport;
        private System.Windows.Forms.Button btnExport;

        public frmLimitedActionsImportExport(System.Drawing.Icon AppIcon,ZALDETIA.ApplicationObject.clsApplicationObject oAppObj)
        {
            m_oAppObj = oAppObj;
            InitializeComponent();
            hpHelpProvider = new HelpProvider();
            // WinForms shows the caption Help button only when both minimize and maximize boxes
            // are off, which InitializeComponent arranges here.
            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);
            this.Icon = AppIcon;
        }

        private void btnImport_Click(object sender, EventArgs e)
        {
            OpenFileDialog dlgImport = new OpenFileDialog();
            dlgImport.CheckFileExists = true;
            dlgImport.DefaultExt = "xml";
            dlgImport.RestoreDirectory = true;
            dlgImport.Filter = "All Files (*.*)|*.*";
            // The default file name matches the one export suggests.
            dlgImport.FileName = "LimitedActionsConfig.xml";

            if (dlgImport.ShowDialog(this) == System.Windows.Forms.DialogResult.OK)
            {
                try
                {
                    Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
                    string sXML = GetFile(dlgImport.FileName);
                    ParadigmPlus.WebCommon.LimitedActionsList lal = GetLimitedActionsFromXML(sXML);
                    // The parsed list, or null for an empty file, goes to the server in one call.
                    m_oAppObj.RemoteDataAccessSQL.SaveAllLimitedActionInformation(lal);
                    Cursor.Current = System.Windows.Forms.Cursors.Default;
                    System.Windows.Forms.MessageBox.Show(GeneralUIResources.Strings.ImportSuccessful, GeneralUIResources.Strings.LimitedActionsImport);
                }
                catch (Exception exc)
                {
                    // The cursor is reset here too, since a throw skips the reset on the success
                    // path.
                    Cursor.Current = System.Windows.Forms.Cursors.Default;
                    Errhandler.ErrorHandler f = new Errhandler.ErrorHandler(exc);
                    f.ShowDialog(this);
                }
            }
        }

        /// <summary>
        /// Returns null for null or empty text, otherwise one entry per child node of the root in
        /// document order; child names are not checked, so Record1 or any other name is accepted.
        /// Attributes may come in any order, unknown names are ignored, and an absent attribute
        /// leaves that property as the new object set it.
        /// </summary>
        private ParadigmPlus.WebCommon.LimitedActionsList GetLimitedActionsFromXML(string sXML)
        {
            ParadigmPlus.WebCommon.LimitedActionsList lal = new ParadigmPlus.WebCommon.LimitedActionsList();

            if (sXML == null || sXML.Length == 0)
                return null;

            XmlDocument xdDoc = new XmlDocument();
            // With no resolver, external resources named in the file are not fetched while
            // loading.
            xdDoc.XmlResolver = null;
            // LoadXml throws XmlException on malformed text, which reaches the catch in
            // btnImport_Click.
            xdDoc.LoadXml(sXML);

            XmlNode xnConfig = xdDoc.DocumentElement;

            if (xnConfig != null)
            {
                xnConfig = xnConfig.FirstChild;

                while (xnConfig != null)
                {
                    ParadigmPlus.WebCommon.LimitedActions oConfigParams = new ParadigmPlus.WebCommon.LimitedActions();

                    IEnumerator ienumAttributes = xnConfig.Attributes.GetEnumerator();
                    ienumAttributes.Reset();

                    while (ienumAttributes.MoveNext())
                    {
                        System.Xml.XmlAttribute xaTemp = (System.Xml.XmlAttribute)ienumAttributes.Current;

                        if (xaTemp.Name.Equals("GroupName"))
                        {
                            oConfigParams.GroupName = xaTemp.Value;
                        }
                        else if (xaTemp.Name.Equals("AssociatedSecurity"))
                        {
                            oConfigParams.AssociatedSecurity = xaTemp.Value;
                        }
                        else if(xaTemp.Name.Equals("StatusName"))
                        {
                            oConfigParams.StatusName = xaTemp.Value;
                        }
                        else if(xaTemp.Name.Equals("StatusLevel"))
                        {
                            // A StatusLevel that is not an integer, such as "high" or an empty
                            // value, becomes 1 instead of failing the import.
                            int testlevel = 0;
                            if (int.TryParse(xaTemp.Value, out testlevel))
                            {
                                oConfigParams.StatusLevel = testlevel;
                            }
                            else
                            {
                                oConfigParams.StatusLevel = 1;
                            }                       
                        }
                        else if(xaTemp.Name.Equals("AcceptedActions"))
                        {
                            // Enum.Parse is case-sensitive here and throws for a name not in the
                            // enum, so one bad AcceptedActions value aborts the whole import
                            // before anything is saved.
                            oConfigParams.AcceptedActions = (ParadigmPlus.WebCommon.LimitedActionsAcceptedActions)Enum.Parse(typeof(ParadigmPlus.WebCommon.LimitedActionsAcceptedActions), xaTemp.Value.ToString());
                        }
                    }

                    xnConfig = xnConfig.NextSibling;

                    lal.Add(oConfigParams);
                }

            }

            return lal;
        }


        private string GetFile(string FileAndPath)
        {
            // ReadAllText honours a byte order mark when present and otherwise reads UTF-8.
            return System.IO.File.ReadAllText(FileAndPath);
        }

        private void btnExport_Click(object sender, EventArgs e)
        {
            SaveFileDialog dlgSave = new SaveFileDialog();
            try
            {
                dlgSave.DefaultExt = "xml";
                dlgSave.AddExtension = true;
                dlgSave.OverwritePrompt = true;
                dlgSave.RestoreDirectory = true;
                dlgSave.FileName = "LimitedActionsConfig.xml";

                if (dlgSave.ShowDialog(this) == System.Windows.Forms.DialogResult.OK)
                {
                    // The empty-string argument is passed as it stands; everything returned is
                    // written out.
                    ParadigmPlus.WebCommon.LimitedActionsList lal = m_oAppObj.RemoteDataAccessSQL.GetAllLimitedActionInformation(""); 

                    string sXML = CreateExportXML(lal);
                    WriteFile(sXML, dlgSave.FileName);
                    System.Windows.Forms.MessageBox.Show(GeneralUIResources.Strings.ExportSuccessful, GeneralUIResources.Strings.LimitedActionsExport);
                }
            }
            catch (Exception exc)
            {
                Errhandler.ErrorHandler f = new Errhandler.ErrorHandler(exc);
                f.ShowDialog(this);
            }
        }

        /// <summary>
        /// Two records give a Configuration root holding Record1 and Record2, each carrying
        /// GroupName, AssociatedSecurity, StatusName, StatusLevel and AcceptedActions as
        /// attributes; formatting comes from the shared settings helper.
        /// </summary>
        private string CreateExportXML(ParadigmPlus.WebCommon.LimitedActionsList lal)
        {
            System.Text.StringBuilder sb = new System.Text.StringBuilder();
            System.Xml.XmlWriter xw = System.Xml.XmlWriter.Create(sb, ZALDETIA.CommonLibrary.XmlSettingHelper.GetSettings());

            xw.WriteStartElement("Configuration");

            int next = 1;
            foreach (ParadigmPlus.WebCommon.LimitedActions al in lal)
            {
                xw.WriteStartElement("Record" + next.ToString());

                xw.WriteAttributeString("GroupName", al.GroupName);
                xw.WriteAttributeString("AssociatedSecurity", al.AssociatedSecurity);
                xw.WriteAttributeString("StatusName", al.StatusName);
                xw.WriteAttributeString("StatusLevel", al.StatusLevel.ToString());
                // The enum's name is written, the form Enum.Parse reads back on import.
                xw.WriteAttributeString("AcceptedActions", al.AcceptedActions.ToString());
                
                xw.WriteEndElement();
                next++;
            }
        
            xw.WriteEndElement();

            xw.Flush();
            // Closing the writer flushes the end tags into the builder before its text is taken.
            xw.Close();

            return sb.ToString();
        }

        private void WriteFile(string data, string FileName)
        {
            // WriteAllText replaces any existing file, which the dialog's overwrite prompt has
            // already confirmed.
            System.IO.File.WriteAllText(FileName, data);
        }

        private void btnClose_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        #region Windows Form Designer generated code

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmLimitedActionsImportExport));
            this.pnlBottom = new System.Windows.Forms.Panel();
            this.btnClose = new System.Windows.Forms.Button();
            this.btnImport = new System.Windows.Forms.Button();
            this.btnExport = new System.Windows.Forms.Button();
            this.pnlBottom.SuspendLayout();
            this.SuspendLayout();
            // 
            // pnlBottom
            // 
            this.pnlBottom.Controls.Add(this.btnClose);
            this.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.pnlBottom.Location = new System.Drawing.Point(0, 75);
            this.pnlBottom.Name = "pnlBottom";
            this.pnlBottom.Size = new System.Drawing.Size(272, 40);
            this.pnlBottom.TabIndex = 11;
            // 
            // btnClose
            // 
            this.btnClose.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnClose.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.btnClose.Location = new System.Drawing.Point(185, 9);
            this.btnClose.Name = "btnClose";
            this.btnClose.Size = new System.Drawing.Size(75, 23);
            this.btnClose.TabIndex = 5;
            this.btnClose.Text = "&Close";
            this.btnClose.UseVisualStyleBackColor = true;
            this.btnClose.Click += new System.EventHandler(this.btnClose_Click);
            // 
            // btnImport
            // 
            this.btnImport.Image = ((System.Drawing.Image)(resources.GetObject("btnImport.Image")));
            this.btnImport.ImageAlign = System.Drawing.ContentAlignment.TopCenter;
            this.btnImport.Location = new System.Drawing.Point(12, 12);
            this.btnImport.Name = "btnImport";
            this.btnImport.Size = new System.Drawing.Size(75, 56);
            this.btnImport.TabIndex = 12;
            this.btnImport.Text = "&Import";
            this.btnImport.TextAlign = System.Drawing.ContentAlignment.BottomCenter;
            this.btnImport.UseVisualStyleBackColor = true;
            this.btnImport.Click += new System.EventHandler(this.btnImport_Click);
            // 
            // btnExport
            // 
            this.btnExport.Image = ((System.Drawing.Image)(resources.GetObject("btnExport.Image")));
            this.btnExport.ImageAlign = System.Drawing.ContentAlignment.TopCenter;
            this.btnExport.Location = new System.Drawing.Point(193, 12);
            this.btnExport.Name = "btnExport";
            this.btnExport.Size = new System.Drawing.Size(75, 56);
            this.btnExport.TabIndex = 13;
            this.btnExport.Text = "&Export";
            this.btnExport.TextAlign = System.Drawing.ContentAlignment.BottomCenter;
            this.btnExport.UseVisualStyleBackColor = true;
            this.btnExport.Click += new System.EventHandler(this.btnExport_Click);
            // 
            // frmLimitedActionsImportExport
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(272, 115);
            this.Controls.Add(this.btnExport);
            this.Controls.Add(this.btnImport);
            this.Controls.Add(this.pnlBottom);
            this.MaximizeBox = false;
            this.MaximumSize = new System.Drawing.Size(288, 153);
            this.MinimizeBox = false;
            this.MinimumSize = new System.Drawing.Size(288, 153);
            this.Name = "frmLimitedActionsImportExport";
            this.Text = "Limited Actions Management";
            this.pnlBottom.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        #endregion

    }
}
