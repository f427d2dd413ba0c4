/*
 * A WinForms control that shows the backer of the shared stained-glass object, and optionally a
 * secondary backer, as editable categories in a property grid. Initialize must run first: it
 * copies the shared model, renderer and data-access objects from SGHelper and then calls Reload,
 * which rebuilds the grid from the model. Button rows in the grid reach OnButtonClick, which picks
 * catalogue parts, adds or removes the secondary backer and renames the backer's first layer.
 * CheckPartNumber matches stored part numbers against the catalogue and records a failed primary
 * match in bIsInvalid.
 */
using System;
using System.Drawing;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using WeltaRia;
using WeltaRia.Data;
using DorroTo.RenderControl;
using DorroTo.RenderControl.Primes;
using DorroTo.PropControl;

namespace WeltaRia.DEC
{
	/// <summary>
    /// Backer Usercontrol.  
    /// Backer is a child of a decorative panel.
	/// </summary>
	public class SGBacker : System.Windows.Forms.UserControl
	{
        /// <summary>
        /// Raised, after a part is picked in the selection dialog and accepted, once the backer's
        /// fields and layer name have been updated.
        /// </summary>
        public delegate void OnBackerPartNumberChanged();
        public delegate void OnUpdateStatus(string status);
        /// <summary>
        /// Both events are invoked without a null check, so a handler must be attached before
        /// Initialize, CheckPartNumber or any grid click runs.
        /// </summary>
        public event OnBackerPartNumberChanged BackerPartNumberChanged;
        public event OnUpdateStatus UpdateStatus;

		private System.ComponentModel.Container components = null;


		/// <summary>
		/// These three stay null until Initialize copies them from SGHelper, so Reload and
		/// CheckPartNumber depend on Initialize having run first.
		/// </summary>
		private WeltaRia.AStainedGlass oSG;
		private DorroTo.RenderControl.RenderControl oRD;
        private WeltaRia.Data.IDataAccess oDA;

        private System.Windows.Forms.Panel pnlBacker;
        private DorroTo.PropControl.PropControl propControlBacker;

        /// <summary>
        /// ID of the grid category that currently holds either the "Add Backer2" row or the
        /// secondary backer with its "Remove Backer2" row; AddBacker2 and the remove handler delete
        /// this category before building its replacement.
        /// </summary>
        private Guid oAddBacker2ID;

        /// <summary>
        /// Copied from the configuration's AllowSecondaryBacker on each Reload that finds a backer;
        /// it decides whether any secondary-backer category is built.
        /// </summary>
        private bool bShowSecondaryBackerOption;

        public bool ShowSecondaryBackerOption
        {
            get
            {
                return this.bShowSecondaryBackerOption;
            }
            protected set
            {
                if (this.bShowSecondaryBackerOption != value)
                {
                    this.bShowSecondaryBackerOption = value;
                }
            }
        }
        /// <summary>
        /// True when the primary backer's part number failed a catalogue check. Initialize and a
        /// dialog pick that matches the primary reset it to false, and CheckPartNumber returns it.
        /// </summary>
        public bool bIsInvalid;
        /// <summary>
        /// Display units taken from SGHelper in Initialize, with inch and square inch passed as the
        /// defaults, and used for the perimeter and area rows.
        /// </summary>
        public SGHelper.Unit eLengthUnit;
        private System.Windows.Forms.TabControl tcBacker;
        private System.Windows.Forms.TabPage tpBacker;
        private System.Windows.Forms.ColorDialog colorDialog1;
        public SGHelper.Unit eAreaUnit;

        /// <summary>
        /// Only builds the child controls; nothing is loaded until Initialize is called.
        /// </summary>
        public SGBacker()
		{
			InitializeComponent();
			
			
		}

		#region  Component Designer generated code
		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SGBacker));
            this.pnlBacker = new System.Windows.Forms.Panel();
            this.tcBacker = new System.Windows.Forms.TabControl();
            this.tpBacker = new System.Windows.Forms.TabPage();
            this.propControlBacker = new DorroTo.PropControl.PropControl();
            this.colorDialog1 = new System.Windows.Forms.ColorDialog();
            this.tcBacker.SuspendLayout();
            this.tpBacker.SuspendLayout();
            this.SuspendLayout();
            // 
            // pnlBacker
            // 
            resources.ApplyResources(this.pnlBacker, "pnlBacker");
            this.pnlBacker.Name = "pnlBacker";
            // 
            // tcBacker
            // 
            this.tcBacker.Controls.Add(this.tpBacker);
            resources.ApplyResources(this.tcBacker, "tcBacker");
            this.tcBacker.Name = "tcBacker";
            this.tcBacker.SelectedIndex = 0;
            // 
            // tpBacker
            // 
            this.tpBacker.Controls.Add(this.propControlBacker);
            resources.ApplyResources(this.tpBacker, "tpBacker");
            this.tpBacker.Name = "tpBacker";
            // 
            // propControlBacker
            // 
            this.propControlBacker.AutoAdvanceToAnyProperty = false;
            this.propControlBacker.BackColor = System.Drawing.SystemColors.HotTrack;
            resources.ApplyResources(this.propControlBacker, "propControlBacker");
            this.propControlBacker.EnableAutoAdvance = false;
            this.propControlBacker.GoToNextControlOnEnter = true;
            this.propControlBacker.HelpDisabled = false;
            this.propControlBacker.HideSelection = true;
            this.propControlBacker.Name = "propControlBacker";
            this.propControlBacker.SelectedID = new System.Guid("00000000-0000-0000-0000-000000000000");
            this.propControlBacker.ButtonClick += new DorroTo.PropControl.PropControl.OnPropControlButtonClick(this.OnButtonClick);
            this.propControlBacker.PropertySelected += new DorroTo.PropControl.PropControl.OnPropertyChangeHandler(this.OnPropSelected);
            // 
            // SGBacker
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tcBacker);
            this.Controls.Add(this.pnlBacker);
            this.Name = "SGBacker";
            this.tcBacker.ResumeLayout(false);
            this.tpBacker.ResumeLayout(false);
            this.ResumeLayout(false);

		}
		#endregion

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

        /// <summary>
        /// Initalizes the backer user control
        /// </summary>
        public void Initialize()
        {
            this.oSG = SGHelper.oSG;
            this.oRD = SGHelper.oRD;
            this.oDA = SGHelper.oDA;

            this.bIsInvalid = false;

            // Units are chosen before Reload because Reload formats the area and perimeter rows
            // with them.
            this.eLengthUnit = SGHelper.GetDisplayUnit(this, SGHelper.Unit.Inch);
            this.eAreaUnit = SGHelper.GetDisplayUnit(this, SGHelper.Unit.SqIn);

            Reload();
        }

        /// <summary>
        /// Reloads the backer user control
        /// </summary>
        public void Reload()
        {
            this.UpdateStatus("Loading Backer tab ...");

            // The grid is emptied first, so repeated reloads rebuild it from scratch instead of
            // adding duplicate categories.
            this.propControlBacker.ClearMe();

            // With no backer, the placeholder panel is shown instead of the tabs and nothing else
            // is built. The secondary-backer setting is left as it was.
            if (this.oSG.Backer == null)
            {
                pnlBacker.Visible = true;
                tcBacker.Visible = false;

                return;
            }
            else
            {
                pnlBacker.Visible = false;
                tcBacker.Visible = true;
            }

            this.ShowSecondaryBackerOption = SGHelper.ConfigurationOptions.AllowSecondaryBacker;

            this.tpBacker.Text = this.oSG.Backer.Name;
            ABacker oBacker = this.oSG.Backer;

            // The category is titled with the backer's name; the returned ID is needed to add each
            // row.
            Guid oCatId = propControlBacker.AddCategory(oBacker.Name);

            PropAttributeItem oPropAttributeItem;

            oPropAttributeItem = new PropAttributeItem("Name", oBacker.Name);
            propControlBacker.AddCategoryAttribute(oCatId, ref oPropAttributeItem);

            // The "Select Part" button row carries the backer object itself as its single value.
            // OnButtonClick casts Values[0] back to a Backer, so a pick updates whichever backer
            // the row was built for.
            oPropAttributeItem = new PropAttributeItem("Select Part", "");
            oPropAttributeItem.Type = PropAttributeType.CustomA;
            oPropAttributeItem.Values.Add(oBacker);
            propControlBacker.AddCategoryAttribute(oCatId, ref oPropAttributeItem);

            oPropAttributeItem = new PropAttributeItem("Part Name", oBacker.PartName);
            propControlBacker.AddCategoryAttribute(oCatId, ref oPropAttributeItem);

            oPropAttributeItem = new PropAttributeItem("Part Number", oBacker.PartNumber);
            propControlBacker.AddCategoryAttribute(oCatId, ref oPropAttributeItem);

            // Thickness is converted through GetDecimal and float and is always shown in inches,
            // whatever eLengthUnit is.
            oPropAttributeItem = new PropAttributeItem("Thickness", SGHelper.Text((float)SGFunctions.GetDecimal(oBacker.Thickness), SGHelper.Unit.Inch));
            propControlBacker.AddCategoryAttribute(oCatId, ref oPropAttributeItem);

            oPropAttributeItem = new PropAttributeItem("Type", oBacker.Type);
            propControlBacker.AddCategoryAttribute(oCatId, ref oPropAttributeItem);

            oPropAttributeItem = new PropAttributeItem("Description", oBacker.Description);
            propControlBacker.AddCategoryAttribute(oCatId, ref oPropAttributeItem);

            // The area and box rows use the display units, for example eAreaUnit for Area and Box
            // Area. The secondary backer gets no such rows.
            oPropAttributeItem = new PropAttributeItem("Area", SGHelper.Text(oBacker.Area, this.eAreaUnit));
            propControlBacker.AddCategoryAttribute(oCatId, ref oPropAttributeItem);

            oPropAttributeItem = new PropAttributeItem("Perimeter", SGHelper.Text(oBacker.Perimeter, this.eLengthUnit));
            propControlBacker.AddCategoryAttribute(oCatId, ref oPropAttributeItem);

            oPropAttributeItem = new PropAttributeItem("Box Area", SGHelper.Text(oBacker.BoxArea, this.eAreaUnit));
            propControlBacker.AddCategoryAttribute(oCatId, ref oPropAttributeItem);

            oPropAttributeItem = new PropAttributeItem("Box Perimeter", SGHelper.Text(oBacker.BoxPerimeter, this.eLengthUnit));
            propControlBacker.AddCategoryAttribute(oCatId, ref oPropAttributeItem);

            if (ShowSecondaryBackerOption)
            {
                if (this.oSG.Backer2 != null)
                {
                    AddBacker2();
                }
                else
                {
                    // When there is no secondary backer, a "BACKER 2" category holding only the
                    // add button is built, and its ID is kept so the add click can replace it.
                    Guid oCatId2 = propControlBacker.AddCategory("BACKER 2");
                    this.oAddBacker2ID = oCatId2;

                    oPropAttributeItem = new PropAttributeItem("Add Backer2", "");
                    oPropAttributeItem.Type = PropAttributeType.CustomA;
                    // An empty-string value is added because OnButtonClick ignores any row whose
                    // Values list is empty.
                    oPropAttributeItem.Values.Add("");
                    propControlBacker.AddCategoryAttribute(oCatId2, ref oPropAttributeItem);
                }
            }

            propControlBacker.Refresh();
            UpdateStatus("");
        }

        /// <summary>
        /// Replaces the add option with a category showing the secondary backer and its remove option
        /// </summary>
        private void AddBacker2()
        {
            this.propControlBacker.RemoveCategory(this.oAddBacker2ID);

            ABacker oBacker = this.oSG.Backer2;
            // The category title uses the backer's name before it is overwritten with "Backer2". A
            // newly added secondary backer therefore keeps the name it was built with as its
            // title, while the Name row shows "Backer2".
            Guid oCatId = propControlBacker.AddCategory(oBacker.Name);

            oBacker.Name = "Backer2";

            PropAttributeItem oPropAttributeItem;

            oPropAttributeItem = new PropAttributeItem("Name", oBacker.Name);
            propControlBacker.AddCategoryAttribute(oCatId, ref oPropAttributeItem);

            oPropAttributeItem = new PropAttributeItem("Select Part", "");
            oPropAttributeItem.Type = PropAttributeType.CustomA;
            oPropAttributeItem.Values.Add(oBacker);
            propControlBacker.AddCategoryAttribute(oCatId, ref oPropAttributeItem);

            oPropAttributeItem = new PropAttributeItem("Part Name", oBacker.PartName);
            propControlBacker.AddCategoryAttribute(oCatId, ref oPropAttributeItem);

            oPropAttributeItem = new PropAttributeItem("Part Number", oBacker.PartNumber);
            propControlBacker.AddCategoryAttribute(oCatId, ref oPropAttributeItem);

            oPropAttributeItem = new PropAttributeItem("Thickness", SGHelper.Text((float)SGFunctions.GetDecimal(oBacker.Thickness), SGHelper.Unit.Inch));
            propControlBacker.AddCategoryAttribute(oCatId, ref oPropAttributeItem);

            oPropAttributeItem = new PropAttributeItem("Type", oBacker.Type);
            propControlBacker.AddCategoryAttribute(oCatId, ref oPropAttributeItem);

            oPropAttributeItem = new PropAttributeItem("Description", oBacker.Description);
            propControlBacker.AddCategoryAttribute(oCatId, ref oPropAttributeItem);

            // The ID now points at this category, so "Remove Backer2" deletes the whole secondary
            // block.
            this.oAddBacker2ID = oCatId;

            // The remove button sits in the same category as the secondary backer's rows.
            oPropAttributeItem = new PropAttributeItem("Remove Backer2", "");
            oPropAttributeItem.Type = PropAttributeType.CustomA;
            oPropAttributeItem.Values.Add("");
            propControlBacker.AddCategoryAttribute(oCatId, ref oPropAttributeItem);
        }

        /// <summary>
        /// Function to check whether part number is valid
        /// </summary>
        public bool CheckPartNumber()
        {
            bool isPartNumberValid = false;

            // With no backer, or an empty primary part number, nothing is checked and the current
            // bIsInvalid is returned unchanged. In that case the secondary backer is not checked
            // either.
            if (this.oSG.Backer != null)
            {
                if (this.oSG.Backer.PartNumber != null && this.oSG.Backer.PartNumber.Length > 0)
                {
                    this.UpdateStatus("Checking backer types ...");

                    // The catalogue list is fetched once and reused for both backers.
                    ArrayList backers = this.oDA.GetSGBackerList();

                    // The stored part number is matched literally against the whole catalogue
                    // number, ignoring case. The first catalogue entry that matches wins.
                    System.Text.RegularExpressions.Regex pattern = new System.Text.RegularExpressions.Regex("^" + System.Text.RegularExpressions.Regex.Escape(this.oSG.Backer.PartNumber) + "$", System.Text.RegularExpressions.RegexOptions.IgnoreCase);

                    // Example: stored "ab-12" matches the catalogue entry "AB-12", and the backer
                    // then takes "AB-12". Because the part number is escaped, a "." in it matches
                    // only a literal dot.
                    foreach (Backer oBacker in backers)
                    {
                        if (pattern.IsMatch(oBacker.PartNumber))
                        {
                            isPartNumberValid = true;
                            // On a match the backer's fields are overwritten from the catalogue
                            // entry, so its part number takes the catalogue's casing.
                            this.oSG.Backer.PartName = oBacker.PartName;
                            this.oSG.Backer.PartNumber = oBacker.PartNumber;
                            this.oSG.Backer.Description = oBacker.Description;
                            this.oSG.Backer.Type = oBacker.Type;
                            this.oSG.Backer.Thickness = oBacker.Thickness;
                            break;
                        }
                    }

                    // The primary result is kept separately, because a later secondary match also
                    // sets isPartNumberValid to true.
                    bool isPrimaryValid = isPartNumberValid;

                    if (this.oSG.Backer2 != null && !string.IsNullOrEmpty(this.oSG.Backer2.PartNumber))
                    {
                        pattern = new System.Text.RegularExpressions.Regex("^" + System.Text.RegularExpressions.Regex.Escape(this.oSG.Backer2.PartNumber) + "$", System.Text.RegularExpressions.RegexOptions.IgnoreCase);

                        foreach (Backer oBacker in backers)
                        {
                            if (pattern.IsMatch(oBacker.PartNumber))
                            {
                                isPartNumberValid = true;
                                this.oSG.Backer2.PartName = oBacker.PartName;
                                this.oSG.Backer2.PartNumber = oBacker.PartNumber;
                                this.oSG.Backer2.Description = oBacker.Description;
                                this.oSG.Backer2.Type = oBacker.Type;
                                this.oSG.Backer2.Thickness = oBacker.Thickness;
                                break;
                            }
                        }
                    }

                    // A reload on success does not clear bIsInvalid; only a failed check of the
                    // primary backer sets it, and only choosing a matching part in the dialog
                    // resets it.
                    if (isPartNumberValid)
                    {
                        // The grid is reloaded if either backer matched, so the copied catalogue
                        // fields are shown.
                        Reload();
                    }
                    // Example: the primary has no match and the secondary matches; the grid
                    // reloads, but bIsInvalid becomes true and true is returned.
                    if (!isPrimaryValid)
                    {
                        this.bIsInvalid = true;
                    }
                }
            }

            // A true result means the primary part number is invalid.
            return this.bIsInvalid;
        }

        /// <summary>
        /// Function for triggering event handlers associated with propcontrol button click events
        /// </summary>
        private void OnButtonClick(object o, PropChangeEventArgs e)
        {
            // Every button row built here has exactly one value, so an empty list means there is
            // nothing to act on.
            if (e.Attribute.Values.Count <= 0)
            {
                return;
            }

            // The wait cursor is shown until the end of the handler; "Select Part" switches back
            // to the default cursor before its modal dialog opens.
            Cursor.Current = Cursors.WaitCursor;

            switch (e.Attribute.Label)
            {
                case "Remove Backer2":
                        // This clears the secondary backer on SGHelper.oSG, which Initialize also
                        // stored as this.oSG.
                        SGHelper.oSG.Backer2 = null;
                        this.propControlBacker.RemoveCategory(this.oAddBacker2ID);
                        this.pnlBacker.Refresh();

                        // Selection moves to the first row of the first category, which Reload
                        // builds as the primary backer's Name row.
                        propControlBacker.SelectControl(((PropAttributeItem)((PropCategoryItem)propControlBacker.Categories[0]).AttributePropItems[0]).ID);

                        // Unlike Reload's "BACKER 2" category, this replacement category has an
                        // empty title; its ID is recorded for the next add.
                        Guid oCatId = propControlBacker.AddCategory("");
                        this.oAddBacker2ID = oCatId;

                        PropAttributeItem itemAddBacker2 = new PropAttributeItem("Add Backer2", "");
                        itemAddBacker2.Type = PropAttributeType.CustomA;
                        itemAddBacker2.Values.Add("");
                        propControlBacker.AddCategoryAttribute(oCatId, ref itemAddBacker2);
                        break;
                case "Add Backer2":
                    // The exception propagates out of the click handler to the caller of the grid
                    // event.
                    if (SGHelper.oSG.Backer == null)
                    {
                        throw new ApplicationException("Cannot construct Backer2 without Backer");
                    }

                    // The new secondary backer is built from the primary backer's PC and the
                    // model's RD.
                    SGHelper.oSG.Backer2 = new Backer(SGHelper.oSG.Backer.PC, SGHelper.oSG.RD);
                    AddBacker2();
                    this.pnlBacker.Refresh();
                    break;
                case "Select Part":
                    this.UpdateStatus("Loading backer types ...");

                    // The catalogue is fetched again on every click and passed to the dialog.
                    SGSelectPart oSGSelectPart = new SGSelectPart(this.oDA.GetSGBackerList(), SGSelectPart.Type.Backer);

                    this.UpdateStatus("");
                    Cursor.Current = Cursors.Default;

                    oSGSelectPart.ShowDialog();
                    if (oSGSelectPart.DialogResult == DialogResult.OK)
                    {
                        this.UpdateStatus("Updating backer ...");

                        // The clicked row's ID and the chosen piece are passed to
                        // SGHelper.UpdateAttributes before the model is changed.
                        SGHelper.UpdateAttributes(this.propControlBacker, e.Attribute.ID, (Backer)oSGSelectPart.SelectedPiece);
                        this.pnlBacker.Refresh();

                        Backer oTmpBacker = (Backer)oSGSelectPart.SelectedPiece;
                        // Values[0] is the backer this "Select Part" row was built for, primary or
                        // secondary; copying the catalogue fields into it updates the model
                        // directly.
                        Backer oCurrentBacker = (Backer)e.Attribute.Values[0];

                        oCurrentBacker.PartName = oTmpBacker.PartName;
                        oCurrentBacker.Type = oTmpBacker.Type;
                        oCurrentBacker.PartNumber = oTmpBacker.PartNumber;
                        oCurrentBacker.Description = oTmpBacker.Description;
                        oCurrentBacker.Thickness = oTmpBacker.Thickness;

                        // The first layer of the primary backer's PC has its name rewritten to
                        // carry the current part numbers.
                        if (this.oSG.Backer.PC.oLayers.Count > 0)
                        {
                            LayerContainer oLC = (LayerContainer)this.oSG.Backer.PC.oLayers[0];
                            // An earlier suffix is removed by cutting before the character that
                            // precedes the first "#". Example: in "Layer #P1 #P2", i is 6, so
                            // Substring(0, 5) gives "Layer". A name that starts with "#" is left
                            // as is.
                            int i = oLC.sLayerName.IndexOf(@"#");
                            if (i > 0)
                            {
                                oLC.sLayerName = oLC.sLayerName.Substring(0, i - 1);
                            }

                            if (this.oSG.Backer2 != null)
                            {
                                // Example: "Layer" becomes "Layer #P1 #P2" before it is passed
                                // through GetCorrectNameForm.
                                oLC.sLayerName = SGHelper.GetCorrectNameForm(oLC.sLayerName + @" #" + oSG.Backer.PartNumber + @" #" + oSG.Backer2.PartNumber);
                            }
                            else
                            {
                                oLC.sLayerName = SGHelper.GetCorrectNameForm(oLC.sLayerName + @" #" + oSG.Backer.PartNumber);
                            }

                            SGHelper.RefreshRD();
                        }

                        // An ordinal, case-sensitive comparison. It succeeds when the primary was
                        // the backer just edited, or when the secondary was given the primary's
                        // part number.
                        if (this.oSG.Backer.PartNumber.Equals(oTmpBacker.PartNumber))
                        {
                            this.bIsInvalid = false;
                        }

                        // This event is raised only when the dialog returns OK.
                        this.BackerPartNumberChanged();
                    }
                    break;
            }

            Cursor.Current = Cursors.Default;

            UpdateStatus("");
        }

        /// <summary>
        /// Function for triggering event handlers associated with propcontrol selection events
        /// </summary>
        private void OnPropSelected(object o, PropChangeEventArgs e)
        {
            this.UpdateStatus("Highlighting backer ...");

            // SGHelper receives the selection event and the grid to highlight the matching image.
            SGHelper.HighlightImage(e, propControlBacker);

            this.UpdateStatus("");
        }
    }
}
