/*
 * Shows a modal form for choosing one related quote, as either the parent or the child of the
 * quote being edited, and writes that choice and a comment into the QuoteRelationShip passed in.
 * The quote number is typed or picked through the search dialog opened by butFindQuote_Click,
 * which fills oQrs and then refreshes the text box through LoadData. On OK, SaveData runs
 * ValidData. ValidData turns the typed number back into an ID and rejects unknown, self-related,
 * duplicate, open or cycle-forming quotes. Only after that are the comment and number copied into
 * oQrs and the form closed with OK, so callers then read the result through
 * QuoteRelationShipObject.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Windows.Forms;

using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.GeneralUI;

namespace WeltaRia
{
	public class EditRelatedQuote : System.Windows.Forms.Form
	{
		private System.Windows.Forms.HelpProvider hpHelpProvider;
		private const string HELP_FILE_NAME = "CenterPoint.chm";  //name of the Help file
        private const string HELP_FILE_TOPIC = @"CenterPoint/The_Quote_Header/Related_Quote_Form.htm";  //html file of the specific topic of the screen

		/// <summary>
		/// The relationship being edited: ValidData writes its ParentID or ChildID, and SaveData
		/// writes its comment and quote number.
		/// </summary>
		private QuoteRelationShip oQrs;
		/// <summary>
		/// True when the chosen quote becomes the parent side of oQrs and false when it becomes the
		/// child side; every read and write in this form picks the Parent or Child fields from this
		/// flag.
		/// </summary>
		private bool bAddingParent;
		/// <summary>
		/// True when an existing relationship is changed; ValidData then tolerates one duplicate,
		/// checks for parent and child swaps, and skips the overlap test.
		/// </summary>
		private bool bisEdit;
		private clsApplicationObject oAppObject;
		private ZALDETIA.IDataAccess.IDataAccess oDataAccess;
		/// <summary>
		/// The quote whose ParentQuotes and ChildQuotes lists are checked for duplicates and used
		/// as the start of the connected-quote search.
		/// </summary>
		private clsQuotation oQuote;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.TextBox textQuoteNumber;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.TextBox textComment;
		private System.Windows.Forms.Button butCancel;
		private System.Windows.Forms.Button butOK;
		private System.Windows.Forms.Button butFindQuote;
		private System.ComponentModel.Container components = null;

        /// <summary>
        /// ValidData calls this with the ID of the typed quote; a true result makes validation fail
        /// with the is-open message.
        /// </summary>
        public static event OnIsQuoteOpenHandler IsQuoteOpen;
        public delegate bool OnIsQuoteOpenHandler(Guid gQuoteID);

		public EditRelatedQuote(ref QuoteRelationShip qrs, bool AddingParent, clsApplicationObject AppObject, clsQuotation Quote, bool isEdit)
		{
			InitializeComponent();

			hpHelpProvider = new HelpProvider();

			this.HelpButton = true;
			hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
			hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
			hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
			hpHelpProvider.SetShowHelp(this, true);

			oQrs = qrs;
			bAddingParent = AddingParent;
			oAppObject = AppObject;
			oQuote = Quote;
			bisEdit = isEdit;
			// Manufacturer users work against the remote SQL store and others against the local
			// one; butFindQuote_Click makes the same choice for the search form.
			if(oAppObject.User.Manufacturer)
				oDataAccess = oAppObject.RemoteDataAccessSQL;
			else
				oDataAccess = oAppObject.LocalDataAccess;

			// A missing or unreadable icon file leaves the default form icon, because the empty
			// catch swallows load errors.
			if(File.Exists(oAppObject.AppConfig.ApplicationIcon))
			{
				try
				{
					System.Drawing.Icon Icon = new System.Drawing.Icon(oAppObject.AppConfig.ApplicationIcon);
					this.Icon = Icon;
				}
				catch
				{}
			}


			//update string literals
			this.Text = string.Format(this.Text,AppObject.AppConfig.SystemNameRetailQuoteSingularCaps);
			// The designer texts act as format strings with the configured singular quote name as
			// their argument, so these calls must run after InitializeComponent has set the texts.
			label1.Text = string.Format(label1.Text,AppObject.AppConfig.SystemNameRetailQuoteSingularCaps);
			butFindQuote.Text = string.Format(butFindQuote.Text,AppObject.AppConfig.SystemNameRetailQuoteSingularCaps);

		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		public QuoteRelationShip QuoteRelationShipObject
		{
			get
			{
				return oQrs;
			}
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(EditRelatedQuote));
            this.textQuoteNumber = new System.Windows.Forms.TextBox();
            this.label1 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.textComment = new System.Windows.Forms.TextBox();
            this.butCancel = new System.Windows.Forms.Button();
            this.butOK = new System.Windows.Forms.Button();
            this.butFindQuote = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // textQuoteNumber
            // 
            resources.ApplyResources(this.textQuoteNumber, "textQuoteNumber");
            this.textQuoteNumber.Name = "textQuoteNumber";
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // textComment
            // 
            resources.ApplyResources(this.textComment, "textComment");
            this.textComment.Name = "textComment";
            // 
            // butCancel
            // 
            this.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            resources.ApplyResources(this.butCancel, "butCancel");
            this.butCancel.Name = "butCancel";
            // 
            // butOK
            // 
            resources.ApplyResources(this.butOK, "butOK");
            this.butOK.Name = "butOK";
            this.butOK.Click += new System.EventHandler(this.butOK_Click);
            // 
            // butFindQuote
            // 
            resources.ApplyResources(this.butFindQuote, "butFindQuote");
            this.butFindQuote.Name = "butFindQuote";
            this.butFindQuote.Click += new System.EventHandler(this.butFindQuote_Click);
            // 
            // EditRelatedQuote
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.butFindQuote);
            this.Controls.Add(this.butOK);
            this.Controls.Add(this.butCancel);
            this.Controls.Add(this.textComment);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.textQuoteNumber);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "EditRelatedQuote";
            this.Load += new System.EventHandler(this.EditRelatedQuote_Load);
            this.ResumeLayout(false);
            this.PerformLayout();
        }
		#endregion

		/// <summary>
		/// Only the first quote returned by the search is used, and its ID and looked-up number go
		/// to the side chosen by bAddingParent. Cancelling the search or getting no quotes back
		/// leaves oQrs and the text box unchanged.
		/// </summary>
		private void butFindQuote_Click(object sender, System.EventArgs e)
		{
			FormQuoteSearch FindQuote;
			if(oAppObject.User.Manufacturer)
				FindQuote = new FormQuoteSearch(oAppObject.RemoteDataAccessSQL,oAppObject,oAppObject.User.Manufacturer,false,false,false,false);
			else
				FindQuote = new FormQuoteSearch(oAppObject.LocalDataAccess,oAppObject,oAppObject.User.Manufacturer,false,false,false,false);

			if(FindQuote.ShowDialog(this) == DialogResult.OK)
			{
				QuoteArchiveBaseList QuoteGuids = FindQuote.QuoteGuids;
				if(QuoteGuids != null && QuoteGuids.Count > 0)
				{
					if(this.bAddingParent)
					{
						oQrs.ParentID = QuoteGuids[0].QuoteID;
						oQrs.ParentQuoteNumber = oDataAccess.GetQuoteNumber(QuoteGuids[0].QuoteID);
					}
					else
					{
						oQrs.ChildID = QuoteGuids[0].QuoteID;
						oQrs.ChildQuoteNumber = oDataAccess.GetQuoteNumber(QuoteGuids[0].QuoteID);
					}

					// LoadData copies the new number into textQuoteNumber, and ValidData later
					// derives the ID again from that text, so any edit made to the text after
					// searching wins over the searched ID.
					LoadData();
				}
			}
		}

		private void EditRelatedQuote_Load(object sender, System.EventArgs e)
		{
			this.LoadData();
		}

		private void LoadData()
		{
			this.textComment.Text = oQrs.Comment;
			if(this.bAddingParent)
			{
				this.textQuoteNumber.Text = oQrs.ParentQuoteNumber;
			}
			else
			{
				this.textQuoteNumber.Text = oQrs.ChildQuoteNumber;
			}

		}

		/// <summary>
		/// Setting DialogResult closes the modal form with OK; when validation fails, the form
		/// stays open after ValidData has shown its message.
		/// </summary>
		private void butOK_Click(object sender, System.EventArgs e)
		{
			if(this.SaveData())
				this.DialogResult = DialogResult.OK;
		}

		/// <summary>
		/// Comment and number reach oQrs only after ValidData passes, although ValidData may
		/// already have set ParentID or ChildID from the typed number even when it returns false.
		/// </summary>
		private bool SaveData()
		{
			bool SaveOK = false;

			if(this.ValidData())
			{
				this.oQrs.Comment = this.textComment.Text;
				if(this.bAddingParent)
				{
					this.oQrs.ParentQuoteNumber = this.textQuoteNumber.Text;
				}
				else
				{
					this.oQrs.ChildQuoteNumber = this.textQuoteNumber.Text;
				}
				SaveOK = true;

			}
			return SaveOK;
		}

		/// <summary>
		/// Runs every check in turn and keeps only the last message assigned to strError, so a
		/// later failing check replaces an earlier one's text. Any message makes the result false
		/// and is shown in a ZALDETIABox.
		/// </summary>
		private bool ValidData()
		{
			bool bValidDataReturn = true;
			string strError = null;

			// A known number resolves to an ID stored on the chosen side of oQrs. An unknown
			// number leaves both IDs as they were, and the comparison below then uses those older
			// values.
			if(!this.oDataAccess.QuoteExists(this.textQuoteNumber.Text))
			{
				strError = WeltaRia.CenterpointQuoteControlsResources.Strings.CannotFindQuote + this.textQuoteNumber.Text;
			}
			else if(this.bAddingParent)
			{
				this.oQrs.ParentID =  oDataAccess.GetQuoteID(textQuoteNumber.Text);
			}
			else
			{
				this.oQrs.ChildID = oDataAccess.GetQuoteID(textQuoteNumber.Text);
			}

			// Rejects a quote related to itself, that is, a parent and a child that resolve to the
			// same ID.
			if(this.oQrs.ChildID == this.oQrs.ParentID)
			{
				strError = WeltaRia.CenterpointQuoteControlsResources.Strings.ChildAndParentCannotBeTheSame;
			}

			// Make sure there are no duplicates
			if(!bisEdit)
			{
				if(bAddingParent)
				{
					foreach(QuoteRelationShip ps in oQuote.ParentQuotes)
					{
						if(ps.ParentID == oQrs.ParentID)
						{
							strError = WeltaRia.CenterpointQuoteControlsResources.Strings.Quote + oQrs.ParentQuoteNumber + WeltaRia.CenterpointQuoteControlsResources.Strings.HasAlreadyBeenAdded;
						}
					}
				}
				else
				{
					foreach(QuoteRelationShip childs in oQuote.ChildQuotes)
					{
						if(childs.ChildID == oQrs.ChildID)
						{
							strError = WeltaRia.CenterpointQuoteControlsResources.Strings.Quote + oQrs.ChildQuoteNumber + WeltaRia.CenterpointQuoteControlsResources.Strings.HasAlreadyBeenAdded;
						}
					}
				}
			}

			// If we are editing, we need to make sure that a child is not going to be a parent
			// and that a parent is not going to be a child.
			if(this.bisEdit)
			{
				if(bAddingParent)
				{
					foreach(QuoteRelationShip childs in oQuote.ChildQuotes)
					{
						if(childs.ChildID == oQrs.ParentID)
						{
							strError = WeltaRia.CenterpointQuoteControlsResources.Strings.Quote + this.textQuoteNumber.Text + WeltaRia.CenterpointQuoteControlsResources.Strings.HasAlreadyBeenAddedAsAChild;
						}
					}
				}
				else
				{
					foreach(QuoteRelationShip ps in oQuote.ParentQuotes)
					{
						if(ps.ParentID == oQrs.ChildID)
						{
							strError = WeltaRia.CenterpointQuoteControlsResources.Strings.Quote + this.textQuoteNumber.Text + WeltaRia.CenterpointQuoteControlsResources.Strings.HasAlreadyBeenAddedAsAParent;
						}
					}
				}
			}

			// When editing, one entry with the same ID is tolerated and only two or more count as
			// a duplicate; for example, ChildQuotes holding X twice for child X gives iNumOfDups 2
			// and an error.
			if(this.bisEdit)
			{
				int iNumOfDups = 0;
				if(bAddingParent)
				{
					foreach(QuoteRelationShip ps in oQuote.ParentQuotes)
					{
						if(ps.ParentID == oQrs.ParentID)
						{
							iNumOfDups++;
						}
					}
				}
				else
				{
					foreach(QuoteRelationShip childs in oQuote.ChildQuotes)
					{
						if(childs.ChildID == oQrs.ChildID)
						{
							iNumOfDups++;
						}
					}
				}
				if(iNumOfDups > 1)
				{
					strError = WeltaRia.CenterpointQuoteControlsResources.Strings.Quote + this.textQuoteNumber.Text + WeltaRia.CenterpointQuoteControlsResources.Strings.HasAlreadyBeenAdded;
				}
			}

			// Runs even after an earlier failure, using a fresh ID lookup of the typed number, so
			// its message can replace one set before it.
			if(IsQuoteOpen(oDataAccess.GetQuoteID(textQuoteNumber.Text)))
			{
				strError = WeltaRia.CenterpointQuoteControlsResources.Strings.Quote + textQuoteNumber.Text + WeltaRia.CenterpointQuoteControlsResources.Strings.IsCurrentlyOpenCloseAnyQuotesThatYouWantToMakeRelationshipsToAndTryAgain;
			}

			/*
			 * The following iterates through the possible results from the new relationship being added.
			 * The ChildIDs and ParentIDs will be added until there are no more values within the found collection.
			 * Once that is completed, the New Added QuoteID is then verified against the collection of all child and parent ids.
			 * If value has been found, we throw an error message (for Children and Parents Only)
			 */
			if(strError == null)
			{
				// alIDs gathers the current quote, its direct children and parents, and every
				// quote reachable from them through stored relationships in either direction.
				// Passing the current quote as the previous ID keeps each walk from stepping
				// straight back to it.
				List<Guid> alIDs = new List<Guid>();
				alIDs.Add(oQuote.QuotationID); //Add Current Quote That we are working on
				foreach(QuoteRelationShip qrsChild in oQuote.ChildQuotes)
				{
					alIDs.Add(qrsChild.ChildID);
					this.FindParentQuotes(ref alIDs, qrsChild.ChildID, oQuote.QuotationID);
					this.FindChildQuotes(ref alIDs, qrsChild.ChildID, oQuote.QuotationID);
				}
				foreach(QuoteRelationShip qrsParent in oQuote.ParentQuotes)
				{
					alIDs.Add(qrsParent.ParentID);
					this.FindParentQuotes(ref alIDs, qrsParent.ParentID, oQuote.QuotationID);
					this.FindChildQuotes(ref alIDs, qrsParent.ParentID, oQuote.QuotationID);
				}

				/*
				 * Get the New Quote ID to Test for
				 */
				Guid gQuoteIDToTestFor;

				if(bAddingParent)
					gQuoteIDToTestFor = oQrs.ParentID;
				else
					gQuoteIDToTestFor = oQrs.ChildID;

				/*
				 * Test the New Quote ID to see if it exists in the Found 
				 */
				List<Guid> alNewGUIDS = new List<Guid>();
				// alNewGUIDS gathers the new quote and everything reachable from it in the same
				// way. An ID found in both lists means the new link would join quotes that are
				// already connected; for example, a stored child C of the current quote's child B,
				// added as a parent, appears in both.
				alNewGUIDS.Add(gQuoteIDToTestFor);
				this.FindParentQuotes(ref alNewGUIDS,gQuoteIDToTestFor,gQuoteIDToTestFor);
				this.FindChildQuotes(ref alNewGUIDS,gQuoteIDToTestFor,gQuoteIDToTestFor);

				// Only a new relationship is tested for overlap; when editing, the two lists are
				// built but not compared.
				if(!bisEdit)
				{
					foreach (Guid gOriginal in alIDs)
					{
						foreach (Guid gTest in alNewGUIDS)
						{
							if (gOriginal == gTest)
							{
								bValidDataReturn = false;
								strError = WeltaRia.CenterpointQuoteControlsResources.Strings.TheRelationshipRequestedIsNotAllowedForQuote + this.textQuoteNumber.Text + ".";
							}
						}
					}
				}
			}


			if(strError != null)
			{
				bValidDataReturn = false;
				ZALDETIABox.Show(strError, WeltaRia.CenterpointQuoteControlsResources.Strings.Error);
			}


			return bValidDataReturn;
		}

		/// <summary>
		/// Start Here, Get all the Child Quotes Associated with the Parent(s) of the Current Quote
		/// </summary>
		/// <param name="gCurrentID">Next ID to Run Through the New A Parent Algrithim</param>
		/// <param name="gPreviousID">Follows Previous ID (Not Gone Through the Algrithim Yet)</param>
		private void FindParentQuotes(ref List<Guid> alIDs, Guid gCurrentID, Guid gPreviousID)
		{
			foreach(QuoteRelationShip ParentRelationship in oDataAccess.LoadParentQuotes(gCurrentID))
			{
				if(ParentRelationship.ParentID != gPreviousID && ParentRelationship.ParentID != gCurrentID && !alIDs.Contains(ParentRelationship.ParentID))
				{
					alIDs.Add(ParentRelationship.ParentID);
					this.FindParentQuotes(ref alIDs, ParentRelationship.ParentID, gCurrentID);
					this.FindChildQuotes(ref alIDs, ParentRelationship.ParentID, gCurrentID);
				}
			}
		}


		/// <summary>
		/// Mirror of FindParentQuotes over the stored child relationships; the two call each other,
		/// so together they collect every quote connected to the start in both directions.
		/// </summary>
		private void FindChildQuotes(ref List<Guid> alIDs, Guid gCurrentID, Guid gPreviousID)
		{
			foreach(QuoteRelationShip ChildRelationship in oDataAccess.LoadChildQuotes(gCurrentID))
			{
				if(ChildRelationship.ChildID != gPreviousID && ChildRelationship.ChildID != gCurrentID && !alIDs.Contains(ChildRelationship.ChildID))
				{
					alIDs.Add(ChildRelationship.ChildID);
					this.FindParentQuotes(ref alIDs, ChildRelationship.ChildID, gCurrentID);
					this.FindChildQuotes(ref alIDs, ChildRelationship.ChildID, gCurrentID);
				}
			}
		}
	}
}
