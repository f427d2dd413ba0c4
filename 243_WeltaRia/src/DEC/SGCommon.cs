/*
 * Shows a stained-glass configuration as a property grid with categories, and turns the user's
 * edits in that grid back into changes on the shared configuration object. Initialize copies the
 * shared configuration, render control and data accessor from SGHelper and picks the display
 * units. It then calls Reload, which clears the grid and rebuilds every category from the
 * configuration each time it runs. Grid events flow through three handlers: value edits update the
 * configuration and may rebuild the grid, a button click on a glass Part Number row opens a part
 * picker and reports the choice through PartNumberChanged, and a selection is forwarded to
 * SGHelper for highlighting. Outside callers push changes back in through UpdatePartNumber and
 * UpdateConfigurationStatuses.
 */
using WeltaRia;
using WeltaRia.Data;
using ZALDETIA.CommonLibrary;
using DorroTo.PropControl;
using DorroTo.RenderControl;
using System;
using System.Text.RegularExpressions;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Data;
using System.Windows.Forms;

namespace WeltaRia.DEC
{
    /// <summary>
    /// This user control contains the Common tab of the DEC property control. Common tab contains overall attributes of the configuration and parts including part numbers.
    /// </summary>
    public class SGCommon : System.Windows.Forms.UserControl
    {
        /// <summary>
        /// Occurs when the current copmonent changes a state. The handler updates the configuration status of the component.
        /// </summary>
        public event OnUpdateStatus UpdateStatus;

        /// <summary>
        /// Occurs after a new component part number has been assigned
        /// </summary>
        public event OnPartNumberChanged PartNumberChanged;

        /// <summary>
        /// Occurs when the configuration changed by depth selectoin
        /// </summary>
        public event OnConfChanged ConfChanged;

        /// <summary>
        /// The single property grid that holds every row; Reload clears and refills it, and the
        /// three handlers wired in InitializeComponent receive its events.
        /// </summary>
        private DorroTo.PropControl.PropControl propControl1;
        
        /// <summary>
        /// A delegate for notifying a configuration change event to the DEC based on a depth setting change by the user.
        /// </summary>
		public delegate void OnConfChanged();

		/// <summary>
		/// A delegate for notifying a glass part number has been changed by the user.
		/// </summary>
        public delegate void OnPartNumberChanged(string sLayerName, SGPiece oSelectedPiece);
        
        /// <summary>
		/// Define a delegate for updating any component state change.
		/// </summary>
		public delegate void OnUpdateStatus(string status);

        private System.ComponentModel.IContainer components;
		private System.Windows.Forms.Panel panel1;
        /// <summary>
        /// The configuration being displayed, taken from SGHelper in Initialize, so Reload cannot
        /// run before Initialize has been called.
        /// </summary>
        private AStainedGlass oSG;
        private RenderControl oRD;
        private System.Windows.Forms.ImageList imageList1;
        private IDataAccess oDA;
        /// <summary>
        /// Set when the user picks "Other" for Total Thickness; while it is true, Reload blanks the
        /// thickness drop-down and adds an editable "      Other" row, and saving that row clears
        /// the flag again.
        /// </summary>
        private bool bAddEditTotalThickness;
        /// <summary>
        /// Kept across reloads rather than recreated, so options added or removed by
        /// UpdateConfigurationStatuses survive each rebuild of the grid; it stays null until the
        /// first Reload.
        /// </summary>
        private PropAttributeItem m_oPAIConfStatus;
        /// <summary>
        /// Display length unit for back sheet
        /// </summary>
        public SGHelper.Unit eBackerLengthUnit;
        /// <summary>
        /// Display area unit for back sheet
        /// </summary>
        public SGHelper.Unit eBackerAreaUnit;
        /// <summary>
        /// Display length unit for spacer
        /// </summary>
        public SGHelper.Unit eSpacerLengthUnit;
        /// <summary>
        /// Display area unit for spacer
        /// </summary>
        public SGHelper.Unit eSpacerAreaUnit;
        /// <summary>
        /// Display length unit for channel
        /// </summary>
        public SGHelper.Unit eChannelLengthUnit;
        /// <summary>
        /// Display area unit for channel
        /// </summary>
        public SGHelper.Unit eChannelAreaUnit;
        /// <summary>
        /// Display length unit for caming
        /// </summary>
        public SGHelper.Unit eCamingLengthUnit;
        /// <summary>
        /// Display length unit for glass
        /// </summary>
        public SGHelper.Unit eGlassLengthUnit;
        /// <summary>
        /// Display area unit for glass
        /// </summary>
        public SGHelper.Unit eGlassAreaUnit;

        /// <summary>
        /// Creates a new instance of SGCommon user cotnrol for configuration tab 
        /// </summary>
        public SGCommon()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();
		}

		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// Managed components are released only when Dispose is called explicitly, not on the
			// finalizer path.
			if( disposing )
			{
				if(components != null)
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
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SGCommon));
            this.propControl1 = new DorroTo.PropControl.PropControl();
            this.panel1 = new System.Windows.Forms.Panel();
            this.imageList1 = new System.Windows.Forms.ImageList(this.components);
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // propControl1
            // 
            this.propControl1.AutoAdvanceToAnyProperty = false;
            this.propControl1.BackColor = System.Drawing.SystemColors.ControlLightLight;
            resources.ApplyResources(this.propControl1, "propControl1");
            this.propControl1.EnableAutoAdvance = false;
            this.propControl1.GoToNextControlOnEnter = true;
            this.propControl1.HelpDisabled = false;
            this.propControl1.HideSelection = true;
            this.propControl1.Name = "propControl1";
            this.propControl1.SelectedID = new System.Guid("00000000-0000-0000-0000-000000000000");
            this.propControl1.PropertyChanged += new DorroTo.PropControl.PropControl.OnPropertyChangeHandler(this.OnPropChanged);
            this.propControl1.ButtonClick += new DorroTo.PropControl.PropControl.OnPropControlButtonClick(this.OnButtonClick);
            this.propControl1.PropertySelected += new DorroTo.PropControl.PropControl.OnPropertyChangeHandler(this.OnPropSelected);
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.propControl1);
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Name = "panel1";
            // 
            // imageList1
            // 
            this.imageList1.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList1.ImageStream")));
            this.imageList1.TransparentColor = System.Drawing.Color.Transparent;
            this.imageList1.Images.SetKeyName(0, "");
            this.imageList1.Images.SetKeyName(1, "");
            this.imageList1.Images.SetKeyName(2, "");
            this.imageList1.Images.SetKeyName(3, "");
            this.imageList1.Images.SetKeyName(4, "");
            this.imageList1.Images.SetKeyName(5, "");
            this.imageList1.Images.SetKeyName(6, "");
            this.imageList1.Images.SetKeyName(7, "");
            this.imageList1.Images.SetKeyName(8, "");
            this.imageList1.Images.SetKeyName(9, "");
            this.imageList1.Images.SetKeyName(10, "");
            this.imageList1.Images.SetKeyName(11, "");
            // 
            // SGCommon
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.panel1);
            this.Name = "SGCommon";
            this.panel1.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        #endregion

		/// <summary>
		/// Initialize required internal variables, settings and data accessor
		/// </summary>
		public void Initialize()
		{
			// These three shared references must already be set on SGHelper; every later method
			// reads the configuration through oSG.
			oSG = SGHelper.oSG;
			oRD = SGHelper.oRD;
			oDA = SGHelper.oDA;

			// Each initialisation starts with the normal thickness drop-down rather than the
			// "Other" edit row.
			bAddEditTotalThickness = false;

			//取得 SG 各類型物件要顯示的單位
			eBackerLengthUnit = SGHelper.GetDisplayUnit( oSG.Backer, SGHelper.Unit.Inch );
			eBackerAreaUnit = SGHelper.GetDisplayUnit( oSG.Backer, SGHelper.Unit.SqIn );
			eSpacerLengthUnit = SGHelper.GetDisplayUnit( oSG.Spacer, SGHelper.Unit.Inch );
			eSpacerAreaUnit = SGHelper.GetDisplayUnit( oSG.Spacer, SGHelper.Unit.SqIn );
			eChannelLengthUnit = SGHelper.GetDisplayUnit( oSG.Box, SGHelper.Unit.Inch );
			eChannelAreaUnit = SGHelper.GetDisplayUnit( oSG.Box, SGHelper.Unit.SqIn );
			eCamingLengthUnit = SGHelper.GetDisplayUnit( oSG.Caming, SGHelper.Unit.Inch );
			// Glass area takes the whole layer list as its source, while each of the other units
			// is chosen from a single object.
			eGlassAreaUnit = SGHelper.GetDisplayUnit( oSG.SGList, SGHelper.Unit.SqIn );

			// Reload runs last because it formats its values with the units set above.
			Reload();
		}

		/// <summary>
		/// Shows the configuration status and give the option allowing user to set setting complete.
		/// </summary>
		public void UpdateConfigurationStatuses( bool bIncomplete )
		{
			// Nothing can be adjusted until the first Reload has created the status row.
			if ( m_oPAIConfStatus == null )
			{
				return;
			}

			// When the configuration becomes complete, a missing CompletedNormally option is
			// offered again and also applied as the current status; if the option is already
			// listed, nothing changes, not even the status.
			if ( !bIncomplete )
			{
				if ( !m_oPAIConfStatus.Values.Contains( ConfigurationStatus.CompletedNormally.ToString() ))
				{
					m_oPAIConfStatus.Values.Add( ConfigurationStatus.CompletedNormally.ToString() );
					oSG.Status = ConfigurationStatus.CompletedNormally;
					m_oPAIConfStatus.Attribute = oSG.Status.ToString();
					propControl1.Refresh();
				}
			}
			else
			{
				// When the configuration becomes incomplete, the CompletedNormally option is
				// withdrawn, and a status of CompletedNormally drops to Incomplete; any other
				// status the user chose is kept.
				if ( m_oPAIConfStatus.Values.Contains( ConfigurationStatus.CompletedNormally.ToString() ))
				{
					m_oPAIConfStatus.Values.Remove( ConfigurationStatus.CompletedNormally.ToString() );
					if ( oSG.Status == ConfigurationStatus.CompletedNormally )
					{
						oSG.Status = ConfigurationStatus.Incomplete;
					}
					// The attribute and the redraw happen only when the option list actually
					// changed, so repeated calls with the same flag do nothing.
					m_oPAIConfStatus.Attribute = oSG.Status.ToString();
					propControl1.Refresh();
				}
			}
		}
        
        /// <summary>
        /// Reloads the propcontrol and underneath objects in the Common tab.
        /// </summary>
        public void Reload()
        {
	        // A handler must be attached to UpdateStatus before this runs, since the event is
	        // raised directly; the message is cleared again at the end.
	        UpdateStatus("Loading Common tab ...");
            // Every call rebuilds all rows from scratch, so after a reload any row reference other
            // than m_oPAIConfStatus no longer belongs to the grid.
            propControl1.ClearMe();

            Guid    idConfigCategory = propControl1.AddCategory("Configuration");
            
            // Unit Type selection
	        PropAttributeItem pai = new PropAttributeItem( "Unit Type", oSG.UnitType.ToString() );
            pai.Tag = "";
            pai.Type = PropAttributeType.DropList;
            // The row is locked, but its choices still list every SGUnitType name, so
            // OnPropChanged can parse whichever one arrives.
            pai.Locked = true;
            //Add unit types to dropdown box
            foreach (SGUnitType unitType in Enum.GetValues(typeof(SGUnitType)))
            {
		        pai.Values.Add( unitType.ToString() );
            }
            propControl1.AddCategoryAttribute( idConfigCategory, ref pai );

            //Completion status
            if ( m_oPAIConfStatus == null )
            {
	            // Created once with every ConfigurationStatus name; later reloads add the same
	            // object again.
	            m_oPAIConfStatus = new PropAttributeItem( "Configuration Status", oSG.Status.ToString() );
                m_oPAIConfStatus.Tag = "";
                m_oPAIConfStatus.Type = PropAttributeType.DropList;
                foreach (ConfigurationStatus confStatus in Enum.GetValues(typeof(ConfigurationStatus)))
                {
                    m_oPAIConfStatus.Values.Add(confStatus.ToString());
                }
            }
            propControl1.AddCategoryAttribute(idConfigCategory, ref m_oPAIConfStatus);
                        
            //Total Thickness
            ArrayList arrTotalThickness = SGHelper.GetTotalThickness();
            PropAttributeItem paiThick = new PropAttributeItem( "Total Thickness", oSG.TotalThickness);
            paiThick.Tag = "";
            paiThick.Type = PropAttributeType.DropList;
            foreach( string sClass in arrTotalThickness)
            {
                paiThick.Values.Add( sClass );
            }
            propControl1.AddCategoryAttribute(idConfigCategory, ref paiThick);

            if(bAddEditTotalThickness)
            {
                // In "Other" mode the drop-down shows blank and a free-text row follows it; the
                // six leading spaces in that row's label must match the case in OnPropChanged
                // exactly.
                paiThick.Attribute = "";
                PropAttributeItem pailtem = new PropAttributeItem("      Other", "");
                pailtem.Tag = "";
                pailtem.Type = PropAttributeType.EditText;
                propControl1.AddCategoryAttribute(idConfigCategory, ref pailtem);
            }

            //Design Name
		    PropAttributeItem paiDesName = new PropAttributeItem( "Design Name", oSG.DesignName );
            paiDesName.Tag = string.Empty;
            paiDesName.Type = PropAttributeType.EditText;
            propControl1.AddCategoryAttribute( idConfigCategory, ref paiDesName );
            
            // Matches "CONNECTED" anywhere in a layer name, ignoring case, for example "Connected
            // 2" or "layer_connected"; such layers get one summary row and no part number, grain
            // or area rows.
            Regex regNew = new Regex( @"CONNECTED", RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace); 
            //add other categories
            if (oSG.SGList.Count > 0)
            {
                Guid idGlassCategory = propControl1.AddCategory("Glass");
                foreach (SGLayer sgLayer in oSG.SGList)
                {
                    if ( regNew.IsMatch( sgLayer.Name ))
                    {
                        PropAttributeItem pai2 = new PropAttributeItem(sgLayer.Name, "Click the Glass tab for more detail.");
                        pai2.Tag = sgLayer.Name;
                        propControl1.AddCategoryAttribute(idGlassCategory, ref pai2);
                    }
                    else
                    {
                        PropAttributeItem pai1 = new PropAttributeItem(sgLayer.Name, "");
                        pai1.Tag = sgLayer.Name;
                        propControl1.AddCategoryAttribute(idGlassCategory, ref pai1);
                        // This row carries the layer name as its only value; OnButtonClick reads
                        // that name from Values[0] and returns early for rows that have no values.
                        PropAttributeItem pai2 = new PropAttributeItem("    Part Number", SGHelper.CheckGlassPartNumber(sgLayer.Name));
                        pai2.Tag = sgLayer.Name;
                        pai2.Values.Add(sgLayer.Name);
                        pai2.Type = PropAttributeType.PictureList;
                        propControl1.AddCategoryAttribute(idGlassCategory, ref pai2);
                        string sGrain = SGHelper.CheckGlassGrainDirection(sgLayer.Name);
                        PropAttributeItem pai3 = new PropAttributeItem("    Grain Direction", sGrain);
                        try
                        {
                            pai3.Type = PropAttributeType.DropDownImage;
                            // Grain angles map to one of the 12 images in 15-degree steps folded
                            // over 180 degrees: "45" gives 45 % 180 / 15 = 3, "195" gives 15 / 15
                            // = 1 and "179" gives 11. A non-numeric or negative angle such as
                            // "-30" (index -2) throws, and the catch skips the rest of this block,
                            // so the row is still added but without the image tag.
                            pai3.ImageListIcon.Images.Add(imageList1.Images[int.Parse(sGrain) % 180 / 15]);
                            pai3.Tag = new DropDownImageItem(sGrain + "°", 0);
                        }
                        catch { }
                        // The grain direction cannot be edited here; UpdatePartNumber replaces its
                        // value from outside.
                        pai3.Locked = true;
                        pai3.Values.Add(sgLayer.Name);
                        propControl1.AddCategoryAttribute(idGlassCategory, ref pai3);

                        // Both area totals are formatted with the glass area unit chosen in
                        // Initialize.
                        PropAttributeItem pai4 = new PropAttributeItem("    Glass Area Total", SGHelper.Text(sgLayer.TotalGlassArea, eGlassAreaUnit));
                        pai4.Tag = sgLayer.Name;
                        propControl1.AddCategoryAttribute(idGlassCategory, ref pai4);

                        PropAttributeItem pai5 = new PropAttributeItem("    Glass BoxArea Total", SGHelper.Text(sgLayer.TotalGlassBoxArea, eGlassAreaUnit));
                        pai5.Tag = sgLayer.Name;
                        propControl1.AddCategoryAttribute(idGlassCategory, ref pai5);
                    }
                }
            }
            if (oSG.ClusterList.Count > 0)
            {
                Guid idCluster = propControl1.AddCategory("Cluster");
                foreach (ClusterLayer sgLayer in oSG.ClusterList)
                {
                    PropAttributeItem pai1 = new PropAttributeItem(sgLayer.Name, "");
                    pai1.Tag = sgLayer.Name;
                    propControl1.AddCategoryAttribute(idCluster, ref pai1);

                    // Cluster part number rows get no Values entry, so a button click on them
                    // returns early in OnButtonClick.
                    PropAttributeItem pai2 = new PropAttributeItem("    Part Number", SGHelper.CheckClusterPartNumber(sgLayer.Name));
                    pai2.Tag = sgLayer.Name;
                    propControl1.AddCategoryAttribute(idCluster, ref pai2);
                }
            }
            // Each optional object below gets its own category only when it is present; sub-rows
            // have empty labels and carry the object's name in Tag.
            if (oSG.Caming != null)
            {
                Guid idCaming = propControl1.AddCategory("Caming");
                string sCaming = oSG.Caming.Name;
                PropAttributeItem pai1 = new PropAttributeItem(sCaming, "Total Length: " + SGHelper.Text(oSG.Caming.TotalLength, eCamingLengthUnit));
                pai1.Tag = sCaming;
                propControl1.AddCategoryAttribute(idCaming, ref pai1);
            }
            if (oSG.Box != null)
            {
                // The channel category takes its title from SGHelper rather than from a literal.
                Guid idBox = propControl1.AddCategory(SGHelper.sBoxChannel);
                string sBox = oSG.Box.Name;
                PropAttributeItem pai1 = new PropAttributeItem(sBox, "Box Area: " + SGHelper.Text(oSG.Box.Area, eChannelAreaUnit));
                pai1.Tag = sBox;
                propControl1.AddCategoryAttribute(idBox, ref pai1);
                PropAttributeItem pai2 = new PropAttributeItem("", "Perimeter: " + SGHelper.Text(oSG.Box.Perimeter, eChannelLengthUnit));
                pai2.Tag = sBox;
                propControl1.AddCategoryAttribute(idBox, ref pai2);
                // Limitation rows appear only for non-empty strings; for example, a
                // LimitationWidth of "1/4" yields "Width: 1/4 only".
                if (oSG.Box.LimitationType.Length > 0)
                {
                    PropAttributeItem pai3 = new PropAttributeItem("", "Type: " + oSG.Box.LimitationType + " only");
                    pai3.Tag = sBox;
                    propControl1.AddCategoryAttribute(idBox, ref pai3);
                }
                if (oSG.Box.LimitationWidth.Length > 0)
                {
                    PropAttributeItem pai4 = new PropAttributeItem("", "Width: " + oSG.Box.LimitationWidth + " only");
                    pai4.Tag = sBox;
                    propControl1.AddCategoryAttribute(idBox, ref pai4);
                }
            }

            if (oSG.Spacer != null)
            {
                Guid idSpacer = propControl1.AddCategory("Spacer");

                string sSpacer = oSG.Spacer.Name;
                PropAttributeItem pai1 = new PropAttributeItem(sSpacer, "Area: " + SGHelper.Text(oSG.Spacer.Area, eSpacerAreaUnit));
                pai1.Tag = sSpacer;
                propControl1.AddCategoryAttribute(idSpacer, ref pai1);
                PropAttributeItem pai2 = new PropAttributeItem("", "Perimeter: " + SGHelper.Text(oSG.Spacer.Perimeter, eSpacerLengthUnit));
                pai2.Tag = sSpacer;
                propControl1.AddCategoryAttribute(idSpacer, ref pai2);
                // The spacer gets the same optional limitation rows as the channel.
                if (oSG.Spacer.LimitationType.Length > 0)
                {
                    PropAttributeItem pai3 = new PropAttributeItem("", "Type: " + oSG.Spacer.LimitationType + " only");
                    pai3.Tag = sSpacer;
                    propControl1.AddCategoryAttribute(idSpacer, ref pai3);
                }
                if (oSG.Spacer.LimitationWidth.Length > 0)
                {
                    PropAttributeItem pai4 = new PropAttributeItem("", "Width: " + oSG.Spacer.LimitationWidth + " only");
                    pai4.Tag = sSpacer;
                    propControl1.AddCategoryAttribute(idSpacer, ref pai4);
                }
            }

            // The backer gets area and perimeter rows but no limitation rows.
            if (oSG.Backer != null)
            {
                Guid idBacker = propControl1.AddCategory("Backer");

                string sBacker = oSG.Backer.Name;
                PropAttributeItem pai1 = new PropAttributeItem(sBacker, "Area: " + SGHelper.Text(oSG.Backer.Area, eBackerAreaUnit));
                pai1.Tag = sBacker;
                propControl1.AddCategoryAttribute(idBacker, ref pai1);
                PropAttributeItem pai2 = new PropAttributeItem("", "Perimeter: " + SGHelper.Text(oSG.Backer.Perimeter, eBackerLengthUnit));
                pai2.Tag = sBacker;
                propControl1.AddCategoryAttribute(idBacker, ref pai2);
            }

            // Clears the loading message raised at the start.
            UpdateStatus("");
        }

        /// <summary>
        /// Updates the part number for a specific stained glass layer when user begin assigning another stained glass.
        /// </summary>
        public void UpdatePartNumber( string LayerName, string PartNumber, string GrainDirection)
        {
            // Any exception while walking the rows is caught, and the user is told that the layer
            // is unavailable only in debug mode.
            try
            {
                foreach(PropCategoryItem pci in propControl1.Categories)
                {
                    // Tracking restarts in each category, so the search ends in the first category
                    // that has a row labelled with the layer name.
                    bool bFound = false;
                    foreach(PropAttributeItem pai in pci.AttributePropItems)
                    {
                        if(pai.Label == LayerName)
                        {
                            bFound = true;
                        }
                        else if(bFound && !pai.Label.StartsWith(" "))
                        {
                            // An unindented row after the match starts the next layer and ends
                            // this one; for example, after "Layer A" its four-space rows are
                            // updated and "Layer B" stops the loop.
                            break;
                        }

                        // Labels are trimmed because the child rows are indented with four leading
                        // spaces. Once the layer's own row is seen, the Part Number and Grain
                        // Direction rows after it are updated, up to the next unindented row.
                        if(bFound && pai.Label.Trim() == "Part Number")
                        {
                            pai.Attribute = PartNumber;
                        }
                        if(bFound && pai.Label.Trim() == "Grain Direction")
                        {
                            pai.Attribute = GrainDirection;
                        }
                    }
                    // The grid is refreshed and the search stops only once the layer is found; a
                    // connected layer matches but has no child rows to change, and an unknown
                    // layer name changes nothing and raises no error.
                    if(bFound)
                    {
                        propControl1.Refresh();
                        break;
                    }
                }
            }
            catch
            {
                if ( oDA != null && oDA.DebugMode )
                {
		            MessageBox.Show( DECResources.Strings.Layer + LayerName + DECResources.Strings.IsNotAvailable );
                }
            }
        }
        /// <summary>
        /// Handles the PropControl ButtonClick event
        /// When the user clicks more information button the part selection form will be loaded
		/// and the selected glass part number is assigned to the layer
        /// </summary>
        /// <param name="o">Object that the event comes from</param>
        /// <param name="e">Event arguments</param>
        private void OnButtonClick( object o, PropChangeEventArgs e )
		{
			// Only rows that carry a layer name in Values, the glass Part Number and Grain
			// Direction rows, get past this check.
			if ( e.Attribute.Values.Count <= 0 )
			{
				return;
			}
			// Grain Direction rows also pass the first check but fall through to clearing the
			// status text.
			if ( e.Attribute.Label.Trim() == "Part Number" )
			{
                UpdateStatus("Loading glass types ...");
                // The wait cursor covers only the fetch of the glass list and is reset before the
                // modal dialog opens.
                Cursor.Current = Cursors.WaitCursor;
                SGSelectPart sgPart = new SGSelectPart( SGHelper.oDA.GetStainedGlassList(), SGSelectPart.Type.StainedGlass );
                UpdateStatus("");
                Cursor.Current = Cursors.Default;
                sgPart.ShowDialog();
				if ( sgPart.DialogResult == DialogResult.OK )
				{
                    UpdateStatus("Updating modified glasses ...");
                    Cursor.Current = Cursors.WaitCursor;
					// The row shows the new number at once; PartNumberChanged then gets the layer
					// name from Values[0] and the chosen piece, and it needs an attached handler
					// because it is raised directly.
					e.Attribute.Attribute = sgPart.SelectedPartNumber;
                    PartNumberChanged( (string) e.Attribute.Values[0], (SGPiece) sgPart.SelectedPiece);
                    // Reload runs after the handlers, so the rebuilt rows read the part numbers
                    // and grain directions back through SGHelper.
                    Reload();
                    Cursor.Current = Cursors.Default;
				}
			}
            UpdateStatus("");
		}
        
        
        /// <summary>
        /// Handles the PropControl PropertyChanged event
        /// Called when a standard property has been changed
        /// Based on the propert name performs appropriate processing
        /// </summary>
        /// <param name="o">Object that the event comes from</param>
        /// <param name="e">Event arguments</param>
        private void OnPropChanged( object o, PropChangeEventArgs e )
		{
			// Change events that carry no answer are ignored.
			if ( e.Answer == null )
			{
				return;
			}
            // Unit Type
	        switch( e.Attribute.Label )
	        {
	        case "Unit Type":
                // Enum.Parse throws on any name outside SGUnitType; the drop-down offers only
                // those names.
                oSG.UnitType = (SGUnitType)Enum.Parse(typeof(SGUnitType), e.Attribute.Attribute);
		        if ( ConfChanged != null ) ConfChanged();		        
		        break;
	        case "Configuration Status":
		        // Setting the status here raises no event and does not rebuild the grid.
		        oSG.Status = (ConfigurationStatus)Enum.Parse( typeof( ConfigurationStatus ), e.Attribute.Attribute );
		        break;
	        case "Total Thickness":
                // Choosing the literal "Other" only switches Reload to show the edit row and
                // leaves TotalThickness unchanged, yet ConfChanged is still raised below.
                if(e.Attribute.Attribute.Equals("Other"))
                {
                    bAddEditTotalThickness = true;
                }
                else
                {
                    oSG.TotalThickness = e.Attribute.Attribute.Trim();
                    bAddEditTotalThickness = false;
                }

		        Reload();
		        if ( ConfChanged != null ) ConfChanged();
		        break;
            // The label of the edit row, six spaces included; saving a value here leaves "Other"
            // mode and rebuilds the grid with the normal drop-down.
            case "      Other":
                oSG.TotalThickness = e.Attribute.Attribute.Trim();
                bAddEditTotalThickness = false;
                Reload();
                if ( ConfChanged != null ) ConfChanged();
                break;
	        case "Design Name":
		        // The design name is stored trimmed, with no reload and no event.
		        oSG.DesignName = e.Attribute.Attribute.Trim();
		        break;
	        }
        }

        /// <summary>
        /// Updates the AssemblyGraph to highlight the selected item
        /// </summary>
        private void OnPropSelected( object o, PropChangeEventArgs e )
		{
			// The full event arguments are passed on to SGHelper for highlighting.
			SGHelper.HighlightImage( e );
		}
    }
}
