/*
 * A WinForms user control that shows the box (channel) piece of a shared stained-glass model in a
 * property grid and lets the user choose a catalog part for it. Initialize takes the shared model
 * and data access from SGHelper, picks display units, then calls Reload. Reload shows either the
 * generate panel, when there is no box, or one category of box attributes. CheckPartNumber and the
 * "Select Part" button both copy catalog fields onto the box, reset its width and raise
 * BoxTypeChanged(true). UpdateStatus and BoxTypeChanged are invoked without a null check, so the
 * host must subscribe to them before Initialize runs.
 */
using DorroTo.PropControl;
using DorroTo.RenderControl;
using WeltaRia;
using WeltaRia.Data;
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace WeltaRia.DEC
{
    public class SGBox : UserControl
    {
        #region Event Delegates
        public delegate void OnBoxTypeChanged(bool Redraw);
        public delegate void OnBtnGenerateBoxClicked(Color BoxColor);
        public delegate void OnUpdateStatus(string status);
        #endregion

        #region Events
        /// <summary>
        /// Raised with true after a part's fields are copied onto the box, so the host can redraw.
        /// </summary>
        public event OnBoxTypeChanged BoxTypeChanged;
        /// <summary>
        /// Raised by the generate button with the color currently shown on btnBoxColor.
        /// </summary>
        public event OnBtnGenerateBoxClicked BtnGenerateBoxClicked;
        /// <summary>
        /// Status text for the host; the control sends an empty string to clear it after each step.
        /// </summary>
        public event OnUpdateStatus UpdateStatus;
        #endregion

        private Container components;

        /// <summary>
        /// Copied from SGHelper in Initialize and null until then, so Reload, CheckPartNumber and
        /// the handlers depend on Initialize having run.
        /// </summary>
        private AStainedGlass oSG;
        private RenderControl oRD;
        private Panel pnlBox;
        private IDataAccess oDA;
        private PropControl propControlBox;
        private Button btnGenerateBox;
        private ColorDialog colorDialog1;
        private Button btnBoxColor;

        /// <summary>
        /// Set to true when CheckPartNumber finds no catalog entry, and cleared by Initialize or
        /// when a picked part's number equals the box's.
        /// </summary>
        public bool bIsInvalid;
        /// <summary>
        /// Length unit for perimeters; Initialize asks SGHelper.GetDisplayUnit for it with Inch as
        /// the default.
        /// </summary>
        public SGHelper.Unit eLengthUnit;
        private TabControl tcBox;
        private TabPage tpBox;
        /// <summary>
        /// Area unit for areas; Initialize asks SGHelper.GetDisplayUnit for it with SqIn as the
        /// default.
        /// </summary>
        public SGHelper.Unit eAreaUnit;

        /// <summary>
        /// Builds the controls only; no model data is shown until Initialize.
        /// </summary>
        public SGBox()
        {
            InitializeComponent();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Sizes and text come from the resource file. btnBoxColor starts at RGB (128, 255, 128),
        /// which is the color sent on a generate click until the user picks another. The grid's
        /// button-click and selection events are wired to this control.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SGBox));
            this.pnlBox = new System.Windows.Forms.Panel();
            this.btnGenerateBox = new System.Windows.Forms.Button();
            this.btnBoxColor = new System.Windows.Forms.Button();
            this.colorDialog1 = new System.Windows.Forms.ColorDialog();
            this.tcBox = new System.Windows.Forms.TabControl();
            this.tpBox = new System.Windows.Forms.TabPage();
            this.propControlBox = new DorroTo.PropControl.PropControl();
            this.pnlBox.SuspendLayout();
            this.tcBox.SuspendLayout();
            this.tpBox.SuspendLayout();
            this.SuspendLayout();
            // 
            // pnlBox
            // 
            this.pnlBox.Controls.Add(this.btnGenerateBox);
            this.pnlBox.Controls.Add(this.btnBoxColor);
            resources.ApplyResources(this.pnlBox, "pnlBox");
            this.pnlBox.Name = "pnlBox";
            // 
            // btnGenerateBox
            // 
            resources.ApplyResources(this.btnGenerateBox, "btnGenerateBox");
            this.btnGenerateBox.Name = "btnGenerateBox";
            this.btnGenerateBox.Click += new System.EventHandler(this.btnGenerateBox_Click);
            // 
            // btnBoxColor
            // 
            this.btnBoxColor.BackColor = System.Drawing.Color.FromArgb(128, 255, 128);
            resources.ApplyResources(this.btnBoxColor, "btnBoxColor");
            this.btnBoxColor.Name = "btnBoxColor";
            this.btnBoxColor.UseVisualStyleBackColor = false;
            this.btnBoxColor.Click += new System.EventHandler(this.btnBoxColor_Click);
            // 
            // tcBox
            // 
            this.tcBox.Controls.Add(this.tpBox);
            resources.ApplyResources(this.tcBox, "tcBox");
            this.tcBox.Name = "tcBox";
            this.tcBox.SelectedIndex = 0;
            // 
            // tpBox
            // 
            this.tpBox.Controls.Add(this.propControlBox);
            resources.ApplyResources(this.tpBox, "tpBox");
            this.tpBox.Name = "tpBox";
            // 
            // propControlBox
            // 
            this.propControlBox.AutoAdvanceToAnyProperty = false;
            this.propControlBox.BackColor = System.Drawing.SystemColors.HotTrack;
            resources.ApplyResources(this.propControlBox, "propControlBox");
            this.propControlBox.EnableAutoAdvance = false;
            this.propControlBox.GoToNextControlOnEnter = true;
            this.propControlBox.HelpDisabled = false;
            this.propControlBox.HideSelection = true;
            this.propControlBox.Name = "propControlBox";
            this.propControlBox.SelectedID = new System.Guid("00000000-0000-0000-0000-000000000000");
            this.propControlBox.PropertyChanged += new DorroTo.PropControl.PropControl.OnPropertyChangeHandler(this.OnPropChanged);
            this.propControlBox.ButtonClick += new DorroTo.PropControl.PropControl.OnPropControlButtonClick(this.OnButtonClick);
            this.propControlBox.PropertySelected += new DorroTo.PropControl.PropControl.OnPropertyChangeHandler(this.OnPropSelected);
            // 
            // SGBox
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pnlBox);
            this.Controls.Add(this.tcBox);
            this.Name = "SGBox";
            this.pnlBox.ResumeLayout(false);
            this.tcBox.ResumeLayout(false);
            this.tpBox.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        /// <summary>
        /// Initialize window to display channel
        /// </summary>
        public void Initialize()
        {
            oSG = SGHelper.oSG;
            oRD = SGHelper.oRD;
            oDA = SGHelper.oDA;

            // Every Initialize clears any earlier invalid-part result.
            bIsInvalid = false;
            eLengthUnit = SGHelper.GetDisplayUnit(this, SGHelper.Unit.Inch);
            eAreaUnit = SGHelper.GetDisplayUnit(this, SGHelper.Unit.SqIn);

            this.Reload();
        }

        /// <summary>
        /// Reload window to display channel
        /// </summary>
        public void Reload()
        {
            UpdateStatus("Loading " + SGHelper.sBoxChannel + " tab ...");

            // Cleared first, so no stale rows remain even when there is no box to show.
            this.propControlBox.ClearMe();
            // Without a box only the generate panel is visible.
            if (oSG.Box == null)
            {
                this.pnlBox.Visible = true;
                this.tcBox.Visible = false;
                return;
            }

            this.pnlBox.Visible = false;
            this.tcBox.Visible = true;
            this.tpBox.Text = oSG.Box.Name;

            ABox box = oSG.Box;
            Guid catBox = this.propControlBox.AddCategory(box.Name);

            PropAttributeItem selectPartBox = new PropAttributeItem("Name", box.Name);
            this.propControlBox.AddCategoryAttribute(catBox, ref selectPartBox);

            // The box is stored in Values because OnButtonClick ignores rows whose Values list is
            // empty.
            PropAttributeItem itemSelectPartBox = new PropAttributeItem("Select Part", "");
            itemSelectPartBox.Type = PropAttributeType.CustomA;
            itemSelectPartBox.Values.Add(box);
            this.propControlBox.AddCategoryAttribute(catBox, ref itemSelectPartBox);

            PropAttributeItem partNameBox = new PropAttributeItem("Part Name", box.PartName);
            this.propControlBox.AddCategoryAttribute(catBox, ref partNameBox);

            PropAttributeItem partNumberBox = new PropAttributeItem("Part Number", box.PartNumber);
            this.propControlBox.AddCategoryAttribute(catBox, ref partNumberBox);

            // Width and heartline are shown from the raw inch fields, while area and perimeter
            // below go through SGHelper.Text in the chosen units.
            PropAttributeItem widthBox = new PropAttributeItem("Width", box.WidthInch);
            this.propControlBox.AddCategoryAttribute(catBox, ref widthBox);

            PropAttributeItem heartlineBox = new PropAttributeItem("Heartline Offset", box.HeartlineInch);
            this.propControlBox.AddCategoryAttribute(catBox, ref heartlineBox);


            PropAttributeItem typeBox = new PropAttributeItem("Type", box.Type);
            this.propControlBox.AddCategoryAttribute(catBox, ref typeBox);

            PropAttributeItem materialBox = new PropAttributeItem("Material", box.Material);
            this.propControlBox.AddCategoryAttribute(catBox, ref materialBox);

            PropAttributeItem descriptionBox = new PropAttributeItem("Description", box.Description);
            this.propControlBox.AddCategoryAttribute(catBox, ref descriptionBox);

            PropAttributeItem areaBox = new PropAttributeItem("Area", SGHelper.Text(box.Area, eAreaUnit));
            this.propControlBox.AddCategoryAttribute(catBox, ref areaBox);

            PropAttributeItem perimeterBox = new PropAttributeItem("Perimeter", SGHelper.Text(box.Perimeter, eLengthUnit));
            this.propControlBox.AddCategoryAttribute(catBox, ref perimeterBox);

            PropAttributeItem boxAreaBox = new PropAttributeItem("Box Area", SGHelper.Text(box.BoxArea, eAreaUnit));
            this.propControlBox.AddCategoryAttribute(catBox, ref boxAreaBox);

            PropAttributeItem boxPerimeterBox = new PropAttributeItem("Box Perimeter", SGHelper.Text(box.BoxPerimeter, eLengthUnit));
            this.propControlBox.AddCategoryAttribute(catBox, ref boxPerimeterBox);

            // Locked, so the count is display-only.
            PropAttributeItem countCornerKeys = new PropAttributeItem("Corner Keys Count", box.CountCornerKeys().ToString());
            countCornerKeys.Locked = true;
            this.propControlBox.AddCategoryAttribute(catBox, ref countCornerKeys);

            this.propControlBox.Refresh();
            UpdateStatus("");
        }

        /// <summary>
        /// Check if Part # is in the validity list
        /// </summary>
        public bool CheckPartNumber()
        {
            // The result is the bIsInvalid field, not bPartFound. A match leaves the flag as it
            // was, and a null or empty part number skips the search entirely.
            bool bPartFound = false;
            if (oSG.Box != null && oSG.Box.PartNumber != null && oSG.Box.PartNumber.Length > 0)
            {
                // The stored part number is matched literally and in full, ignoring case, so
                // characters such as '.', '+' or '(' are plain text; the first catalog entry whose
                // whole number equals it wins.
                System.Text.RegularExpressions.Regex rgPartNo = new System.Text.RegularExpressions.Regex("^" + System.Text.RegularExpressions.Regex.Escape(oSG.Box.PartNumber) + "\\z", System.Text.RegularExpressions.RegexOptions.IgnoreCase);
                UpdateStatus("Checking " + SGHelper.sBoxChannel + " types ...");
                // Empty filters are passed here, unlike SelectMaterial, which filters by channel
                // type and limitation width.
                foreach (Box boxPart in oDA.GetSGBoxList("", ""))
                {
                    if (rgPartNo.IsMatch(boxPart.PartNumber))
                    {
                        bPartFound = true;
                        oSG.Box.PartName = boxPart.PartName;
                        oSG.Box.PartNumber = boxPart.PartNumber;
                        oSG.Box.Description = boxPart.Description;
                        oSG.Box.Type = boxPart.Type;
                        oSG.Box.Width = boxPart.Width;
                        oSG.Box.Material = boxPart.Material;
                        oSG.Box.WidthInch = boxPart.WidthInch;
                        oSG.Box.HeartlineInch = boxPart.HeartlineInch;
                        break;
                    }
                }

                if (bPartFound)
                {
                    // The box geometry is resized from the inch value before the redraw, and
                    // Reload then shows the copied catalog fields.
                    oSG.Box.SetWidth((float) SGFunctions.GetDecimal(oSG.Box.WidthInch));
                    BoxTypeChanged(true);
                    this.Reload();
                }
                else
                {
                    bIsInvalid = true;
                }
            }
            return bIsInvalid;
        }

        private void OnButtonClick(object o, PropChangeEventArgs e)
        {
            // Rows with no stored values, or a missing box, do nothing.
            if (e.Attribute.Values.Count <= 0 || oSG.Box == null)
                return;
            if (e.Attribute.Label == "Select Part")
                SelectMaterial(e);
            // SelectMaterial can leave the wait cursor on after an OK, so it is reset here.
            Cursor.Current = Cursors.Default;
            UpdateStatus("");
        }

        private void SelectMaterial(PropChangeEventArgs e)
        {
            Cursor.Current = Cursors.WaitCursor;
            UpdateStatus("Loading channel types ...");
            string stChannelType = "";
            // The spacer's channel type is the filter unless the box carries a non-empty
            // LimitationType, which then takes precedence.
            if (oSG.Spacer != null) stChannelType = oSG.Spacer.ChannelType;
            if (oSG.Box.LimitationType.Length > 0) stChannelType = oSG.Box.LimitationType;
            SGSelectPart oSP = new SGSelectPart(oDA.GetSGBoxList(stChannelType, oSG.Box.LimitationWidth),
                                                    SGSelectPart.Type.Box);
            UpdateStatus("");
            Cursor.Current = Cursors.Default;
            // Modal; a result other than OK changes nothing.
            oSP.ShowDialog();
            if (oSP.DialogResult == DialogResult.OK)
            {
                Cursor.Current = Cursors.WaitCursor;

                UpdateStatus("Updating channel ...");
                Box boxSelected = (Box)oSP.SelectedPiece;
                ABox boxInfo = SGHelper.oSG.Box;
                boxInfo.PartName = boxSelected.PartName;
                boxInfo.PartNumber = boxSelected.PartNumber;
                boxInfo.Description = boxSelected.Description;
                boxInfo.Type = boxSelected.Type;
                boxInfo.Material = boxSelected.Material;
                boxInfo.Width = boxSelected.Width;
                boxInfo.WidthInch = boxSelected.WidthInch;
                boxInfo.HeartlineInch = boxSelected.HeartlineInch;
                // The box's part number was set from the selection just above, so the flag clears
                // whenever the two strings compare equal.
                if (oSG.Box.PartNumber.Equals(boxSelected.PartNumber))
                {
                    bIsInvalid = false;
                }
                oSG.Box.SetWidth((float) SGFunctions.GetDecimal(boxInfo.WidthInch));
                BoxTypeChanged(true);
                // The generate button passes null, so only grid-row calls update the row in place;
                // that caller reloads the whole grid instead.
                if (e != null)
                {
                    Box boxItem = (Box)oSP.SelectedPiece;
                    // The box's Truncation is copied onto the selected catalog piece before it is
                    // handed to UpdateAttributes.
                    boxItem.Truncation = SGHelper.oSG.Box.Truncation;
                    SGHelper.UpdateAttributes(propControlBox, e.Attribute.ID, boxItem);
                    pnlBox.Refresh();
                }
            }
        }

        private void OnPropChanged(object o, PropChangeEventArgs e)
        {
        }

        /// <summary>
        /// Highlights in the drawing the item behind the selected grid row.
        /// </summary>
        private void OnPropSelected(object o, PropChangeEventArgs e)
        {
            UpdateStatus("Highlighting " + SGHelper.sBoxChannel + " ...");
            SGHelper.HighlightImage(e, propControlBox);
            UpdateStatus("");
        }

        private void btnGenerateBox_Click(object sender, EventArgs e)
        {
            BtnGenerateBoxClicked(btnBoxColor.BackColor);
            // The box is checked after the event, so a handler that creates the box leads straight
            // into part selection and a Reload. If the box is still null, nothing more happens.
            if (oSG.Box != null)
            {
                SelectMaterial(null);
                this.Reload();
            }
        }

        private void btnBoxColor_Click(object sender, EventArgs e)
        {
            // The dialog's result isn't checked; the button takes whatever Color the dialog holds
            // afterwards.
            colorDialog1.ShowDialog();
            btnBoxColor.BackColor = colorDialog1.Color;
        }
    }
}
