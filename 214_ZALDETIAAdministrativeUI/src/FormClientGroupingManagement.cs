/*
 * Hosts one CtrlClientGroupingManagement docked to fill an auto-scrolling form, with the help
 * button pointing at a topic in the help file. The main constructor builds the control from the
 * application object, a flag and six delegates for listing groupings and types and for loading,
 * saving, deleting and checking whether a grouping exists. It then hands the control the
 * programming points. Two shorter constructors forward to it: one passes the flag as false with
 * every delegate null, the other passes null programming points. The control must be created
 * before InitializeComponent runs, because that method sets its properties and adds it to the
 * form.
 */
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using WeltaRia.ProgrammingPoints;

namespace ZALDETIA.AdministrativeUI
{
    public class FormClientGroupingManagement : Form
    {
        private HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";

        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// This field is created in the main constructor rather than in InitializeComponent, so it
        /// carries the caller's arguments.
        /// </summary>
        private CtrlClientGroupingManagement ctrlClientGroupingManagement;

        /// <summary>
        /// This overload passes false and null for all six delegates and supplies only the
        /// application object and programming points.
        /// </summary>
        public FormClientGroupingManagement(clsApplicationObject appObj, AProgrammingPoints oProgrammingPoints)
          : this(appObj, false, null, null, null, null, null, null, oProgrammingPoints) 
        { }

        public FormClientGroupingManagement(clsApplicationObject appObj, bool forPK,
                                            CtrlClientGroupingManagement.GetAllPKClientGroupingsHandler getAllHandler,
                                            CtrlClientGroupingManagement.GetAllPKClientGroupingTypesHandler typesHandler,
                                            CtrlClientGroupingManagement.GetPKClientGroupingHandler loadHandler,
                                            CtrlClientGroupingManagement.SavePKClientGroupingHandler saveHandler,
                                            CtrlClientGroupingManagement.DeletePKClientGroupingHandler deleteHandler,
                                            CtrlClientGroupingManagement.DoesPKClientGroupingExistHandler PKClientGroupingExistHandler,
                                            AProgrammingPoints oProgrammingPoints)
        {
            // This must come before InitializeComponent, which sets Name and Dock on this field
            // and adds it to Controls. Reversing the order would dereference a null field.
            this.ctrlClientGroupingManagement = new ZALDETIA.AdministrativeUI.CtrlClientGroupingManagement(appObj, forPK, getAllHandler, typesHandler,
                                                                                                       loadHandler, saveHandler, deleteHandler, PKClientGroupingExistHandler);
            // The programming points reach the control only through this property after
            // construction. They are null when the overload without them is used.
            this.ctrlClientGroupingManagement.ProgrammingPoints = oProgrammingPoints;
            InitializeComponent();
            // HelpProvider
            hpHelpProvider = new HelpProvider();

            this.HelpButton = true;
            // F1 or the help button opens HELP_FILE_TOPIC inside HELP_FILE_NAME, navigated as a
            // topic.
            this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);
        }

        /// <summary>
        /// This overload forwards every argument and passes null for the programming points.
        /// </summary>
        public FormClientGroupingManagement(clsApplicationObject appObj, bool forPK, CtrlClientGroupingManagement.GetAllPKClientGroupingsHandler getAllHandler, CtrlClientGroupingManagement.GetAllPKClientGroupingTypesHandler typesHandler, CtrlClientGroupingManagement.GetPKClientGroupingHandler loadHandler, CtrlClientGroupingManagement.SavePKClientGroupingHandler saveHandler, CtrlClientGroupingManagement.DeletePKClientGroupingHandler deleteHandler, CtrlClientGroupingManagement.DoesPKClientGroupingExistHandler PKClientGroupingExistHandler)
            :this(appObj, forPK, getAllHandler, typesHandler, loadHandler, saveHandler, deleteHandler, PKClientGroupingExistHandler, null)
        {}

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            // InitializeComponent never creates the components container, so it stays null and
            // only the base disposal runs.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormClientGroupingManagement));
            this.SuspendLayout();
            // 
            // ctrlClientGroupingManagement
            // 
            this.ctrlClientGroupingManagement.Name = "ctrlClientGroupingManagement";
            this.ctrlClientGroupingManagement.Dock = System.Windows.Forms.DockStyle.Fill;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.AutoScroll = true;
            this.Controls.Add(this.ctrlClientGroupingManagement);
            this.Name = "FormClientGroupingManagement";
            this.ShowInTaskbar = false;
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion
    }
}
