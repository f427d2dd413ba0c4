using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.IDataAccess;
using ZALDETIA.User;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.QuoteDataControl
{
    partial class QuoteDataControl
    {
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components;

        #region Windows Form Designer generated code

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(QuoteDataControl));
            this.lblQuoteDateLbl = new System.Windows.Forms.Label();
            this.lblQuoteDate = new System.Windows.Forms.Label();
            this.txtQuote = new System.Windows.Forms.TextBox();
            this.lblQuote = new System.Windows.Forms.Label();
            this.txtProject = new System.Windows.Forms.TextBox();
            this.lblProject = new System.Windows.Forms.Label();
            this.comboQuoteType = new System.Windows.Forms.ComboBox();
            this.lblType = new System.Windows.Forms.Label();
            this.butChangeClient = new System.Windows.Forms.Button();
            this.lblClient = new System.Windows.Forms.Label();
            this.lblClientLbl = new System.Windows.Forms.Label();
            this.pnlProject = new System.Windows.Forms.Panel();
            this.btnProjSearch = new System.Windows.Forms.Button();
            this.pnlClient = new System.Windows.Forms.Panel();
            this.pnlQuoteType = new System.Windows.Forms.Panel();
            this.txtTeamMember = new System.Windows.Forms.TextBox();
            this.lblTeamMember = new System.Windows.Forms.Label();
            this.pnlTeamMember = new System.Windows.Forms.Panel();
            this.panelDisclaimer = new System.Windows.Forms.Panel();
            this.comboBoxDisclaimer = new System.Windows.Forms.ComboBox();
            this.labelDisclaimer = new System.Windows.Forms.Label();
            this.pnlProject.SuspendLayout();
            this.pnlClient.SuspendLayout();
            this.pnlQuoteType.SuspendLayout();
            this.pnlTeamMember.SuspendLayout();
            this.panelDisclaimer.SuspendLayout();
            this.SuspendLayout();
            // 
            // lblQuoteDateLbl
            // 
            resources.ApplyResources(this.lblQuoteDateLbl, "lblQuoteDateLbl");
            this.lblQuoteDateLbl.Name = "lblQuoteDateLbl";
            // 
            // lblQuoteDate
            // 
            resources.ApplyResources(this.lblQuoteDate, "lblQuoteDate");
            this.lblQuoteDate.Name = "lblQuoteDate";
            // 
            // txtQuote
            // 
            resources.ApplyResources(this.txtQuote, "txtQuote");
            this.txtQuote.Name = "txtQuote";
            this.txtQuote.TextChanged += new System.EventHandler(this.TextChangedEvent);
            // 
            // lblQuote
            // 
            resources.ApplyResources(this.lblQuote, "lblQuote");
            this.lblQuote.Name = "lblQuote";
            // 
            // txtProject
            // 
            resources.ApplyResources(this.txtProject, "txtProject");
            this.txtProject.Name = "txtProject";
            this.txtProject.TextChanged += new System.EventHandler(this.TextChangedEvent);
            this.txtProject.Enter += new System.EventHandler(this.txtProject_Enter);
            this.txtProject.Leave += new System.EventHandler(this.txtProject_Leave);
            // 
            // lblProject
            // 
            resources.ApplyResources(this.lblProject, "lblProject");
            this.lblProject.Name = "lblProject";
            // 
            // comboQuoteType
            // 
            resources.ApplyResources(this.comboQuoteType, "comboQuoteType");
            this.comboQuoteType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboQuoteType.DropDownWidth = 240;
            this.comboQuoteType.Name = "comboQuoteType";
            this.comboQuoteType.SelectedIndexChanged += new System.EventHandler(this.TextChangedEvent);
            // 
            // lblType
            // 
            resources.ApplyResources(this.lblType, "lblType");
            this.lblType.Name = "lblType";
            // 
            // butChangeClient
            // 
            resources.ApplyResources(this.butChangeClient, "butChangeClient");
            this.butChangeClient.Name = "butChangeClient";
            this.butChangeClient.Click += new System.EventHandler(this.butChangeClient_Click);
            // 
            // lblClient
            // 
            resources.ApplyResources(this.lblClient, "lblClient");
            this.lblClient.Name = "lblClient";
            this.lblClient.UseMnemonic = false;
            // 
            // lblClientLbl
            // 
            resources.ApplyResources(this.lblClientLbl, "lblClientLbl");
            this.lblClientLbl.Name = "lblClientLbl";
            // 
            // pnlProject
            // 
            this.pnlProject.Controls.Add(this.btnProjSearch);
            this.pnlProject.Controls.Add(this.txtProject);
            this.pnlProject.Controls.Add(this.lblProject);
            resources.ApplyResources(this.pnlProject, "pnlProject");
            this.pnlProject.Name = "pnlProject";
            // 
            // btnProjSearch
            // 
            resources.ApplyResources(this.btnProjSearch, "btnProjSearch");
            this.btnProjSearch.Name = "btnProjSearch";
            this.btnProjSearch.Click += new System.EventHandler(this.btnProjSearch_Click);
            // 
            // pnlClient
            // 
            this.pnlClient.Controls.Add(this.butChangeClient);
            this.pnlClient.Controls.Add(this.lblClient);
            this.pnlClient.Controls.Add(this.lblClientLbl);
            resources.ApplyResources(this.pnlClient, "pnlClient");
            this.pnlClient.Name = "pnlClient";
            // 
            // pnlQuoteType
            // 
            this.pnlQuoteType.Controls.Add(this.comboQuoteType);
            this.pnlQuoteType.Controls.Add(this.lblType);
            resources.ApplyResources(this.pnlQuoteType, "pnlQuoteType");
            this.pnlQuoteType.Name = "pnlQuoteType";
            // 
            // txtTeamMember
            // 
            resources.ApplyResources(this.txtTeamMember, "txtTeamMember");
            this.txtTeamMember.Name = "txtTeamMember";
            this.txtTeamMember.TextChanged += new System.EventHandler(this.TextChangedEvent);
            // 
            // lblTeamMember
            // 
            resources.ApplyResources(this.lblTeamMember, "lblTeamMember");
            this.lblTeamMember.Name = "lblTeamMember";
            // 
            // pnlTeamMember
            // 
            this.pnlTeamMember.Controls.Add(this.lblTeamMember);
            this.pnlTeamMember.Controls.Add(this.txtTeamMember);
            resources.ApplyResources(this.pnlTeamMember, "pnlTeamMember");
            this.pnlTeamMember.Name = "pnlTeamMember";
            // 
            // panelDisclaimer
            // 
            this.panelDisclaimer.Controls.Add(this.comboBoxDisclaimer);
            this.panelDisclaimer.Controls.Add(this.labelDisclaimer);
            resources.ApplyResources(this.panelDisclaimer, "panelDisclaimer");
            this.panelDisclaimer.Name = "panelDisclaimer";
            // 
            // comboBoxDisclaimer
            // 
            resources.ApplyResources(this.comboBoxDisclaimer, "comboBoxDisclaimer");
            this.comboBoxDisclaimer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxDisclaimer.DropDownWidth = 240;
            this.comboBoxDisclaimer.Name = "comboBoxDisclaimer";
            this.comboBoxDisclaimer.SelectedIndexChanged += new EventHandler(comboBoxDisclaimer_SelectedIndexChanged);
            // 
            // labelDisclaimer
            // 
            resources.ApplyResources(this.labelDisclaimer, "labelDisclaimer");
            this.labelDisclaimer.Name = "labelDisclaimer";
            // 
            // QuoteDataControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.Control;
            this.Controls.Add(this.panelDisclaimer);
            this.Controls.Add(this.pnlTeamMember);
            this.Controls.Add(this.pnlQuoteType);
            this.Controls.Add(this.pnlClient);
            this.Controls.Add(this.pnlProject);
            this.Controls.Add(this.lblQuote);
            this.Controls.Add(this.txtQuote);
            this.Controls.Add(this.lblQuoteDate);
            this.Controls.Add(this.lblQuoteDateLbl);
            this.Name = "QuoteDataControl";
            this.pnlProject.ResumeLayout(false);
            this.pnlProject.PerformLayout();
            this.pnlClient.ResumeLayout(false);
            this.pnlQuoteType.ResumeLayout(false);
            this.pnlTeamMember.ResumeLayout(false);
            this.pnlTeamMember.PerformLayout();
            this.panelDisclaimer.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Label lblQuoteDateLbl;
        private System.Windows.Forms.Label lblQuoteDate;
        private System.Windows.Forms.TextBox txtQuote;
        private System.Windows.Forms.Label lblQuote;
        private System.Windows.Forms.TextBox txtProject;
        private System.Windows.Forms.Label lblProject;
        private System.Windows.Forms.ComboBox comboQuoteType;
        private System.Windows.Forms.Label lblType;
        private System.Windows.Forms.Button butChangeClient;
        private System.Windows.Forms.Label lblClient;
        private System.Windows.Forms.Label lblClientLbl;
        private System.Windows.Forms.Panel pnlProject;
        private System.Windows.Forms.Panel pnlClient;
        private System.Windows.Forms.Panel pnlQuoteType;
        private System.Windows.Forms.TextBox txtTeamMember;
        private System.Windows.Forms.Label lblTeamMember;
        private System.Windows.Forms.Panel pnlTeamMember;
        private Panel panelDisclaimer;
        private ComboBox comboBoxDisclaimer;
        private Label labelDisclaimer;
        private Button btnProjSearch;
    }
}
