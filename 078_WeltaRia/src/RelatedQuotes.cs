/*
 * Shows a quote's parent and child quote relationships in two lists and lets the user add, edit or
 * delete child relationships through the EditRelatedQuote dialog. AppObject must be set first,
 * since its setter picks the data access used to look up missing quote numbers; DisplayQuote then
 * loads both lists and sets the button states. Changes go straight into the quote's ChildQuotes
 * collection and raise the static QuoteSetDirty event. Open-quote checks go through the static
 * IsQuoteOpen event, which this control also relays for EditRelatedQuote.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;

namespace WeltaRia
{
	/// <summary>
	/// Summary description for RelatedQuotes.
	/// </summary>
	public class RelatedQuotes : System.Windows.Forms.UserControl
	{
        /// <summary>
        /// Supplies the user, configuration and data-access objects; assigned only through the
        /// AppObject setter.
        /// </summary>
        private ZALDETIA.ApplicationObject.clsApplicationObject oAppObject;
        /// <summary>
        /// Quote being shown; its ParentQuotes and ChildQuotes collections feed the lists, and
        /// ChildQuotes is changed directly by the button handlers.
        /// </summary>
        private ZALDETIA.CommonLibrary.Quotation.clsQuotation moQuote;
        /// <summary>
        /// Source of quote numbers that a relationship lacks; chosen by the AppObject setter.
        /// </summary>
        private ZALDETIA.IDataAccess.IDataAccess oDataAccess;
        public delegate void OnQuoteSetDirtyHandler(bool fHeavy,clsQuotation oQuote);
        /// <summary>
        /// Raised after child changes with fHeavy false; being static, one subscription receives
        /// changes from every instance.
        /// </summary>
        public static event OnQuoteSetDirtyHandler QuoteSetDirty;
        public delegate bool OnIsQuoteOpenHandler(Guid gQuoteID);
        /// <summary>
        /// Static query answered by the host; with no subscriber, quotes are treated as not open.
        /// </summary>
        public static event OnIsQuoteOpenHandler IsQuoteOpen;
        private System.Windows.Forms.GroupBox groupBox3;
        private System.Windows.Forms.Panel panel4;
        private System.Windows.Forms.Button butDeleteChild;
        private System.Windows.Forms.Button butEditChild;
        private System.Windows.Forms.Button butAddChild;
        private System.Windows.Forms.Panel panel3;
        private System.Windows.Forms.GroupBox groupBox2;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.ListView listViewParent;
        private System.Windows.Forms.ColumnHeader columnHeader1;
        private System.Windows.Forms.ColumnHeader columnHeader2;
        private System.Windows.Forms.ListView listViewChild;
        private System.Windows.Forms.ColumnHeader columnHeader3;
        private System.Windows.Forms.ColumnHeader columnHeader4;
		/// <summary> 
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		public RelatedQuotes()
		{
			 // This call is required by the Windows.Forms Designer.
			InitializeComponent();

            // Relays the dialog's open-quote queries to IsQuoteOpen through this instance; the
            // static event keeps a reference to this control until Dispose removes it.
            EditRelatedQuote.IsQuoteOpen +=new EditRelatedQuote.OnIsQuoteOpenHandler(OnIsQuoteOpen);
		}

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
                // Removing a new delegate for the same method and target detaches the one added in
                // the constructor, releasing this control from the static event.
                EditRelatedQuote.IsQuoteOpen -= new EditRelatedQuote.OnIsQuoteOpenHandler(OnIsQuoteOpen);                
			}
			base.Dispose( disposing );
		}

        /// <summary>
        /// Requires AppObject to have been set; the quote-number lookups, the security check and
        /// the caption formatting all use it.
        /// </summary>
        public void DisplayQuote(clsQuotation oQuote)
        {
            moQuote = oQuote;
            LoadParents();
            LoadChildren();
            // So read-only quotes can't be changed
            if( oQuote.ReadOnly && !oAppObject.User.ValidateSecurity("ModifyReadOnlyQuotes") )
            {
                // Reached only for a read-only quote when the user fails the ModifyReadOnlyQuotes
                // check; all three child buttons are disabled.
                butAddChild.Enabled = false;
                butEditChild.Enabled = false;
                butDeleteChild.Enabled = false;
            }
            else
            {
                // Every other case enables all three, so showing a writable quote after a
                // read-only one restores them.
                butAddChild.Enabled = true;
                butEditChild.Enabled = true;
                butDeleteChild.Enabled = true;  
            }

            // The captions loaded from resources serve as format strings, and the configured
            // system name fills their placeholder.
            groupBox2.Text = String.Format(groupBox2.Text, oAppObject.AppConfig.SystemNameRetailQuotePluralCaps);                    
            groupBox3.Text = String.Format(groupBox3.Text, oAppObject.AppConfig.SystemNameRetailQuotePluralCaps);
            columnHeader1.Text = String.Format(columnHeader1.Text, oAppObject.AppConfig.SystemNameRetailQuoteSingularCaps);
            columnHeader3.Text = String.Format(columnHeader3.Text, oAppObject.AppConfig.SystemNameRetailQuoteSingularCaps);
        }

        #region Properties
        public clsApplicationObject AppObject
        {
            set 
            {
                oAppObject = value;
                // Users flagged as Manufacturer read through the remote SQL access, all others
                // through local access.
                if (oAppObject.User.Manufacturer)
                    oDataAccess = (ZALDETIA.IDataAccess.IDataAccess) oAppObject.RemoteDataAccessSQL;
                else
                    oDataAccess = (ZALDETIA.IDataAccess.IDataAccess) oAppObject.LocalDataAccess;
            }
        }
        #endregion

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(RelatedQuotes));
			this.groupBox3 = new System.Windows.Forms.GroupBox();
			this.panel4 = new System.Windows.Forms.Panel();
			this.butDeleteChild = new System.Windows.Forms.Button();
			this.butEditChild = new System.Windows.Forms.Button();
			this.butAddChild = new System.Windows.Forms.Button();
			this.panel3 = new System.Windows.Forms.Panel();
			this.listViewChild = new System.Windows.Forms.ListView();
			this.columnHeader3 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader4 = new System.Windows.Forms.ColumnHeader();
			this.groupBox2 = new System.Windows.Forms.GroupBox();
			this.panel1 = new System.Windows.Forms.Panel();
			this.listViewParent = new System.Windows.Forms.ListView();
			this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader2 = new System.Windows.Forms.ColumnHeader();
			this.groupBox3.SuspendLayout();
			this.panel4.SuspendLayout();
			this.panel3.SuspendLayout();
			this.groupBox2.SuspendLayout();
			this.panel1.SuspendLayout();
			this.SuspendLayout();
			// 
			// groupBox3
			// 
			this.groupBox3.Controls.Add(this.panel4);
			this.groupBox3.Controls.Add(this.panel3);
			resources.ApplyResources(this.groupBox3, "groupBox3");
			this.groupBox3.Name = "groupBox3";
			this.groupBox3.TabStop = false;
			// 
			// panel4
			// 
			this.panel4.Controls.Add(this.butDeleteChild);
			this.panel4.Controls.Add(this.butEditChild);
			this.panel4.Controls.Add(this.butAddChild);
			resources.ApplyResources(this.panel4, "panel4");
			this.panel4.Name = "panel4";
			// 
			// butDeleteChild
			// 
			resources.ApplyResources(this.butDeleteChild, "butDeleteChild");
			this.butDeleteChild.Name = "butDeleteChild";
			this.butDeleteChild.Click += new System.EventHandler(this.butDeleteChild_Click);
			// 
			// butEditChild
			// 
			resources.ApplyResources(this.butEditChild, "butEditChild");
			this.butEditChild.Name = "butEditChild";
			this.butEditChild.Click += new System.EventHandler(this.butEditChild_Click);
			// 
			// butAddChild
			// 
			resources.ApplyResources(this.butAddChild, "butAddChild");
			this.butAddChild.Name = "butAddChild";
			this.butAddChild.Click += new System.EventHandler(this.butAddChild_Click);
			// 
			// panel3
			// 
			this.panel3.Controls.Add(this.listViewChild);
			resources.ApplyResources(this.panel3, "panel3");
			this.panel3.Name = "panel3";
			// 
			// listViewChild
			// 
			this.listViewChild.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader3,
            this.columnHeader4});
			resources.ApplyResources(this.listViewChild, "listViewChild");
			this.listViewChild.FullRowSelect = true;
			this.listViewChild.Name = "listViewChild";
			this.listViewChild.UseCompatibleStateImageBehavior = false;
			this.listViewChild.View = System.Windows.Forms.View.Details;
			// 
			// columnHeader3
			// 
			resources.ApplyResources(this.columnHeader3, "columnHeader3");
			// 
			// columnHeader4
			// 
			resources.ApplyResources(this.columnHeader4, "columnHeader4");
			// 
			// groupBox2
			// 
			this.groupBox2.Controls.Add(this.panel1);
			resources.ApplyResources(this.groupBox2, "groupBox2");
			this.groupBox2.Name = "groupBox2";
			this.groupBox2.TabStop = false;
			// 
			// panel1
			// 
			this.panel1.Controls.Add(this.listViewParent);
			resources.ApplyResources(this.panel1, "panel1");
			this.panel1.Name = "panel1";
			// 
			// listViewParent
			// 
			this.listViewParent.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader1,
            this.columnHeader2});
			resources.ApplyResources(this.listViewParent, "listViewParent");
			this.listViewParent.FullRowSelect = true;
			this.listViewParent.Name = "listViewParent";
			this.listViewParent.UseCompatibleStateImageBehavior = false;
			this.listViewParent.View = System.Windows.Forms.View.Details;
			// 
			// columnHeader1
			// 
			resources.ApplyResources(this.columnHeader1, "columnHeader1");
			// 
			// columnHeader2
			// 
			resources.ApplyResources(this.columnHeader2, "columnHeader2");
			// 
			// RelatedQuotes
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.groupBox3);
			this.Controls.Add(this.groupBox2);
			this.Name = "RelatedQuotes";
			this.groupBox3.ResumeLayout(false);
			this.panel4.ResumeLayout(false);
			this.panel3.ResumeLayout(false);
			this.groupBox2.ResumeLayout(false);
			this.panel1.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion

        #region Related quote methods.
        /// <summary>
        /// Rebuilds the parent list; BeginUpdate and EndUpdate suppress repainting while the items
        /// are replaced.
        /// </summary>
        private void LoadParents()
        {
            listViewParent.BeginUpdate();
            listViewParent.Items.Clear();
            foreach(QuoteRelationShip oQR in moQuote.ParentQuotes)
            {
                ListViewItem oLI = new ListViewItem();
                // A stored parent number is shown as is; without one the number is fetched by
                // ParentID, and an empty result shows "NOT SET".
                if (oQR.ParentQuoteNumber == null || oQR.ParentQuoteNumber.Length == 0)
                {
                    //Get quote number for this parent
                    string cQuoteNumber = oDataAccess.GetQuoteNumber(oQR.ParentID);
                    if (cQuoteNumber.Length > 0)
                        oLI.Text = cQuoteNumber;
                    else
                        oLI.Text = "NOT SET";
                }
                else
                    oLI.Text = oQR.ParentQuoteNumber;
                oLI.SubItems.Add(oQR.Comment);
                // The relationship object rides in Tag so the button handlers can get it back from
                // a selected row.
                oLI.Tag = oQR;
                listViewParent.Items.Add(oLI);
            }
            listViewParent.EndUpdate();
        }

        /// <summary>
        /// Same as LoadParents but over ChildQuotes, looking up missing numbers by ChildID.
        /// </summary>
        private void LoadChildren()
        {
            listViewChild.BeginUpdate();
            listViewChild.Items.Clear();
            foreach(QuoteRelationShip oQR in moQuote.ChildQuotes)
            {
                ListViewItem oLI = new ListViewItem();
                if (oQR.ChildQuoteNumber == null || oQR.ChildQuoteNumber.Length == 0)
                {
                    //Get quote number for this child
                    string cQuoteNumber = oDataAccess.GetQuoteNumber(oQR.ChildID);
                    if (cQuoteNumber.Length > 0)
                        oLI.Text = cQuoteNumber;
                    else
                        oLI.Text = "NOT SET";
                }
                else
                    oLI.Text = oQR.ChildQuoteNumber;
                oLI.SubItems.Add(oQR.Comment);
                oLI.Tag = oQR;
                listViewChild.Items.Add(oLI);
            }
            listViewChild.EndUpdate();
        }

        /// <summary>
        /// Nothing happens unless exactly one row is selected, even though the list allows several.
        /// </summary>
        private void butEditChild_Click(object sender, System.EventArgs e)
        {
            //Allow editing of child quote relationship only.
            if (listViewChild.SelectedItems.Count == 1)
            {	
                QuoteRelationShip oQR = (QuoteRelationShip) listViewChild.SelectedItems[0].Tag;
           
                // The selected row's relationship goes to the dialog; on OK the list is rebuilt
                // from ChildQuotes and the quote is marked dirty.
                EditRelatedQuote oERQ = new EditRelatedQuote(ref oQR,false,oAppObject,moQuote,true);
                oERQ.Icon = this.ParentForm.Icon;
                if(oERQ.ShowDialog() == DialogResult.OK)
                {
                    LoadChildren();

                    if(QuoteSetDirty != null)
                        QuoteSetDirty(false,moQuote);
                }
            }
        }

        private void butAddChild_Click(object sender, System.EventArgs e)
        {
            // The new relationship starts with this quote as its parent, by ID and user quote
            // number, so the dialog supplies the child side.
            QuoteRelationShip oQR = new QuoteRelationShip();
            oQR.ParentID = moQuote.QuotationID;
            oQR.ParentQuoteNumber = moQuote.UserQuoteNumber;

            EditRelatedQuote oERQ = new EditRelatedQuote(ref oQR,false,oAppObject,moQuote,false);
            oERQ.Icon = this.ParentForm.Icon;
            if(oERQ.ShowDialog() == DialogResult.OK)
            {
                // The dialog's QuoteRelationShipObject is what gets stored in ChildQuotes, not the
                // local oQR.
                moQuote.ChildQuotes.Add(oERQ.QuoteRelationShipObject);
                LoadChildren();

                if(QuoteSetDirty != null)
                    QuoteSetDirty(false,moQuote);
            }
        }

        /// <summary>
        /// Deletes every selected child after one confirmation; a child whose quote is reported
        /// open is kept, and a message names it.
        /// </summary>
        private void butDeleteChild_Click(object sender, System.EventArgs e)
        {
            //Allow for deletion of child quote relationship only.
            if (listViewChild.SelectedItems.Count > 0 && ZALDETIABox.Show(CenterpointQuoteControlsResources.Strings.AreYouSureYouWantToDeleteTheSelectedItemS, CenterpointQuoteControlsResources.Strings.Delete, MessageBoxButtons.YesNo) == DialogResult.Yes)
            {
                //Loop through the selected relationships.
                foreach (ListViewItem oItem in listViewChild.SelectedItems)
                {
                    //Get relationship to delete.
                    QuoteRelationShip oQR = (QuoteRelationShip) oItem.Tag;
                    //Check if quote is open.
                    if( OnIsQuoteOpen(oQR.ChildID) == true)
                        ZALDETIABox.Show(CenterpointQuoteControlsResources.Strings.Quote + oQR.ChildQuoteNumber + CenterpointQuoteControlsResources.Strings.IsCurrentlyOpenCloseAnyQuotesThatYouWantToEditRelationshipsToAndTryAgain, CenterpointQuoteControlsResources.Strings.ErrorDeletingRelationship);
                    else
                        moQuote.ChildQuotes.Remove(oItem.Tag);
                }

                // The list is rebuilt and the dirty event raised after the loop, even when every
                // selected child was kept because its quote was open.
                LoadChildren();

                if(QuoteSetDirty != null)
                    QuoteSetDirty(false,moQuote);
            }
        }

        /// <summary>
        /// Also serves as the handler for EditRelatedQuote's event; returns false when no host has
        /// subscribed to IsQuoteOpen.
        /// </summary>
        public bool OnIsQuoteOpen(Guid gQuoteID)
        {
            if (IsQuoteOpen != null)
                return IsQuoteOpen(gQuoteID);
            return false;
        }
        #endregion
    }
}
