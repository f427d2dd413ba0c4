/*
 * Builds the address panels used in the selected-quote data view. SQDPanAddress lays out a column
 * of label and text box rows whose left edge scales with screen DPI. It can insert a third address
 * line and a lot line, checks required fields before a save, looks up a changed postal code, and
 * copies each edited field into any SQDPanPickupAddr panels registered through AddLink.
 * SQDPanPickupAddr adds a default-contact field kept in the quote header XML, and it reads and
 * writes the job address in the selected quote's client info. SQDPanClientShipAddr and
 * SQDPanClientBillAddr are read-only displays filled from the quote's shipping info or from the
 * client's billing record. Each subclass sets ReadOnly after the base constructor has run, then
 * calls InitializeComponent again so the field states and required-field labels match.
 */
#region Directory Namespace
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;
using System.Xml;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;

using ZALDETIA.GeneralUI.GeneralUIResources;
#endregion

namespace ZALDETIA.GeneralUI
{
	// Base class for quote and pickup address information panel.
	public class SQDPanAddress : SelectedQuoteData
	{
		#region Declarations
		protected TextBox txtName;
		protected Label lblName;

		protected TextBox txtAddr1;
		protected Label lblAddr1;
		protected TextBox txtAddr2;
		protected Label lblAddr2;
		/// <summary>
		/// txtAddr3 and lblAddr3 stay null unless the constructor is given ShowAddr3, and txtLot
		/// and lblLot stay null unless the lot row is included, so code touching them has to expect
		/// null.
		/// </summary>
		protected TextBox txtAddr3;
		protected Label lblAddr3;
		protected TextBox txtLot;
		protected Label lblLot;

		protected TextBox txtCity;
		protected Label lblCity;
		protected TextBox txtCounty;
		protected Label lblCounty;
		protected TextBox txtState;
		protected Label lblState;
		protected TextBox txtZip;
		protected Label lblZip;

		protected TextBox txtPhone;
		protected Label lblPhone;
		
		/// <summary>
		/// Holds the postal code last accepted, cleared or loaded. txtZip_Validating compares
		/// against it so a lookup runs only when the text has really changed.
		/// </summary>
		protected String sPreviousZip;
		/// <summary>
		/// Set once in the constructor and handed to ValidateZipcode for the postal-code lookup.
		/// </summary>
		protected clsApplicationObject m_oAppObject;

		/// <summary>
		/// Panels that mirror this panel's edits: every Leave handler and every postal lookup write
		/// into each of them. It is filled only through AddLink.
		/// </summary>
		protected List<SQDPanPickupAddr> alLinks;
		#endregion
		
		#region Constructor
        /// <summary>
        /// Defaults to no third address line and no lot row.
        /// </summary>
        public SQDPanAddress(clsApplicationObject oAppObject) : this(oAppObject, false, false)
        {
        }

        /// <summary>
        /// Third address line by choice, still no lot row.
        /// </summary>
        public SQDPanAddress(clsApplicationObject oAppObject, bool ShowAddr3)
            : this(oAppObject, ShowAddr3, false)
        {
        }

        public SQDPanAddress(clsApplicationObject oAppObject, bool ShowAddr3, bool CheckForLot)
        {
            //Get basic sizing info
            using (Graphics oGraphics = new Form().CreateGraphics())
            {
                // The lot row needs both the caller's request and the header configuration's
                // permission from CanShowLot; with CheckForLot false the configuration is not even
                // consulted.
                bool bIncludeLot = CheckForLot && CanShowLot(oAppObject);
                // Left edge of every text box, scaled from 117 pixels at 96 DPI. At 120 DPI this
                // is 117*120/96 = 146.25, which becomes 146. At 144 DPI it is 175.5, which
                // Convert.ToInt32 rounds to the even 176. Labels stay at x 3 and auto-size into
                // that gap.
                int iDesiredLabelWidth = Convert.ToInt32(117 * oGraphics.DpiY / 96);

                Size oFieldSize = new Size(678, 20);
                Size oLabelSize = new Size(35, 13); // Extra 1 on height to avoid text cut-off

                // Each label and then its text box take the next tab index, so tab order runs down
                // the column. For a panel with neither optional row, Name gets 0 and 1 and Phone
                // ends on 14 and 15.
                int iTabIndex = 0;			// Tab Index placeholder
                // Rows advance by 26 pixels, and each label sits 3 pixels below its text box top
                // so the text lines up. Without optional rows the text boxes land at 3, 29, 55,
                // 81, 107, 133, 159 and 185. With both the third address and lot rows, City moves
                // to 133 and Phone to 237.
                int iCurTop = 3;			// Position of last field placed
                string sLabelFormat = "{0}:";	// Label format

                #region Labels and textboxes for user form

                lblName = new Label();
                lblName.Anchor = (AnchorStyles.Top | AnchorStyles.Left);
                lblName.AutoSize = true;
                lblName.Location = new Point(3, iCurTop + 3);
                lblName.Name = "lblName";
                lblName.Size = oLabelSize;
                lblName.TabIndex = iTabIndex++;
                lblName.Text = string.Format(sLabelFormat, Strings.Name);

                txtName = new TextBox();
                txtName.Anchor = (AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right);
                txtName.Location = new Point(iDesiredLabelWidth, iCurTop);
                txtName.Name = "txtName";
                txtName.Size = oFieldSize;
                txtName.TabIndex = iTabIndex++;
                txtName.Leave += new System.EventHandler(txtName_Leave);
                iCurTop += 26;  // Assure adequate space for field

                lblAddr1 = new Label();
                lblAddr1.Anchor = (AnchorStyles.Top | AnchorStyles.Left);
                lblAddr1.AutoSize = true;
                lblAddr1.Location = new Point(3, iCurTop + 3);
                lblAddr1.Name = "lblAddr1";
                lblAddr1.Size = oLabelSize;
                lblAddr1.TabIndex = iTabIndex++;
                lblAddr1.Text = string.Format(sLabelFormat, Strings.Address1);

                txtAddr1 = new TextBox();
                txtAddr1.Anchor = (AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right);
                txtAddr1.Location = new Point(iDesiredLabelWidth, iCurTop);
                txtAddr1.Name = "txtAddr1";
                txtAddr1.Size = oFieldSize;
                txtAddr1.TabIndex = iTabIndex++;
                txtAddr1.Leave += new System.EventHandler(txtAddr1_Leave);
                iCurTop += 26;  // Assure adequate space for field

                lblAddr2 = new Label();
                lblAddr2.Anchor = (AnchorStyles.Top | AnchorStyles.Left);
                lblAddr2.AutoSize = true;
                lblAddr2.Location = new Point(3, iCurTop + 3);
                lblAddr2.Name = "lblAddr2";
                lblAddr2.Size = oLabelSize;
                lblAddr2.TabIndex = iTabIndex++;
                lblAddr2.Text = string.Format(sLabelFormat, Strings.Address2);

                txtAddr2 = new TextBox();
                txtAddr2.Anchor = (AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right);
                txtAddr2.Location = new Point(iDesiredLabelWidth, iCurTop);
                txtAddr2.Name = "txtAddr2";
                txtAddr2.Size = oFieldSize;
                txtAddr2.TabIndex = iTabIndex++;
                txtAddr2.Leave += new System.EventHandler(txtAddr2_Leave);
                iCurTop += 26;  // Assure adequate space for field

                #region Address 3 field is optional
                // Same condition as when the controls are added to the panel further down, so a
                // row that was not created is never added.
                if (ShowAddr3)
                {
                    lblAddr3 = new Label();
                    lblAddr3.Anchor = (AnchorStyles.Top | AnchorStyles.Left);
                    lblAddr3.AutoSize = true;
                    lblAddr3.Location = new Point(3, iCurTop + 3);
                    lblAddr3.Name = "lblAddr3";
                    lblAddr3.Size = new Size(57, 13);
                    lblAddr3.TabIndex = iTabIndex++;
                    lblAddr3.Text = string.Format(sLabelFormat, Strings.Address3);

                    txtAddr3 = new TextBox();
                    txtAddr3.Anchor = (AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right);
                    txtAddr3.Location = new Point(iDesiredLabelWidth, iCurTop);
                    txtAddr3.Name = "txtAddr3";
                    txtAddr3.Size = oFieldSize;
                    txtAddr3.TabIndex = iTabIndex++;
                    txtAddr3.Leave += new System.EventHandler(txtAddr3_Leave);

                    iCurTop += 26;  // Assure adequate space for field
                }
                #endregion

                #region Lot field is optional
                // Uses the combined flag, so the lot row appears only when requested and allowed
                // by configuration.
                if (bIncludeLot)
                {
                    lblLot = new Label();
                    lblLot.Anchor = (AnchorStyles.Top | AnchorStyles.Left);
                    lblLot.AutoSize = true;
                    lblLot.Location = new Point(3, iCurTop + 3);
                    lblLot.Name = "lblLot";
                    lblLot.Size = new Size(57, 13);
                    lblLot.TabIndex = iTabIndex++;
                    lblLot.Text = string.Format(sLabelFormat, Strings.Lot);

                    txtLot = new TextBox();
                    txtLot.Anchor = (AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right);
                    txtLot.Location = new Point(iDesiredLabelWidth, iCurTop);
                    txtLot.Name = "txtLot";
                    txtLot.Size = oFieldSize;
                    txtLot.TabIndex = iTabIndex++;
                    txtLot.Leave += new System.EventHandler(txtLot_Leave);

                    iCurTop += 26;  // Assure adequate space for field
                }
                #endregion

                lblCity = new Label();
                lblCity.Anchor = (AnchorStyles.Top | AnchorStyles.Left);
                lblCity.AutoSize = true;
                lblCity.Location = new Point(3, iCurTop + 3);
                lblCity.Name = "lblCity";
                lblCity.Size = oLabelSize;
                lblCity.TabIndex = iTabIndex++;
                lblCity.Text = string.Format(sLabelFormat, Strings.City);

                txtCity = new TextBox();
                txtCity.Anchor = (AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right);
                txtCity.Location = new Point(iDesiredLabelWidth, iCurTop);
                txtCity.Name = "txtCity";
                txtCity.Size = oFieldSize;
                txtCity.TabIndex = iTabIndex++;
                txtCity.Leave += new System.EventHandler(txtCity_Leave);
                iCurTop += 26;  // Assure adequate space for field

                lblCounty = new Label();
                lblCounty.Anchor = (AnchorStyles.Top | AnchorStyles.Left);
                lblCounty.AutoSize = true;
                lblCounty.Location = new Point(3, iCurTop + 3);
                lblCounty.Name = "lblCounty";
                lblCounty.Size = oLabelSize;
                lblCounty.TabIndex = iTabIndex++;
                lblCounty.Text = string.Format(sLabelFormat, Strings.County);

                txtCounty = new TextBox();
                txtCounty.Anchor = (AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right);
                txtCounty.Location = new Point(iDesiredLabelWidth, iCurTop);
                txtCounty.Name = "txtCounty";
                txtCounty.Size = oFieldSize;
                txtCounty.TabIndex = iTabIndex++;
                txtCounty.Leave += new System.EventHandler(txtCounty_Leave);
                iCurTop += 26;  // Assure adequate space for field

                lblState = new Label();
                lblState.Anchor = (AnchorStyles.Top | AnchorStyles.Left);
                lblState.AutoSize = true;
                lblState.Location = new Point(3, iCurTop + 3);
                lblState.Name = "lblState";
                lblState.Size = oLabelSize;
                lblState.TabIndex = iTabIndex++;
                lblState.Text = "State:";

                txtState = new TextBox();
                txtState.Anchor = (AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right);
                txtState.Location = new Point(iDesiredLabelWidth, iCurTop);
                txtState.Name = "txtState";
                txtState.Size = oFieldSize;
                txtState.TabIndex = iTabIndex++;
                txtState.Leave += new System.EventHandler(txtState_Leave);
                iCurTop += 26;  // Assure adequate space for field

                lblZip = new Label();
                lblZip.Anchor = (AnchorStyles.Top | AnchorStyles.Left);
                lblZip.AutoSize = true;
                lblZip.Location = new Point(3, iCurTop + 3);
                lblZip.Name = "lblZip";
                lblZip.Size = oLabelSize;
                lblZip.TabIndex = iTabIndex++;
                lblZip.Text = string.Format(sLabelFormat, Strings.PostalCode);

                txtZip = new TextBox();
                txtZip.Anchor = (AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right);
                txtZip.Location = new Point(iDesiredLabelWidth, iCurTop);
                txtZip.Name = "txtZip";
                txtZip.Size = oFieldSize;
                txtZip.TabIndex = iTabIndex++;
                // Validating runs after Leave when focus moves off the box, so txtZip_Leave first
                // copies the raw text to linked panels and a lookup result then overwrites it.
                txtZip.Validating += new System.ComponentModel.CancelEventHandler(txtZip_Validating);
                txtZip.Leave += new System.EventHandler(txtZip_Leave);
                iCurTop += 26;  // Assure adequate space for field

                lblPhone = new Label();
                lblPhone.Anchor = (AnchorStyles.Top | AnchorStyles.Left);
                lblPhone.AutoSize = true;
                lblPhone.Location = new Point(3, iCurTop + 3);
                lblPhone.Name = "lblPhone";
                lblPhone.Size = oLabelSize;
                lblPhone.TabIndex = iTabIndex++;
                lblPhone.Text = string.Format(sLabelFormat, Strings.Phone);

                txtPhone = new TextBox();
                txtPhone.Anchor = (AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right);
                txtPhone.Location = new Point(iDesiredLabelWidth, iCurTop);
                txtPhone.Name = "txtPhone";
                txtPhone.Size = oFieldSize;
                txtPhone.TabIndex = iTabIndex++;
                // Phone is the last row, so iCurTop is not advanced after it.
                txtPhone.Leave += new System.EventHandler(txtPhone_Leave);
                #endregion

                #region Initialize main panel
                m_oAppObject = oAppObject;
                // Starting empty means the first non-empty postal code typed differs from it and
                // triggers a lookup.
                sPreviousZip = "";

                // pDataField is the container the base class works with; each subclass renames it
                // after this constructor returns.
                pDataField = new Panel();
                pDataField.Name = "panelAddress";
                pDataField.Dock = DockStyle.Fill;
                pDataField.Controls.Add(lblName);
                pDataField.Controls.Add(txtName);

                pDataField.Controls.Add(lblAddr1);
                pDataField.Controls.Add(txtAddr1);
                pDataField.Controls.Add(lblAddr2);
                pDataField.Controls.Add(txtAddr2);

                if (ShowAddr3)
                {
                    pDataField.Controls.Add(lblAddr3);
                    pDataField.Controls.Add(txtAddr3);
                }

                if (bIncludeLot)
                {
                    pDataField.Controls.Add(lblLot);
                    pDataField.Controls.Add(txtLot);
                }

                pDataField.Controls.Add(lblCity);
                pDataField.Controls.Add(txtCity);
                pDataField.Controls.Add(lblCounty);
                pDataField.Controls.Add(txtCounty);
                pDataField.Controls.Add(lblState);
                pDataField.Controls.Add(txtState);
                pDataField.Controls.Add(lblZip);
                pDataField.Controls.Add(txtZip);
                pDataField.Controls.Add(lblPhone);
                pDataField.Controls.Add(txtPhone);

                // Fixed height, whichever optional rows were created.
                pDataField.Height = 300;

                alLinks = new List<SQDPanPickupAddr>();
                #endregion

                // Defaults for an editable, required, quote-level field; subclasses overwrite some
                // of them after this constructor returns.
                ReadOnly = false;
                Visible = true;
                AllowNull = false;
                InputWindow = null;
                Name = Strings.Address;
                Level = SelectedQuoteLevel.Quote;

                // Sets up label text and other basic actions.
                InitializeComponent();
            }
        }
        #endregion

		#region Methods

		#region Validation and other efficiency functions
		// Called to validate data before saving.
		public override bool ValidData(DataGridView oDGV, object oRestore, ref bool bMsgShown, bool bSaving)
		{
			// Nothing is checked when restoring a value, when the panel cannot be edited, or when
			// this is not an actual save.
			if (oRestore != null || ReadOnly || !bSaving)
			{
				return true;
			}

			// Set before the checks, so the caller sees it as true on every save that gets this
			// far, even when all required fields are filled.
			bMsgShown = true;
			string sResult = "";

			// The five required fields match the ones whose labels get an asterisk in
			// InitializeComponent. Each blank one adds its name and a newline, so with Name and
			// postal code blank the message lists those two names on separate lines.
			if (txtName.Text.Length == 0) sResult = sResult + Strings.Name + "\n";
			if (txtAddr1.Text.Length == 0) sResult = sResult + Strings.Address1 + "\n";
			if (txtCity.Text.Length == 0) sResult = sResult + Strings.City + "\n";
			if (txtState.Text.Length == 0) sResult = sResult + Strings.State + "\n";
			if (txtZip.Text.Length == 0) sResult = sResult + Strings.PostalCode + "\n";

			if (sResult.Length != 0)
			{
				ZALDETIABox.Show(Strings.RequiredDataFor + Name + ":\n" + sResult, Name, MessageBoxButtons.OK);
				return false;
			}

			return true;
		}

		// Read-only if no data is returned to the application, basically.
		public override void InitializeComponent()
		{
			base.InitializeComponent();
			DataFieldPanel.Visible = Visible;

			if (ReadOnly)
			{
				// If no application display it entirely read-only!
				txtName.ReadOnly = true;
				txtAddr1.ReadOnly = true;
				txtAddr2.ReadOnly = true;
				txtAddr3.ReadOnly = true;

				if ( txtLot != null )
				{
					txtLot.ReadOnly = true;
				}

				txtCity.ReadOnly = true;
				txtCounty.ReadOnly = true;
				txtState.ReadOnly = true;
				txtZip.ReadOnly = true;
				txtPhone.ReadOnly = true;

				lblName.Text = lblName.Text.Replace("*", "");
				lblAddr1.Text = lblAddr1.Text.Replace("*", "");
				lblCity.Text = lblCity.Text.Replace("*", "");
				lblState.Text = lblState.Text.Replace("*", "");
				lblZip.Text = lblZip.Text.Replace("*", "");
			}
			else
			{
				string sFormat = "*{0}: ";

				lblName.Text = string.Format(sFormat, Strings.Name);
				lblAddr1.Text = string.Format(sFormat, Strings.Address1);
				lblCity.Text = string.Format(sFormat, Strings.City);
				lblState.Text = string.Format(sFormat, Strings.State);
				lblZip.Text = string.Format(sFormat, Strings.PostalCode);
			}
		}
		#endregion

        /// <summary>
        /// Ensures that the lot setting from the header configuration is allowing display of the lot.
        /// The lot is shown when it is visible and the user is a manufacturer,
        /// or when it is visible to all users.
        /// </summary>
        private bool CanShowLot(clsApplicationObject AppObject)
        {
            BaseQuoteHeaderField oLotField;

            // Any missing link in the chain ends in false: no application object, no header
            // configuration, or no ShippingLot entry.
            if (AppObject != null
                && AppObject.AppConfig.baseQuoteHeaderConfiguration != null
                && AppObject.AppConfig.baseQuoteHeaderConfiguration.ConfigValues.TryGetValue("ShippingLot", out oLotField))
            {
                // && binds tighter than ||, so this reads (Visible and the user is a manufacturer)
                // or VisibleToAllUsers. A field visible to all users is shown even when Visible is
                // false.
                if (oLotField.Visible && AppObject.User.Manufacturer || oLotField.VisibleToAllUsers)
                    return true;
            }

            return false;
        }

		#region Links
		// Allows the headers to connect to data storage panels.
		public void AddLink(SQDPanPickupAddr panel)
		{
			// Duplicates are not checked; a panel added twice just receives every copy twice.
			alLinks.Add(panel);
		}
		#endregion

		#region Validation

		// Handles validating zipcode to prevent damage.
		private void txtZip_Validating(object sender, System.ComponentModel.CancelEventArgs e)
		{
			// Read-only panels skip the lookup entirely.
			if ( ! ReadOnly )
			{
				// Only a changed value is looked up, so tabbing through an unchanged postal code
				// does not overwrite city, state or county the user edited by hand.
				if (sPreviousZip != txtZip.Text)
				{
					// Copies of the current fields are passed by reference so ValidateZipcode can
					// rewrite them; nothing reaches the boxes unless it succeeds.
					String strZip = txtZip.Text;
					String strState = txtState.Text;
					String strCity = txtCity.Text;
					String strCounty = txtCounty.Text;
					String strLot = "";

					// An empty postal code skips the lookup and falls through, writing the
					// unchanged values back and pushing them to the linked panels.
					if (strZip.Length != 0)
					{
						if (! ValidateZipcode(ref strZip, ref strCity, ref strState, ref strCounty,
							ref strLot, Name, m_oAppObject))
						{
							// On a failed lookup the box is cleared, the empty value is recorded
							// so the next entry counts as a change, and focus is pulled back
							// instead of setting e.Cancel. The other fields and the linked panels
							// keep what they had.
							txtZip.Text = "";
							sPreviousZip = txtZip.Text;
							txtZip.Focus();
							return;
						}
					}
					// Writes back whatever ValidateZipcode returned for all four fields.
					txtZip.Text = strZip;
					txtState.Text = strState;
					txtCity.Text = strCity;
					txtCounty.Text = strCounty;

					// Update linked panels
					foreach (SQDPanPickupAddr oTarget in alLinks)
					{
						// Linked panels get the values by direct assignment, so their own handlers
						// are not involved.
						oTarget.txtZip.Text = strZip;
						oTarget.txtState.Text = strState;
						oTarget.txtCity.Text = strCity;
						oTarget.txtCounty.Text = strCounty;
					}

					// Recorded after the write so a later Validating with the same text does
					// nothing.
					sPreviousZip = txtZip.Text;
				}
			}
		}

		// Handles validating names to copy to all other related borders.
		private void txtName_Leave(object sender, System.EventArgs e)
		{
			// Copies the field into every linked panel as the user leaves it; with no links it
			// does nothing. The remaining Leave handlers follow the same pattern for one field
			// each.
			foreach (SQDPanPickupAddr oTarget in alLinks)
			{
				oTarget.txtName.Text = txtName.Text;
			}
		}

		// Handles validating addresses to copy to all other related borders.
		private void txtAddr1_Leave(object sender, System.EventArgs e)
		{
			foreach (SQDPanPickupAddr oTarget in alLinks)
			{
				oTarget.txtAddr1.Text = txtAddr1.Text;
			}
		}

		// Handles validating addresses to copy to all other related borders.
		private void txtAddr2_Leave(object sender, System.EventArgs e)
		{
			foreach (SQDPanPickupAddr oTarget in alLinks)
			{
				oTarget.txtAddr2.Text = txtAddr2.Text;
			}
		}

		// Handles validating addresses to copy to all other related borders.
		private void txtAddr3_Leave(object sender, System.EventArgs e)
		{
			foreach (SQDPanPickupAddr oTarget in alLinks)
			{
				// This handler is attached only when the third address row exists, so txtAddr3 is
				// set whenever it runs.
				oTarget.txtAddr3.Text = txtAddr3.Text;
			}
		}

		// Handles validating addresses to copy to all other related borders.
		private void txtLot_Leave(object sender, System.EventArgs e)
		{
			foreach (SQDPanPickupAddr oTarget in alLinks)
			{
				// Attached only when the lot row was created, so txtLot is set whenever this runs.
				oTarget.txtLot.Text = txtLot.Text;
			}
		}

		// Handles validating addresses to copy to all other related borders.
		private void txtCity_Leave(object sender, System.EventArgs e)
		{
			foreach (SQDPanPickupAddr oTarget in alLinks)
			{
				oTarget.txtCity.Text = txtCity.Text;
			}
		}

		// Handles validating addresses to copy to all other related borders.
		private void txtCounty_Leave(object sender, System.EventArgs e)
		{
			foreach (SQDPanPickupAddr oTarget in alLinks)
			{
				oTarget.txtCounty.Text = txtCounty.Text;
			}
		}

		// Handles validating addresses to copy to all other related borders.
		private void txtState_Leave(object sender, System.EventArgs e)
		{
			foreach (SQDPanPickupAddr oTarget in alLinks)
			{
				oTarget.txtState.Text = txtState.Text;
			}
		}

		// Handles validating addresses to copy to all other related borders.
		private void txtZip_Leave(object sender, System.EventArgs e)
		{
			foreach (SQDPanPickupAddr oTarget in alLinks)
			{
				// Runs before txtZip_Validating, so linked panels briefly hold the typed text
				// until a changed code has been looked up.
				oTarget.txtZip.Text = txtZip.Text;
			}
		}

		// Handles validating addresses to copy to all other related borders.
		private void txtPhone_Leave(object sender, System.EventArgs e)
		{
			foreach (SQDPanPickupAddr oTarget in alLinks)
			{
				oTarget.txtPhone.Text = txtPhone.Text;
			}
		}
		#endregion

		#endregion Methods
	}

	// Implements a pickup address panel for yse with the quote data panel.
	public class SQDPanPickupAddr : SQDPanAddress
	{
		#region Declarations
		/// <summary>
		/// Extra field outside the base layout; its value lives in the quote header XML, not in
		/// client info.
		/// </summary>
		protected TextBox txtContact;
		protected Label lblContact;
		#endregion

		#region Constructor
		// Constructor to define names and save basic system structure.
		public SQDPanPickupAddr(clsApplicationObject oAppObject) : base(oAppObject)
		{
			txtContact = new TextBox();
			txtContact.Anchor = (AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right);
			// Placed in fixed pixels just below the phone row, which sits at 185 because this
			// panel has neither optional row. x 117 is the text box column at 96 DPI.
			txtContact.Location = new Point(117, 208);
			txtContact.Name = "txtContact";
			txtContact.Size = new Size(678, 20);
			// Tab indexes continue after the base panel's last pair, Phone at 14 and 15.
			txtContact.TabIndex = 16;

			// Address labels
			lblContact = new Label();
			lblContact.Anchor = (AnchorStyles.Top | AnchorStyles.Left);
			lblContact.AutoSize = true;
			lblContact.Location = new Point(3, 211);
			lblContact.Name = "lblContact";
			lblContact.Size = new Size(41, 13);
			lblContact.TabIndex = 17;
			lblContact.Text = "Default contact:";

			// Renames the container the base constructor created.
			pDataField.Name = "panelPickup";

			pDataField.Controls.Add(lblContact);
			pDataField.Controls.Add(txtContact);

			ReadOnly = false;
			Visible = true;
			AllowNull = false;
			InputWindow = null;
			// Name is the title used in the required-data message and passed to the postal lookup.
			Name = Strings.PickUpAddress;
			Level = SelectedQuoteLevel.Quote;
			InitializeComponent();
		}
		#endregion

		#region Methods
		// Loads data into the panel.
		public override void LoadData(DataGridView oDGV, clsQuotation oUnselQuote, clsQuotation oSelQuote)
		{
			// Display contact info
			if(oSelQuote.QuoteHeader.QuoteHeaderXML != null && oSelQuote.QuoteHeader.QuoteHeaderXML.Length > 0)
			{
				// An empty or null header, or a header without the DefaultContact node, leaves the
				// contact blank.
				System.Xml.XmlDocument xdQuoteHeader = new System.Xml.XmlDocument();
				// LoadXml throws on malformed header XML, and nothing in this method catches it.
				xdQuoteHeader.LoadXml(oSelQuote.QuoteHeader.QuoteHeaderXML);
			
				System.Xml.XmlNode xmlDefaultContact = xdQuoteHeader.SelectSingleNode("//QuoteHeaderData/QuoteHeader/DefaultContact");
				if ( xmlDefaultContact != null )
				{
					txtContact.Text = xmlDefaultContact.InnerText;
				}
				else
				{
					txtContact.Text = "";
				}
			}
			else
			{
				txtContact.Text = "";
			}

			try
			{
				// The contact text is also put on the grid's columnContactInfo column tag. Any
				// exception here, such as a missing column, is swallowed.
				oDGV.Columns["columnContactInfo"].Tag = txtContact.Text;
			}
			catch {}

			// Display address info
			txtName.Text = oSelQuote.clientinfo.JobName;
			// The address boxes are filled from the job fields of the selected quote's client
			// info. This panel has no third address line.
			txtAddr1.Text = oSelQuote.clientinfo.JobAddress;
			txtAddr2.Text = oSelQuote.clientinfo.JobAddress2;
			// This panel is built without the lot row, so txtLot is null here and the lot value is
			// skipped.
			if (txtLot != null) txtLot.Text = oSelQuote.clientinfo.JobLot;
			txtCity.Text = oSelQuote.clientinfo.JobCity;
			txtCounty.Text = oSelQuote.clientinfo.JobCounty;
			txtState.Text = oSelQuote.clientinfo.JobState;
			txtZip.Text = oSelQuote.clientinfo.JobZip;
			txtPhone.Text = oSelQuote.clientinfo.JobPhone;
			// Matching sPreviousZip to the loaded code keeps txtZip_Validating from looking it up
			// again when the user tabs through.
			sPreviousZip = txtZip.Text;
		}

		// Ovveride so that we can include the default contact when saving.
		public override void SaveData(clsQuotation oUnselQuote, clsQuotation oSelQuote)
		{
			// SAVE THE CONTACT INFO
			if(oSelQuote.QuoteHeader.QuoteHeaderXML != null && oSelQuote.QuoteHeader.QuoteHeaderXML.Length > 0)
			{
				// Rebuilds the DefaultContact element under QuoteHeader with the current contact
				// text; with an empty or null header, the contact is not saved at all.
				XmlDocument xdQuoteHeader = new XmlDocument();
				xdQuoteHeader.LoadXml(oSelQuote.QuoteHeader.QuoteHeaderXML);

				// Refresh Default Contact field from SQD
				XmlNode xmlEditing = xdQuoteHeader.SelectSingleNode("//QuoteHeaderData/QuoteHeader");
				XmlNode xmlDefaultContact = xdQuoteHeader.CreateNode(XmlNodeType.Element, "DefaultContact", "");
				xmlDefaultContact.InnerText = txtContact.Text;

				// If QuoteHeader is absent, the contact is not stored, but the document is still
				// written back.
				if (xmlEditing != null)
				{
					// Replacing rather than appending keeps a single DefaultContact element across
					// repeated saves.
					XmlNode oldNode = xmlEditing.SelectSingleNode("DefaultContact");
					if ( oldNode == null )
					{
						xmlEditing.AppendChild(xmlDefaultContact);
					}
					else
					{
						xmlEditing.ReplaceChild(xmlDefaultContact, oldNode);
					}
				}

				// The header is stored as the reserialized document. Because it was loaded without
				// PreserveWhitespace, insignificant whitespace from the original text is dropped.
				oSelQuote.QuoteHeader.QuoteHeaderXML = xdQuoteHeader.OuterXml;
			}

			// SAVE THE ADDRESS INFO
			ClientsStruct oDefClientInfo = new ClientsStruct();
			// Takes a copy of the unselected quote's client info by a serialization round trip
			// before the selected quote's job fields are written. With no unselected quote, the
			// empty struct is simply left unused.
			if ((oUnselQuote != null)) oDefClientInfo.LoadSerialization(oUnselQuote.clientinfo.GetSerialization());
			oSelQuote.clientinfo.JobName = txtName.Text;
			oSelQuote.clientinfo.JobAddress = txtAddr1.Text;
			oSelQuote.clientinfo.JobAddress2 = txtAddr2.Text;
			if (txtLot != null) oSelQuote.clientinfo.JobLot = txtLot.Text;
			oSelQuote.clientinfo.JobCity = txtCity.Text;
			oSelQuote.clientinfo.JobCounty = txtCounty.Text;
			oSelQuote.clientinfo.JobState = txtState.Text;
			oSelQuote.clientinfo.JobZip = txtZip.Text;
			oSelQuote.clientinfo.JobPhone = txtPhone.Text;
			// The unselected quote receives that earlier copy. Even if both quotes referred to the
			// same client info object, the job fields just written would not appear in it.
			if ((oUnselQuote != null)) oUnselQuote.clientinfo = oDefClientInfo;
		}

		// Called to validate data before saving
		public override bool ValidData(DataGridView table, Object oRestore, ref bool bMsgShown, bool bSaving)
		{
			try
			{
				// Tags the grid column with the current contact before the base checks, so it is
				// set even when the base returns early or reports missing fields; exceptions such
				// as a missing column are ignored.
				table.Columns["columnContactInfo"].Tag = txtContact.Text;
			}
			catch {}

			return base.ValidData(table, oRestore, ref bMsgShown, bSaving);
		}
		#endregion Methods
	}

	// Sets up the client shipping address panel with everything the base
	// class needs to work.
	public class SQDPanClientShipAddr : SQDPanAddress
	{
		#region Declarations
		private IDataAccess.IDataAccess m_DA;
		#endregion

		#region Constructor
		// Constructor to define names and save basic system structure.
		public SQDPanClientShipAddr(clsApplicationObject oAppObject, String Name)
				: base(oAppObject, true, true)
		{
			m_DA = oAppObject.DataAccess;

			pDataField.Name = "panelClientShipAddr";
			// Read-only and nullable. InitializeComponent is called again because the base
			// constructor ran it while ReadOnly was still false; this second run locks the boxes
			// and drops the required-field asterisks.
			ReadOnly = true;
			Visible = true;
			AllowNull = true;
			InputWindow = null;
			this.Name = Name;
			Level = SelectedQuoteLevel.Quote;
			InitializeComponent();
		}
		#endregion

		#region Methods
		// Loads data into the panel.
		public override void LoadData(clsQuotation oUnselQuote, clsQuotation oSelQuote)
		{
			// Everything comes from the quote's shipping info.
			txtName.Text = oSelQuote.quoteShippingInfo.Name;
			txtAddr1.Text = oSelQuote.quoteShippingInfo.Address1;
			txtAddr2.Text = oSelQuote.quoteShippingInfo.Address2;
			txtAddr3.Text = oSelQuote.quoteShippingInfo.Address3;

			// The lot box exists only when the header configuration allowed it, hence the null
			// check.
			if ( txtLot != null ) 
			{
                txtLot.Text = oSelQuote.quoteShippingInfo.Lot;
			}

			txtCity.Text = oSelQuote.quoteShippingInfo.City;
			txtCounty.Text = oSelQuote.quoteShippingInfo.County;
			txtState.Text = oSelQuote.quoteShippingInfo.State;
			txtZip.Text = oSelQuote.quoteShippingInfo.PostalCode;
			txtPhone.Text = oSelQuote.quoteShippingInfo.Phone;
		}
		#endregion Methods
	}

	// Sets up the client billing address panel with everything the base
	// class needs to work.
	public class SQDPanClientBillAddr : SQDPanAddress
	{
		#region Declarations
		private IDataAccess.IDataAccess m_DA;
		#endregion

		#region Constructors
		// Constructor to define names and save basic system structure.
		public SQDPanClientBillAddr(clsApplicationObject oAppObject, String Name)
				: base(oAppObject, true)
		{
			m_DA = oAppObject.DataAccess;

			pDataField.Name = "panelClientBillAddr";
			// Same read-only setup as the shipping panel. This panel has a third address line but
			// never a lot row, since CheckForLot defaults to false.
			ReadOnly = true;
			Visible = true;
			AllowNull = true;
			InputWindow = null;
			this.Name = Name;
			Level = SelectedQuoteLevel.Quote;
			InitializeComponent();
		}
		#endregion

		#region Methods
		// Loads data into the panel.
		public override void LoadData(clsQuotation oUnselQuote, clsQuotation oSelQuote)
		{
			// A quote without a client, or a client with no billing record, leaves the boxes
			// holding whatever they showed before.
			if (oSelQuote.ClientID != Guid.Empty)
			{
				// Billing comes from the data access layer, not from the quote.
				Clients oClient = m_DA.GetClientBilling(oSelQuote.ClientID);
				if (oClient != null)
				{
					txtName.Text = oClient.BillName;
					txtAddr1.Text = oClient.BillAddress1;
					txtAddr2.Text = oClient.BillAddress2;
					txtAddr3.Text = oClient.BillAddress3;
					txtCity.Text = oClient.BillCity;
					txtCounty.Text = oClient.BillCounty;
					txtState.Text = oClient.BillState;
					txtZip.Text = oClient.BillZip;
					txtPhone.Text = oClient.BillPhone;
				}
			}
		}
		#endregion Methods
	}
}
