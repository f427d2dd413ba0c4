/*
 * A Windows Forms dialog that edits one Part record. The constructor fills lookup combos from the
 * parts connection and from a second connection string, loads the part by ID when one is given,
 * and shows it. Accept builds a new Part from the controls, validates it and saves it. Brand,
 * catalog, product and style combos cascade: each selection reloads the next list with a
 * parameterized query on the shared SqlConnection, and a brand change also filters the discount
 * codes. ChangedFlags and ChangedTree compare m_LoadedPart with m_SavedPart, so they can be read
 * only after a successful Accept.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Drawing;
using System.Windows.Forms;
using System.Data.SqlClient;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;

namespace WeltaRiaEditor.Parts
{
    public class PartEditForm : Form
    {
        /// <summary>
        /// Part as loaded from the database or seeded by InitializeFromTrackPoint; TrySavePart
        /// never modifies it, so it stays the baseline for ChangedFlags and ChangedTree.
        /// </summary>
        Part m_LoadedPart;
        /// <summary>
        /// Assigned only after TrySavePart has validated and saved, so it stays null until the
        /// dialog has returned OK.
        /// </summary>
        Part m_SavedPart;
        /// <summary>
        /// Caller-supplied connection used for every combo query and for loading and saving the
        /// part; ExecuteReader needs it open, and this form never closes or disposes it.
        /// </summary>
        SqlConnection m_Conn;
        /// <summary>
        /// Connection string used only to fetch the discount list and the discount codes.
        /// </summary>
        string m_sCenterPointConnectionString;
        /// <summary>
        /// Maps a brand ID from the Brands table to the brand ID that DiscountCode entries carry;
        /// PopulateDiscountCodes looks up the selected brand here.
        /// </summary>
        Dictionary<int, int> m_oPKBrands;
        /// <summary>
        /// Full discount-code list fetched once; PopulateDiscountCodes filters it per brand each
        /// time the brand changes.
        /// </summary>
        DiscountCodeList m_alDiscountCodes;
        /// <summary>
        /// Holds the constructor flag that also hides or shows the fractional-quantity checkbox.
        /// </summary>
        private bool m_EnableFractionalQty;

        private System.ComponentModel.IContainer components = null;
        private Button btnCancel;
        private Button btnAccept;
        private Label lblBrand;
        private ComboBox cboBrand;
        private ComboBox cboCatalog;
        private Label lblCatalog;
        private ComboBox cboStyle;
        private Label lblStyle;
        private ComboBox cboProduct;
        private Label lblProduct;
        private Label lblNumber;
        private TextBox txtNumber;
        private TextBox txtCompany;
        private Label lblCompany;
        private CheckBox chkActive;
        private CheckBox chkAvail;
        private Label lblExtDesc;
        private TextBox txtExtendedDesc;
        private Label lblRequired;
        private TextBox txtDescription;
        private Label lblDescription;
        private DorroTo.ZALDETIACalendarControl.DatePicker dtpAvailable;
        private Label lblAvailDate;
        private Label lblEndMfgDt;
        private Label lblObsDate;
        private TextBox txtUOM;
        private Label lblUOM;
        private TextBox txtListPrice;
        private Label lblListPrice;
        private TextBox txtListPriceAdder;
        private Label lblListPriceAdder;
        private CheckBox chkConfigurable;
        private CheckBox chkCutLength;
        private CheckBox chkFractionalQty;
        private TextBox txtNodeString;
        private Label lblNodeString;
        private TextBox txtSVG;
        private Label lblSVG;
        private TextBox txtPNG;
        private Label lblPNG;
        private TextBox txtReplNote;
        private Label lblReplNote;
        private TextBox txtExplName;
        private Label lblExplName;
        private TextBox txtExplDesc;
        private Label lblExplDesc;
        private TextBox txtBubbleItems;
        private Label lblBubbleItems;
        private TextBox txtBubble;
        private Label lblBubble;
        private TextBox txtDVGroup;
        private Label lblDVGroup;
        private TextBox txtShipClass;
        private Label lblShipClass;
        private TextBox txtShipQty;
        private Label lblShipQty;
        private TextBox txtHeight;
        private Label lblHeight;
        private TextBox txtWidth;
        private Label lblWidth;
        private TextBox txtWeight;
        private Label lblWeight;
        private TextBox txtDepth;
        private Label lblDepth;
        private DorroTo.ZALDETIACalendarControl.DatePicker dtpEndMfg;
        private DorroTo.ZALDETIACalendarControl.DatePicker dtpObsolete;
        private TextBox txtDXFFileName;
        private Label lblDXF;
        private Label lblPPX;
        private TextBox txtPPXFileName;
        private ComboBox cboDiscountName;
        private ComboBox cboListPriceUnits;
        private TextBox txtCutLengthUoM;
        private Label lblListPriceUnit;
        private Label lblStockLength;
        private TextBox txtStockLength;
        private TextBox txtReplacementPart;
        private Label lblReplacementPart;
        private Label lblDiscountCodeName;
        private ComboBox cboDiscountCodeName;
        private TextBox txtLeadTime;
        private Label lbLeadTime;

        /// <summary>
        /// Steps run in a fixed order. Controls exist only after InitializeComponent. m_Conn must
        /// be set before LoadBrands queries it. The discount codes must be loaded before
        /// PopulateDiscountCodes filters them. The list-price-unit combo needs its data source
        /// before DisplayPart sets its SelectedValue.
        /// </summary>
        public PartEditForm( int PartID, SqlConnection PartsConn, string CenterPointConnectionString,
            Icon Icon, bool CalledFromTrackPoint, bool EnableFractionalQty )
            : base()
        {
            InitializeComponent();

            this.chkFractionalQty.Visible = this.m_EnableFractionalQty = EnableFractionalQty;

            // Wired here rather than in InitializeComponent; each handler reloads the combo below
            // it in the brand, catalog, product, style chain.
            this.cboBrand.SelectedValueChanged += new EventHandler( cboBrand_SelectedValueChanged );
            this.cboCatalog.SelectedValueChanged += new EventHandler( cboCatalog_SelectedValueChanged );
            this.cboProduct.SelectedValueChanged += new EventHandler( cboProduct_SelectedValueChanged );

            if( Icon != null )
                this.Icon = Icon;

            m_sCenterPointConnectionString = CenterPointConnectionString;

            m_Conn = PartsConn;
            LoadBrands();

            LoadDiscounts();
            PopulateListPriceUnits();

            LoadDiscountCodes();
            // Passing -1 lists only the codes whose BrandID is -1 until a brand is chosen.
            PopulateDiscountCodes( -1 );

            // With PartID 0 or less the blank Part is kept, which ChangedTree treats as a new part
            // because its ID is below 1.
            m_LoadedPart = new Part();
			if( PartID > 0 )
				m_LoadedPart.LoadFromDatabase(PartID, m_Conn, null);

            // When CalledFromTrackPoint is set, the controls stay empty until the caller runs
            // InitializeFromTrackPoint, which does its own DisplayPart.
            if( !CalledFromTrackPoint )
				DisplayPart(m_LoadedPart);
		}

		/// <summary>
		/// Initializes the dialog to display a Part that will be added to the database when the 
		/// user clicks the Accept button.
		/// </summary>
		/// <param name="PartCode">e.g. "9402"</param>
		/// <param name="Description">An extended description for the Part.</param>
		public void InitializeFromTrackPoint( string PartCode, string Description, float ResellPrice, float LeadTime, 
		string ResellUnitOfMeasure, string CutLengthUnitOfMeasure, float? Length, string DiscountName, string ReplacementPartCode, DateTime ObsoleteDate )
        {
            // The caller's values overwrite whatever the constructor loaded into m_LoadedPart, but
            // its ID is left alone and TrySavePart copies it onto the saved Part.
            this.m_LoadedPart.PartNumber = PartCode;
            this.m_LoadedPart.PartExtendedDescription = Description;
            this.m_LoadedPart.PartListPrice = ResellPrice;
            this.m_LoadedPart.LeadTime = LeadTime;
            this.m_LoadedPart.UnitOfMeasure = ResellUnitOfMeasure;
            this.m_LoadedPart.CutLengthUnitOfMeasure = CutLengthUnitOfMeasure;
            // Null stock length shows as an empty box, which TrySavePart turns back into null.
            this.m_LoadedPart.StockLength = Length;
            this.m_LoadedPart.DiscountName = DiscountName;

            // An empty replacement code keeps the value already on the loaded part, and the box
            // stays editable below.
            if( !String.IsNullOrEmpty( ReplacementPartCode ) )
            {
                this.m_LoadedPart.ReplacementItemMasterCode = ReplacementPartCode;
            }

            // DateTime.MinValue is the caller's way of saying no obsolete date, so the part keeps
            // its own date and the picker stays editable.
            if( ObsoleteDate != DateTime.MinValue )
            {
                this.m_LoadedPart.ObsoleteDate = ObsoleteDate;
            }

            // Populate the form controls with data from the passed in Part object before the
            // TrackPoint values below are forced, so the stored Part cannot undo them.
            this.DisplayPart( this.m_LoadedPart );

            // Every field the caller supplied is locked so the saved part repeats the caller's
            // values.
            this.txtNumber.Enabled =
            this.txtListPrice.Enabled =
            this.txtExtendedDesc.Enabled =
            this.txtListPrice.Enabled =
            this.txtUOM.Enabled =
            this.txtCutLengthUoM.Enabled =
            this.cboDiscountName.Enabled =
            this.txtStockLength.Enabled =
            this.txtLeadTime.Enabled = false;
            // The replacement part can be typed only when the caller gave none.
            this.txtReplacementPart.Enabled = String.IsNullOrEmpty( ReplacementPartCode );
            this.dtpObsolete.Enabled = ( ObsoleteDate == DateTime.MinValue );

            // Allow the Part to be available and orderable in BigScreen.
            this.chkActive.Checked = true;
            // Disabled after being checked so the user cannot change it, and TrySavePart writes
            // PartStatus false and AvailableForPartsOnlyDealer true.
            this.chkActive.Enabled = false;
            this.chkAvail.Checked = true;
            this.chkAvail.Enabled = false;

            // Default all Parts from TrackPoint to be Non-Configurable.
            this.chkConfigurable.Checked = false;
            this.chkConfigurable.Enabled = false;
        }

        /// <summary>
        /// True when the active flag or the parts-only-dealer flag differs between the part as
        /// loaded and the part as saved. It dereferences m_SavedPart, so read it only after the
        /// dialog returned OK.
        /// </summary>
        public bool ChangedFlags
        {
            get
            {
                return (
                    this.m_LoadedPart.PartStatus != this.m_SavedPart.PartStatus ||
                    this.m_SavedPart.AvailableForPartsOnlyDealer != this.m_LoadedPart.AvailableForPartsOnlyDealer
                    );
            }
        }

        /// <summary>
        /// True for a new part (ID below 1) or when brand, catalog, product, style or node string
        /// moved. Null and empty node strings count as equal: loaded null and saved "" (a trimmed
        /// empty box is never null) gives false.
        /// </summary>
        public bool ChangedTree
        {
            get
            {
                bool ret = m_LoadedPart.ID < 1;
                ret |= this.m_LoadedPart.StyleShapeID != this.m_SavedPart.StyleShapeID;
                ret |= this.m_LoadedPart.ProductID != this.m_SavedPart.ProductID;
                ret |= this.m_LoadedPart.CatalogID != this.m_SavedPart.CatalogID;
                ret |= this.m_LoadedPart.BrandID != this.m_SavedPart.BrandID;
                // The raw string comparison is only a quick filter; the null-normalized comparison
                // below decides.
                if( !ret && this.m_LoadedPart.NodeString != this.m_SavedPart.NodeString )
                {
                    string sTemp1 = this.m_LoadedPart.NodeString;
                    if( sTemp1 == null )
                        sTemp1 = String.Empty;
                    string sTemp2 = this.m_SavedPart.NodeString;
                    if( sTemp2 == null )
                        sTemp2 = String.Empty;

                    ret = ( sTemp1 != sTemp2 );
                }

                return ret;
            }
        }

        /// <summary>
        /// A cleared product selection reloads styles with parent -1, which drops the previous
        /// product's styles.
        /// </summary>
        void cboProduct_SelectedValueChanged( object sender, EventArgs e )
        {
            if( this.cboProduct.SelectedItem == null )
                LoadStyles( -1 );
            else
                LoadStyles( ( (NameID) this.cboProduct.SelectedItem ).ID );
        }

        /// <summary>
        /// Choosing a catalog also reloads styles with -1, because any style chosen earlier
        /// belonged to the old catalog's product.
        /// </summary>
        void cboCatalog_SelectedValueChanged( object sender, EventArgs e )
        {
            if( this.cboCatalog.SelectedItem == null )
                LoadProducts( -1 );
            else
            {
                LoadProducts( ( (NameID) this.cboCatalog.SelectedItem ).ID );
                LoadStyles( -1 );
            }
        }

        /// <summary>
        /// A brand change refilters the discount codes to that brand and reloads catalogs. Products
        /// and styles are reloaded with -1 so lists left from the old brand disappear until a
        /// catalog is chosen.
        /// </summary>
        void cboBrand_SelectedValueChanged( object sender, EventArgs e )
        {
            if( cboBrand.SelectedItem == null )
                LoadCatalogs( -1 );
            else
            {
                this.LoadCatalogs( ( (NameID) this.cboBrand.SelectedItem ).ID );
                this.PopulateDiscountCodes( ( (NameID) this.cboBrand.SelectedItem ).ID );
                LoadProducts( -1 );
                LoadStyles( -1 );
            }
        }

        private void btnCancel_Click( object sender, EventArgs e )
        {
            this.DialogResult = DialogResult.Cancel;
        }

        /// <summary>
        /// A failed validation leaves DialogResult unset, so the modal dialog stays open for
        /// corrections; setting OK closes it.
        /// </summary>
        private void btnAccept_Click( object sender, EventArgs e )
        {
            bool ok = TrySavePart();
            if( ok )
                this.DialogResult = DialogResult.OK;
        }

        /// <summary>
        /// Keeps cut length and fractional quantity mutually exclusive and enables the cut-length
        /// unit controls.
        /// </summary>
        private void chkCutLength_CheckedChanged( object sender, EventArgs e )
        {
            this.CheckAllowCutLengthFlag();
        }

        /// <summary>
        /// Unchecks fractional quantity again whenever cut length is on.
        /// </summary>
        private void chkFractionalQty_CheckedChanged( object sender, EventArgs e )
        {
            CheckAllowFractionalQuantityFlag();
        }

        /// <summary>
        /// Populates the form controls with data from a Part object.
        /// </summary>
        private void DisplayPart( Part part )
        {
            // PartStatus is the reverse of the Active box: true means inactive.
            this.chkActive.Checked = !part.PartStatus;
            this.chkAvail.Checked = part.AvailableForPartsOnlyDealer;
            this.chkConfigurable.Checked = part.Configurable;
            this.chkCutLength.Checked = part.CutLengthAvailable;
            // If the part has both cut length and fractional quantity set, this check is undone by
            // chkFractionalQty's handler, because cut length was checked just before.
            this.chkFractionalQty.Checked = part.FractionalQuantityAvailable;
            this.txtBubble.Text = part.Bubble;
            this.txtBubbleItems.Text = part.BubbleItems;
            this.txtCompany.Text = part.Company;
            // Negative sizes mean not set and leave the box untouched. Weight -1 keeps an empty
            // box, which TrySavePart parses back to its -1 default.
            if( part.PartDepth >= 0 )
                this.txtDepth.Text = part.PartDepth.ToString();
            this.txtDescription.Text = part.PartDescription;
            this.txtDVGroup.Text = part.DrawingViewGrouping;
            this.txtExplDesc.Text = part.ExplodedViewDrawingDescription;
            this.txtExplName.Text = part.ExplodedViewDrawingName;
            this.txtExtendedDesc.Text = part.PartExtendedDescription;
            if( part.PartHeight >= 0 )
                this.txtHeight.Text = part.PartHeight.ToString();
            // The current culture's currency format, for example 12.5 as "$12.50" under en-US,
            // which ParseCurrency reads back through NumberStyles.Currency.
            this.txtListPrice.Text = part.PartListPrice.ToString( "c" );
            this.txtListPriceAdder.Text = part.PartListPriceAdder.ToString( "c" );
            this.txtNodeString.Text = part.NodeString;
            this.txtNumber.Text = part.PartNumber;
            this.txtPNG.Text = part.DrawingImagePNG;
            this.txtReplacementPart.Text = part.ReplacementItemMasterCode;
            this.txtReplNote.Text = part.ReplacementPartNote;
            this.txtShipClass.Text = part.ShippingClass;
            if( part.ShippingQuantity >= 0 )
                this.txtShipQty.Text = part.ShippingQuantity.ToString();
            this.txtSVG.Text = part.DrawingImageSVG;
            this.txtUOM.Text = part.UnitOfMeasure;
            if( part.PartWeight >= 0 )
                this.txtWeight.Text = part.PartWeight.ToString();
            if( part.PartWidth >= 0 )
                this.txtWidth.Text = part.PartWidth.ToString();
            if( part.LeadTime >= 0 )
                this.txtLeadTime.Text = part.LeadTime.ToString();
            // The pickers are written after the checkboxes; nothing here depends on their order.
            this.dtpAvailable.Value = part.AvailableDate;
            this.dtpEndMfg.Value = part.EndMfgDate;
            this.dtpObsolete.Value = part.ObsoleteDate;

            if( part.DiscountName == null )
                this.cboDiscountName.Text = string.Empty;
            else
                this.cboDiscountName.Text = part.DiscountName;
            this.txtDXFFileName.Text = part.DXFFileName;
            this.txtPPXFileName.Text = part.PPXFileName;

            // Set after chkCutLength, whose handler clears this box when cut length is off, so a
            // loaded unit is not wiped.
            this.txtCutLengthUoM.Text = part.CutLengthUnitOfMeasure;

            // Cast to byte because the combo's values are the byte keys of the
            // PopulateListPriceUnits dictionary; set after the cut-length handler has reset it to
            // Resell.
            this.cboListPriceUnits.SelectedValue = (byte)part.PricingUnitOfMeasureSource;
            this.txtStockLength.Text = part.StockLength.HasValue ? part.StockLength.Value.ToString() : string.Empty;

            // Each selection fires that combo's SelectedValueChanged handler, which fills the next
            // combo, so brand must come before catalog, catalog before product and product before
            // style.
            SelectComboItem( part.BrandID, this.cboBrand );
            SelectComboItem( part.CatalogID, this.cboCatalog );
            SelectComboItem( part.ProductID, this.cboProduct );
            SelectComboItem( part.StyleShapeID, this.cboStyle );

            // Find and select the combo item
            if( !String.IsNullOrEmpty( part.DiscountCodeName ) )
            {
                // Starts at 1 because index 0 is the blank string PopulateDiscountCodes adds,
                // which is not a DiscountCode. Without a match, the blank entry chosen during the
                // brand refilter stays selected.
                for( int i = 1; i < this.cboDiscountCodeName.Items.Count; i++ )
                {
                    if( ( (DiscountCode) this.cboDiscountCodeName.Items[i] ).Name == part.DiscountCodeName )
                    {
                        this.cboDiscountCodeName.SelectedIndex = i;
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Reconstructs a Part object from the form, validates it and
        /// calls Part.SaveToDatabase() to save it in the database.
        /// </summary>
        /// <returns>false if validation fails; true otherwise.</returns>
        private bool TrySavePart()
        {
            // A fresh Part keeps m_LoadedPart unchanged for the Changed comparisons; only the ID
            // is carried over so the save refers to the same record.
            Part part = new Part();
            part.ID = this.m_LoadedPart.ID;	// Need to fetch the PartsID from the object we loaded earlier
            // Each parse appends its own space-led message through the ref string. For example,
            // weight "abc" and width "-2" give both messages together, and Trim drops the leading
            // space.
            string s = string.Empty;
            part.ShippingQuantity = this.ParseFloat( this.txtShipQty.Text, -1, ref s, "shipping quantity", true );
            part.PartWeight = this.ParseFloat( this.txtWeight.Text, -1, ref s, "weight", true );
            part.PartWidth = this.ParseFloat( this.txtWidth.Text, -1, ref s, "width", true );
            part.PartDepth = this.ParseFloat( this.txtDepth.Text, -1, ref s, "depth", true );
            part.PartHeight = this.ParseFloat( this.txtHeight.Text, -1, ref s, "height", true );
            part.PartListPrice = this.ParseCurrency( this.txtListPrice.Text, 0, ref s, "list price", true );
            // The adder may be negative; a blank box gives 0, as for list price.
            part.PartListPriceAdder = this.ParseCurrency( this.txtListPriceAdder.Text, 0, ref s, "list price adder", false );
            part.StockLength = this.ParseFloat( this.txtStockLength.Text, -1, ref s, "stock length", true );
            part.LeadTime = this.ParseFloat( this.txtLeadTime.Text, -1f, ref s, "lead time", true );
            // -1 can only come from a blank box here, because a typed negative is rejected above
            // and stops the save.
            if( part.StockLength == -1 ) part.StockLength = null;

            if( s.Length > 0 )
            {
                MessageBox.Show( s.Trim(), this.Text );
                return false;
            }

            part.PartStatus = !this.chkActive.Checked;
            part.AvailableForPartsOnlyDealer = chkAvail.Checked;
            part.Configurable = this.chkConfigurable.Checked;
            part.CutLengthAvailable = this.chkCutLength.Checked;
            part.FractionalQuantityAvailable = this.chkFractionalQty.Checked;
            part.Bubble = this.txtBubble.Text.Trim();
            part.BubbleItems = this.txtBubbleItems.Text.Trim();
            part.Company = this.txtCompany.Text.Trim();
            part.PartDescription = this.txtDescription.Text.Trim();
            part.DrawingViewGrouping = this.txtDVGroup.Text.Trim();
            part.ExplodedViewDrawingDescription = this.txtExplDesc.Text.Trim();
            part.ExplodedViewDrawingName = this.txtExplName.Text.Trim();
            part.PartExtendedDescription = this.txtExtendedDesc.Text.Trim();
            part.NodeString = this.txtNodeString.Text.Trim();
            part.PartNumber = this.txtNumber.Text.Trim();
            part.DrawingImagePNG = this.txtPNG.Text.Trim();
            part.DrawingImageSVG = this.txtSVG.Text.Trim();
            part.ReplacementItemMasterCode = this.txtReplacementPart.Text.Trim();
            part.ReplacementPartNote = this.txtReplNote.Text.Trim();
            part.ShippingClass = this.txtShipClass.Text.Trim();
            part.UnitOfMeasure = this.txtUOM.Text.Trim();
            part.AvailableDate = this.dtpAvailable.Value;
            part.EndMfgDate = this.dtpEndMfg.Value;
            part.ObsoleteDate = this.dtpObsolete.Value;
            part.BrandID = GetSelectedID( this.cboBrand );
            part.CatalogID = GetSelectedID( this.cboCatalog );
            part.ProductID = GetSelectedID( this.cboProduct );
            part.StyleShapeID = GetSelectedID( this.cboStyle );

            part.DiscountName = this.cboDiscountName.Text;

            part.PPXFileName = this.txtPPXFileName.Text.Trim();
            part.DXFFileName = this.txtDXFFileName.Text.Trim();
            part.CutLengthUnitOfMeasure = this.txtCutLengthUoM.Text.Trim();

            // Convert.ToByte turns the boxed byte key back into the enum.
            part.PricingUnitOfMeasureSource = (PartUnitOfMeasureSource)Convert.ToByte( this.cboListPriceUnits.SelectedValue );

            // Index 0 is the blank entry; with it selected, DiscountCodeName keeps the default of
            // the new Part.
            if( this.cboDiscountCodeName.SelectedItem != null && this.cboDiscountCodeName.SelectedIndex > 0 )
            {
                part.DiscountCodeName = ( (DiscountCode) this.cboDiscountCodeName.SelectedItem ).Name;
            }

            // validate the new data
            if( !part.Validate( out s ) )
            {
                MessageBox.Show( s.Trim(), this.Text );
                return false;
            }

            // m_SavedPart is set only after SaveToDatabase returns, so an exception leaves it
            // unchanged and the dialog open.
            part.SaveToDatabase( m_Conn, null );
            this.m_SavedPart = part;

            return true;
        }

        #region private parsing functions

        /// <summary>
        /// Blank or null text returns DefaultVal silently; bad text adds an error to ErrMsg and
        /// also returns DefaultVal.
        /// </summary>
        private int ParseInt( string Val, int DefaultVal, ref string ErrMsg, string FieldName )
        {
            int ret = DefaultVal;
            if( Val != null && Val.Length > 0 )
            {
                try
                {
                    ret = int.Parse( Val );
                }
                catch
                {
                    ErrMsg += " Invalid number in the " + FieldName + " field.";
                }
            }
            return ret;
        }

        /// <summary>
        /// float.Parse uses the current culture. With Positive set, a negative entry adds a message
        /// and returns DefaultVal, so "-3" for weight gives -1 plus an error. Blank text returns
        /// DefaultVal with no message.
        /// </summary>
        private float ParseFloat( string Val, float DefaultVal, ref string ErrMsg, string FieldName, bool Positive )
        {
            float ret = DefaultVal;
            if( Val != null && Val.Length > 0 )
            {
                try
                {
                    ret = float.Parse( Val );
                    if( Positive && ret < 0 )
                    {
                        ErrMsg += String.Format( " Field {0} is not a positive number.", FieldName );
                        return DefaultVal;
                    }
                }
                catch
                {
                    ErrMsg += " Invalid number in the " + FieldName + " field.";
                }
            }
            return ret;
        }

        /// <summary>
        /// NumberStyles.Currency accepts a currency symbol, group separators and parentheses. Under
        /// en-US, "$1,234.50" gives 1234.5 and "($5.00)" gives -5, which is flagged when Positive
        /// is set.
        /// </summary>
        private float ParseCurrency( string Val, float DefaultVal, ref string ErrMsg, string FieldName, bool Positive )
        {
            float ret = DefaultVal;
            if( Val != null && Val.Length > 0 )
            {
                try
                {
                    ret = float.Parse( Val, System.Globalization.NumberStyles.Currency );
                    if( Positive && ret < 0 )
                    {
                        ErrMsg += String.Format( " Field {0} is not a positive number.", FieldName );
                        return DefaultVal;
                    }
                }
                catch
                {
                    ErrMsg += " Invalid price in the " + FieldName + " field.";
                }
            }
            return ret;
        }
        #endregion

        #region private stuff for filling the comboboxes
        /// <summary>
        /// Any exception while fetching discounts is swallowed, leaving the combo empty. The combo
        /// is free-text with autocomplete, so a name can still be typed.
        /// </summary>
        void LoadDiscounts()
        {
            this.cboDiscountName.BeginUpdate();
            this.cboDiscountName.Items.Clear();

            SharedExternal.DiscountList alDiscounts = null;

            try
            {
                alDiscounts = SharedExternal.ClassLibrary.GetAllDiscounts( this.m_sCenterPointConnectionString );
            }
            catch { }

            if( alDiscounts != null )
            {
                this.cboDiscountName.Items.AddRange( alDiscounts.ToArray() );
            }

            this.cboDiscountName.EndUpdate();
        }

        /// <summary>
        /// Binds a byte-keyed dictionary so SelectedValue is the byte key ("Key") and the text
        /// shown is the label ("Value"). It ends by syncing the enabled states with the cut-length
        /// box.
        /// </summary>
        private void PopulateListPriceUnits()
        {
            Dictionary<byte, string> dataSource = new Dictionary<byte, string>();
            dataSource.Add( (byte)PartUnitOfMeasureSource.Resell, "Resell Unit" );
            dataSource.Add( (byte)PartUnitOfMeasureSource.CutLength, "Cut Length Unit" );
            cboListPriceUnits.DataSource = new BindingSource( dataSource, null );
            cboListPriceUnits.DisplayMember = "Value";
            cboListPriceUnits.ValueMember = "Key";
            cboListPriceUnits.SelectedValue = (byte)PartUnitOfMeasureSource.Resell;
            CheckAllowCutLengthFlag();
        }

        /// <summary>
        /// Turning cut length off clears the cut-length unit and forces Resell pricing; turning it
        /// on disables and clears fractional quantity. Both unit controls are usable only with cut
        /// length on.
        /// </summary>
        private void CheckAllowCutLengthFlag()
        {
            if( !chkCutLength.Checked )
            {
                txtCutLengthUoM.Text = string.Empty;
                cboListPriceUnits.SelectedValue = (byte)PartUnitOfMeasureSource.Resell;
                chkFractionalQty.Enabled = true;
            }
            else
            {
                chkFractionalQty.Enabled = false;
                chkFractionalQty.Checked = false;
            }
            txtCutLengthUoM.Enabled = chkCutLength.Checked;
            cboListPriceUnits.Enabled = chkCutLength.Checked;

        }
        /// <summary>
        /// Setting Checked false here raises CheckedChanged once more, but the second pass changes
        /// nothing, so it does not loop.
        /// </summary>
        private void CheckAllowFractionalQuantityFlag()
        {
            if( chkCutLength.Checked )
            {
                chkFractionalQty.Enabled = false;
                chkFractionalQty.Checked = false;
            }
            else
            {
                chkFractionalQty.Enabled = true;
            }
        }

        /// <summary>
        /// Run once in the constructor; both results are reused by every later
        /// PopulateDiscountCodes call.
        /// </summary>
        private void LoadDiscountCodes()
        {
            this.m_alDiscountCodes = SharedExternal.ClassLibrary.GetDiscountCodes( this.m_sCenterPointConnectionString );

            this.m_oPKBrands = SharedExternal.ClassLibrary.GetPKBrandsToBrands( m_Conn );
        }

        /// <summary>
        /// Rebuilds the list with a blank first entry, then the codes for the mapped brand and the
        /// codes with BrandID -1. If brand 5 maps to 12, codes with BrandID 12 or -1 appear. An
        /// unmapped brand or -1 shows only the -1 codes.
        /// </summary>
        private void PopulateDiscountCodes( int partBrandID )
        {
            int currentCenterpointBrandID = -1;
            int brandID;

            bool discountCodeSelected = false;
            DiscountCode oSelectedDiscountCode = null;

            if( partBrandID != -1 && m_oPKBrands.TryGetValue( partBrandID, out brandID ) )
            {
                currentCenterpointBrandID = brandID;
            }

            // The current choice is kept before Items.Clear drops the selection, then restored by
            // name if it survives the filter; otherwise the blank entry is selected.
            if( this.cboDiscountCodeName.SelectedIndex > 0 && this.cboDiscountCodeName.SelectedItem != null )
            {
                oSelectedDiscountCode = (DiscountCode)this.cboDiscountCodeName.SelectedItem;
            }

            this.cboDiscountCodeName.BeginUpdate();
            this.cboDiscountCodeName.Items.Clear();
            this.cboDiscountCodeName.Items.Add( string.Empty );
            foreach( DiscountCode discountCode in this.m_alDiscountCodes )
            {
                if( discountCode.BrandID == currentCenterpointBrandID || discountCode.BrandID == -1 )
                {
                    this.cboDiscountCodeName.Items.Add( discountCode );
                    // The flag keeps the first code with a matching name when several share it.
                    if( !discountCodeSelected && oSelectedDiscountCode != null && discountCode.Name == oSelectedDiscountCode.Name )
                    {
                        this.cboDiscountCodeName.SelectedItem = discountCode;
                        discountCodeSelected = true;
                    }
                }
            }

            if( !discountCodeSelected )
            {
                this.cboDiscountCodeName.SelectedIndex = 0;
            }

            this.cboDiscountCodeName.EndUpdate();
        }

        void LoadBrands()
        {
            // The query has no @ParentID, so the -1 parameter is ignored.
            LoadCombo( "SELECT ID, BrandName as Name FROM Brands", cboBrand, -1 );
        }

        void LoadCatalogs( int BrandID )
        {
            LoadCombo( "SELECT ID, CatalogName as Name FROM Catalogs WHERE BrandID = @ParentID", cboCatalog, BrandID );
        }

        void LoadProducts( int CatalogID )
        {
            LoadCombo( "SELECT ID, ProductName as Name FROM Products WHERE CatalogID = @ParentID", cboProduct, CatalogID );
        }

        void LoadStyles( int ProductID )
        {
            LoadCombo( "SELECT ID, StyleShapeName as Name FROM StylesShapes WHERE ProductID = @ParentID", cboStyle, ProductID );
        }

        /// <summary>
        /// Every combo starts with a NameID of -1 and empty name at index 0. The rows come from a
        /// parameterized query on m_Conn, and the reader is closed so the connection is free for
        /// the next query. SelectedItem is then cleared, leaving nothing chosen.
        /// </summary>
        void LoadCombo( string Query, ComboBox cbo, int ParentID )
        {
            cbo.BeginUpdate();
            cbo.Items.Clear();
            cbo.Items.Add( new NameID( -1, "" ) );

            SqlCommand cmd = new SqlCommand( Query, m_Conn );
            cmd.Parameters.AddWithValue( "@ParentID", ParentID );
            SqlDataReader dr = cmd.ExecuteReader();

            while( dr.Read() )
            {
                cbo.Items.Add( new NameID( (int) dr["ID"], (string) dr["Name"] ) );
            }

            dr.Close();

            cbo.EndUpdate();
            cbo.SelectedItem = null;
        }

        /// <summary>
        /// Searches a combo box for a particular ID and selects it if found.
        /// </summary>
        private void SelectComboItem( int ID, ComboBox cbo )
        {
            if( ID < 1 )
            {
                cbo.SelectedItem = null;
                return;
            }

            // Find and select the combo item
            foreach( NameID ni in cbo.Items )
            {
                if( ni.ID == ID )
                {
                    cbo.SelectedItem = ni;
                    return;
                }
            }
        }

        /// <summary>
        /// Gets the ID of the selected combo item, or -1 if no item is part of the selection.
        /// </summary>
        private int GetSelectedID( ComboBox cbo )
        {
            int ret = -1;
            if( cbo.SelectedItem != null )
                ret = ( (NameID) cbo.SelectedItem ).ID;
            return ret;
        }
        #endregion

        protected override void Dispose( bool disposing )
        {
            if( disposing && ( components != null ) )
            {
                components.Dispose();
            }
            base.Dispose( disposing );
        }

        #region Windows Form Designer generated code
        /// <summary>
        /// Builds the controls, takes their layout and text from the form's resources through
        /// ApplyResources, and wires Accept, Cancel and the two checkbox handlers; the combo
        /// handlers are wired in the constructor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager( typeof( PartEditForm ) );
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnAccept = new System.Windows.Forms.Button();
            this.lblBrand = new System.Windows.Forms.Label();
            this.cboBrand = new System.Windows.Forms.ComboBox();
            this.cboCatalog = new System.Windows.Forms.ComboBox();
            this.lblCatalog = new System.Windows.Forms.Label();
            this.cboStyle = new System.Windows.Forms.ComboBox();
            this.lblStyle = new System.Windows.Forms.Label();
            this.cboProduct = new System.Windows.Forms.ComboBox();
            this.lblProduct = new System.Windows.Forms.Label();
            this.lblNumber = new System.Windows.Forms.Label();
            this.txtNumber = new System.Windows.Forms.TextBox();
            this.txtCompany = new System.Windows.Forms.TextBox();
            this.lblCompany = new System.Windows.Forms.Label();
            this.chkActive = new System.Windows.Forms.CheckBox();
            this.chkAvail = new System.Windows.Forms.CheckBox();
            this.lblExtDesc = new System.Windows.Forms.Label();
            this.txtExtendedDesc = new System.Windows.Forms.TextBox();
            this.lblRequired = new System.Windows.Forms.Label();
            this.txtDescription = new System.Windows.Forms.TextBox();
            this.lblDescription = new System.Windows.Forms.Label();
            this.lblAvailDate = new System.Windows.Forms.Label();
            this.lblEndMfgDt = new System.Windows.Forms.Label();
            this.lblObsDate = new System.Windows.Forms.Label();
            this.txtUOM = new System.Windows.Forms.TextBox();
            this.lblUOM = new System.Windows.Forms.Label();
            this.txtListPrice = new System.Windows.Forms.TextBox();
            this.lblListPrice = new System.Windows.Forms.Label();
            this.txtListPriceAdder = new System.Windows.Forms.TextBox();
            this.lblListPriceAdder = new System.Windows.Forms.Label();
            this.chkConfigurable = new System.Windows.Forms.CheckBox();
            this.chkCutLength = new System.Windows.Forms.CheckBox();
            this.chkFractionalQty = new System.Windows.Forms.CheckBox();
            this.txtNodeString = new System.Windows.Forms.TextBox();
            this.lblNodeString = new System.Windows.Forms.Label();
            this.txtSVG = new System.Windows.Forms.TextBox();
            this.lblSVG = new System.Windows.Forms.Label();
            this.txtPNG = new System.Windows.Forms.TextBox();
            this.lblPNG = new System.Windows.Forms.Label();
            this.txtReplNote = new System.Windows.Forms.TextBox();
            this.lblReplNote = new System.Windows.Forms.Label();
            this.txtExplName = new System.Windows.Forms.TextBox();
            this.lblExplName = new System.Windows.Forms.Label();
            this.txtExplDesc = new System.Windows.Forms.TextBox();
            this.lblExplDesc = new System.Windows.Forms.Label();
            this.txtBubbleItems = new System.Windows.Forms.TextBox();
            this.lblBubbleItems = new System.Windows.Forms.Label();
            this.txtBubble = new System.Windows.Forms.TextBox();
            this.lblBubble = new System.Windows.Forms.Label();
            this.txtDVGroup = new System.Windows.Forms.TextBox();
            this.lblDVGroup = new System.Windows.Forms.Label();
            this.txtShipClass = new System.Windows.Forms.TextBox();
            this.lblShipClass = new System.Windows.Forms.Label();
            this.txtShipQty = new System.Windows.Forms.TextBox();
            this.lblShipQty = new System.Windows.Forms.Label();
            this.txtHeight = new System.Windows.Forms.TextBox();
            this.lblHeight = new System.Windows.Forms.Label();
            this.txtWidth = new System.Windows.Forms.TextBox();
            this.lblWidth = new System.Windows.Forms.Label();
            this.txtWeight = new System.Windows.Forms.TextBox();
            this.lblWeight = new System.Windows.Forms.Label();
            this.txtDepth = new System.Windows.Forms.TextBox();
            this.lblDepth = new System.Windows.Forms.Label();
            this.txtDXFFileName = new System.Windows.Forms.TextBox();
            this.lblDXF = new System.Windows.Forms.Label();
            this.lblPPX = new System.Windows.Forms.Label();
            this.txtPPXFileName = new System.Windows.Forms.TextBox();
            this.cboDiscountName = new System.Windows.Forms.ComboBox();
            this.cboListPriceUnits = new System.Windows.Forms.ComboBox();
            this.txtCutLengthUoM = new System.Windows.Forms.TextBox();
            this.lblListPriceUnit = new System.Windows.Forms.Label();
            this.dtpObsolete = new DorroTo.ZALDETIACalendarControl.DatePicker();
            this.dtpEndMfg = new DorroTo.ZALDETIACalendarControl.DatePicker();
            this.dtpAvailable = new DorroTo.ZALDETIACalendarControl.DatePicker();
            this.lblStockLength = new System.Windows.Forms.Label();
            this.txtStockLength = new System.Windows.Forms.TextBox();
            this.txtReplacementPart = new System.Windows.Forms.TextBox();
            this.lblReplacementPart = new System.Windows.Forms.Label();
            this.lblDiscountCodeName = new System.Windows.Forms.Label();
            this.cboDiscountCodeName = new System.Windows.Forms.ComboBox();
            this.txtLeadTime = new System.Windows.Forms.TextBox();
            this.lbLeadTime = new System.Windows.Forms.Label();
            System.Windows.Forms.Label lblDiscountName = new System.Windows.Forms.Label();
            System.Windows.Forms.Label lblCutLengthUoM = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // lblDiscountName
            // 
            resources.ApplyResources( lblDiscountName, "lblDiscountName" );
            lblDiscountName.Name = "lblDiscountName";
            // 
            // lblCutLengthUoM
            // 
            resources.ApplyResources( lblCutLengthUoM, "lblCutLengthUoM" );
            lblCutLengthUoM.Name = "lblCutLengthUoM";
            // 
            // btnCancel
            // 
            resources.ApplyResources( this.btnCancel, "btnCancel" );
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler( this.btnCancel_Click );
            // 
            // btnAccept
            // 
            resources.ApplyResources( this.btnAccept, "btnAccept" );
            this.btnAccept.Name = "btnAccept";
            this.btnAccept.UseVisualStyleBackColor = true;
            this.btnAccept.Click += new System.EventHandler( this.btnAccept_Click );
            // 
            // lblBrand
            // 
            resources.ApplyResources( this.lblBrand, "lblBrand" );
            this.lblBrand.Name = "lblBrand";
            // 
            // cboBrand
            // 
            this.cboBrand.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboBrand.FormattingEnabled = true;
            resources.ApplyResources( this.cboBrand, "cboBrand" );
            this.cboBrand.Name = "cboBrand";
            // 
            // cboCatalog
            // 
            this.cboCatalog.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboCatalog.FormattingEnabled = true;
            resources.ApplyResources( this.cboCatalog, "cboCatalog" );
            this.cboCatalog.Name = "cboCatalog";
            // 
            // lblCatalog
            // 
            resources.ApplyResources( this.lblCatalog, "lblCatalog" );
            this.lblCatalog.Name = "lblCatalog";
            // 
            // cboStyle
            // 
            this.cboStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboStyle.FormattingEnabled = true;
            resources.ApplyResources( this.cboStyle, "cboStyle" );
            this.cboStyle.Name = "cboStyle";
            // 
            // lblStyle
            // 
            resources.ApplyResources( this.lblStyle, "lblStyle" );
            this.lblStyle.Name = "lblStyle";
            // 
            // cboProduct
            // 
            this.cboProduct.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboProduct.FormattingEnabled = true;
            resources.ApplyResources( this.cboProduct, "cboProduct" );
            this.cboProduct.Name = "cboProduct";
            // 
            // lblProduct
            // 
            resources.ApplyResources( this.lblProduct, "lblProduct" );
            this.lblProduct.Name = "lblProduct";
            // 
            // lblNumber
            // 
            resources.ApplyResources( this.lblNumber, "lblNumber" );
            this.lblNumber.Name = "lblNumber";
            // 
            // txtNumber
            // 
            resources.ApplyResources( this.txtNumber, "txtNumber" );
            this.txtNumber.Name = "txtNumber";
            // 
            // txtCompany
            // 
            resources.ApplyResources( this.txtCompany, "txtCompany" );
            this.txtCompany.Name = "txtCompany";
            // 
            // lblCompany
            // 
            resources.ApplyResources( this.lblCompany, "lblCompany" );
            this.lblCompany.Name = "lblCompany";
            // 
            // chkActive
            // 
            resources.ApplyResources( this.chkActive, "chkActive" );
            this.chkActive.Name = "chkActive";
            this.chkActive.UseVisualStyleBackColor = true;
            // 
            // chkAvail
            // 
            resources.ApplyResources( this.chkAvail, "chkAvail" );
            this.chkAvail.Name = "chkAvail";
            this.chkAvail.UseVisualStyleBackColor = true;
            // 
            // lblExtDesc
            // 
            resources.ApplyResources( this.lblExtDesc, "lblExtDesc" );
            this.lblExtDesc.Name = "lblExtDesc";
            // 
            // txtExtendedDesc
            // 
            resources.ApplyResources( this.txtExtendedDesc, "txtExtendedDesc" );
            this.txtExtendedDesc.Name = "txtExtendedDesc";
            // 
            // lblRequired
            // 
            resources.ApplyResources( this.lblRequired, "lblRequired" );
            this.lblRequired.Name = "lblRequired";
            // 
            // txtDescription
            // 
            resources.ApplyResources( this.txtDescription, "txtDescription" );
            this.txtDescription.Name = "txtDescription";
            // 
            // lblDescription
            // 
            resources.ApplyResources( this.lblDescription, "lblDescription" );
            this.lblDescription.Name = "lblDescription";
            // 
            // lblAvailDate
            // 
            resources.ApplyResources( this.lblAvailDate, "lblAvailDate" );
            this.lblAvailDate.Name = "lblAvailDate";
            // 
            // lblEndMfgDt
            // 
            resources.ApplyResources( this.lblEndMfgDt, "lblEndMfgDt" );
            this.lblEndMfgDt.Name = "lblEndMfgDt";
            // 
            // lblObsDate
            // 
            resources.ApplyResources( this.lblObsDate, "lblObsDate" );
            this.lblObsDate.Name = "lblObsDate";
            // 
            // txtUOM
            // 
            resources.ApplyResources( this.txtUOM, "txtUOM" );
            this.txtUOM.Name = "txtUOM";
            // 
            // lblUOM
            // 
            resources.ApplyResources( this.lblUOM, "lblUOM" );
            this.lblUOM.Name = "lblUOM";
            // 
            // txtListPrice
            // 
            resources.ApplyResources( this.txtListPrice, "txtListPrice" );
            this.txtListPrice.Name = "txtListPrice";
            // 
            // lblListPrice
            // 
            resources.ApplyResources( this.lblListPrice, "lblListPrice" );
            this.lblListPrice.Name = "lblListPrice";
            // 
            // txtListPriceAdder
            // 
            resources.ApplyResources( this.txtListPriceAdder, "txtListPriceAdder" );
            this.txtListPriceAdder.Name = "txtListPriceAdder";
            // 
            // lblListPriceAdder
            // 
            resources.ApplyResources( this.lblListPriceAdder, "lblListPriceAdder" );
            this.lblListPriceAdder.Name = "lblListPriceAdder";
            // 
            // chkConfigurable
            // 
            resources.ApplyResources( this.chkConfigurable, "chkConfigurable" );
            this.chkConfigurable.Name = "chkConfigurable";
            this.chkConfigurable.UseVisualStyleBackColor = true;
            // 
            // chkCutLength
            // 
            resources.ApplyResources( this.chkCutLength, "chkCutLength" );
            this.chkCutLength.Name = "chkCutLength";
            this.chkCutLength.UseVisualStyleBackColor = true;
            this.chkCutLength.CheckedChanged += new System.EventHandler( this.chkCutLength_CheckedChanged );
            // 
            // chkFractionalQty
            // 
            resources.ApplyResources( this.chkFractionalQty, "chkFractionalQty" );
            this.chkFractionalQty.Name = "chkFractionalQty";
            this.chkFractionalQty.UseVisualStyleBackColor = true;
            this.chkFractionalQty.CheckedChanged += new System.EventHandler( this.chkFractionalQty_CheckedChanged );
            // 
            // txtNodeString
            // 
            resources.ApplyResources( this.txtNodeString, "txtNodeString" );
            this.txtNodeString.Name = "txtNodeString";
            // 
            // lblNodeString
            // 
            resources.ApplyResources( this.lblNodeString, "lblNodeString" );
            this.lblNodeString.Name = "lblNodeString";
            // 
            // txtSVG
            // 
            resources.ApplyResources( this.txtSVG, "txtSVG" );
            this.txtSVG.Name = "txtSVG";
            // 
            // lblSVG
            // 
            resources.ApplyResources( this.lblSVG, "lblSVG" );
            this.lblSVG.Name = "lblSVG";
            // 
            // txtPNG
            // 
            resources.ApplyResources( this.txtPNG, "txtPNG" );
            this.txtPNG.Name = "txtPNG";
            // 
            // lblPNG
            // 
            resources.ApplyResources( this.lblPNG, "lblPNG" );
            this.lblPNG.Name = "lblPNG";
            // 
            // txtReplNote
            // 
            resources.ApplyResources( this.txtReplNote, "txtReplNote" );
            this.txtReplNote.Name = "txtReplNote";
            // 
            // lblReplNote
            // 
            resources.ApplyResources( this.lblReplNote, "lblReplNote" );
            this.lblReplNote.Name = "lblReplNote";
            // 
            // txtExplName
            // 
            resources.ApplyResources( this.txtExplName, "txtExplName" );
            this.txtExplName.Name = "txtExplName";
            // 
            // lblExplName
            // 
            resources.ApplyResources( this.lblExplName, "lblExplName" );
            this.lblExplName.Name = "lblExplName";
            // 
            // txtExplDesc
            // 
            resources.ApplyResources( this.txtExplDesc, "txtExplDesc" );
            this.txtExplDesc.Name = "txtExplDesc";
            // 
            // lblExplDesc
            // 
            resources.ApplyResources( this.lblExplDesc, "lblExplDesc" );
            this.lblExplDesc.Name = "lblExplDesc";
            // 
            // txtBubbleItems
            // 
            resources.ApplyResources( this.txtBubbleItems, "txtBubbleItems" );
            this.txtBubbleItems.Name = "txtBubbleItems";
            // 
            // lblBubbleItems
            // 
            resources.ApplyResources( this.lblBubbleItems, "lblBubbleItems" );
            this.lblBubbleItems.Name = "lblBubbleItems";
            // 
            // txtBubble
            // 
            resources.ApplyResources( this.txtBubble, "txtBubble" );
            this.txtBubble.Name = "txtBubble";
            // 
            // lblBubble
            // 
            resources.ApplyResources( this.lblBubble, "lblBubble" );
            this.lblBubble.Name = "lblBubble";
            // 
            // txtDVGroup
            // 
            resources.ApplyResources( this.txtDVGroup, "txtDVGroup" );
            this.txtDVGroup.Name = "txtDVGroup";
            // 
            // lblDVGroup
            // 
            resources.ApplyResources( this.lblDVGroup, "lblDVGroup" );
            this.lblDVGroup.Name = "lblDVGroup";
            // 
            // txtShipClass
            // 
            resources.ApplyResources( this.txtShipClass, "txtShipClass" );
            this.txtShipClass.Name = "txtShipClass";
            // 
            // lblShipClass
            // 
            resources.ApplyResources( this.lblShipClass, "lblShipClass" );
            this.lblShipClass.Name = "lblShipClass";
            // 
            // txtShipQty
            // 
            resources.ApplyResources( this.txtShipQty, "txtShipQty" );
            this.txtShipQty.Name = "txtShipQty";
            // 
            // lblShipQty
            // 
            resources.ApplyResources( this.lblShipQty, "lblShipQty" );
            this.lblShipQty.Name = "lblShipQty";
            // 
            // txtHeight
            // 
            resources.ApplyResources( this.txtHeight, "txtHeight" );
            this.txtHeight.Name = "txtHeight";
            // 
            // lblHeight
            // 
            resources.ApplyResources( this.lblHeight, "lblHeight" );
            this.lblHeight.Name = "lblHeight";
            // 
            // txtWidth
            // 
            resources.ApplyResources( this.txtWidth, "txtWidth" );
            this.txtWidth.Name = "txtWidth";
            // 
            // lblWidth
            // 
            resources.ApplyResources( this.lblWidth, "lblWidth" );
            this.lblWidth.Name = "lblWidth";
            // 
            // txtWeight
            // 
            resources.ApplyResources( this.txtWeight, "txtWeight" );
            this.txtWeight.Name = "txtWeight";
            // 
            // lblWeight
            // 
            resources.ApplyResources( this.lblWeight, "lblWeight" );
            this.lblWeight.Name = "lblWeight";
            // 
            // txtDepth
            // 
            resources.ApplyResources( this.txtDepth, "txtDepth" );
            this.txtDepth.Name = "txtDepth";
            // 
            // lblDepth
            // 
            resources.ApplyResources( this.lblDepth, "lblDepth" );
            this.lblDepth.Name = "lblDepth";
            // 
            // txtDXFFileName
            // 
            resources.ApplyResources( this.txtDXFFileName, "txtDXFFileName" );
            this.txtDXFFileName.Name = "txtDXFFileName";
            // 
            // lblDXF
            // 
            resources.ApplyResources( this.lblDXF, "lblDXF" );
            this.lblDXF.Name = "lblDXF";
            // 
            // lblPPX
            // 
            resources.ApplyResources( this.lblPPX, "lblPPX" );
            this.lblPPX.Name = "lblPPX";
            // 
            // txtPPXFileName
            // 
            resources.ApplyResources( this.txtPPXFileName, "txtPPXFileName" );
            this.txtPPXFileName.Name = "txtPPXFileName";
            // 
            // cboDiscountName
            // 
            this.cboDiscountName.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend;
            this.cboDiscountName.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems;
            this.cboDiscountName.FormattingEnabled = true;
            resources.ApplyResources( this.cboDiscountName, "cboDiscountName" );
            this.cboDiscountName.Name = "cboDiscountName";
            // 
            // cboListPriceUnits
            // 
            this.cboListPriceUnits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboListPriceUnits.FormattingEnabled = true;
            resources.ApplyResources( this.cboListPriceUnits, "cboListPriceUnits" );
            this.cboListPriceUnits.Name = "cboListPriceUnits";
            // 
            // txtCutLengthUoM
            // 
            resources.ApplyResources( this.txtCutLengthUoM, "txtCutLengthUoM" );
            this.txtCutLengthUoM.Name = "txtCutLengthUoM";
            // 
            // lblListPriceUnit
            // 
            resources.ApplyResources( this.lblListPriceUnit, "lblListPriceUnit" );
            this.lblListPriceUnit.Name = "lblListPriceUnit";
            // 
            // dtpObsolete
            // 
            resources.ApplyResources( this.dtpObsolete, "dtpObsolete" );
            this.dtpObsolete.LockExcludedDays = true;
            this.dtpObsolete.Name = "dtpObsolete";
            this.dtpObsolete.Value = new System.DateTime( 2007, 1, 3, 0, 0, 0, 0 );
            // 
            // dtpEndMfg
            // 
            resources.ApplyResources( this.dtpEndMfg, "dtpEndMfg" );
            this.dtpEndMfg.LockExcludedDays = true;
            this.dtpEndMfg.Name = "dtpEndMfg";
            this.dtpEndMfg.Value = new System.DateTime( 2007, 1, 3, 0, 0, 0, 0 );
            // 
            // dtpAvailable
            // 
            resources.ApplyResources( this.dtpAvailable, "dtpAvailable" );
            this.dtpAvailable.LockExcludedDays = true;
            this.dtpAvailable.Name = "dtpAvailable";
            this.dtpAvailable.Value = new System.DateTime( 2007, 1, 3, 0, 0, 0, 0 );
            // 
            // lblStockLength
            // 
            resources.ApplyResources( this.lblStockLength, "lblStockLength" );
            this.lblStockLength.Name = "lblStockLength";
            // 
            // txtStockLength
            // 
            resources.ApplyResources( this.txtStockLength, "txtStockLength" );
            this.txtStockLength.Name = "txtStockLength";
            // 
            // txtReplacementPart
            // 
            resources.ApplyResources( this.txtReplacementPart, "txtReplacementPart" );
            this.txtReplacementPart.Name = "txtReplacementPart";
            // 
            // lblReplacementPart
            // 
            resources.ApplyResources( this.lblReplacementPart, "lblReplacementPart" );
            this.lblReplacementPart.Name = "lblReplacementPart";
            // 
            // lblDiscountCodeName
            // 
            resources.ApplyResources( this.lblDiscountCodeName, "lblDiscountCodeName" );
            this.lblDiscountCodeName.Name = "lblDiscountCodeName";
            // 
            // cboDiscountCodeName
            // 
            this.cboDiscountCodeName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboDiscountCodeName.FormattingEnabled = true;
            resources.ApplyResources( this.cboDiscountCodeName, "cboDiscountCodeName" );
            this.cboDiscountCodeName.Name = "cboDiscountCodeName";
            // 
            // txtLeadTime
            // 
            resources.ApplyResources( this.txtLeadTime, "txtLeadTime" );
            this.txtLeadTime.Name = "txtLeadTime";
            // 
            // lbLeadTime
            // 
            resources.ApplyResources( this.lbLeadTime, "lbLeadTime" );
            this.lbLeadTime.Name = "lbLeadTime";
            // 
            // PartEditForm
            // 
            resources.ApplyResources( this, "$this" );
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add( this.txtLeadTime );
            this.Controls.Add( this.lbLeadTime );
            this.Controls.Add( this.cboDiscountCodeName );
            this.Controls.Add( this.lblDiscountCodeName );
            this.Controls.Add( this.txtReplacementPart );
            this.Controls.Add( this.lblReplacementPart );
            this.Controls.Add( this.txtStockLength );
            this.Controls.Add( this.lblStockLength );
            this.Controls.Add( this.lblListPriceUnit );
            this.Controls.Add( this.txtCutLengthUoM );
            this.Controls.Add( lblCutLengthUoM );
            this.Controls.Add( this.cboListPriceUnits );
            this.Controls.Add( this.cboDiscountName );
            this.Controls.Add( lblDiscountName );
            this.Controls.Add( this.txtPPXFileName );
            this.Controls.Add( this.lblPPX );
            this.Controls.Add( this.txtDXFFileName );
            this.Controls.Add( this.lblDXF );
            this.Controls.Add( this.dtpObsolete );
            this.Controls.Add( this.dtpEndMfg );
            this.Controls.Add( this.txtWeight );
            this.Controls.Add( this.lblWeight );
            this.Controls.Add( this.txtDepth );
            this.Controls.Add( this.lblDepth );
            this.Controls.Add( this.txtHeight );
            this.Controls.Add( this.lblHeight );
            this.Controls.Add( this.txtWidth );
            this.Controls.Add( this.lblWidth );
            this.Controls.Add( this.txtShipQty );
            this.Controls.Add( this.lblShipQty );
            this.Controls.Add( this.txtShipClass );
            this.Controls.Add( this.lblShipClass );
            this.Controls.Add( this.txtDVGroup );
            this.Controls.Add( this.lblDVGroup );
            this.Controls.Add( this.txtBubbleItems );
            this.Controls.Add( this.lblBubbleItems );
            this.Controls.Add( this.txtBubble );
            this.Controls.Add( this.lblBubble );
            this.Controls.Add( this.txtExplDesc );
            this.Controls.Add( this.lblExplDesc );
            this.Controls.Add( this.txtExplName );
            this.Controls.Add( this.lblExplName );
            this.Controls.Add( this.txtReplNote );
            this.Controls.Add( this.lblReplNote );
            this.Controls.Add( this.txtPNG );
            this.Controls.Add( this.lblPNG );
            this.Controls.Add( this.txtSVG );
            this.Controls.Add( this.lblSVG );
            this.Controls.Add( this.txtNodeString );
            this.Controls.Add( this.lblNodeString );
            this.Controls.Add( this.chkCutLength );
            this.Controls.Add( this.chkFractionalQty );
            this.Controls.Add( this.chkConfigurable );
            this.Controls.Add( this.txtListPriceAdder );
            this.Controls.Add( this.lblListPriceAdder );
            this.Controls.Add( this.txtListPrice );
            this.Controls.Add( this.lblListPrice );
            this.Controls.Add( this.txtUOM );
            this.Controls.Add( this.lblUOM );
            this.Controls.Add( this.lblObsDate );
            this.Controls.Add( this.lblEndMfgDt );
            this.Controls.Add( this.lblAvailDate );
            this.Controls.Add( this.dtpAvailable );
            this.Controls.Add( this.txtDescription );
            this.Controls.Add( this.lblDescription );
            this.Controls.Add( this.lblRequired );
            this.Controls.Add( this.txtExtendedDesc );
            this.Controls.Add( this.lblExtDesc );
            this.Controls.Add( this.chkAvail );
            this.Controls.Add( this.chkActive );
            this.Controls.Add( this.txtCompany );
            this.Controls.Add( this.lblCompany );
            this.Controls.Add( this.txtNumber );
            this.Controls.Add( this.lblNumber );
            this.Controls.Add( this.cboStyle );
            this.Controls.Add( this.lblStyle );
            this.Controls.Add( this.cboProduct );
            this.Controls.Add( this.lblProduct );
            this.Controls.Add( this.cboCatalog );
            this.Controls.Add( this.lblCatalog );
            this.Controls.Add( this.cboBrand );
            this.Controls.Add( this.lblBrand );
            this.Controls.Add( this.btnAccept );
            this.Controls.Add( this.btnCancel );
            this.MinimizeBox = false;
            this.Name = "PartEditForm";
            this.ShowInTaskbar = false;
            this.ResumeLayout( false );
            this.PerformLayout();
        }
        #endregion

        /// <summary>
        /// Combo item pairing a database ID with its name; ToString returns the name so the combo
        /// shows it, and the code reads ID back from the selected item.
        /// </summary>
        private class NameID
        {
            public string Name;
            public int ID;

            public NameID( int ID, string Name )
            {
                this.ID = ID;
                this.Name = Name;
            }

            public override string ToString()
            {
                return Name;
            }
        }
    }
}
