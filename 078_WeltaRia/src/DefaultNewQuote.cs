using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

using ZALDETIA.AdministrativeUI;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.ApplicationPrefs;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;
using DorroTo.NewQuoteQuestions;
using ZALDETIA.INewQuote;
using ZALDETIA.IDataAccess;
using WeltaRia.ProgrammingPoints;
using WeltaRia.WebCommon;
using ZALDETIA.User;

namespace WeltaRia
{
	/// <summary>
	/// The DefaultNewQuote class provides the default new quote form for use and customization as needed.
	/// </summary>
	public class DefaultNewQuote : System.Windows.Forms.UserControl, INewQuote.INewQuote
	{
		public event OnOpenQuote OpenQuote
		{
			add { }
			remove { }
		} 

		#region INewQuote Implementation

		private const int FORM_MIN_HEIGHT = 464;
		private const int FORM_MIN_WIDTH = 768;

		private int m_iColumn;
		System.Windows.Forms.SortOrder m_eSortOrder;
		List<System.Type> m_oTypes;
		int iDrawWidth = FORM_MIN_WIDTH;
		int iDrawHeight = FORM_MIN_HEIGHT;
		bool bLoading = true;
		bool m_bShowClientSelection = true;
		System.Guid gIDClient;
		System.Guid gUserID;

		clsQuotation oQuote;
		ZALDETIA.ApplicationPrefs.ApplicationPrefs oApplicationPreferences;
		ApplicationObject.clsApplicationObject m_oAppObject;
		AProgrammingPoints m_oProgrammingPoints;
		string m_sClientColumnHeader = "";
		string m_sStateColumnHeader = "";
		string m_sZipColumnHeader = "";
		bool bCanAddClient;
		ZALDETIA.IDataAccess.IDataAccess oDataAccess;
		bool m_bLockProjectAndQuote;
		bool bManufacturer;
		Icon AppIcon;
		ArrayList oALProjects;
		ApplicationConfiguration.clsApplicationConfiguration oAppConfig;
		clsUser oUser;
		private bool m_bValidateNewQuoteQuestions;
		private bool m_bConstructionTypeIsVisible = false;
		private bool m_bUpdatePKIsVisible = false;
		private bool m_bReferenceNumberIsVisible = false;
		bool bCopyQuote = false;
		bool m_bExternalSearch;
		List<clsTemplate> m_oTemplateList = new List<clsTemplate>();
		Dictionary<Guid, Guid> m_dctClientRelationships;		
		bool m_bQuoteWorkflowEnabled = false;
		private bool m_bBusinessSegmentIsVisible = false;
		private bool m_bOrderTypeIsVisible = false;
		private NewQuoteQuestionsGenerator m_oQuestionsControlGenerator;

		#endregion

		#region Form Designer Controls

		private System.Windows.Forms.Panel pnlButtons;
		private System.Windows.Forms.Button butEditClient;
		private System.Windows.Forms.Button butNewClient;
		private System.Windows.Forms.Button BtnCancel;		
		private System.Windows.Forms.Button BtnOK;
		private System.Windows.Forms.Panel pnlQuoteInfoAndClientList;
		private System.Windows.Forms.Panel pnlBelowClientList;
		private System.Windows.Forms.Label lblInactiveCustomers;
		private System.Windows.Forms.Button butNotes;
		private System.Windows.Forms.Label lblActiveCustomers;
		private System.Windows.Forms.Button btnCreateFromTemplate;
		private bool m_bClientDataSynced = false;
		private System.Windows.Forms.Panel pnlClientButtons;
		private System.Windows.Forms.Panel pnlNextButton;
		private System.Windows.Forms.Panel pnlMainButtons;	
		private System.Windows.Forms.Panel pnlTemplateButton;
		private System.Windows.Forms.Button btnNext;

		private System.Windows.Forms.Panel pnlQuoteInfo;
		private System.Windows.Forms.GroupBox groupBoxQuote;
		private System.Windows.Forms.ComboBox comboBox1;

		private System.Windows.Forms.Panel pnlClientList;
		private System.Windows.Forms.ListView listClients;
		private System.Windows.Forms.ColumnHeader columnHeader1;
		private System.Windows.Forms.ColumnHeader columnHeader2;
		private System.Windows.Forms.ColumnHeader columnHeader3;
		private System.Windows.Forms.ColumnHeader columnHeader4;
		private System.Windows.Forms.ColumnHeader columnHeader5;
		private System.Windows.Forms.ColumnHeader columnHeader6;
		private System.Windows.Forms.ColumnHeader columnHeader7;
		private System.Windows.Forms.ColumnHeader columnHeader8;
		private System.Windows.Forms.ColumnHeader columnHeader9;
		private System.Windows.Forms.ColumnHeader columnHeader10;
		private System.Windows.Forms.ColumnHeader columnHeader11;
		private System.Windows.Forms.ColumnHeader columnHeaderCreditBalance;
		private System.Windows.Forms.FlowLayoutPanel flowLayoutPanelQuote;
		private System.Windows.Forms.Panel pnlQuoteName;
		private System.Windows.Forms.TextBox txtQuoteName;
		private System.Windows.Forms.Label lblQuoteName;
		private System.Windows.Forms.Panel pnlProjectName;
		private System.Windows.Forms.ComboBox comboProjectName;
		private System.Windows.Forms.Button btnProjSearch;
		private System.Windows.Forms.Label lblProjectName;
		private System.Windows.Forms.Panel pnlBusinessSegment;
		private System.Windows.Forms.ComboBox comboBusinessSegment;
		private System.Windows.Forms.Label lblBusinessSegment;
		private System.Windows.Forms.Panel pnlOrderType;
		private System.Windows.Forms.ComboBox comboOrderType;
		private System.Windows.Forms.Label lblOrderType;
		private System.Windows.Forms.Panel pnlReferenceNumber;
		private System.Windows.Forms.Label lblReferenceNumber;
		private System.Windows.Forms.TextBox txtReferenceNumber;
		private System.Windows.Forms.Panel pnlClient;
		private System.Windows.Forms.Label lblClient;
		private System.Windows.Forms.ComboBox comboFilter;
		private System.Windows.Forms.Panel pnlCopyQuote;
		private System.Windows.Forms.CheckBox chkCopyCanceledLines;
		private System.Windows.Forms.CheckBox checkBoxUpdatePK;
		private System.ComponentModel.Container components = null;

		#endregion

		public DefaultNewQuote()
		{			
			InitializeComponent();

			bLoading = true;
			m_iColumn = 0;
			m_eSortOrder = SortOrder.Descending;

			this.listClients.ColumnClick += new System.Windows.Forms.ColumnClickEventHandler(this.listView1_ColumnClick);   
			
			foreach(ClientFilter eFilter in Enum.GetValues(typeof(ClientFilter)))
			{
				comboFilter.Items.Add(new EnumUIWrapper<ClientFilter>(eFilter, CommonLibraryResources.Strings.ResourceManager));
			}
			comboFilter.SelectedIndex = 1;

			m_bValidateNewQuoteQuestions = true;
			m_dctClientRelationships = new Dictionary<Guid, Guid>();

			butNewClient.Text = CenterpointQuoteControlsResources.Strings.NewClient;
			butEditClient.Text = CenterpointQuoteControlsResources.Strings.EditClient;
			butNotes.Text = CenterpointQuoteControlsResources.Strings.ViewClientNotes;
			btnCreateFromTemplate.Text = CenterpointQuoteControlsResources.Strings.CreateFromTemplate;
			
			bLoading = false;
		}

		#region Designer Generated Code

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DefaultNewQuote));
			this.pnlButtons = new System.Windows.Forms.Panel();
			this.pnlTemplateButton = new System.Windows.Forms.Panel();
			this.btnCreateFromTemplate = new System.Windows.Forms.Button();
			this.pnlNextButton = new System.Windows.Forms.Panel();
			this.btnNext = new System.Windows.Forms.Button();
			this.pnlMainButtons = new System.Windows.Forms.Panel();
			this.BtnCancel = new System.Windows.Forms.Button();
			this.BtnOK = new System.Windows.Forms.Button();
			this.pnlClientButtons = new System.Windows.Forms.Panel();
			this.butNewClient = new System.Windows.Forms.Button();
			this.butNotes = new System.Windows.Forms.Button();
			this.butEditClient = new System.Windows.Forms.Button();
			this.pnlQuoteInfoAndClientList = new System.Windows.Forms.Panel();
			this.pnlClientList = new System.Windows.Forms.Panel();
			this.listClients = new System.Windows.Forms.ListView();
			this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader2 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader3 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader4 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader5 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader6 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader7 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader8 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader9 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader10 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader11 = new System.Windows.Forms.ColumnHeader();
			this.columnHeaderCreditBalance = new System.Windows.Forms.ColumnHeader();
			this.pnlQuoteInfo = new System.Windows.Forms.Panel();
			this.groupBoxQuote = new System.Windows.Forms.GroupBox();
			this.flowLayoutPanelQuote = new System.Windows.Forms.FlowLayoutPanel();
			this.pnlQuoteName = new System.Windows.Forms.Panel();
			this.txtQuoteName = new System.Windows.Forms.TextBox();
			this.lblQuoteName = new System.Windows.Forms.Label();
			this.pnlProjectName = new System.Windows.Forms.Panel();
			this.comboProjectName = new System.Windows.Forms.ComboBox();
			this.btnProjSearch = new System.Windows.Forms.Button();
			this.lblProjectName = new System.Windows.Forms.Label();
			this.pnlBusinessSegment = new System.Windows.Forms.Panel();
			this.comboBusinessSegment = new System.Windows.Forms.ComboBox();
			this.lblBusinessSegment = new System.Windows.Forms.Label();
			this.pnlOrderType = new System.Windows.Forms.Panel();
			this.comboOrderType = new System.Windows.Forms.ComboBox();
			this.lblOrderType = new System.Windows.Forms.Label();
			this.pnlReferenceNumber = new System.Windows.Forms.Panel();
			this.lblReferenceNumber = new System.Windows.Forms.Label();
			this.txtReferenceNumber = new System.Windows.Forms.TextBox();
			this.pnlClient = new System.Windows.Forms.Panel();
			this.lblClient = new System.Windows.Forms.Label();
			this.comboFilter = new System.Windows.Forms.ComboBox();
			this.pnlCopyQuote = new System.Windows.Forms.Panel();
			this.chkCopyCanceledLines = new System.Windows.Forms.CheckBox();
			this.checkBoxUpdatePK = new System.Windows.Forms.CheckBox();
			this.comboBox1 = new System.Windows.Forms.ComboBox();
			this.pnlBelowClientList = new System.Windows.Forms.Panel();
			this.lblActiveCustomers = new System.Windows.Forms.Label();
			this.lblInactiveCustomers = new System.Windows.Forms.Label();
			this.pnlButtons.SuspendLayout();
			this.pnlTemplateButton.SuspendLayout();
			this.pnlNextButton.SuspendLayout();
			this.pnlMainButtons.SuspendLayout();
			this.pnlClientButtons.SuspendLayout();
			this.pnlQuoteInfoAndClientList.SuspendLayout();
			this.pnlClientList.SuspendLayout();
			this.pnlQuoteInfo.SuspendLayout();
			this.groupBoxQuote.SuspendLayout();
			this.flowLayoutPanelQuote.SuspendLayout();
			this.pnlQuoteName.SuspendLayout();
			this.pnlProjectName.SuspendLayout();
			this.pnlBusinessSegment.SuspendLayout();
			this.pnlOrderType.SuspendLayout();
			this.pnlReferenceNumber.SuspendLayout();
			this.pnlClient.SuspendLayout();
			this.pnlCopyQuote.SuspendLayout();
			this.pnlBelowClientList.SuspendLayout();
			this.SuspendLayout();
			// 
			// pnlButtons
			// 
			resources.ApplyResources(this.pnlButtons, "pnlButtons");
			this.pnlButtons.Controls.Add(this.pnlTemplateButton);
			this.pnlButtons.Controls.Add(this.pnlNextButton);
			this.pnlButtons.Controls.Add(this.pnlMainButtons);
			this.pnlButtons.Controls.Add(this.pnlClientButtons);
			this.pnlButtons.Name = "pnlButtons";
			// 
			// pnlTemplateButton
			// 
			resources.ApplyResources(this.pnlTemplateButton, "pnlTemplateButton");
			this.pnlTemplateButton.Controls.Add(this.btnCreateFromTemplate);
			this.pnlTemplateButton.Name = "pnlTemplateButton";
			// 
			// btnCreateFromTemplate
			// 
			resources.ApplyResources(this.btnCreateFromTemplate, "btnCreateFromTemplate");
			this.btnCreateFromTemplate.Name = "btnCreateFromTemplate";
			this.btnCreateFromTemplate.UseVisualStyleBackColor = true;
			this.btnCreateFromTemplate.Click += new System.EventHandler(this.btnCreateFromTemplate_Click);
			// 
			// pnlNextButton
			// 
			this.pnlNextButton.Controls.Add(this.btnNext);
			resources.ApplyResources(this.pnlNextButton, "pnlNextButton");
			this.pnlNextButton.Name = "pnlNextButton";
			// 
			// btnNext
			// 
			resources.ApplyResources(this.btnNext, "btnNext");
			this.btnNext.Name = "btnNext";
			this.btnNext.Click += new System.EventHandler(this.btnNext_Click);
			// 
			// pnlMainButtons
			// 
			this.pnlMainButtons.Controls.Add(this.BtnCancel);
			this.pnlMainButtons.Controls.Add(this.BtnOK);
			resources.ApplyResources(this.pnlMainButtons, "pnlMainButtons");
			this.pnlMainButtons.Name = "pnlMainButtons";
			// 
			// BtnCancel
			// 
			resources.ApplyResources(this.BtnCancel, "BtnCancel");
			this.BtnCancel.Name = "BtnCancel";
			this.BtnCancel.Click += new System.EventHandler(this.BtnCancel_Click);
			// 
			// BtnOK
			// 
			resources.ApplyResources(this.BtnOK, "BtnOK");
			this.BtnOK.Name = "BtnOK";
			this.BtnOK.Click += new System.EventHandler(this.BtnOK_Click);
			// 
			// pnlClientButtons
			// 
			this.pnlClientButtons.Controls.Add(this.butNewClient);
			this.pnlClientButtons.Controls.Add(this.butNotes);
			this.pnlClientButtons.Controls.Add(this.butEditClient);
			resources.ApplyResources(this.pnlClientButtons, "pnlClientButtons");
			this.pnlClientButtons.Name = "pnlClientButtons";
			// 
			// butNewClient
			// 
			resources.ApplyResources(this.butNewClient, "butNewClient");
			this.butNewClient.Name = "butNewClient";
			this.butNewClient.Click += new System.EventHandler(this.butNewClient_Click);
			// 
			// butNotes
			// 
			resources.ApplyResources(this.butNotes, "butNotes");
			this.butNotes.Name = "butNotes";
			this.butNotes.Click += new System.EventHandler(this.butNotes_Click);
			// 
			// butEditClient
			// 
			resources.ApplyResources(this.butEditClient, "butEditClient");
			this.butEditClient.Name = "butEditClient";
			this.butEditClient.Click += new System.EventHandler(this.butEditClient_Click);
			// 
			// pnlQuoteInfoAndClientList
			// 
			this.pnlQuoteInfoAndClientList.Controls.Add(this.pnlClientList);
			this.pnlQuoteInfoAndClientList.Controls.Add(this.pnlQuoteInfo);
			this.pnlQuoteInfoAndClientList.Controls.Add(this.pnlBelowClientList);
			resources.ApplyResources(this.pnlQuoteInfoAndClientList, "pnlQuoteInfoAndClientList");
			this.pnlQuoteInfoAndClientList.Name = "pnlQuoteInfoAndClientList";
			// 
			// pnlClientList
			// 
			this.pnlClientList.Controls.Add(this.listClients);
			resources.ApplyResources(this.pnlClientList, "pnlClientList");
			this.pnlClientList.Name = "pnlClientList";
			// 
			// listClients
			// 
			this.listClients.AllowColumnReorder = true;
            this.listClients.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader1,
            this.columnHeader2,
            this.columnHeader3,
            this.columnHeader4,
            this.columnHeader5,
            this.columnHeader6,
            this.columnHeader7,
            this.columnHeader8,
            this.columnHeader9,
            this.columnHeader10,
            this.columnHeader11,
            this.columnHeaderCreditBalance});
			resources.ApplyResources(this.listClients, "listClients");
			this.listClients.FullRowSelect = true;
			this.listClients.HideSelection = false;
			this.listClients.MultiSelect = false;
			this.listClients.Name = "listClients";
			this.listClients.UseCompatibleStateImageBehavior = false;
			this.listClients.View = System.Windows.Forms.View.Details;
			this.listClients.SelectedIndexChanged += new System.EventHandler(this.listView1_SelectedIndexChanged);
			this.listClients.DoubleClick += new System.EventHandler(this.listView1_DoubleClick);
			this.listClients.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.listView1_KeyPress);
			// 
			// columnHeader1
			// 
			resources.ApplyResources(this.columnHeader1, "columnHeader1");
			// 
			// columnHeader2
			// 
			resources.ApplyResources(this.columnHeader2, "columnHeader2");
			// 
			// columnHeader3
			// 
			resources.ApplyResources(this.columnHeader3, "columnHeader3");
			// 
			// columnHeader4
			// 
			resources.ApplyResources(this.columnHeader4, "columnHeader4");
			// 
			// columnHeader5
			// 
			resources.ApplyResources(this.columnHeader5, "columnHeader5");
			// 
			// columnHeader6
			// 
			resources.ApplyResources(this.columnHeader6, "columnHeader6");
			// 
			// columnHeader7
			// 
			resources.ApplyResources(this.columnHeader7, "columnHeader7");
			// 
			// columnHeader8
			// 
			resources.ApplyResources(this.columnHeader8, "columnHeader8");
			// 
			// columnHeader9
			// 
			resources.ApplyResources(this.columnHeader9, "columnHeader9");
			// 
			// columnHeader10
			// 
			resources.ApplyResources(this.columnHeader10, "columnHeader10");
			// 
			// columnHeader11
			// 
			resources.ApplyResources(this.columnHeader11, "columnHeader11");
			// 
			// columnHeaderCreditBalance
			// 
			resources.ApplyResources(this.columnHeaderCreditBalance, "columnHeaderCreditBalance");
			// 
			// pnlQuoteInfo
			// 
			resources.ApplyResources(this.pnlQuoteInfo, "pnlQuoteInfo");
			this.pnlQuoteInfo.Controls.Add(this.groupBoxQuote);
			this.pnlQuoteInfo.Controls.Add(this.comboBox1);
			this.pnlQuoteInfo.Name = "pnlQuoteInfo";
			// 
			// groupBoxQuote
			// 
			resources.ApplyResources(this.groupBoxQuote, "groupBoxQuote");
			this.groupBoxQuote.Controls.Add(this.flowLayoutPanelQuote);
			this.groupBoxQuote.Controls.Add(this.pnlCopyQuote);
			this.groupBoxQuote.Name = "groupBoxQuote";
			this.groupBoxQuote.TabStop = false;
			this.groupBoxQuote.Resize += new System.EventHandler(this.groupBoxQuote_Resize);
			// 
			// flowLayoutPanelQuote
			// 
			resources.ApplyResources(this.flowLayoutPanelQuote, "flowLayoutPanelQuote");
			this.flowLayoutPanelQuote.Controls.Add(this.pnlQuoteName);
			this.flowLayoutPanelQuote.Controls.Add(this.pnlProjectName);
			this.flowLayoutPanelQuote.Controls.Add(this.pnlBusinessSegment);
			this.flowLayoutPanelQuote.Controls.Add(this.pnlOrderType);
			this.flowLayoutPanelQuote.Controls.Add(this.pnlReferenceNumber);
			this.flowLayoutPanelQuote.Controls.Add(this.pnlClient);
			this.flowLayoutPanelQuote.Name = "flowLayoutPanelQuote";
			// 
			// pnlQuoteName
			// 
			resources.ApplyResources(this.pnlQuoteName, "pnlQuoteName");
			this.pnlQuoteName.Controls.Add(this.txtQuoteName);
			this.pnlQuoteName.Controls.Add(this.lblQuoteName);
			this.pnlQuoteName.Name = "pnlQuoteName";
			// 
			// txtQuoteName
			// 
			resources.ApplyResources(this.txtQuoteName, "txtQuoteName");
			this.txtQuoteName.Name = "txtQuoteName";
			// 
			// lblQuoteName
			// 
			resources.ApplyResources(this.lblQuoteName, "lblQuoteName");
			this.lblQuoteName.Name = "lblQuoteName";
			// 
			// pnlProjectName
			// 
			resources.ApplyResources(this.pnlProjectName, "pnlProjectName");
			this.pnlProjectName.Controls.Add(this.comboProjectName);
			this.pnlProjectName.Controls.Add(this.btnProjSearch);
			this.pnlProjectName.Controls.Add(this.lblProjectName);
			this.pnlProjectName.Name = "pnlProjectName";
			// 
			// comboProjectName
			// 
			resources.ApplyResources(this.comboProjectName, "comboProjectName");
			this.comboProjectName.Name = "comboProjectName";
			// 
			// btnProjSearch
			// 
			resources.ApplyResources(this.btnProjSearch, "btnProjSearch");
			this.btnProjSearch.Name = "btnProjSearch";
			this.btnProjSearch.Click += new System.EventHandler(this.btnProjSearch_Click);
			// 
			// lblProjectName
			// 
			resources.ApplyResources(this.lblProjectName, "lblProjectName");
			this.lblProjectName.Name = "lblProjectName";
			// 
			// pnlBusinessSegment
			// 
			resources.ApplyResources(this.pnlBusinessSegment, "pnlBusinessSegment");
			this.pnlBusinessSegment.Controls.Add(this.comboBusinessSegment);
			this.pnlBusinessSegment.Controls.Add(this.lblBusinessSegment);
			this.pnlBusinessSegment.Name = "pnlBusinessSegment";
			// 
			// comboBusinessSegment
			// 
			this.comboBusinessSegment.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			resources.ApplyResources(this.comboBusinessSegment, "comboBusinessSegment");
			this.comboBusinessSegment.Name = "comboBusinessSegment";
			// 
			// lblBusinessSegment
			// 
			resources.ApplyResources(this.lblBusinessSegment, "lblBusinessSegment");
			this.lblBusinessSegment.Name = "lblBusinessSegment";
			// 
			// pnlOrderType
			// 
			resources.ApplyResources(this.pnlOrderType, "pnlOrderType");
			this.pnlOrderType.Controls.Add(this.comboOrderType);
			this.pnlOrderType.Controls.Add(this.lblOrderType);
			this.pnlOrderType.Name = "pnlOrderType";
			// 
			// comboOrderType
			// 
			this.comboOrderType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			resources.ApplyResources(this.comboOrderType, "comboOrderType");
			this.comboOrderType.Name = "comboOrderType";
			// 
			// lblOrderType
			// 
			resources.ApplyResources(this.lblOrderType, "lblOrderType");
			this.lblOrderType.Name = "lblOrderType";
			// 
			// pnlReferenceNumber
			// 
			resources.ApplyResources(this.pnlReferenceNumber, "pnlReferenceNumber");
			this.pnlReferenceNumber.Controls.Add(this.lblReferenceNumber);
			this.pnlReferenceNumber.Controls.Add(this.txtReferenceNumber);
			this.pnlReferenceNumber.Name = "pnlReferenceNumber";
			// 
			// lblReferenceNumber
			// 
			resources.ApplyResources(this.lblReferenceNumber, "lblReferenceNumber");
			this.lblReferenceNumber.Name = "lblReferenceNumber";
			// 
			// txtReferenceNumber
			// 
			resources.ApplyResources(this.txtReferenceNumber, "txtReferenceNumber");
			this.txtReferenceNumber.Name = "txtReferenceNumber";
			// 
			// pnlClient
			// 
			resources.ApplyResources(this.pnlClient, "pnlClient");
			this.pnlClient.Controls.Add(this.lblClient);
			this.pnlClient.Controls.Add(this.comboFilter);
			this.pnlClient.Name = "pnlClient";
			// 
			// lblClient
			// 
			resources.ApplyResources(this.lblClient, "lblClient");
			this.lblClient.Name = "lblClient";
			// 
			// comboFilter
			// 
			this.comboFilter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			resources.ApplyResources(this.comboFilter, "comboFilter");
			this.comboFilter.Name = "comboFilter";
			this.comboFilter.SelectedIndexChanged += new System.EventHandler(this.comboFilter_SelectedIndexChanged);
			// 
			// pnlCopyQuote
			// 
			this.pnlCopyQuote.Controls.Add(this.chkCopyCanceledLines);
			this.pnlCopyQuote.Controls.Add(this.checkBoxUpdatePK);
			resources.ApplyResources(this.pnlCopyQuote, "pnlCopyQuote");
			this.pnlCopyQuote.Name = "pnlCopyQuote";
			// 
			// chkCopyCanceledLines
			// 
			resources.ApplyResources(this.chkCopyCanceledLines, "chkCopyCanceledLines");
			this.chkCopyCanceledLines.Name = "chkCopyCanceledLines";
			this.chkCopyCanceledLines.UseVisualStyleBackColor = true;
			// 
			// checkBoxUpdatePK
			// 
			resources.ApplyResources(this.checkBoxUpdatePK, "checkBoxUpdatePK");
			this.checkBoxUpdatePK.Name = "checkBoxUpdatePK";
			this.checkBoxUpdatePK.UseVisualStyleBackColor = true;
			// 
			// comboBox1
			// 
			resources.ApplyResources(this.comboBox1, "comboBox1");
			this.comboBox1.Name = "comboBox1";
			// 
			// pnlBelowClientList
			// 
			this.pnlBelowClientList.Controls.Add(this.lblActiveCustomers);
			this.pnlBelowClientList.Controls.Add(this.lblInactiveCustomers);
			resources.ApplyResources(this.pnlBelowClientList, "pnlBelowClientList");
			this.pnlBelowClientList.Name = "pnlBelowClientList";
			// 
			// lblActiveCustomers
			// 
			this.lblActiveCustomers.BackColor = System.Drawing.Color.White;
			resources.ApplyResources(this.lblActiveCustomers, "lblActiveCustomers");
			this.lblActiveCustomers.Name = "lblActiveCustomers";
			// 
			// lblInactiveCustomers
			// 
			this.lblInactiveCustomers.BackColor = System.Drawing.Color.LightYellow;
			resources.ApplyResources(this.lblInactiveCustomers, "lblInactiveCustomers");
			this.lblInactiveCustomers.Name = "lblInactiveCustomers";
			// 
			// DefaultNewQuote
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.pnlQuoteInfoAndClientList);
			this.Controls.Add(this.pnlButtons);
			this.Name = "DefaultNewQuote";
			this.Load += new System.EventHandler(this.DefaultNewQuote_Load);
			this.pnlButtons.ResumeLayout(false);
			this.pnlButtons.PerformLayout();
			this.pnlTemplateButton.ResumeLayout(false);
			this.pnlTemplateButton.PerformLayout();
			this.pnlNextButton.ResumeLayout(false);
			this.pnlMainButtons.ResumeLayout(false);
			this.pnlClientButtons.ResumeLayout(false);
			this.pnlQuoteInfoAndClientList.ResumeLayout(false);
			this.pnlQuoteInfoAndClientList.PerformLayout();
			this.pnlClientList.ResumeLayout(false);
			this.pnlQuoteInfo.ResumeLayout(false);
			this.pnlQuoteInfo.PerformLayout();
			this.groupBoxQuote.ResumeLayout(false);
			this.groupBoxQuote.PerformLayout();
			this.flowLayoutPanelQuote.ResumeLayout(false);
			this.pnlQuoteName.ResumeLayout(false);
			this.pnlQuoteName.PerformLayout();
			this.pnlProjectName.ResumeLayout(false);
			this.pnlProjectName.PerformLayout();
			this.pnlBusinessSegment.ResumeLayout(false);
			this.pnlBusinessSegment.PerformLayout();
			this.pnlOrderType.ResumeLayout(false);
			this.pnlOrderType.PerformLayout();
			this.pnlReferenceNumber.ResumeLayout(false);
			this.pnlReferenceNumber.PerformLayout();
			this.pnlClient.ResumeLayout(false);
			this.pnlClient.PerformLayout();
			this.pnlCopyQuote.ResumeLayout(false);
			this.pnlCopyQuote.PerformLayout();
			this.pnlBelowClientList.ResumeLayout(false);
			this.ResumeLayout(false);
			this.PerformLayout();

		}

		#endregion

		private void butNewClient_Click(object sender, System.EventArgs e)
		{			
			ARemoteDataAccessSQL remDataAccess = ((ARemoteDataAccessSQL)oDataAccess);		
			formNewClient frmNewClient = new formNewClient(true, oAppConfig, oUser, remDataAccess, AppIcon, m_oAppObject, m_oProgrammingPoints);
			if (frmNewClient.ShowDialog(this) == DialogResult.OK)
			{
				// The whole list is reloaded; a new inactive client may be filtered out and so not
				// be selected.
				this.Clients = remDataAccess.GetClientsForUser(oUser.UserID, bManufacturer, false);

				//Select the recently added client if it exists in the list of clients - it won't if it is an inactive client
				foreach (ListViewItem lvi in listClients.Items)
				{
					if ((Guid)lvi.Tag == frmNewClient.ClientID)
					{
						lvi.Selected = true;
						break;
					}
				}
			}
		}

		private void listView1_ColumnClick(object sender, ColumnClickEventArgs e)
		{
			// Determine the proper column to sort
			Type oType = m_oTypes[e.Column];

			// Determine if clicked column is already the column that is being sorted.
			if ( e.Column == m_iColumn )
			{
				// Reverse the current sort direction for this column if it is already
				if (m_eSortOrder == SortOrder.Ascending)
				{
					m_eSortOrder = SortOrder.Descending;
				}
				else
				{
					m_eSortOrder = SortOrder.Ascending;
				}
			}
			else  // Set the column number that is to be sorted; default to ascending
			{
				m_iColumn = e.Column;
				m_eSortOrder = SortOrder.Ascending;
			}

			// Set the ListViewItemSorter property to a new ListViewItemComparer object. Setting this property immediately sorts the 
			listClients.ListViewItemSorter = new ListViewItemComparer(e.Column, m_eSortOrder, oType);
		}


		private void butEditClient_Click(object sender, System.EventArgs e)
		{
			if(gIDClient != System.Guid.Empty)
			{
				ARemoteDataAccessSQL remDataAccess = (ARemoteDataAccessSQL)oDataAccess;
				formNewClient frmNewClient = new formNewClient(false, oAppConfig, oUser, remDataAccess, AppIcon, m_oAppObject, m_oProgrammingPoints);
				frmNewClient.SetAllInfo(remDataAccess.GetClientData(gIDClient));
				if (frmNewClient.ShowDialog(this) == DialogResult.OK)
				{
					this.Clients = remDataAccess.GetClientsForUser(oUser.UserID, bManufacturer, false);

					//Select the edited client if it exists in the list of clients - it won't if it is an inactive client
					foreach (ListViewItem lvi in listClients.Items)
					{
						if ((Guid)lvi.Tag == frmNewClient.ClientID)
						{
							lvi.Selected = true;
							break;
						}
					}
				}
			}
			else
			{
				string sClient = oAppConfig.SystemNameClientSingular;
				ZALDETIABox.Show(CenterpointQuoteControlsResources.Strings.No + sClient + CenterpointQuoteControlsResources.Strings.Selected, CenterpointQuoteControlsResources.Strings.Edit + sClient);
			}
		}

		private void RefreshUI(Control changedControl, Guid ID)
		{
			Dictionary<string, Control> oDict = new Dictionary<string, Control>();
			oDict.Add(comboBusinessSegment.Name, comboBusinessSegment);
			AfterAChangeInNewQuoteControlRefreshUIParam oParam = new AfterAChangeInNewQuoteControlRefreshUIParam(changedControl, oDict, m_oAppObject, ID, oQuote);
			m_oProgrammingPoints.AfterAChangeInNewQuoteControlRefreshUI(oParam);
		}

		private void listView1_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			//Check whether the client was already synced e.g. used for searching or syncing templates
			m_bClientDataSynced = false;
			// The filtered template list decides the button state; if the local list is empty,
			// remote templates count only under external search.
			if (listClients.SelectedItems.Count > 0)
			{
				//store selected client ID
				gIDClient = (System.Guid)listClients.SelectedItems[0].Tag;

				//reset available quote templates for client
				m_oTemplateList = oDataAccess.GetAllTemplatesForClientID(gIDClient);

				bool bEnable = false;
				if(m_oTemplateList.Count > 0)
				{
					//local templates are immediately available for the client
					bEnable = true;
				}
				else if(m_bExternalSearch && m_oAppObject.RemoteDataAccess.HasTemplates(gIDClient))
				{
					//there are templates and they will be fetched from the cloud
					bEnable = true;
				}

				//also require last sync to be complete
				btnCreateFromTemplate.Enabled = bEnable && m_oAppObject.GetLocalSyncCompletedStatus(LoginSynchronizationCategories.CrossUserMessages);
			}
			else if (listClients.Items.Count == 1)
			{
				listClients.Items[0].Selected = true;
			}
			else
			{
				//clear selections and settings
				gIDClient = System.Guid.Empty;
				m_oTemplateList.Clear();
				btnCreateFromTemplate.Enabled = false;
			}

			RefreshUI(listClients, gIDClient);
		}

		private void BtnOK_Click(object sender, System.EventArgs e)
		{
			if (!ValidateForm(true))
			{
				return;
			}

			NewQuoteShared.SetProjectInfo(m_oAppObject, oQuote, comboProjectName.Text); 
			SetDataToCloseForm(DialogResult.OK);
		}

		private void btnNext_Click(object sender, System.EventArgs e)
		{
			if (!ValidateForm(true))
			{
				return;
			}

			SetDataToCloseForm(DialogResult.Yes);
		}

		private void listView1_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
		{
			ArangeItems();

		}
		
		private void comboFilter_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			if (!bLoading)
			{
				//Re-filter the list of clients by reloading them.
				System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;

				// The list's contents come from GetAllClients using the filter; the value passed
				// is never read.
				Clients = new NameGUIDList();

				System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
			}
		}

		private void BtnCancel_Click(object sender, System.EventArgs e)
		{
			SavePrefs();
			((Form)this.Parent).DialogResult = DialogResult.Cancel;
		}

		private void butNotes_Click(object sender, System.EventArgs e)
		{
			string sClient = CenterpointQuoteControlsResources.Strings.Client;
			if(oAppConfig.SystemNameClientSingular != null && oAppConfig.SystemNameClientSingular != string.Empty)
			{
				sClient = oAppConfig.SystemNameClientSingular;
			}

			if(gIDClient != System.Guid.Empty)
			{
				ARemoteDataAccessSQL remDataAccess = ((ARemoteDataAccessSQL)oDataAccess);
				if(remDataAccess.ClientNoteCount(gIDClient) > 0)
				{
					FormDisplayClientNotes frmClientNotes = new FormDisplayClientNotes(AppIcon, remDataAccess.GetClientNotes(gIDClient));
					frmClientNotes.ShowDialog(this);
				}
				else
				{
					ZALDETIABox.Show(CenterpointQuoteControlsResources.Strings.NoNotesFor + sClient + ".", CenterpointQuoteControlsResources.Strings.Info);
				}
			}
			else
			{
				ZALDETIABox.Show(CenterpointQuoteControlsResources.Strings.No + sClient + CenterpointQuoteControlsResources.Strings.Selected, CenterpointQuoteControlsResources.Strings.Info);
			}
		}

		private void listView1_DoubleClick(object sender, System.EventArgs e)
		{
			if (!ValidateForm(true))
			{
				return;
			}

			DialogResult eResult = DialogResult.OK;
			if(m_bQuoteWorkflowEnabled)
			{
				eResult = DialogResult.Yes;
			}
			SetDataToCloseForm(eResult);
		}

		private void btnCreateFromTemplate_Click(object sender, System.EventArgs e)
		{
			// Under external search the client's templates are synced first, and the flag stops a
			// second sync during validation.
			if(m_bExternalSearch)
			{
				//refresh templates and client data for the client
				m_oAppObject.SyncClientData(gIDClient, true);
				m_bClientDataSynced = true;
				m_oTemplateList = oDataAccess.GetAllTemplatesForClientID(gIDClient);
			}

			if(m_oTemplateList.Count == 0 || !ValidateForm(true))
			{
				return;
			}

			if(CreateFromTemplateShared.CreateQuoteFromTemplate(m_oTemplateList, ref oQuote, m_oAppObject, m_oProgrammingPoints, this))
			{
				DialogResult eResult = DialogResult.OK;
				if(m_bQuoteWorkflowEnabled)
				{
					eResult = DialogResult.Yes;
				}
				SetDataToCloseForm(eResult);
			}
		}

		private void DefaultNewQuote_Load(object sender, System.EventArgs e)
		{
			if (oUser != null)
			{
				//Don't shortcut to the client selection if the user is an external manufacturer user and they are not always defaulted to a specific client.
				if(!oUser.Manufacturer || m_oProgrammingPoints.ForceClientSelectionForManufacturerUser())
				{
					//selected Active clients if there are no clients and this is the first load.
					if(listClients.Items.Count == 0 && !bLoading)
					{
						foreach(object item in comboFilter.Items)
						{
							if((ClientFilter)(EnumUIWrapper<ClientFilter>)item == ClientFilter.ShowActive)
							{
								comboFilter.SelectedItem = item;
								break;
							}
						}
					}

					if (listClients.Items.Count == 1)
					{
						//select the only client and hide the window
						listClients.Items[0].Selected = true;
						ShowClientSelection(false);
					}
					else if (listClients.Items.Count == 0)
					{
						//no clients to show, close the dialog and show explanation            
						ZALDETIABox.Show(String.Format(CenterpointQuoteControlsResources.Strings.ThereAreNoClientsAssociated, m_oAppObject.AppConfig.SystemNameClientPlural), CenterpointQuoteControlsResources.Strings.Error);
						ShowClientSelection(false);
						// Closes through Cancel after showing the message, which also saves
						// preferences.
						BtnCancel_Click(sender, e);						
					}
				}
			}

			//For simplicity for all templates, the "Quote Name" is handled against the application configuration system name for a quote so that it can stay generic
			//and the deployments can just be changed in the application configuration rather than being hard-coded to WebQuote.
			lblQuoteName.Text = String.Format(this.lblQuoteName.Text, m_oAppObject.AppConfig.SystemNameRetailQuoteSingularCaps);
		}

		private void btnProjSearch_Click(object sender, System.EventArgs e)
		{
			string sProjectName = NewQuoteShared.PerformProjectSearch(m_oAppObject, oQuote);
			if(!String.IsNullOrWhiteSpace(sProjectName))
			{
				if (!comboProjectName.Items.Contains(sProjectName))
				{
					comboProjectName.Items.Add(sProjectName);
				}

				comboProjectName.SelectedItem = sProjectName;
			}
		}

		private void groupBoxQuote_Resize(object sender, EventArgs e)
		{
			//Do not allow expansion to be larger than the user area size
			flowLayoutPanelQuote.MaximumSize = new Size(this.Width, 0);

			//Process each of the groupbox controls and set the width to fit two controls per row
			foreach (Control oControl in flowLayoutPanelQuote.Controls)
			{
				if (oControl is Panel)
				{
					// Two panels share each row: half of the inner width after padding and both
					// side margins counted twice. For example, width 800, padding 5 and 5, margins
					// 3 and 3 gives (800-10-12)/2 = 389.
					oControl.Width = (groupBoxQuote.Width - groupBoxQuote.Padding.Left - groupBoxQuote.Padding.Right
						- (2 * oControl.Margin.Left) - (2 * oControl.Margin.Right)) / 2;
				}
			}
		}

		#region Private Methods

		/// <summary>
		/// Builds one sort type per list column, in the same order as the columns; the list must
		/// line up with listClients.Columns because ColumnClick indexes it by column number. The
		/// first entry is the customer number, which sorts as an integer when configured as
		/// numeric.
		/// </summary>
		private void InitTypes()
		{
			m_oTypes = new List<System.Type>(12);
			// Integration ID can be numeric
			if (oAppConfig.CustomerNumberNumeric)
				m_oTypes.Add(typeof(int));
			else
				m_oTypes.Add(typeof(string));

			m_oTypes.Add(typeof(string));
			m_oTypes.Add(typeof(string));
			m_oTypes.Add(typeof(string));
			m_oTypes.Add(typeof(string));
			m_oTypes.Add(typeof(string));
			m_oTypes.Add(typeof(string));
			m_oTypes.Add(typeof(string));
			m_oTypes.Add(typeof(string));
			m_oTypes.Add(typeof(string));
			m_oTypes.Add(typeof(string));
			m_oTypes.Add(typeof(string));

			if (oAppConfig.DisplayCopyLinesCheckBox)
			{
				chkCopyCanceledLines.Text = oAppConfig.CopyLinesCheckBoxText;
			}

			if (oAppConfig.QuoteNameMaxLength > 0)
				txtQuoteName.MaxLength = oAppConfig.QuoteNameMaxLength;

			if (oAppConfig.ProjectNameMaxLength > 0)
				comboProjectName.MaxLength = oAppConfig.ProjectNameMaxLength;

			//Loop through the advanced search configuration fields
			if (m_oAppObject.AppConfig.ClientSearchConfiguration.ClientSearchFields.Count > 0)
			{
				foreach (ClientSearchColumn eClientSearchColumn in Enum.GetValues(typeof(ClientSearchColumn)))
				{
					ClientSearchField oClientSearchField = m_oAppObject.AppConfig.ClientSearchConfiguration.GetField(eClientSearchColumn);

					int iMatchingOrder = -1;
					if (oClientSearchField != null)
					{

						//If a result order is specified then we need to account for this in the sorting now that custom fields were added
						if (oClientSearchField.ResultOrder <= m_oTypes.Count)
						{
							iMatchingOrder = oClientSearchField.ResultOrder - 1;
						}

						//Add a string sort type in order as appropriate
						if (iMatchingOrder < 0)
						{
							m_oTypes.Add(typeof(System.String));
						}
						else
						{
							m_oTypes.Insert(iMatchingOrder, typeof(System.String));
						}
					}
				}
			}
		}

		private void ShowClientSelection(bool bVisible)
		{
			//set legacy field
			m_bShowClientSelection = bVisible;
	
			//show or hide child panel
			this.pnlClient.Visible = bVisible;
			// The client list panel is hidden whatever bVisible is.
			this.pnlClientList.Visible = false;            //no operation for this control right now
			this.pnlBelowClientList.Visible = false;       //no operation for this control right now
			this.pnlClientButtons.Visible = bVisible;      
		}

		// Stores the form size and the order and widths of the client list columns in the preferences.

		private void SavePrefs()
		{
			string sClientHeader = m_sClientColumnHeader.ToLower();

			//Store the last size of the form
			System.Drawing.Rectangle rect = new System.Drawing.Rectangle(this.Left, this.Right, this.Width, this.Height);
			ApplicationPreferences.RectFormNewQuote = rect;

			//Clear the column list
			((ArrayList)oApplicationPreferences.NewQuoteColumnList).Clear();

			// Specify number of columns to to find order array for.
			uint uiNumberOfColumns = Convert.ToUInt32(this.listClients.Columns.Count);

			// Create the storage array.
			uint[] lpiArray = new uint[uiNumberOfColumns];

			// Fill it with the column indexes in display order, from each column's own display index.
			bool bError = true;
			try
			{
				foreach (ColumnHeader oHeader in this.listClients.Columns)
					lpiArray[oHeader.DisplayIndex] = Convert.ToUInt32(oHeader.Index);

				bError = false;
			}
			catch
			{
				bError = true;
			}

			if (!bError)
			{
				// The array holds column indexes in display order, so the preferences are saved in
				// the order the user dragged the columns into, not in Columns order.
				foreach (uint ui in lpiArray)
				{
					ColumnHeader oCol = this.listClients.Columns[Convert.ToInt32(ui)];

					NewQuoteColumn oNQColumn = new NewQuoteColumn();
					oNQColumn.DisplayName = oCol.Text;
					oNQColumn.Length = oCol.Width;
					
					// The customer number and state and zip headers can be renamed by
					// configuration, so they are matched against the headers stored at setup
					// before falling back to the fixed English names below.
					if(oNQColumn.DisplayName.ToLower() == sClientHeader)
					{
						oNQColumn.DBName = "IntegrationID";
					}
					else if(oNQColumn.DisplayName == m_sStateColumnHeader)
					{
						oNQColumn.DBName = "BillState";
					}
					else if(oNQColumn.DisplayName == m_sZipColumnHeader)
					{
						oNQColumn.DBName = "BillZip";
					}
					else
					{
						switch (oNQColumn.DisplayName.ToLower())
						{
							case "name":
								oNQColumn.DBName = "ClientName";
								break;

							case "address1":
								oNQColumn.DBName = "BillAddress1";
								break;

							case "address2":
								oNQColumn.DBName = "BillAddress2";
								break;

							case "address3":
								oNQColumn.DBName = "BillAddress3";
								break;

							case "city":
								oNQColumn.DBName = "BillCity";
								break;

							case "state":
								oNQColumn.DBName = "BillState";
								break;

							case "zip":
								oNQColumn.DBName = "BillZip";
								break;

							case "phone":
								oNQColumn.DBName = "BillPhone";
								break;

							case "fax":
								oNQColumn.DBName = "BillFax";
								break;

							case "comment":
								oNQColumn.DBName = "Comment";
								break;

							case "credit balance":
								oNQColumn.DBName = "CreditBalance";
								break;

							// Unmatched headers keep a null DBName, and the load path then leaves
							// that cell blank.
							default:
								//Check for one of the chosen advanced search custom search configurations
								if (m_oAppObject.AppConfig.ClientSearchConfiguration.ClientSearchFields.Count > 0)
								{
									foreach (ClientSearchColumn eClientSearchColumn in Enum.GetValues(typeof(ClientSearchColumn)))
									{
										ClientSearchField oClientSearchField = m_oAppObject.AppConfig.ClientSearchConfiguration.GetField(eClientSearchColumn);

										if (oClientSearchField != null && oNQColumn.DisplayName == oClientSearchField.Name)
										{
											oNQColumn.DBName = oClientSearchField.ClientSearchColumns.ToString();
											break;

										}
									}
								}
							
								break;
						}
					}

					((ArrayList)oApplicationPreferences.NewQuoteColumnList).Add(oNQColumn);
				}
			}
		}

		private void ArangeItems()
		{
		}

		/// <summary>
		/// Places each sub-account directly below its parent, indented by a run of leading spaces,
		/// and then removes the flat originals. Each child is removed from alSubItems once placed,
		/// so it is never placed twice. Example: parent at index 2 with two children gives clones
		/// at 3 and 4, and i then skips past them to 5.
		/// </summary>
		private void ReOrderListView(List<ListViewItemGuid> alSubItems)
		{
			List<ListViewItem> alSubItemFilter = new List<ListViewItem>();

			ListViewItem lvi;
			int j,iIndex;
			for( int i = 0; i < listClients.Items.Count; i++ )
			{
				lvi = listClients.Items[i];
				j = 0;
				iIndex = this.ChildExists(alSubItems, (Guid)lvi.Tag);
				while (iIndex >= 0)
				{
					j++;
					ListViewItem lviClone = (ListViewItem)alSubItems[iIndex].LVI.Clone();
					// The clone gets the indent and the flat original is removed later, so only
					// the indented copy stays in the list.
					lviClone.SubItems[0].Text = ("       " + lviClone.SubItems[0].Text);
					listClients.Items.Insert(i + j, lviClone);
					alSubItemFilter.Add(alSubItems[iIndex].LVI);

					//since this item has been added to the viewable list, it does not need to be iterated through any longer
					alSubItems.RemoveAt(iIndex);

					iIndex = this.ChildExists(alSubItems, (Guid)lvi.Tag);
				}
				// Skips the clones just inserted so they are not themselves searched as parents.
				i += j;
			}

			// Removes the originals kept from the first pass; the clones inserted above stay.
			foreach (ListViewItem lviFilter in alSubItemFilter)
			{
				listClients.Items.Remove(lviFilter);
			}
		}

		/// <summary>
		/// Returns the index of the first sub-account whose parent is ParentClientID, or -1 when
		/// there is none.
		/// </summary>
		private int ChildExists(List<ListViewItemGuid> alSubItems, Guid ParentClientID)
		{
			for(int i = 0; i < alSubItems.Count; i++)
			{
				if(alSubItems[i].ParentClientID == ParentClientID)
				{
					return i;
				}
			}
			return -1;
		}

		/// <summary>
		/// Checks run in a fixed order and the first failure wins. Most failures set the parent
		/// form's result to None so an OK click does not close the dialog; the inactive-client and
		/// brand checks return without doing so.
		/// </summary>
		private bool ValidateForm(bool ShowErrors)
		{
			String error = String.Empty;

			//check if quote is named 
			if (txtQuoteName.Text.Trim().Length == 0)
			{
				this.ParentForm.DialogResult = DialogResult.None;

				if (ShowErrors)
				{
					ZALDETIABox.Show(CenterpointQuoteControlsResources.Strings.PleaseInputQuoteNameToContinue, CenterpointQuoteControlsResources.Strings.Warning);
				}

				txtQuoteName.Focus();
				return false;
			}

			//check if project is named 
			if (comboProjectName.Text.Length == 0)
			{
				this.ParentForm.DialogResult = DialogResult.None;
				
				if (ShowErrors)
				{
					ZALDETIABox.Show(CenterpointQuoteControlsResources.Strings.PleaseInputProjectNameToContinue, CenterpointQuoteControlsResources.Strings.Warning);
				}
				
				comboProjectName.Focus();
				return false;
			}

			if(m_bValidateNewQuoteQuestions)
			{
				if(!m_oQuestionsControlGenerator.ValidateNewQuoteQuestions(ref error))
				{
					this.ParentForm.DialogResult = DialogResult.None;

					if (ShowErrors)
					{
						ZALDETIABox.Show(error, CenterpointQuoteControlsResources.Strings.Warning);
					}

					return false;
				}
			}

			//check if business segment was chosen
			if (m_bConstructionTypeIsVisible || m_bBusinessSegmentIsVisible)
			{
				if (comboBusinessSegment.SelectedItem == null || comboBusinessSegment.SelectedItem.ToString() == "")
				{
					this.ParentForm.DialogResult = DialogResult.None;
					if(ShowErrors)
					{
						ZALDETIABox.Show(CenterpointQuoteControlsResources.Strings.PleaseSelectThe + oAppConfig.BusinessSegmentText + CenterpointQuoteControlsResources.Strings.ToContinue, CenterpointQuoteControlsResources.Strings.Warning);
					}
					return false;
				}
			}

			//Check for order type if construction type is visible
			if (m_bConstructionTypeIsVisible || m_bOrderTypeIsVisible)
			{
				if (comboOrderType.SelectedItem == null || comboOrderType.SelectedItem.ToString() == "")
				{
					this.ParentForm.DialogResult = DialogResult.None;
					if(ShowErrors)
					{
						ZALDETIABox.Show(CenterpointQuoteControlsResources.Strings.PleaseSelectThe + oAppConfig.OrderTypeText + CenterpointQuoteControlsResources.Strings.ToContinue, CenterpointQuoteControlsResources.Strings.Warning);
					}
					return false;
				}
			}

			//warn if client is Inactive
			if (listClients.SelectedItems != null && listClients.SelectedItems.Count > 0)
			{
				ListViewItem lvi = (ListViewItem)listClients.SelectedItems[0];
				// The LightYellow back color set when loading is the only marker of an inactive
				// client, so changing that color in Clients breaks this check.
				if (lvi.BackColor == Color.LightYellow)
				{
					if(ShowErrors)
					{
						ZALDETIABox.Show(lvi.Text + " - " + lvi.SubItems[1].Text + CenterpointQuoteControlsResources.Strings.IsAnInactiveCustomerPleaseSelectAnActiveCustomerToContinue, CenterpointQuoteControlsResources.Strings.Warning);
					}
					return false;
				}

				//Check that the brand selected for the quote is compatible with the client selected
				if ((oAppConfig.BrandFilter == ZALDETIA.CommonLibrary.Brands.BrandFilterType.ClientSelect || oAppConfig.BrandFilter == ZALDETIA.CommonLibrary.Brands.BrandFilterType.UserAndClient) 
					&& oQuote.BrandIDs.Count > 0 && lvi.Tag is Guid)
				{
					//If the quote has lines with brands associated, check that the selected client is compatible with all the brands
					//Check that the user can search for clients - this is required if the client data is stored remotely
					if (m_oAppObject.User.ValidateSecurity("UseClientSearchForExternalUsers") && !m_bClientDataSynced)
					{
						m_bClientDataSynced = true;
						m_oAppObject.SyncClientData(gIDClient, true);
					}
					List<int> oUsedBrands = oDataAccess.GetClientsToBrands((Guid)lvi.Tag);
					//Compare the list of brands for the client with the list of brands used in the quote
					foreach (int iBrandID in oQuote.BrandIDs)
					{
						//iBrandID equals zero is the blank brand option when the Brand Filter setting isn't forcing a brand choice on the quote
						if (iBrandID != 0 && !oUsedBrands.Contains(iBrandID))
						{
							//Some lines on the quote are not compatible with the client's list of brands, prevent this client selection
							if (ShowErrors)
							{
								ZALDETIABox.Show(String.Format(CenterpointQuoteControlsResources.Strings.SomeLinesOnTheCurrentQuoteAreNotCompatibleWithTheSelectedCustomerPleaseSelectADifferentCustomer, m_oAppObject.AppConfig.SystemNameClientSingular), CenterpointQuoteControlsResources.Strings.InvalidSelection);
							}
							return false;
						}
					}
				}
			}

			// Applies only when client selection is shown; otherwise no client is required.
			if (oAppConfig.RemoveClientSelectionFromNewQuoteForm == false && listClients.SelectedItems.Count == 0)
			{
				if(ShowErrors)
				{
					ZALDETIABox.Show(
						CenterpointQuoteControlsResources.Strings.PleaseSelectA + 
						m_oAppObject.AppConfig.SystemNameClientSingular + 
						CenterpointQuoteControlsResources.Strings.BeforeContinuing
						, CenterpointQuoteControlsResources.Strings.InvalidSelection);
				}
				return false;
			}

			// DO NOT ALLOW A DEALER WITHOUT A SERVICE ORDER LICENSE TO CREATE A SERVICE ORDER
			if (this.oQuote != null && this.oQuote.ChildType == ChildQuoteTypes.ServiceOrder && this.oUser.UserContext == UserContexts.DCP)
			{
				// ClientID returns gIDClient, which is set from the selected row.
				if (m_oAppObject.DataAccess.GetLicenseIDForClient(this.ClientID, LicensedModules.ServiceOrder.ToString()) <= 0)
				{
					this.ParentForm.DialogResult = DialogResult.None;
					if(ShowErrors)
					{
						ZALDETIABox.Show(CenterpointQuoteControlsResources.Strings.YouAreNotLicensedToCreateA + m_oAppObject.AppConfig.ServiceOrderButtonCaption + 
							CenterpointQuoteControlsResources.Strings.ForThis + m_oAppObject.AppConfig.SystemNameClientSingular + ".", CenterpointQuoteControlsResources.Strings.InvalidSelection);
					}
					return false;
				}
			}

			return true;
		}

		/// <summary>
		/// Writes the form's choices into the quote and sets the parent form's result, which closes
		/// a modal dialog. Any error while reading the selection or syncing is swallowed so that
		/// closing still goes ahead.
		/// </summary>
		private void SetDataToCloseForm(DialogResult eResult)
		{
			//Check that the user can search for clients - this is required if the client data is stored remotely
			if (listClients.SelectedItems != null && listClients.SelectedItems.Count > 0)
			{
				ListViewItem lvi = (ListViewItem)listClients.SelectedItems[0];
				try
				{
					this.gIDClient = (Guid)lvi.Tag;

					if (m_oAppObject.User.ValidateSecurity("UseClientSearchForExternalUsers") && !m_bClientDataSynced)
					{
						m_oAppObject.SyncClientData(gIDClient, true);
					}
				}
				catch (Exception)
				{
				} 
			}

			// Column preferences are saved only when the parent is shown modally.
			if (((Form)this.Parent).Modal)
			{
				SavePrefs();
			}
			
			if(m_bReferenceNumberIsVisible)
			{
				this.oQuote.IntegrationID = this.txtReferenceNumber.Text;
			}
			if(m_bConstructionTypeIsVisible || m_bBusinessSegmentIsVisible)
			{
				// The combo must have a selection here; ValidateForm ensures this before any call
				// except the SkipUserDialog path, which also validates first.
				this.oQuote.BusinessSegment = ((BusinessSegment)comboBusinessSegment.SelectedItem).ID;
			}
			else
			{
				this.oQuote.BusinessSegment = 0;
			}
			if(m_bConstructionTypeIsVisible || m_bOrderTypeIsVisible)
			{
				this.oQuote.OrderType = ((OrderType)comboOrderType.SelectedItem).ID;
			}
			else if (this.bCopyQuote)
			{
				// A copy keeps the parent quote's order type when the order type box is hidden.
				this.oQuote.OrderType = ParentQuote.OrderType;
			}
			else
			{
				this.oQuote.OrderType = 0;
			}
			this.oQuote.NewQuoteQuestionValues = m_oQuestionsControlGenerator.GetNewQuoteQuestionAnswers();

			//If clients have been removed, the client ID is irrelevant, so empty it out for clarity
			if(oAppConfig.RemoveClientSelectionFromNewQuoteForm && !m_bLockProjectAndQuote) 
			{
				gIDClient = System.Guid.Empty;
			}

			//If the client has a parent, set the parent client ID in the quote
			if (gIDClient != System.Guid.Empty && m_dctClientRelationships.ContainsKey(gIDClient))
				this.oQuote.ParentClientID = m_dctClientRelationships[gIDClient];
			
			((Form)this.Parent).DialogResult = eResult;
		}

		#endregion

		#region Properties

		public bool ValidateNewQuoteQuestions
		{
			get
			{		
				return m_bValidateNewQuoteQuestions;
			}
			set
			{
				m_bValidateNewQuoteQuestions = value;
			}
		}

		public bool CanAddClient
		{
			set
			{
				bCanAddClient = value;

				// The buttons are shown only to manufacturer users allowed to modify clients;
				// notes stay hidden when the hide right is set.
				if (bCanAddClient && bManufacturer && oUser.ValidateSecurity("ModifyClientRecord"))
				{
					butNewClient.Visible = true;
					butEditClient.Visible = true;
					butNotes.Visible = !oUser.ValidateSecurity("HideViewClientNotesButton");
				}
				else
				{
					butEditClient.Visible = false;
					butNewClient.Visible = false;
					butNotes.Visible = false;
				}
			}
		}

		public bool UseLatestPK
		{
			get { return checkBoxUpdatePK.Checked; }
		}

		public ZALDETIA.ApplicationObject.clsApplicationObject AppObject
		{
			set
			{
				m_oAppObject = value;
				// External search applies only to users who are not manufacturers, when the
				// network is up and the user holds the client-search right; it controls whether
				// templates and client data are fetched remotely.
				m_bExternalSearch = !m_oAppObject.User.Manufacturer && m_oAppObject.NetworkIsAvailable && m_oAppObject.User.ValidateSecurity("UseClientSearchForExternalUsers");

				//Load the options for business segment
				int iSelectedIndex = -1, iSelectedIndexOrderType = -1;
				foreach (BusinessSegment oSegment in m_oAppObject.DataAccess.GetBusinessSegments(""))
				{
					if (oSegment.SecuritySetting == null || m_oAppObject.User.ValidateSecurity(oSegment.SecuritySetting))
					{
						comboBusinessSegment.Items.Add(oSegment);
						// The first default segment the user is allowed to see wins; with none
						// found, SelectedIndex -1 leaves the box empty.
						if (oSegment.IsDefault && iSelectedIndex < 0)
						{
							iSelectedIndex = comboBusinessSegment.Items.Count - 1;
						}
					}
				}
				//Load the options for order type
				foreach (OrderType oOrderType in m_oAppObject.DataAccess.GetOrderTypes())
				{
					
					if (oOrderType.SecuritySetting == null || m_oAppObject.User.ValidateSecurity(oOrderType.SecuritySetting))
					{
						// A hard-coded order type is hidden without the override right, but it can
						// still set the default index, which then points at the last item actually
						// added.
						if(oOrderType.HardcodedType == OrderTypeHardcodedType.None || m_oAppObject.User.ValidateSecurity("CanOverrideHardcodedOrderTypes"))
							comboOrderType.Items.Add(oOrderType);
						if (oOrderType.IsDefault && iSelectedIndexOrderType < 0)
						{
							iSelectedIndexOrderType = comboOrderType.Items.Count - 1;
						}
					}
				}

				if (comboBusinessSegment.Items.Count > 0)
				{
					comboBusinessSegment.SelectedIndex = iSelectedIndex;
				}
				if (comboOrderType.Items.Count > 0)
				{
					comboOrderType.SelectedIndex = iSelectedIndexOrderType;
				}

				//Loop through the advanced search configuration fields
				if (m_oAppObject.AppConfig.ClientSearchConfiguration.ClientSearchFields.Count > 0)
				{
					foreach (ClientSearchColumn eClientSearchColumn in Enum.GetValues(typeof(ClientSearchColumn)))
					{
						ClientSearchField oClientSearchField = m_oAppObject.AppConfig.ClientSearchConfiguration.GetField(eClientSearchColumn);

						int iMatchingOrder = -1;
						string sMatchingName = eClientSearchColumn.ToString();
						if (oClientSearchField != null)
						{
							sMatchingName = oClientSearchField.Name;

							//If a result order is specified then we need to account for this in the colums
							if (oClientSearchField.ResultOrder <= listClients.Columns.Count)
							{
								iMatchingOrder = oClientSearchField.ResultOrder - 1;
							}

							//Add a column in the correct order as appropriate
							if (iMatchingOrder < 0)
							{
								listClients.Columns.Add(sMatchingName);
							}
							else
							{
								listClients.Columns.Insert(iMatchingOrder, sMatchingName);
							}
						}
					}
				}
			}
		}

		public AProgrammingPoints ProgrammingPoints
		{
			set
			{
				m_oProgrammingPoints = value;
			}
		}
				
		public clsQuotation Quote
		{
			
			get
			{
				return oQuote;
			}
			set
			{
				oQuote = value;
		
				//Reset the UI if required
				if (oQuote.OrderType > 0)
				{
					comboOrderType.SelectedItem = null;
				}

				if (oQuote.BusinessSegment > 0)
				{
					comboBusinessSegment.SelectedItem = null;
				}

				foreach (BusinessSegment oSegment in comboBusinessSegment.Items)
				{
					if (oSegment.ID == oQuote.BusinessSegment)
					{
						comboBusinessSegment.SelectedItem = oSegment;
						break;
					}
				}

				foreach (OrderType oOrderType in comboOrderType.Items)
				{
					if (oOrderType.ID == oQuote.OrderType)
					{
						comboOrderType.SelectedItem = oOrderType;
						break;
					}
				}

				//special case, there could be a type that is forced that isn't usually allowed from the list.
				if (comboOrderType.SelectedItem == null && oQuote.OrderType > 0)
				{
					foreach (OrderType oOrderType in m_oAppObject.DataAccess.GetOrderTypes())
					{
						if (oOrderType.ID == oQuote.OrderType)
						{
							if (oOrderType.SecuritySetting == null || m_oAppObject.User.ValidateSecurity(oOrderType.SecuritySetting))
							{
								comboOrderType.Items.Add(oOrderType);
								comboOrderType.SelectedItem = oOrderType;
								//there can only be one match in the list, no need to finish searching once selected
								comboOrderType.Enabled = m_oAppObject.User.ValidateSecurity("CanOverrideHardcodedOrderTypes");							
								break;
							}
						}
					}
				}

				// Set New Quote Questions controls to reflect any new answers
				if (oQuote.NewQuoteQuestionValues != null && oQuote.NewQuoteQuestionValues != String.Empty)
				{
					m_oQuestionsControlGenerator.LoadNewQuoteQuestionAnswers(oQuote.NewQuoteQuestionValues);
				}
			}
		}


		public Icon icon
		{
			set
			{
				AppIcon = value;
			}
		}

		public ZALDETIA.IDataAccess.IDataAccess DataAccess
		{
			set
			{
				oDataAccess = value;
			}
		}

		public bool LoadInitialList
		{
			set
			{ }
		}

		public string QuoteName
		{
			
			get
			{
				return txtQuoteName.Text; 
			}
			set
			{
				txtQuoteName.Text = value;
			}
		}

		public string ProjectName
		{
			
			get
			{
				return comboProjectName.Text; 
			}
			set
			{
				comboProjectName.Text = value;
			}
		}

		public ZALDETIA.ApplicationPrefs.ApplicationPrefs ApplicationPreferences
		{
			get
			{
				return oApplicationPreferences;
			}
			set
			{
				oApplicationPreferences = value;

				//check for quote workflow preference
				if(oApplicationPreferences.EnableNewQuoteWorkflow && !this.m_bLockProjectAndQuote)
				{
					//Begin Quote Creation Functionality
					m_bQuoteWorkflowEnabled = true;
					BtnOK.Text = "&Finish";

					//Dealer Quote Maker uses Edit Quote Form to create the quote
					if(oApplicationPreferences.NoQuotePrefsInWorkflow && oAppConfig.DealerSystem)
					{
						pnlNextButton.Visible = false;
					}
					//End Quote Creation Functionality
				}
				else //quote workflow should be disabled
				{
					m_bQuoteWorkflowEnabled = false;
					pnlNextButton.Visible = false;
				}
			}
		}

		public ZALDETIA.ApplicationConfiguration.clsApplicationConfiguration AppConfig
		{
			set
			{
				oAppConfig = value;
				
				//initialize field type settings
				InitTypes();

				// Needs InitTypes to run first; DefaultClientNewQuoteSort has to be a valid index
				// into m_oTypes.
				System.Type oType = m_oTypes[(int)oAppConfig.DefaultClientNewQuoteSort];

				// Determine if clicked column is already the column that is being sorted.
				if ( oAppConfig.DefaultClientNewQuoteSort != m_iColumn )
				{
					// Set the column number that is to be sorted; default to ascending
					m_iColumn = oAppConfig.DefaultClientNewQuoteSort;
					m_eSortOrder = SortOrder.Ascending;
				}
				else
				{
					// Reverse the current sort direction for this column if it is already
					if (m_eSortOrder == SortOrder.Ascending)
					{
						m_eSortOrder = SortOrder.Descending;
					}
					else
					{
						m_eSortOrder = SortOrder.Ascending;
					}
				}

				// Set the ListViewItemSorter property to a new ListViewItemComparer object. Setting this property immediately sorts the 
				listClients.ListViewItemSorter = new ListViewItemComparer((int)oAppConfig.DefaultClientNewQuoteSort, m_eSortOrder, oType);

				//First determine if the option for labelling the copy quote option is set and whether the option should be shown.
				bool bDisplayCopy = (oAppConfig.DisplayCopyLinesCheckBox && bCopyQuote);
				chkCopyCanceledLines.Visible = bDisplayCopy;

				if (oAppConfig.RemoveClientSelectionFromNewQuoteForm && !this.m_bLockProjectAndQuote)
				{
					ShowClientSelection(false);
				}

				m_sClientColumnHeader = "Customer Number";

				if (oAppConfig.SystemNameClientSingular != null && oAppConfig.SystemNameClientSingular != "")
				{
					lblClient.Text = oAppConfig.SystemNameClientSingular + ":";

					this.butNewClient.Text = String.Format(CenterpointQuoteControlsResources.Strings.NewClientButtonText, oAppConfig.SystemNameClientSingular);
					this.butEditClient.Text = String.Format(CenterpointQuoteControlsResources.Strings.EditClientButtonText, oAppConfig.SystemNameClientSingular);			
					this.butNotes.Text = String.Format(CenterpointQuoteControlsResources.Strings.ViewClientNotesButtonText, oAppConfig.SystemNameClientSingular);

					columnHeader1.Text = string.Format(CenterpointQuoteControlsResources.Strings.ClientNumberLabel, oAppConfig.SystemNameClientSingular);
					m_sClientColumnHeader = string.Format(CenterpointQuoteControlsResources.Strings.ClientNumberLabel, oAppConfig.SystemNameClientSingular);
				}

				if (oAppConfig.SystemNameQuoteName.Length > 0)
				{
					lblQuoteName.Text = oAppConfig.SystemNameQuoteName + ":";
				}

				if (oAppConfig.SystemNameProjectName.Length > 0)
				{
					lblProjectName.Text = oAppConfig.SystemNameProjectName + ":";
				}

				m_sStateColumnHeader = columnHeader7.Text;
				m_sZipColumnHeader = columnHeader8.Text;

				if (oAppConfig.SystemNameStateName != "")
				{
					//Potential bug - should this be done so blindly, need to store the value then set it back when saving?
					columnHeader7.Text = oAppConfig.SystemNameStateName;
					m_sStateColumnHeader = oAppConfig.SystemNameStateName;
				}

				if (oAppConfig.SystemNameZipName != "")
				{
					//Potential bug - should this be done so blindly, need to store the value then set it back when saving?
					columnHeader8.Text = oAppConfig.SystemNameZipName;
					m_sZipColumnHeader = oAppConfig.SystemNameZipName;
				}

				if(oAppConfig.SystemNameClientPlural.Length > 0)
				{
					lblActiveCustomers.Text = String.Format(CenterpointQuoteControlsResources.Strings.ActiveClientLabel, oAppConfig.SystemNameClientPlural);
					lblInactiveCustomers.Text = String.Format(CenterpointQuoteControlsResources.Strings.InactiveClientLabel, oAppConfig.SystemNameClientPlural);
				}

				//dynamically create questions and controls
				this.LoadNewQuoteQuestions(oAppConfig);

				pnlTemplateButton.Visible = this.oAppConfig.UseQuoteTemplates;

				// When the longer template caption makes the button wider, the ideal width grows
				// by the same amount. For example, going from 120 to 150 wide adds 30 to
				// iDrawWidth.
				int iOriginalButtonWidth = btnCreateFromTemplate.Size.Width;
				btnCreateFromTemplate.Text = String.Format(CenterpointQuoteControlsResources.Strings.CreateFromClientButtonText, oAppConfig.SystemNameTemplateSingular);
				btnCreateFromTemplate.Enabled = false;
				btnCreateFromTemplate.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Right);

				if (btnCreateFromTemplate.Size.Width > iOriginalButtonWidth)
				{
					iDrawWidth = iDrawWidth + btnCreateFromTemplate.Size.Width - iOriginalButtonWidth;
				}

				//Business Order Labels
				lblBusinessSegment.Text = oAppConfig.BusinessSegmentText + ":";
				lblOrderType.Text = oAppConfig.OrderTypeText + ":";

				if(!oAppConfig.DisplayClientCreditBalance)
				{
					//Find the Client Credit Balance column and remove it if present
					ColumnHeader oColumn = null;
					foreach (ColumnHeader column in this.listClients.Columns)
					{
						// Matched by the fixed English text, so a localized header with another
						// text is not removed.
						if (column.Text == "Credit Balance")
						{
							// The column is removed outright; zeroing the width first only matters
							// while it is still shown.
							column.Width = 0;
							oColumn = column;
							break;
						}
					}

					if (oColumn != null)
					{
						this.listClients.Columns.Remove(oColumn);
					}
				}					
			}
		}

		public clsUser User
		{
			set
			{
				oUser = value;
			}
		}

		public bool LockProjectAndQuote
		{
			set
			{
				m_bLockProjectAndQuote = value;
				this.txtQuoteName.Enabled = !value;
				this.comboProjectName.Enabled = !value;
				this.btnProjSearch.Enabled = !value;
			}
		}

		public bool CopyQuote
		{
			set
			{
				bCopyQuote = value;

				//Setup display of controls based on config and options
				if(this.oAppConfig != null)
				{
					//First determine if the option for showing the copy quote option is set and whether the option should be shown.
					bool bDisplayCopy = (oAppConfig.DisplayCopyLinesCheckBox && bCopyQuote);
					chkCopyCanceledLines.Visible = bDisplayCopy;

					//Then setup the update pricing checkbox that goes next to it.
					m_bUpdatePKIsVisible = (oAppConfig.DisplayUpdatePKOnCopy && bCopyQuote && !oAppConfig.ForceUpdatePKUponLIModification);
					this.checkBoxUpdatePK.Visible = m_bUpdatePKIsVisible;

					//If only copy is shown, then we aren't using the update control, use the space it normally takes
					if (!m_bUpdatePKIsVisible & bDisplayCopy)
					{
						this.chkCopyCanceledLines.Left = this.checkBoxUpdatePK.Left;
					}

					//We need the control region if at least one option should be displayed
					if (!m_bUpdatePKIsVisible && !bDisplayCopy)
					{
						this.pnlCopyQuote.Visible = false;
					}
					
					//Set the intital value based on the option
					this.checkBoxUpdatePK.Checked = oAppConfig.DisplayUpdatePKOnCopy && bCopyQuote;

					//Only show the business segment and order type controls if the configuration allows it.
					m_bBusinessSegmentIsVisible = (oAppConfig.ShowBusinessSegmentInNewQuoteForm);
					m_bOrderTypeIsVisible = (oAppConfig.ShowOrderTypeInNewQuoteForm);
					m_bConstructionTypeIsVisible = (oAppConfig.ShowConstructionTypeInNewQuoteForm);
					this.pnlBusinessSegment.Visible = m_bConstructionTypeIsVisible || m_bBusinessSegmentIsVisible;
					this.pnlOrderType.Visible = m_bConstructionTypeIsVisible || m_bOrderTypeIsVisible;
					
					//The reference number is only shown if the quote provided is a service order
					m_bReferenceNumberIsVisible = (this.oQuote != null && this.oQuote.ChildType == ChildQuoteTypes.ServiceOrder);
					this.pnlReferenceNumber.Visible = m_bReferenceNumberIsVisible;
				}
				
			}
		}

		public System.Guid ClientID
		{
			get
			{
				return gIDClient;
			}
			
			set
			{
				// An empty Guid is ignored, so the previous client stays selected.
				if (value != System.Guid.Empty)
				{
					gIDClient = value;

					//Select the client in the list if in the list of Clients
					if (listClients.Items.Count > 0)
					{
						foreach (ListViewItem lvi in listClients.Items)
						{
							if ((Guid)lvi.Tag == gIDClient)
							{
								lvi.Selected = true;
								break;
							}
						}
					}
				}
			}
		}
		
		public System.Guid UserID
		{

			set
			{
				gUserID = value;
			}
		}

		public Size IdealSize
		{
			get
			{
				// A saved size only ever enlarges the draw size; it never shrinks below the
				// minimum or the widened template-button width.
				if (oApplicationPreferences.RectFormNewQuote != System.Drawing.Rectangle.Empty)
				{
					if (oApplicationPreferences.RectFormNewQuote.Width > iDrawWidth)
					{
						iDrawWidth = oApplicationPreferences.RectFormNewQuote.Width;
					}

					if (oApplicationPreferences.RectFormNewQuote.Height > iDrawHeight)
					{
						iDrawHeight = oApplicationPreferences.RectFormNewQuote.Height;
					}
				}
			
				return new Size(iDrawWidth, iDrawHeight);
			}
		}

		public string QuoteHeaderDataXML
		{

			get 
			{ 
				return "";
			}

			set
			{ }
		}

		public Button DefaultButton
		{

			get
			{
				return this.BtnOK;
			}
		}

		public CheckBox chkDeletedCanceled
		{
			get { return chkCopyCanceledLines; }
		}

		public ArrayList Projects
		{
			set
			{
				oALProjects = value;

				if (oALProjects != null && oALProjects.Count > 0)
				{
					// Becomes editable only when projects are supplied, so the designer style
					// otherwise applies.
					comboProjectName.DropDownStyle = ComboBoxStyle.DropDown;

					foreach (string sProjectName in oALProjects)
					{
						if (sProjectName != null && !comboProjectName.Items.Contains(sProjectName))
						{
							comboProjectName.Items.Add(sProjectName);
						}
					}
				}
			}
			
		}

		public NameGUIDList Clients
		{
			set
			{
				ListViewItem lvi;
			
				bool bHasChildren; //some of the clients should be listed as sub accounts, we need to keep track of which ones should be listed this way.

				listClients.BeginUpdate();
				// The sorter is cleared before filling because setting ListViewItemSorter sorts
				// immediately and would otherwise re-sort on every insert; it is not put back
				// here, so the list keeps load order until a column is clicked.
				listClients.ListViewItemSorter = null; // Prevents the sorter from sorting items as they are added.
				listClients.Items.Clear();

				//This is a list of all sub accounts, these will be removed as we construct the reorganized list (we later iterate through and delete these from the original list, since their references will be needed to move them to the bottom of the list 
				List<ListViewItemGuid> alSubItemsSet = new List<ListViewItemGuid>();

				System.Data.DataSet ds = m_oProgrammingPoints.GetAllClients(m_oAppObject, this.oUser.Manufacturer, (ClientFilter)(EnumUIWrapper<ClientFilter>)comboFilter.SelectedItem, oAppConfig.ClientsCanHaveSubAccounts, this.oQuote);

				if (ds != null && ds.Tables[0].Rows.Count > 0)
				{
					bHasChildren = false;
										
					foreach (System.Data.DataRow row in ds.Tables[0].Rows)
					{
						lvi = new ListViewItem();
						bHasChildren = false;
			
						#region "If the list is different, load the default columns."

						// The saved layout is used only when its column count matches the live
						// column count and the culture test passes; any mismatch, such as a search
						// field added or removed since the last save, falls back to the fixed
						// default column order.
						if ((((ArrayList)this.oApplicationPreferences.NewQuoteColumnList).Count != this.listClients.Columns.Count) ||
							(this.oApplicationPreferences.InterfaceCulture.LCID != System.Globalization.CultureInfo.InvariantCulture.LCID
							&& System.Windows.Forms.Application.CurrentCulture.Parent.Name != "en")) // this condtion handles when the resx is not included in the localized code 
						{
							if (oAppConfig.ClientsCanHaveSubAccounts && !(row.IsNull("ParentClientID")))
							{
								//this client has a parent, and must be put in a special area below the parent (will be implemented on insertion at viewable stage)
								bHasChildren = true;
							}

							if (!row.IsNull("IntegrationID"))
							{
								lvi.Text = ((string)row["IntegrationID"]).Trim();
							}

							if (!row.IsNull("ClientName"))
							{
								lvi.SubItems.Add(((string)row["ClientName"]).Trim());
							}
							else
							{
								lvi.SubItems.Add("");
							}

							if (!row.IsNull("BillAddress1"))
							{
								lvi.SubItems.Add(((string)row["BillAddress1"]).Trim());
							}
							else
							{
								lvi.SubItems.Add("");
							}

							if (!row.IsNull("BillAddress2"))
							{
								lvi.SubItems.Add(((string)row["BillAddress2"]).Trim());
							}
							else
							{
								lvi.SubItems.Add("");
							}

							if (!row.IsNull("BillAddress3"))
							{
								lvi.SubItems.Add(((string)row["BillAddress3"]).Trim());
							}
							else
							{
								lvi.SubItems.Add("");
							}

							if (!row.IsNull("BillCity"))
							{
								lvi.SubItems.Add(((string)row["BillCity"]).Trim());
							}
							else
							{
								lvi.SubItems.Add("");
							}

							if (!row.IsNull("BillState"))
							{
								lvi.SubItems.Add(((string)row["BillState"]).Trim());
							}
							else
							{
								lvi.SubItems.Add("");
							}

							if (!row.IsNull("BillZip"))
							{
								lvi.SubItems.Add(((string)row["BillZip"]).Trim());
							}
							else
							{
								lvi.SubItems.Add("");
							}

							if (!row.IsNull("BillPhone"))
							{
								lvi.SubItems.Add(((string)row["BillPhone"]).Trim());
							}
							else
							{
								lvi.SubItems.Add("");
							}

							if (!row.IsNull("BillFax"))
							{
								lvi.SubItems.Add(((string)row["BillFax"]).Trim());
							}
							else
							{
								lvi.SubItems.Add("");
							}

							if (!row.IsNull("Comment"))
							{
								lvi.SubItems.Add(((string)row["Comment"]).Trim());
							}
							else
							{
								lvi.SubItems.Add("");
							}

							// The Tag always holds the ClientID Guid; selection, editing,
							// templates and relationships all cast Tag straight to Guid, so a row
							// without a ClientID would break those casts.
							lvi.Tag = row["ClientID"];

							StatusTypes eStatus = StatusTypes.Active;
							if (!row.IsNull("Status"))
							{
								eStatus = (StatusTypes)System.Convert.ToInt32(row["Status"]);
							}

							if (!row.IsNull("CreditBalance"))
							{
								lvi.SubItems.Add(((decimal)row["CreditBalance"]).ToString("C"));
							}
							else
							{
								lvi.SubItems.Add("");
							}

							//If the user has set up advanced search configuration fields then include them for the client.
							if (m_oAppObject.AppConfig.ClientSearchConfiguration.ClientSearchFields.Count > 0)
							{
								foreach (ClientSearchColumn eColumn in Enum.GetValues(typeof(ClientSearchColumn)))
								{
									ClientSearchField oField = m_oAppObject.AppConfig.ClientSearchConfiguration.GetField(eColumn);

									int iMatchingOrder = -1;
									string sSearchValue = string.Empty;
									
									if (oField != null)
									{

										//Include the data for the client returned from the search
										if (!row.IsNull(eColumn.ToString()))
										{
											sSearchValue = row[eColumn.ToString()].ToString();
										}

										//If a result order is specified then we need to account for this in the ordering.
										if (oField != null && oField.ResultOrder <= lvi.SubItems.Count)
										{
											iMatchingOrder = oField.ResultOrder - 1;
										}

										//Add a subitem in the correct order as appropriate
										if (iMatchingOrder < 0)
										{
											lvi.SubItems.Add(new ListViewItem.ListViewSubItem(lvi, sSearchValue));
										}
										else
										{
											lvi.SubItems.Insert(iMatchingOrder, new ListViewItem.ListViewSubItem(lvi, sSearchValue));
										}
									}									
								}
							}

							//Set the appropriate options on the client list; new quote record sorting determines if the new client goes straight into the list or
							//if the current user's client goes to the top of the list.
							switch (eStatus)
							{
								case StatusTypes.Active:
									AddClientItem(lvi);
									break;

								case StatusTypes.Inactive:
									lvi.BackColor = System.Drawing.Color.LightYellow;
									// A new Font is created for every inactive row and is never
									// disposed here.
									lvi.Font = new System.Drawing.Font("Microsoft Sans Serif", 7.8F, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
									AddClientItem(lvi);
									break;

								// Temporary clients are never added, and clearing the child flag
								// keeps them out of the sub-account list so ReOrderListView cannot
								// clone them under a parent.
								case StatusTypes.Temporary:
									//Add nothing temporary shouldn't be available to the client consumer
									bHasChildren = false;
									break;
							}
							
							//if client has parent
							if (bHasChildren)
							{
								// The row has a ParentClientID here, since the child flag is only
								// set when that column is not null.
								Guid oGuid = new Guid(row["ParentclientID"].ToString());

								alSubItemsSet.Add(new ListViewItemGuid(lvi, oGuid));

								Guid oChildGuid = (lvi.Tag != null ? (Guid)lvi.Tag : Guid.Empty);
								// Only the first parent seen for a child is kept; the map outlives
								// each reload, so a client re-parented later keeps its old parent
								// until the control is rebuilt.
								if (oChildGuid != Guid.Empty && !m_dctClientRelationships.ContainsKey(oChildGuid))
								{
									this.m_dctClientRelationships.Add(oChildGuid, oGuid);
								}
							}
						}

							#endregion

							#region "Row exists and should be loaded regardless of whether the default columns are used."

						else
						{
							lvi.Text = "";
							lvi.SubItems.Add("");
							lvi.SubItems.Add("");
							lvi.SubItems.Add("");
							lvi.SubItems.Add("");
							lvi.SubItems.Add("");
							lvi.SubItems.Add("");
							lvi.SubItems.Add("");
							lvi.SubItems.Add("");
							lvi.SubItems.Add("");
							lvi.SubItems.Add("");
							lvi.SubItems.Add("");

							//If the user has set up the configuration fields then include a blank column for each one
							if (m_oAppObject.AppConfig.ClientSearchConfiguration.ClientSearchFields.Count > 0)
							{
								for (int iCounter = 0; iCounter < m_oAppObject.AppConfig.ClientSearchConfiguration.ClientSearchFields.Count; iCounter++)
								{
									lvi.SubItems.Add("");
								}
							}

							// iCounter2 walks the saved columns in order, so saved column N fills
							// sub-item N and sets the header, width and sort type of list column
							// N.
							int iCounter2 = 0;
							foreach (NewQuoteColumn nqcol in (ArrayList)this.oApplicationPreferences.NewQuoteColumnList)
							{
								//The displayed text has to be compared to see if the user has changed it; this is
								//needed to display the state or zip field properly from the new quote control.
								if (oAppConfig.SystemNameStateName != "" && (nqcol.DBName == "BillState" || nqcol.DisplayName == "State"))
									listClients.Columns[iCounter2].Text = oAppConfig.SystemNameStateName;
								else if (oAppConfig.SystemNameZipName != "" && (nqcol.DBName == "BillZip" || nqcol.DisplayName == "Zip"))
									listClients.Columns[iCounter2].Text = oAppConfig.SystemNameZipName;
								else
									listClients.Columns[iCounter2].Text = nqcol.DisplayName;

								listClients.Columns[iCounter2].Width = nqcol.Length;
								switch (nqcol.DBName)
								{
									case "IntegrationID":
										m_sClientColumnHeader = nqcol.DisplayName;
										
										if (oAppConfig.ClientsCanHaveSubAccounts && !(row.IsNull("ParentClientID")))
										{
											//this client has a parent, and must be put in a special area below the parent (will be implemented on insertion at viewable stage)
											bHasChildren = true;
										}

										if (!row.IsNull("IntegrationID"))
										{
											lvi.SubItems[iCounter2].Text = ((string)row["IntegrationID"]).Trim();
										}

										// The sort type is replaced at the saved position of the
										// customer number, so sorting follows the user's saved
										// order and not the order built by InitTypes.
										if (oAppConfig.CustomerNumberNumeric)
										{
											m_oTypes[iCounter2] = typeof(System.Int32);
										}							
										else
										{
											m_oTypes[iCounter2] = typeof(System.String);
										}
										break;

									case "CreditBalance":
										if (!row.IsNull(nqcol.DBName))
										{
											lvi.SubItems[iCounter2].Text = ((decimal)row[nqcol.DBName]).ToString("C");
										}
										m_oTypes[iCounter2] = typeof(System.Decimal);
										break;

									default:
										if ((nqcol.DBName != null) && nqcol.DBName.Length > 0)
										{
											if (!row.IsNull(nqcol.DBName))
											{
												lvi.SubItems[iCounter2].Text = ((string)row[nqcol.DBName]).Trim();
											}
										}
										break;
								}
								iCounter2 = iCounter2 + 1;
							}

							lvi.Tag = row["ClientID"];

							StatusTypes eStatus = StatusTypes.Active;
							if (!row.IsNull("Status"))
							{
								eStatus = (StatusTypes)System.Convert.ToInt32(row["Status"]);
							}

							switch (eStatus)
							{
								case StatusTypes.Active:
									AddClientItem(lvi);
									break;

								case StatusTypes.Inactive:
									lvi.BackColor = System.Drawing.Color.LightYellow;
									lvi.Font = new System.Drawing.Font("Microsoft Sans Serif", 7.8F, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
									AddClientItem(lvi);
									break;

								case StatusTypes.Temporary:
									//Add nothing temporary shouldn't be available to the client consumer
									bHasChildren = false;
									break;
							}

							//if client has parent
							if (bHasChildren)
							{
								Guid oGuid = new Guid(row["ParentclientID"].ToString());

								alSubItemsSet.Add(new ListViewItemGuid(lvi, oGuid));

								Guid oChildGuid = (lvi.Tag != null ? (Guid)lvi.Tag : Guid.Empty);
								if (oChildGuid != Guid.Empty && !m_dctClientRelationships.ContainsKey(oChildGuid))
								{
									this.m_dctClientRelationships.Add(oChildGuid, oGuid);
								}
							}
								
							#endregion
						}
					}

					// Sub-accounts are first added flat and are only moved under their parents
					// once the whole list is built, because a parent may come later in the data
					// set.
					if (oAppConfig.ClientsCanHaveSubAccounts && alSubItemsSet.Count > 0)
					{
						ReOrderListView(alSubItemsSet);
					}

					// Reached only when at least one row came back, though Items may still be
					// empty if every row was Temporary.
					if (listClients.Items.Count > 0)
					{
						listClients.Items[0].Selected = true;
					}
				}
				
				listClients.EndUpdate();
			}
		}

		public string RemoteDBConnection
		{

			set
			{ }
		}

		public bool Manufacturer
		{

			set
			{
				bManufacturer = value;
			}
		}

		public bool SkipUserDialog
		{
			get
			{
				// Returns true only after this call has itself closed the form through
				// SetDataToCloseForm; it also selects the only client as a side effect.
				if (m_oAppObject == null || oQuote == null) return false;
			
				//new quote dialog doesn't need to show as long as the only client is selected, running in retail or vendor mode, and no templates are offered

				if (listClients.Items.Count == 1)
				{
					if (m_oAppObject.AppConfig.RunInRetailMode || m_oAppObject.VendorMode)
					{
						//select the only client and hide the window
						listClients.Items[0].Selected = true;
					
						IntPtr iHandle = this.listClients.Handle;
						// When templates are offered for the client, the dialog stays open so the
						// user can choose one.
						if (m_oAppObject.AppConfig.UseQuoteTemplates)
						{
							if (m_oTemplateList.Count > 0)
							{
								return false;
							}
						}
				
						if (ValidateForm(false))
						{
							//this is where this dialog is skipped
							DialogResult eResult = DialogResult.OK;
							if(m_bQuoteWorkflowEnabled)
							{
								eResult = DialogResult.Yes;
							}
							SetDataToCloseForm(eResult);
							return true;
						}	
					}
				}

				//close the dialog if this is an END USER, there are zero clients to be viewed.
				if ((m_oAppObject.User.Manufacturer && m_oProgrammingPoints.ForceClientSelectionForManufacturerUser()) || (m_oAppObject.User.Manufacturer == false))
				{
					if (listClients.Items.Count == 0)
					{
						//no clients to show, export a dealer-retail mode close request.
						((Form)this.Parent).DialogResult = DialogResult.Cancel;
					}
				}

				return false;
			}
		}

		public clsQuotation ParentQuote { get; set; }

		#endregion Properties

		public void LoadNewQuoteQuestions(ApplicationConfiguration.clsApplicationConfiguration appConfig)
		{
			m_oQuestionsControlGenerator = new NewQuoteQuestionsGenerator();
			if(m_oQuestionsControlGenerator.LoadNewQuoteQuestions(appConfig))
			{
				foreach(Control c in m_oQuestionsControlGenerator.QuestionsToControls)
				{
					flowLayoutPanelQuote.Controls.Add(c);
				}
			}
		}

		public void AddClientItem(ListViewItem lvi)
		{
			if (lvi != null)
			{
				// Only under MoveCurrentUsersClientToTop does the user's default client go to
				// index 0; any later sort by a column click undoes this.
				if (oAppConfig.NewQuoteRecordSorting == NewQuoteRecordSortingEnum.DefaultClient)
				{
					//Regardless of the sorting method, the current user's default client goes to the top
					if ((Guid)lvi.Tag == oUser.ClientDefaultID)
					{
						// Inserting at 0 places the default client first, ahead of clients loaded
						// earlier.
						listClients.Items.Insert(0, lvi);
					}
					else
					{
						listClients.Items.Add(lvi);
					}
				}
				else
				{
					//No special bisection, just add the item normally
					listClients.Items.Add(lvi);
				}
			}
		}
	}
}
