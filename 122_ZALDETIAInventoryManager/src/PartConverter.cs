/*
 * Implements a dialog that converts stock of one inventory item into another. A quantity is taken
 * off one item at one location, and that quantity multiplied by a factor is added to a target item
 * at a chosen location. The user first picks the source item (typed code or search), its location
 * and a quantity. Only when all three are valid does EnableConvertTo load the conversion targets
 * and their factors from the database and unlock the target controls. Choosing a target computes
 * the output quantity, and Apply or OK writes both items through the data-access object. The
 * enabled state of the Apply button serves as the unsaved-changes flag read by IsConfirmed and the
 * OK handler.
 */
using System;
using System.Drawing;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using System.Data ;
using System.Data.SqlClient;

using ZALDETIA.SchedulerNET;
using ZALDETIA.Errorhandler;

namespace ZALDETIA.InventoryManager
{
	/// <summary>
	/// Summary description for PartConverter.
	/// </summary>
	public class PartConverter : System.Windows.Forms.Form
	{
		/// <summary>
		/// Help file and topic handed to the help provider in the constructor.
		/// </summary>
		private const string HELP_FILE_NAME = "CalnoVio.chm";
		private const string HELP_FILE_TOPIC = @"CalnoVio/Intro_to_CalnoVio/Introduction_to_CalnoVio.htm";

		#region Windows Form Designer generated code
		private System.Windows.Forms.HelpProvider hpHelpProvider;
		private System.Windows.Forms.Label label3;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.Label label4;
		private System.Windows.Forms.Label label5;
		private System.Windows.Forms.Label label6;
		private System.Windows.Forms.Label label7;
		private System.Windows.Forms.Label label8;
		private System.Windows.Forms.Panel panel1;
		private System.Windows.Forms.Label label9;
		private System.Windows.Forms.Button btnOK;
		private System.Windows.Forms.Button btnCancel;
		private System.Windows.Forms.Button btnApply;
		private System.Windows.Forms.TextBox tDescFrom;
		private System.Windows.Forms.TextBox tPartFrom;
		private System.Windows.Forms.TextBox tQtyFrom;
		private System.Windows.Forms.ComboBox cbLocationFrom;
		private System.Windows.Forms.ComboBox cbLocationTo;
		private System.Windows.Forms.TextBox tQtyTo;
		private System.Windows.Forms.TextBox tDescTo;
		private System.Windows.Forms.Label tQtyTotal;
		private System.Windows.Forms.Button btnSearchFrom;
		private System.Windows.Forms.ComboBox cbPartTo;
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		/// <summary>
		/// Standard designer disposal: owned components are released only on an explicit dispose,
		/// then the base form is disposed.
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

        #region Component Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(PartConverter));
            this.tDescFrom = new System.Windows.Forms.TextBox();
            this.label3 = new System.Windows.Forms.Label();
            this.tPartFrom = new System.Windows.Forms.TextBox();
            this.label1 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.label4 = new System.Windows.Forms.Label();
            this.tQtyFrom = new System.Windows.Forms.TextBox();
            this.cbLocationFrom = new System.Windows.Forms.ComboBox();
            this.cbLocationTo = new System.Windows.Forms.ComboBox();
            this.tQtyTo = new System.Windows.Forms.TextBox();
            this.label5 = new System.Windows.Forms.Label();
            this.label6 = new System.Windows.Forms.Label();
            this.tDescTo = new System.Windows.Forms.TextBox();
            this.label7 = new System.Windows.Forms.Label();
            this.label8 = new System.Windows.Forms.Label();
            this.panel1 = new System.Windows.Forms.Panel();
            this.label9 = new System.Windows.Forms.Label();
            this.tQtyTotal = new System.Windows.Forms.Label();
            this.btnOK = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnApply = new System.Windows.Forms.Button();
            this.btnSearchFrom = new System.Windows.Forms.Button();
            this.cbPartTo = new System.Windows.Forms.ComboBox();
            this.SuspendLayout();
            // 
            // tDescFrom
            // 
            this.tDescFrom.Location = new System.Drawing.Point(92, 32);
            this.tDescFrom.Multiline = true;
            this.tDescFrom.Name = "tDescFrom";
            this.tDescFrom.ReadOnly = true;
            this.tDescFrom.Size = new System.Drawing.Size(232, 48);
            this.tDescFrom.TabIndex = 9;
            this.tDescFrom.TabStop = false;
            this.tDescFrom.Text = "";
            // 
            // label3
            // 
            this.label3.Location = new System.Drawing.Point(8, 32);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(80, 20);
            this.label3.TabIndex = 8;
            this.label3.Text = "Description:";
            this.label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // tPartFrom
            // 
            this.tPartFrom.Location = new System.Drawing.Point(92, 8);
            this.tPartFrom.Name = "tPartFrom";
            this.tPartFrom.Size = new System.Drawing.Size(208, 20);
            this.tPartFrom.TabIndex = 0;
            this.tPartFrom.Text = "";
            this.tPartFrom.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.tPartFrom_KeyPress);
            this.tPartFrom.Leave += new System.EventHandler(this.tPartFrom_Leave);
            // 
            // label1
            // 
            this.label1.Location = new System.Drawing.Point(8, 8);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(80, 20);
            this.label1.TabIndex = 7;
            this.label1.Text = "Convert from:";
            this.label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // label2
            // 
            this.label2.Location = new System.Drawing.Point(8, 84);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(80, 20);
            this.label2.TabIndex = 10;
            this.label2.Text = "Location:";
            this.label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // label4
            // 
            this.label4.Location = new System.Drawing.Point(8, 108);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(80, 20);
            this.label4.TabIndex = 11;
            this.label4.Text = "Input quantity:";
            this.label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // tQtyFrom
            // 
            this.tQtyFrom.Location = new System.Drawing.Point(92, 108);
            this.tQtyFrom.MaxLength = 8;
            this.tQtyFrom.Name = "tQtyFrom";
            this.tQtyFrom.Size = new System.Drawing.Size(58, 20);
            this.tQtyFrom.TabIndex = 3;
            this.tQtyFrom.Text = "";
            this.tQtyFrom.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.tQtyFrom_KeyPress);
            this.tQtyFrom.Leave += new System.EventHandler(this.tQtyFrom_Leave);
            // 
            // cbLocationFrom
            // 
            this.cbLocationFrom.Location = new System.Drawing.Point(92, 84);
            this.cbLocationFrom.Name = "cbLocationFrom";
            this.cbLocationFrom.Size = new System.Drawing.Size(232, 21);
            this.cbLocationFrom.TabIndex = 2;
            this.cbLocationFrom.SelectedIndexChanged += new System.EventHandler(this.cbLocationFrom_SelectedIndexChanged);
            // 
            // cbLocationTo
            // 
            this.cbLocationTo.Location = new System.Drawing.Point(92, 216);
            this.cbLocationTo.Name = "cbLocationTo";
            this.cbLocationTo.Size = new System.Drawing.Size(232, 21);
            this.cbLocationTo.TabIndex = 5;
            this.cbLocationTo.SelectedIndexChanged += new System.EventHandler(this.cbLocationTo_SelectedIndexChanged);
            // 
            // tQtyTo
            // 
            this.tQtyTo.Location = new System.Drawing.Point(92, 240);
            this.tQtyTo.MaxLength = 8;
            this.tQtyTo.Name = "tQtyTo";
            this.tQtyTo.Size = new System.Drawing.Size(58, 20);
            this.tQtyTo.TabIndex = 6;
            this.tQtyTo.Text = "";
            this.tQtyTo.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.tQtyTo_KeyPress);
            this.tQtyTo.Leave += new System.EventHandler(this.tQtyTo_Leave);
            // 
            // label5
            // 
            this.label5.Location = new System.Drawing.Point(8, 240);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(88, 20);
            this.label5.TabIndex = 19;
            this.label5.Text = "Output quantity:";
            this.label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // label6
            // 
            this.label6.Location = new System.Drawing.Point(8, 216);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(80, 20);
            this.label6.TabIndex = 18;
            this.label6.Text = "Location:";
            this.label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // tDescTo
            // 
            this.tDescTo.Location = new System.Drawing.Point(92, 164);
            this.tDescTo.Multiline = true;
            this.tDescTo.Name = "tDescTo";
            this.tDescTo.ReadOnly = true;
            this.tDescTo.Size = new System.Drawing.Size(232, 48);
            this.tDescTo.TabIndex = 17;
            this.tDescTo.TabStop = false;
            this.tDescTo.Text = "";
            // 
            // label7
            // 
            this.label7.Location = new System.Drawing.Point(8, 164);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(80, 20);
            this.label7.TabIndex = 16;
            this.label7.Text = "Description:";
            this.label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // label8
            // 
            this.label8.Location = new System.Drawing.Point(8, 140);
            this.label8.Name = "label8";
            this.label8.Size = new System.Drawing.Size(80, 20);
            this.label8.TabIndex = 15;
            this.label8.Text = "Convert to:";
            this.label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // panel1
            // 
            this.panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.panel1.Location = new System.Drawing.Point(4, 132);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(320, 4);
            this.panel1.TabIndex = 20;
            // 
            // label9
            // 
            this.label9.Location = new System.Drawing.Point(152, 240);
            this.label9.Name = "label9";
            this.label9.Size = new System.Drawing.Size(20, 20);
            this.label9.TabIndex = 21;
            this.label9.Text = "of";
            this.label9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // tQtyTotal
            // 
            this.tQtyTotal.Location = new System.Drawing.Point(176, 240);
            this.tQtyTotal.Name = "tQtyTotal";
            this.tQtyTotal.Size = new System.Drawing.Size(64, 20);
            this.tQtyTotal.TabIndex = 22;
            this.tQtyTotal.Text = "N/A";
            this.tQtyTotal.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // btnOK
            // 
            this.btnOK.Location = new System.Drawing.Point(92, 264);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(72, 24);
            this.btnOK.TabIndex = 8;
            this.btnOK.Text = "OK";
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(172, 264);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(72, 24);
            this.btnCancel.TabIndex = 9;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // btnApply
            // 
            this.btnApply.Location = new System.Drawing.Point(252, 264);
            this.btnApply.Name = "btnApply";
            this.btnApply.Size = new System.Drawing.Size(72, 24);
            this.btnApply.TabIndex = 7;
            this.btnApply.Text = "Apply";
            this.btnApply.Click += new System.EventHandler(this.btnApply_Click);
            // 
            // btnSearchFrom
            // 
            this.btnSearchFrom.Image = ((System.Drawing.Image)(resources.GetObject("btnSearchFrom.Image")));
            this.btnSearchFrom.Location = new System.Drawing.Point(304, 8);
            this.btnSearchFrom.Name = "btnSearchFrom";
            this.btnSearchFrom.Size = new System.Drawing.Size(20, 20);
            this.btnSearchFrom.TabIndex = 1;
            this.btnSearchFrom.Click += new System.EventHandler(this.btnSearchFrom_Click);
            // 
            // cbPartTo
            // 
            this.cbPartTo.Location = new System.Drawing.Point(92, 140);
            this.cbPartTo.Name = "cbPartTo";
            this.cbPartTo.Size = new System.Drawing.Size(232, 21);
            this.cbPartTo.TabIndex = 4;
            this.cbPartTo.SelectedIndexChanged += new System.EventHandler(this.cbPartTo_SelectedIndexChanged);
            // 
            // PartConverter
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.ClientSize = new System.Drawing.Size(330, 295);
            this.Controls.Add(this.cbPartTo);
            this.Controls.Add(this.btnSearchFrom);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnApply);
            this.Controls.Add(this.tQtyTotal);
            this.Controls.Add(this.label9);
            this.Controls.Add(this.panel1);
            this.Controls.Add(this.cbLocationTo);
            this.Controls.Add(this.tQtyTo);
            this.Controls.Add(this.label5);
            this.Controls.Add(this.label6);
            this.Controls.Add(this.tDescTo);
            this.Controls.Add(this.label7);
            this.Controls.Add(this.label8);
            this.Controls.Add(this.cbLocationFrom);
            this.Controls.Add(this.tQtyFrom);
            this.Controls.Add(this.label4);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.tDescFrom);
            this.Controls.Add(this.label3);
            this.Controls.Add(this.tPartFrom);
            this.Controls.Add(this.label1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "PartConverter";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Part Converter";
            this.Load += new System.EventHandler(this.PartConverter_Load);
            this.ResumeLayout(false);

        }
        #endregion
		#endregion

        #region Properties
        //Application Object
        private ApplicationObject m_oAppObject;
        /// <summary>
        /// Supplies the current user whose ID is recorded with each saved inventory change.
        /// </summary>
        private ZALDETIA.ApplicationObject.clsApplicationObject m_oClsAppObject;
        /// <summary>
        /// Supplies the schema switch, connection strings and command timeout used by
        /// GetConvertToItems and its helpers.
        /// </summary>
        private SchedulerConfiguration m_oSchedulerConfiguration;

        // Converted from
        private InventoryItem m_oConvertFromItem;
        /// <summary>
        /// Points into m_oConvertFromItem.ItemLocations, so changing its quantities changes the
        /// live source item that SaveData writes.
        /// </summary>
        private ItemLocation m_oConvertFromLoc;
        /// <summary>
        /// Holds -1 whenever no valid positive quantity has been entered; EnableConvertTo and
        /// SaveData treat any value of zero or less as missing.
        /// </summary>
        private double m_fConvertFromQty;

        // Converted to
        private ArrayList m_alConvertToItemList;
        private InventoryItem m_oConvertToItem;
        /// <summary>
        /// Like m_oConvertFromLoc, this is an entry of the target item's own location list, not a
        /// separate copy.
        /// </summary>
        private ItemLocation m_oConvertToLoc;
        /// <summary>
        /// Starts as source quantity times factor, but the user may overwrite it through tQtyTo.
        /// </summary>
        private double m_fConvertToQty;

        private ZALDETIA.SchedulerNET.BaseDataAccess m_oDataAccess;

        #endregion

		public PartConverter(ZALDETIA.SchedulerNET.SchedulerConfiguration oSchedulerConfiguration, ZALDETIA.ApplicationObject.clsApplicationObject oClsAppObject, ZALDETIA.SchedulerNET.BaseDataAccess DataAccess)
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

			//---------------------------
			hpHelpProvider = new System.Windows.Forms.HelpProvider();
			// WinForms shows the caption help button only because the designer sets MaximizeBox
			// and MinimizeBox to false.
			this.HelpButton = true;
			hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
			hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
			hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
			hpHelpProvider.SetShowHelp(this, true);
			//---------------------------
			
			//--------------------------------
			// Application Object Initialize
			//--------------------------------
			m_oAppObject = new ApplicationObject();
			// The initialized ApplicationObject is passed to the item search dialog; the other two
			// arguments are only stored for later use.
			m_oAppObject.Initialize(oSchedulerConfiguration);
            m_oSchedulerConfiguration = oSchedulerConfiguration;
            m_oClsAppObject = oClsAppObject;
            m_oDataAccess = DataAccess;

            // Converted from
            m_oConvertFromItem = null;
            m_oConvertFromLoc = null;
            // -1 is the "no quantity yet" sentinel tested in EnableConvertTo.
            m_fConvertFromQty = -1;
		}

        private void PartConverter_Load(object sender, System.EventArgs e)
        {
            tPartFrom.Focus() ;
            // The target side stays locked until EnableConvertTo sees a source item, a location
            // and a positive quantity.
            cbPartTo.Enabled = false;
            cbLocationTo.Enabled = false;
            tQtyTo.Enabled = false;
            btnApply.Enabled = false;
        }

        #region Convert from
        // When search from click     ----------------------------------
        private void btnSearchFrom_Click(object sender, System.EventArgs e)
        {
            // Replacing an already chosen item first asks about unsaved changes; a Cancel answer
            // keeps the current item.
            if (m_oConvertFromItem == null || IsConfirmed())
            {
                m_oConvertFromItem = PartConverterUtil.SearchItem(this, m_oAppObject, m_oClsAppObject, m_oDataAccess);
                // When the search yields no item, nothing is refilled and no "not found" message
                // is shown, unlike the typed-code path.
                if (m_oConvertFromItem != null)
                {
                    FillConvertFromData();
                }
            }
        }

        // When ENTER key is pressed  ----------------------------------
        private void tPartFrom_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
        {
            if (e.KeyChar == '\r')
            {
                ValidateConvertFromItem();
            }
        }

        // When text box lost focus   ----------------------------------
        private void tPartFrom_Leave(object sender, System.EventArgs e)
        {
            // Runs on both Enter and Leave, so pressing Enter and then tabbing away runs the
            // lookup twice.
            ValidateConvertFromItem();
        }

        //When location changed       -----------------------------------
        private void cbLocationFrom_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            // The combo was filled in the same order as ItemLocations in FillConvertFromData, so
            // the selected index picks the matching location object.
            m_oConvertFromLoc = (ItemLocation)m_oConvertFromItem.ItemLocations[cbLocationFrom.SelectedIndex];
            // Selecting a location after the quantity was entered is enough to unlock the target
            // side; the two steps can happen in either order.
            EnableConvertTo();
        }

        // When ENTER key is pressed  -----------------------------------
        private void tQtyFrom_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
        {
            if (e.KeyChar == '\r')
            {
                ValidateQuantityFrom();
            }
        }

        // When text box lost focus   -----------------------------------
        private void tQtyFrom_Leave(object sender, System.EventArgs e)
        {
            ValidateQuantityFrom();
        }
        #endregion

        #region Main Button
        // When apply button click    -----------------------------------
        private void btnApply_Click(object sender, System.EventArgs e)
        {
            // Disabling Apply after a successful save marks the form as having no unsaved changes
            // for IsConfirmed and btnOK_Click.
            if (SaveData())
            {
                btnApply.Enabled = false;
            }
        }

        // When cancel button click   -----------------------------------
        private void btnCancel_Click(object sender, System.EventArgs e)
        {
        }

        // When OK button click       -----------------------------------
        private void btnOK_Click(object sender, System.EventArgs e)
        {
            // With Apply disabled there is nothing to save and the form closes at once; otherwise
            // it closes only if the save succeeds.
            if (!btnApply.Enabled || SaveData())
            {
                Close();
            }
        }
        #endregion

        #region Convert to       
        //When part to changed       -----------------------------------
        private void cbPartTo_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            // Relies on cbPartTo having been filled from m_alConvertToItemList in the same order
            // in EnableConvertTo.
            object[] objConvertedTo = (object[])m_alConvertToItemList[cbPartTo.SelectedIndex];
            m_oConvertToItem = (InventoryItem)objConvertedTo[0];

            // Reset location
            cbLocationTo.Items.Clear();
            cbLocationTo.Text = "Select location...";
            foreach (ItemLocation loc in m_oConvertToItem.ItemLocations)
            {
                // Target locations are listed in ItemLocations order, which
                // cbLocationTo_SelectedIndexChanged depends on.
                cbLocationTo.Items.Add(loc.Branch);
            }

            // Reset quantity
            string sFactor = Convert.ToString(objConvertedTo[1]);
            // Example: a source quantity of 3 with factor "2.5" gives 7.5, shown both as the
            // editable output and as the "of" total.
            m_fConvertToQty = m_fConvertFromQty * double.Parse(sFactor);
            tQtyTo.Text = m_fConvertToQty.ToString();
            tQtyTotal.Text = m_fConvertToQty.ToString();
        }

        //When location changed       -----------------------------------
        private void cbLocationTo_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            // Index lookup is valid because the combo was refilled from this item's ItemLocations
            // in cbPartTo_SelectedIndexChanged.
            m_oConvertToLoc = (ItemLocation)m_oConvertToItem.ItemLocations[cbLocationTo.SelectedIndex];
        }

        // When ENTER key is pressed  -----------------------------------
        private void tQtyTo_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
        {
            if (e.KeyChar == '\r')
            {
                ValidateQuantityTo();
            }
        }

        // When text box lost focus   -----------------------------------
        private void tQtyTo_Leave(object sender, System.EventArgs e)
        {
            ValidateQuantityTo();
        }
        #endregion

        /// <summary>
        /// Looks up the typed code when there is no current item, or after IsConfirmed allows a
        /// replacement, and resets the form through FillConvertFromData.
        /// </summary>
        private void ValidateConvertFromItem()
        {
            // Always search new item if first input or confirm replace old item
            if (m_oConvertFromItem == null || IsConfirmed())
            {
                //---Search changed item
                m_oConvertFromItem = PartConverterUtil.GetItemByCode(m_oDataAccess, tPartFrom.Text.Trim());
                // Called even when the lookup returns null, so both sides are cleared and the "not
                // found" message appears.
                FillConvertFromData();
            }
            else
            {
                // If the user cancels the unsaved-changes prompt, the edited code is reverted to
                // the current item's code.
                tPartFrom.Text = m_oConvertFromItem.Code;                
            }
        }

        private void ValidateQuantityFrom()
        {
            try
            {
                // Any parse failure, including an empty box, becomes -1 so it falls into the same
                // error path as zero or negative input.
                m_fConvertFromQty = double.Parse(tQtyFrom.Text.Trim());
            }
            catch
            {
                m_fConvertFromQty = -1;
            }

            if (m_fConvertFromQty <= 0)
            {
                MessageBox.Show("Quantity has to be greater than zero.", "Part Converter", MessageBoxButtons.OK, MessageBoxIcon.Error);
                tQtyFrom.Focus();
                // Focus returns to the box with its text selected so the user can retype at once.
                tQtyFrom.Select(0, tQtyFrom.Text.Length);
            }
            else
            {
                // A valid quantity rebuilds the target list, which also means the conversion
                // targets are reloaded on every valid entry.
                EnableConvertTo();
            }
        }

        private void ValidateQuantityTo()
        {
            try
            {
                // Same parse-or-minus-one rule as ValidateQuantityFrom; a bad value is kept as -1
                // so SaveData refuses to save.
                m_fConvertToQty = double.Parse(tQtyTo.Text.Trim());
            }
            catch
            {
                m_fConvertToQty = -1;
            }

            if (m_fConvertToQty <= 0)
            {
                MessageBox.Show("Quantity has to be greater than zero.", "Part Converter", MessageBoxButtons.OK, MessageBoxIcon.Error);
                tQtyTo.Focus();
                tQtyTo.Select(0, tQtyTo.Text.Length);
            }
        }

        /// <summary>
        /// Resets every source and target field to its empty state before filling the source side,
        /// so no selection from a previous item survives.
        /// </summary>
        private void FillConvertFromData()
        {
            tDescFrom.Text = "";
            cbLocationFrom.Items.Clear();
            cbLocationFrom.Text = "Select location...";
            m_oConvertFromLoc = null;
            tQtyFrom.Text = "";
            // Quantity and location are cleared together, forcing the user to re-enter both before
            // EnableConvertTo unlocks the target side.
            m_fConvertFromQty = -1;

            tDescTo.Text = "";
            cbPartTo.Items.Clear();
            cbPartTo.Text = "Select... Item [Factor]";
            m_oConvertToItem = null;
            cbLocationTo.Items.Clear();
            cbLocationTo.Text = "Select location...";
            m_oConvertToLoc = null;
            tQtyTo.Text = "";
            m_fConvertToQty = -1;

            cbPartTo.Enabled = false;
            cbLocationTo.Enabled = false;
            tQtyTo.Enabled = false;
            // Turning Apply off here also clears the unsaved-changes flag, since the old
            // conversion is discarded.
            btnApply.Enabled = false;

            if (m_oConvertFromItem != null)
            {
                tPartFrom.Text = m_oConvertFromItem.Code;
                tDescFrom.Text = m_oConvertFromItem.Description;
                foreach (ItemLocation loc in m_oConvertFromItem.ItemLocations)
                {
                    // Branch names are listed in ItemLocations order to keep combo indices aligned
                    // with location objects.
                    cbLocationFrom.Items.Add(loc.Branch);
                }
            }
            else
            {
                MessageBox.Show("Item code not found.", "Part Converter", MessageBoxButtons.OK, MessageBoxIcon.Error);
                // The rejected code stays in the box, selected, for correction.
                tPartFrom.Select(0, tPartFrom.Text.Length);
            }
        }

        /// <summary>
        /// Unlocks the target controls and rebuilds the target list only when a source item,
        /// location and positive quantity are all set; the return value reports whether that
        /// happened.
        /// </summary>
        private bool EnableConvertTo()
        {
            if (m_oConvertFromItem != null && m_oConvertFromLoc != null && m_fConvertFromQty > 0)
            {
                cbPartTo.Enabled = true;
                cbLocationTo.Enabled = true;
                tQtyTo.Enabled = true;
                // Enabling Apply here marks the form as holding unsaved changes even before a
                // target is chosen.
                btnApply.Enabled = true;
                m_alConvertToItemList = GetConvertToItems();
                cbPartTo.Items.Clear();
                foreach (object[] objConvertToItem in m_alConvertToItemList)
                {
                    InventoryItem objConvertToItem_UN = (InventoryItem)objConvertToItem[0];
                    string sFactor = Convert.ToString(objConvertToItem[1]);
                    // Each entry shows as code followed by the factor in brackets, e.g. "ABC
                    // [2.5]" for code ABC and factor 2.5.
                    cbPartTo.Items.Add(objConvertToItem_UN.Code + "  [" + sFactor + "]");
                }
                return true;
            }
            else
            {
                return false;
            }
        }

        /// <summary>
        /// Returns { item, factor } pairs for the current source item's code, skipping any target
        /// whose item lookup returns null; on error it returns whatever was collected so far,
        /// possibly an empty list.
        /// </summary>
        private ArrayList GetConvertToItems()
        {
            ArrayList alItemList = new ArrayList();
            // With the FENMERO schema the rows come from the GetPartConversion stored procedure.
            // Otherwise they are read straight from the PartConversion table of the inventory
            // database.
            if (this.m_oSchedulerConfiguration.UseFENMEROSchema)
            {

                SqlConnection objConnection = null;
                SqlCommand objCommand = null;
                SqlDataReader objSqlDataReader = null;

                try
                {
                    objConnection = GetFENMEROConn();
                    objCommand = new SqlCommand("GetPartConversion", objConnection);
                    objCommand.CommandType = CommandType.StoredProcedure;
                    // The source item's code is sent as a typed VarChar parameter rather than
                    // joined into the command text.
                    this.AddParams(ref objCommand, "@ConvertFrom", SqlDbType.VarChar, m_oConvertFromItem.Code.ToString());
                    this.SetCommandTimeout(ref objCommand);
                    objSqlDataReader = objCommand.ExecuteReader();

                    while (objSqlDataReader.Read())
                    {
                        //Get item
                        InventoryItem oItemUN = PartConverterUtil.GetItem(m_oDataAccess, objSqlDataReader[("ConvertToID")]);
                        if (oItemUN != null)
                        {
                            // Factor is stored as text and parsed later with double.Parse when a
                            // target is chosen.
                            alItemList.Add(new object[] { oItemUN, objSqlDataReader[("Factor")].ToString() });
                        }
                    }
                }
                catch (Exception Ex)
                {
                    // Errors in this branch are shown in the application's error dialog and the
                    // partial list is still returned.
                    ErrorHandler oErrorHandler = new ErrorHandler(Ex);
                    oErrorHandler.ShowDialog();
                    oErrorHandler.Dispose();
                }
                finally
                {
                    // Reader and connection are closed in finally so the FENMERO connection is
                    // released on both success and failure.
                    if (objSqlDataReader != null)
                    {
                        objSqlDataReader.Close();
                        objSqlDataReader.Dispose();
                    }
                    if (objConnection != null)
                    {
                        objConnection.Close();
                        objConnection.Dispose();
                    }
                }

            }
            else
            {
                try
                {
                    // Uses the inventory connection string instead of the FENMERO one used by the
                    // other branch.
                    SqlConnection oConnection = new SqlConnection(m_oSchedulerConfiguration.InventoryConnectionString);
                    oConnection.Open();
                    string SQLString = "SELECT ConvertToID, Factor FROM PartConversion";
                    SQLString += " WHERE ConvertFrom = @ConvertFrom";
                    SqlCommand oCmd = new SqlCommand(SQLString, oConnection);
                    oCmd.CommandType = CommandType.Text;
                    this.AddParams(ref oCmd, "@ConvertFrom", SqlDbType.VarChar, m_oConvertFromItem.Code);

                    SqlDataAdapter oDataAdapter = new SqlDataAdapter(oCmd);
                    SqlCommandBuilder oCmdBuilder = new SqlCommandBuilder(oDataAdapter);

                    DataSet oDataSet = new DataSet();
                    // Fill reads all matching rows into memory, so the connection can be closed
                    // before the item lookups below run.
                    oDataAdapter.Fill(oDataSet, "PartConversions");
                    oConnection.Close();
                    DataTable oPartConversionTable = oDataSet.Tables["PartConversions"];

                    foreach (DataRow objRow in oPartConversionTable.Rows)
                    {
                        // Get Item
                        InventoryItem oItemUN = PartConverterUtil.GetItem(m_oDataAccess, Convert.ToString(objRow["ConvertToID"]));
                        if (oItemUN != null)
                        {
                            alItemList.Add(new object[] { oItemUN, objRow["Factor"].ToString() });
                        }
                    }
                }
                catch (Exception)
                {
                }
            }
            return alItemList;
        }

        /// <summary>
        /// Returns true when there are no unsaved changes, or when the user answers No (discard) or
        /// Yes with a successful save; returns false on Cancel or a failed save.
        /// </summary>
        private bool IsConfirmed()
        {
            if (btnApply.Enabled)
            {
                // Only reached while Apply is enabled, which is this form's marker for pending
                // changes.
                DialogResult dialogResult = MessageBox.Show("Changes haven't been saved. Save?", "Part Converter", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning);

                if (dialogResult == DialogResult.Cancel)
                {
                    return false;
                }
                else if (dialogResult == DialogResult.Yes)
                {
                    if (!SaveData())
                    {
                        return false;
                    }
                }
            }
                   
            return true;
        }

        //Save Det
        private bool SaveData()
        {
            // The three checks run in order and stop at the first missing piece: target item, then
            // target location, then quantity.
            if (m_oConvertToItem == null)
            {
                MessageBox.Show("ConvertTo item is not selected.", "Part Converter", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return false;
            }
            if (m_oConvertToLoc == null)
            {
                MessageBox.Show("ConvertTo location is not selected.", "Part Converter", MessageBoxButtons.OK, MessageBoxIcon.Error);
                cbLocationTo.Focus();
                return false;
            }
            if (m_fConvertToQty <= 0)
            {
                // Reuses ValidateQuantityTo to show the error message and put focus on the
                // quantity box.
                ValidateQuantityTo();
                return false;
            }

            // Clones are taken before the quantities change, so each save call receives an item as
            // it was before, paired with the live item that has the new quantities.
            InventoryItem oModifiedItemFrom = (InventoryItem)m_oConvertFromItem.Clone();
            InventoryItem oModifiedItemTo = (InventoryItem)m_oConvertToItem.Clone();
            // Available and on-hand quantities move together; the source loses the input quantity
            // and the target gains the output quantity, e.g. 3 out and 7.5 in at factor 2.5.
            m_oConvertFromLoc.AvailableQuantity -= m_fConvertFromQty;
            m_oConvertFromLoc.QuantityOnHand    -= m_fConvertFromQty;
            m_oConvertToLoc.AvailableQuantity   += m_fConvertToQty;
            m_oConvertToLoc.QuantityOnHand      += m_fConvertToQty;

            bool bSuccess = false;
            try
            {
                // The source item is saved first, with a reason naming the target code, against
                // the source location's branch.
                m_oDataAccess.SaveInventoryItemByReason(oModifiedItemFrom, m_oConvertFromItem, "Converted to " + m_oConvertToItem.Code, m_oConvertFromLoc.BranchID, m_oClsAppObject.User.UserID.ToString(), InventoryTransactionDocType.idtPartConversion);
                // The target is saved with the mirror reason; if this call throws after the first
                // save succeeded, the method still reports failure.
                m_oDataAccess.SaveInventoryItemByReason(oModifiedItemTo, m_oConvertToItem, "Converted from " + m_oConvertFromItem.Code, m_oConvertToLoc.BranchID, m_oClsAppObject.User.UserID.ToString(), InventoryTransactionDocType.idtPartConversion);
                bSuccess = true;
            }
            catch (Exception Ex)
            {
                // Any exception from either save is reported to the user and turned into a false
                // result instead of being rethrown.
                MessageBox.Show("Save failed.\r\n" + Ex.Message, "Part Converter", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            return bSuccess;
        }

        /// <summary>
        /// Opens the connection before returning, so the caller must close and dispose it.
        /// </summary>
        protected SqlConnection GetFENMEROConn()
        {
            SqlConnection objSqlConn = new SqlConnection();
            objSqlConn.ConnectionString = this.m_oSchedulerConfiguration.FENMEROConnectionString;
            objSqlConn.Open();
            return objSqlConn;
        }

        /// <summary>
        /// The parameter is added with an explicit SQL type, then found again by name to set its
        /// value.
        /// </summary>
        private void AddParams(ref SqlCommand Command, string PropertyName, System.Data.SqlDbType Type, object Value)
        {
            Command.Parameters.Add(PropertyName, Type);
            Command.Parameters[PropertyName].Value = Value;
        }

        private void SetCommandTimeout(ref SqlCommand oCommand)
        {
            if (this.m_oSchedulerConfiguration != null)
            {
                // The configured timeout is cast to int because ADO.NET's CommandTimeout takes
                // whole seconds.
                oCommand.CommandTimeout = (int)this.m_oSchedulerConfiguration.CommandTimeOut;
            }
            else
            {
                // Without a configuration the command waits up to 600 seconds.
                oCommand.CommandTimeout = 600;
            }
        }

    }
}
