/*
 * Lets a user assign sales reps to a client by moving reps between an available list and a
 * selected list, then saves the selected set. Initialize loads every rep and the client's reps
 * from m_RDA, keeps only those whose Active value is empty or matches m_ActiveSalesRepCode, and
 * drops the client's reps from the available list by ID. alAll and alSelected are the backing
 * lists; each button handler changes them and then calls DisplayLists to rebuild both list boxes.
 * butSave_Click passes alSelected to SaveClientToSalesRep.
 */
using System;
using System.Collections;
using System.Windows.Forms;
using System.Collections.Generic;
using ZALDETIA.IDataAccess;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;

namespace ZALDETIA.AdministrativeUI
{
	/// <summary>
	/// Assigns sales reps to a client.
	/// </summary>
	public class formClientSalesRep : System.Windows.Forms.Form
    {
        #region Code to Pass to Help Methods

        /// <summary>
        /// Shows HELP_FILE_TOPIC from HELP_FILE_NAME when help is requested on the form.
        /// </summary>
        private System.Windows.Forms.HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Client_Management/General_Tab.htm";
        #endregion

        private ARemoteDataAccessSQL m_RDA;
        private Guid gClientID;
        /// <summary>
        /// Active code a rep must carry, compared as text, to be listed; reps with an empty or null
        /// Active value are listed too.
        /// </summary>
        private int m_ActiveSalesRepCode;

        private ArrayList alAll;
        private NameGUIDList alSelected;

		private System.Windows.Forms.Panel panel1;
		private System.Windows.Forms.Button butRemoveAll;
		private System.Windows.Forms.Button butRemove;
		private System.Windows.Forms.Button butAdd;
		private System.Windows.Forms.Button butAddAll;
		private System.Windows.Forms.ListBox listSelected;
		private System.Windows.Forms.Button butSave;
		private System.Windows.Forms.Button butCancel;
		private System.Windows.Forms.ListBox listAll;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.Label label1;
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		/// <summary>
		/// Runs the main constructor first, so the lists are already loaded when the icon is set.
		/// </summary>
		public formClientSalesRep(ARemoteDataAccessSQL RDA, Guid ClientID, System.Drawing.Icon icon, int appConfigActiveSalesRepCode) : this(RDA, ClientID, appConfigActiveSalesRepCode)
		{
            Icon = icon;
		}

        public formClientSalesRep(ARemoteDataAccessSQL RDA, Guid ClientID, int appConfigActiveSalesRepCode)
		{
            // Stored before Initialize runs, because its filter reads this code.
            m_ActiveSalesRepCode = appConfigActiveSalesRepCode;

			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

            #region Help Stuff
            hpHelpProvider = new System.Windows.Forms.HelpProvider();
            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);
            #endregion

            m_RDA = RDA;
            gClientID = ClientID;

            Initialize();
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if( components != null )
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

        private void Initialize()
        {
            alAll = new ArrayList();
            alSelected = new NameGUIDList();

            //get all active salespeople:
            foreach (SalesRep repTemp in m_RDA.GetSalesPeople(null))
            {
                NameGUID nguidTemp = new NameGUID();
                // The second test is a double negative that means equal. Example: with code 1,
                // reps whose Active is "1", empty or null are kept and a rep with "0" is skipped.
                if(String.IsNullOrEmpty(repTemp.Active) || !(repTemp.Active != m_ActiveSalesRepCode.ToString()))
                {
                    nguidTemp.ID = repTemp.SalesRepID;
                    nguidTemp.Name = repTemp.RepName;
                    alAll.Add(nguidTemp);
                }
            }

            //get all selected:
            foreach (SalesRep repTemp in m_RDA.GetSalesPeople(gClientID))
            {
                NameGUID nguidTemp = new NameGUID();
                if(String.IsNullOrEmpty(repTemp.Active) || !(repTemp.Active != m_ActiveSalesRepCode.ToString()))
                {
                    nguidTemp.ID = repTemp.SalesRepID;
                    nguidTemp.Name = repTemp.RepName;
                    alSelected.Add(nguidTemp);
                }
            }

            //remove the selected from the available list:
            foreach(NameGUID ng in alSelected)
            {
                foreach(NameGUID ngall in alAll)
                {
                    if(ng.ID == ngall.ID)
                    {
                        alAll.Remove(ngall);
                        // The break leaves the inner loop right after removing from alAll, whose
                        // enumerator would throw on its next step.
                        break;
                    }
                }
            }

            DisplayLists();
        }

        private void DisplayLists()
        {
            // BeginUpdate and EndUpdate stop the boxes repainting while they are refilled; items
            // appear in the order of the backing lists, with no sorting.
            listAll.BeginUpdate();
            listSelected.BeginUpdate();

            listAll.Items.Clear();
            listSelected.Items.Clear();

            foreach(NameGUID ng in alAll)
            {
                listAll.Items.Add(ng);
            }

            foreach(NameGUID ng in alSelected)
            {
                listSelected.Items.Add(ng);
            }

            listAll.EndUpdate();
            listSelected.EndUpdate();
        }
        #region Windows Form Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(formClientSalesRep));
            this.panel1 = new System.Windows.Forms.Panel();
            this.butRemoveAll = new System.Windows.Forms.Button();
            this.butRemove = new System.Windows.Forms.Button();
            this.butAdd = new System.Windows.Forms.Button();
            this.butAddAll = new System.Windows.Forms.Button();
            this.listSelected = new System.Windows.Forms.ListBox();
            this.butSave = new System.Windows.Forms.Button();
            this.butCancel = new System.Windows.Forms.Button();
            this.listAll = new System.Windows.Forms.ListBox();
            this.label2 = new System.Windows.Forms.Label();
            this.label1 = new System.Windows.Forms.Label();
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // panel1
            // 
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Controls.Add(this.butRemoveAll);
            this.panel1.Controls.Add(this.butRemove);
            this.panel1.Controls.Add(this.butAdd);
            this.panel1.Controls.Add(this.butAddAll);
            this.panel1.Name = "panel1";
            // 
            // butRemoveAll
            // 
            resources.ApplyResources(this.butRemoveAll, "butRemoveAll");
            this.butRemoveAll.Name = "butRemoveAll";
            this.butRemoveAll.Click += new System.EventHandler(this.butRemoveAll_Click);
            // 
            // butRemove
            // 
            resources.ApplyResources(this.butRemove, "butRemove");
            this.butRemove.Name = "butRemove";
            this.butRemove.Click += new System.EventHandler(this.butRemove_Click);
            // 
            // butAdd
            // 
            resources.ApplyResources(this.butAdd, "butAdd");
            this.butAdd.Name = "butAdd";
            this.butAdd.Click += new System.EventHandler(this.butAdd_Click);
            // 
            // butAddAll
            // 
            resources.ApplyResources(this.butAddAll, "butAddAll");
            this.butAddAll.Name = "butAddAll";
            this.butAddAll.Click += new System.EventHandler(this.butAddAll_Click);
            // 
            // listSelected
            // 
            resources.ApplyResources(this.listSelected, "listSelected");
            this.listSelected.Name = "listSelected";
            // 
            // butSave
            // 
            resources.ApplyResources(this.butSave, "butSave");
            this.butSave.Name = "butSave";
            this.butSave.Click += new System.EventHandler(this.butSave_Click);
            // 
            // butCancel
            // 
            this.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            resources.ApplyResources(this.butCancel, "butCancel");
            this.butCancel.Name = "butCancel";
            // 
            // listAll
            // 
            resources.ApplyResources(this.listAll, "listAll");
            this.listAll.Name = "listAll";
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // formClientSalesRep
            // 
            this.AcceptButton = this.butSave;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.butCancel;
            this.Controls.Add(this.label1);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.panel1);
            this.Controls.Add(this.listSelected);
            this.Controls.Add(this.butSave);
            this.Controls.Add(this.butCancel);
            this.Controls.Add(this.listAll);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.Name = "formClientSalesRep";
            this.panel1.ResumeLayout(false);
            this.ResumeLayout(false);

        }
		#endregion

        #region Button Events

        private void butAddAll_Click(object sender, EventArgs e)
        {
            foreach(NameGUID ng in alAll)
            {
                alSelected.Add(ng);
            }
            alAll.Clear();
            DisplayLists();
            listAll.SelectedIndex = -1;
            listSelected.SelectedIndex = -1;
        }

        private void butAdd_Click(object sender, EventArgs e)
        {
            if(listAll.SelectedItem != null)
            {
                NameGUID tempNG = (NameGUID) listAll.SelectedItem;
                alSelected.Add(tempNG);
                alAll.Remove(tempNG);
                DisplayLists();
                listAll.SelectedIndex = -1;
                // Highlights the last entry of listSelected and clears the available selection.
                listSelected.SelectedIndex = alSelected.Count - 1;
            }
        }

        private void butRemove_Click(object sender, EventArgs e)
        {
            if(listSelected.SelectedItem != null)
            {
                NameGUID tempNG = (NameGUID) listSelected.SelectedItem;
                alAll.Add(tempNG);
                alSelected.Remove(tempNG);
                DisplayLists();
                // ArrayList.Add appends, so index alAll.Count - 1 highlights the rep just returned
                // to the available list.
                listAll.SelectedIndex = alAll.Count - 1;
                listSelected.SelectedIndex = -1;
            }
        }

        private void butRemoveAll_Click(object sender, EventArgs e)
        {
            foreach(NameGUID ng in alSelected)
            {
                alAll.Add(ng);
            }
            alSelected.Clear();
            DisplayLists();
            listAll.SelectedIndex = -1;
            listSelected.SelectedIndex = -1;
        }

        #endregion

        private void butSave_Click(object sender, EventArgs e)
        {
            // Setting DialogResult closes the form when it was opened with ShowDialog; Cancel has
            // no handler and closes through its DialogResult property and its role as the form's
            // CancelButton.
            m_RDA.SaveClientToSalesRep(gClientID, alSelected);

            this.DialogResult = System.Windows.Forms.DialogResult.OK;
        }
	}
}
