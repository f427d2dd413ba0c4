/*
 * Lets the user pick which shipping methods apply to one client ship-to ID, using two in-memory
 * lists: available methods in alAll and chosen ones in alSelected. Initialize fills both lists
 * from the data-access object, skipping methods marked AlwaysVisible, then drops from alAll
 * anything already chosen. Each move button shifts NameGUID objects between the two lists and
 * calls DisplayLists to rebuild both controls from them. The FOB button edits a chosen entry in
 * place, and Save writes alSelected for the ID and closes the dialog with OK.
 */
using System;
using System.Drawing;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using ZALDETIA.IDataAccess;
using ZALDETIA.CommonLibrary.NameValue;

namespace ZALDETIA.AdministrativeUI
{
	/// <summary>
	/// Summary description for formClientShippingToShipMethod.
	/// </summary>
	public class formClientShippingToShipMethod : System.Windows.Forms.Form
	{
		#region Controls and VR

        /// <summary>
        /// Variables to handle the F1 keypress in the form
        /// </summary>
        private System.Windows.Forms.HelpProvider hpHelpProvider;
	    private const String HELP_FILE_NAME = @"CenterPoint.chm";    
        private const String HELP_FILE_TOPIC = @"CenterPoint/Client_Management/Ship_Methods_Form.htm";

        private ZALDETIA.IDataAccess.ARemoteDataAccessSQL m_RDA;
        /// <summary>
        /// This ID is passed both to the load call for chosen methods and to the save call.
        /// </summary>
        private System.Guid gClientIDShipID;					// context
		/// <summary>
		/// Holds methods that are available but not chosen; the same NameGUID objects move between
		/// this list and alSelected.
		/// </summary>
		private System.Collections.ArrayList alAll;
		private NameGUIDList alSelected;
		private System.Windows.Forms.Button butCancel;
		private System.Windows.Forms.Button butSave;
		private System.Windows.Forms.Panel panel1;
		private System.Windows.Forms.Button butRemoveAll;
		private System.Windows.Forms.Button butRemove;
		private System.Windows.Forms.Button butAdd;
		private System.Windows.Forms.Button butAddAll;
		private System.Windows.Forms.ListBox listAll;
		private System.Windows.Forms.ListView lvSelectedShippingMethods;
		private System.Windows.Forms.ColumnHeader chShippingMethodName;
		private System.Windows.Forms.ColumnHeader chFOB;
		private System.Windows.Forms.Button btnFOB;
		private System.ComponentModel.Container components;
		#endregion	// Controls and VR

		#region Constructors and Dispose


		public formClientShippingToShipMethod(
								ARemoteDataAccessSQL RDA,
								System.Guid ClientIDShipID)
		{
			InitializeComponent();
			//Instantiate the help provider
            hpHelpProvider = new HelpProvider();
            //Enable hte Help button
            this.HelpButton = true;
            //Sepcify the name of the help file
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            //Designate the location of the topic on the form.
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            //Designate the indicator in the hpHelpProvider
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            //show the help button
            hpHelpProvider.SetShowHelp(this, true);

			m_RDA = RDA;
			gClientIDShipID = ClientIDShipID;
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
					components.Dispose();
			}
			base.Dispose( disposing );
		}
		#endregion Constructor and Dispose


		//========================================================
		#region Initialize
		private void Initialize()
		{
			alAll = new ArrayList();
			alSelected = new NameGUIDList();

			// A null ID fetches the full method list, and each entry starts with the method's
			// default FOB.
			foreach (ZALDETIA.CommonLibrary.Scheduling.ShippingMethod oTemp in m_RDA.GetShippingMethods(null, false))
			{
				// AlwaysVisible methods are left out of both lists, so they can never be added,
				// removed or passed to the save call from this form.
				if (oTemp.AlwaysVisible == false)
				{
					NameGUID	sti;

					sti = new NameGUID();
					sti.ID = oTemp.ShippingMethodID;
					sti.Name = oTemp.Name;
					sti.FOB = oTemp.DefaultFOB;

					alAll.Add(sti);
				}
			}

			// Methods already assigned to this ship-to ID.
			foreach (ZALDETIA.CommonLibrary.Scheduling.ShippingMethod oTemp in m_RDA.GetShippingMethods(this.gClientIDShipID, false))
			{
				if (oTemp.AlwaysVisible == false)
				{
					NameGUID	sti;

					sti = new NameGUID();
					sti.ID = oTemp.ShippingMethodID;
					sti.Name = oTemp.Name;
					// An FOB set for this address overrides the method default; with no override,
					// the entry keeps DefaultFOB.
					if (oTemp.ShippingAddressDefaultFOB.HasValue)
						sti.FOB = oTemp.ShippingAddressDefaultFOB.Value;
					else
						sti.FOB = oTemp.DefaultFOB;

					alSelected.Add(sti);
				}
			}

			//remove from all anything selected
			foreach (NameGUID oTemp in alSelected)
			{
				// Entries are matched by ID because the two lists hold separate objects for the
				// same method. The break is needed because removing from alAll while its foreach
				// continues would throw on the next step.
				foreach (NameGUID iTemp in alAll)
				{
					if (oTemp.ID == iTemp.ID)
					{
						alAll.Remove(iTemp);
						break;
					}
				}
			}

			DisplayLists();
		}

		/// <summary>
		/// Clears and refills both controls from the two lists, so every change to the lists needs
		/// a call here before it shows on screen.
		/// </summary>
		private void DisplayLists()
		{
			this.listAll.BeginUpdate();
			this.lvSelectedShippingMethods.BeginUpdate();

			this.listAll.Items.Clear();
			this.lvSelectedShippingMethods.Items.Clear();

			foreach (NameGUID oTemp in alAll)
			{
				// The NameGUID itself is stored as the item, so butAdd can cast SelectedItem back
				// to it.
				this.listAll.Items.Add(oTemp);
			}

			foreach (NameGUID oTemp in alSelected)
			{
				ListViewItem lvi = new ListViewItem(oTemp.Name);
				lvi.SubItems.Add(oTemp.FOB.ToString());
				// Tag holds the same NameGUID as alSelected, so removing or editing through the
				// selected row acts on the list entry itself.
				lvi.Tag = oTemp;
				this.lvSelectedShippingMethods.Items.Add(lvi);
			}

			this.listAll.EndUpdate();
			this.lvSelectedShippingMethods.EndUpdate();
		}
		#endregion Initialize

		//========================================================
		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(formClientShippingToShipMethod));
			this.butCancel = new System.Windows.Forms.Button();
			this.butSave = new System.Windows.Forms.Button();
			this.panel1 = new System.Windows.Forms.Panel();
			this.butRemoveAll = new System.Windows.Forms.Button();
			this.butRemove = new System.Windows.Forms.Button();
			this.butAdd = new System.Windows.Forms.Button();
			this.butAddAll = new System.Windows.Forms.Button();
			this.listAll = new System.Windows.Forms.ListBox();
			this.lvSelectedShippingMethods = new System.Windows.Forms.ListView();
			this.chShippingMethodName = new System.Windows.Forms.ColumnHeader();
			this.chFOB = new System.Windows.Forms.ColumnHeader();
			this.btnFOB = new System.Windows.Forms.Button();
			this.panel1.SuspendLayout();
			this.SuspendLayout();
			// 
			// butCancel
			// 
			this.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			resources.ApplyResources(this.butCancel, "butCancel");
			this.butCancel.Name = "butCancel";
			// 
			// butSave
			// 
			resources.ApplyResources(this.butSave, "butSave");
			this.butSave.Name = "butSave";
			this.butSave.Click += new System.EventHandler(this.butSave_Click);
			// 
			// panel1
			// 
			this.panel1.Controls.Add(this.butRemoveAll);
			this.panel1.Controls.Add(this.butRemove);
			this.panel1.Controls.Add(this.butAdd);
			this.panel1.Controls.Add(this.butAddAll);
			resources.ApplyResources(this.panel1, "panel1");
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
			// listAll
			// 
			resources.ApplyResources(this.listAll, "listAll");
			this.listAll.Name = "listAll";
			// 
			// lvSelectedShippingMethods
			// 
			this.lvSelectedShippingMethods.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.chShippingMethodName,
            this.chFOB});
			this.lvSelectedShippingMethods.FullRowSelect = true;
			this.lvSelectedShippingMethods.HideSelection = false;
			resources.ApplyResources(this.lvSelectedShippingMethods, "lvSelectedShippingMethods");
			this.lvSelectedShippingMethods.MultiSelect = false;
			this.lvSelectedShippingMethods.Name = "lvSelectedShippingMethods";
			this.lvSelectedShippingMethods.UseCompatibleStateImageBehavior = false;
			this.lvSelectedShippingMethods.View = System.Windows.Forms.View.Details;
			// 
			// chShippingMethodName
			// 
			resources.ApplyResources(this.chShippingMethodName, "chShippingMethodName");
			// 
			// chFOB
			// 
			resources.ApplyResources(this.chFOB, "chFOB");
			// 
			// btnFOB
			// 
			resources.ApplyResources(this.btnFOB, "btnFOB");
			this.btnFOB.Name = "btnFOB";
			this.btnFOB.Click += new System.EventHandler(this.btnFOB_Click);
			// 
			// formClientShippingToShipMethod
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.btnFOB);
			this.Controls.Add(this.lvSelectedShippingMethods);
			this.Controls.Add(this.butCancel);
			this.Controls.Add(this.butSave);
			this.Controls.Add(this.panel1);
			this.Controls.Add(this.listAll);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
			this.MaximizeBox = false;
			this.Name = "formClientShippingToShipMethod";
			this.panel1.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion  Windows Form Designer generated code

		//========================================================
		#region Button Events


		private void butAddAll_Click(object sender, System.EventArgs e)
		{
			// Moves every available method across; alAll is cleared after the loop rather than
			// inside it, because changing it mid-loop would throw.
			foreach (NameGUID oTemp in alAll)
			{
				alSelected.Add(oTemp);
			}
			alAll.Clear();

			DisplayLists();
			this.listAll.SelectedIndex = -1;
		}

		private void butAdd_Click(object sender, System.EventArgs e)
		{
			if (this.listAll.SelectedItem != null)
			{
				NameGUID oTemp = (NameGUID)this.listAll.SelectedItem;
				alSelected.Add(oTemp);
				alAll.Remove(oTemp);

				DisplayLists();
				this.listAll.SelectedIndex = -1;
			}
		}

		private void butRemove_Click(object sender, System.EventArgs e)
		{
			if (lvSelectedShippingMethods.SelectedItems.Count > 0)
			{
				NameGUID ngTemp = (NameGUID)lvSelectedShippingMethods.SelectedItems[0].Tag;
				alAll.Add(ngTemp);
				alSelected.Remove(ngTemp);

                DisplayLists();
                // The returned method was appended to the end of alAll, so selecting Count - 1
                // highlights it; the list cannot be empty at this point.
                listAll.SelectedIndex = alAll.Count - 1;
			}
		}

		private void butRemoveAll_Click(object sender, System.EventArgs e)
		{
			foreach (NameGUID oTemp in alSelected)
			{
				alAll.Add(oTemp);
			}
			alSelected.Clear();
			
			DisplayLists();
			this.listAll.SelectedIndex = -1;
		}

		private void butSave_Click(object sender, System.EventArgs e)
		{
			// Saves the whole chosen list, FOB values included; DialogResult is set only after the
			// call returns, and setting it closes the dialog.
			m_RDA.SaveClientAddrToShipMethods(this.gClientIDShipID, alSelected);
			this.DialogResult = DialogResult.OK;
		}

		private void btnFOB_Click(object sender, System.EventArgs e)
		{
			if (lvSelectedShippingMethods.SelectedItems.Count > 0)
			{
				ListViewItem lviTemp = lvSelectedShippingMethods.SelectedItems[0];
				NameGUID ngTemp = (NameGUID)lviTemp.Tag;

				// Opens the FOB editor seeded with the current value; cancelling leaves the entry
				// unchanged.
				FormEditFOB f = new FormEditFOB();
				f.Initialize(m_RDA, ngTemp.FOB);
				if (f.ShowDialog(this) == DialogResult.OK)
				{
					ngTemp.FOB = f.FOB;
					// Updates the FOB column of this row directly rather than rebuilding the
					// lists; the change reaches the data-access layer only through Save.
					lviTemp.SubItems[1].Text = ngTemp.FOB.ToString();
				}
			}
		}

		#endregion Button Events


	}
}
