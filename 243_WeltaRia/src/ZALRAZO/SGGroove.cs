/*
 * A WinForms user control that displays a single groove and lets the user pick its groove type and
 * metal material. Setting SourceGroove moves the PrimeContainerUpdated subscription to the new
 * groove, rebuilds the property grid, then raises SourceGrooveChanged. With no groove, only the
 * selection panel with its button is shown. With a groove, the grid shows one category of locked
 * rows and button rows, and button clicks are routed by label to selection dialogs. A chosen
 * groove type is only announced through GrooveTypeSelected, while a chosen metal material is
 * written to the current groove; both then raise UpdateLimitationsRequested.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using WeltaRia;
using DorroTo.PropControl;

namespace WeltaRia.DEC
{
	public class SGGroove : System.Windows.Forms.UserControl
	{
		#region Declarations
		private AGroove oSourceGroove;	//The groove we are editing
        /// <summary>
        /// Holds the id returned by AddCategory in LoadSourceGroove, so it is replaced on every
        /// reload.
        /// </summary>
        private Guid gPropCatagoryID;
        /// <summary>
        /// Copied from the configuration at each load, so a configuration change shows up at the
        /// next reload.
        /// </summary>
        private bool bShowMetalMaterialOptions;
		private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Panel pnlSelection;
        private System.Windows.Forms.Panel pnlProps;
        private System.Windows.Forms.Button btnSelectPart;
        private DorroTo.PropControl.PropControl ctlPropControl;
        private System.Windows.Forms.TabControl tabControl1;
        private System.Windows.Forms.TabPage tpGroove;


        #endregion

        #region Events

        public event System.EventHandler SourceGrooveChanged;
        /// <summary>
        /// Carries the groove type picked in the dialog; this control never assigns it to
        /// SourceGroove itself, so the handler must do that if wanted.
        /// </summary>
        public event System.EventHandler<GrooveTypeSelectedEventArgs> GrooveTypeSelected;
        /// <summary>
        /// Raised after either selection dialog is accepted, following the groove type event or the
        /// metal material reload.
        /// </summary>
        public event System.EventHandler UpdateLimitationsRequested;
        #endregion

        #region Constructors

        public SGGroove()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();
          
		}
		#endregion

        #region Properties

        [Browsable(false)]
        public AGroove SourceGroove
		{
			get {return oSourceGroove;}
			set{ 
				// Assigning the same instance (or null twice) does nothing: no reload and no
				// SourceGrooveChanged.
				if( oSourceGroove != value )
				{
                    if (oSourceGroove != null)
                    {
                        // Unhooks the old groove first so it no longer calls this control's
                        // handler once replaced, and a reassigned groove is not hooked twice.
                        oSourceGroove.PrimeContainerUpdated -= new EventHandler(SourceGroove_PrimeContainerUpdated);
                    }
					oSourceGroove = value;
                    if (oSourceGroove != null)
                    {
                        oSourceGroove.PrimeContainerUpdated += new EventHandler(SourceGroove_PrimeContainerUpdated);
                    }
                    // Runs for every real change, including a change to null, which switches the
                    // view back to the selection panel.
                    OnSourceGrooveChanged();
				}
			}
		}

        protected Guid PropCatagoryID
        {
            get { return gPropCatagoryID; }
            set 
	        { 
                if (gPropCatagoryID != value)
		        {
                    gPropCatagoryID = value;
                }
	        }
        }

        public bool ShowMetalMaterialOptions
		{
			get {return bShowMetalMaterialOptions;}
			protected set{ 
				if( bShowMetalMaterialOptions != value )
				{
					bShowMetalMaterialOptions = value;
				}
			}
		}

		#endregion

        #region Methods

        /// <summary>
        /// Rebuilds the grid from the current groove without raising SourceGrooveChanged.
        /// </summary>
        public void Reload()
        {
            LoadSourceGroove();
        }

        #endregion

        #region Event & Protected Methods

        protected virtual void OnLoaded()
        {
            Initialize();
        }
        
        private void Initialize()
        {
        }
        
		#region SourceGroove

        protected virtual void OnSourceGrooveChanged()
        {
            LoadSourceGroove();

            if (SourceGrooveChanged != null)
            {
                SourceGrooveChanged(this, new System.EventArgs());
            }
        }

		private void LoadSourceGroove()
		{
            ShowMetalMaterialOptions = SGHelper.ConfigurationOptions.ShowMetalMaterialGrooveOptions;
            
            // Cleared before the branch so a null groove leaves no stale rows behind the hidden
            // panel.
            this.ctlPropControl.ClearMe();

			if ( SourceGroove != null)
			{
				this.pnlSelection.Visible = false;
				this.pnlProps.Visible = true;
                
                // A new category is added on each load, since ClearMe has just removed the
                // previous one.
                PropCatagoryID = this.ctlPropControl.AddCategory("Groove Type"); 

                if (this.ctlPropControl.FindCategory(PropCatagoryID) != null)
                {
                    PropAttributeItem newAttribute = new PropAttributeItem("Groove Type", SourceGroove.Name);
                    newAttribute.Locked = true;
                    this.ctlPropControl.AddCategoryAttribute(PropCatagoryID, ref newAttribute); 


                    // The label text is the key that ctlPropControl_ButtonClick switches on, so it
                    // must stay identical to the case strings there.
                    PropAttributeItem myBtn = new PropAttributeItem("Select Groove Type", string.Empty);
                    myBtn.Type = PropAttributeType.CustomA;
                    myBtn.Values.Add(SourceGroove);
                    this.ctlPropControl.AddCategoryAttribute(PropCatagoryID, ref myBtn);

                    if (ShowMetalMaterialOptions)
                    {
                        newAttribute = new PropAttributeItem("Metal Material", string.Empty);
                        newAttribute.Locked = true;
                        this.ctlPropControl.AddCategoryAttribute(PropCatagoryID, ref newAttribute); 

                        myBtn = new PropAttributeItem("Select Metal Material", string.Empty);
                        myBtn.Type = PropAttributeType.CustomA;
                        myBtn.Values.Add(SourceGroove);
                        this.ctlPropControl.AddCategoryAttribute(PropCatagoryID, ref myBtn);

                        // Without a metal material the locked row keeps its empty value; the name
                        // is filled in after the row has been added.
                        if (SourceGroove.MetalMaterial != null)
                        {
                            newAttribute.Attribute = SourceGroove.MetalMaterial.Name;
                        }
                    }

                    // Rounded to three places with midpoints away from zero, then formatted with
                    // the current culture; for example 12.34567 shows as "12.346 in".
                    newAttribute = new PropAttributeItem("Total Groove Length", Math.Round(SourceGroove.GetTotalGrooveLength(), 3, MidpointRounding.AwayFromZero).ToString() + " in");
                    newAttribute.Locked = true;
                    this.ctlPropControl.AddCategoryAttribute(PropCatagoryID, ref newAttribute); 
                }
 
                // Refreshed once after all rows are added rather than per row.
                this.ctlPropControl.Refresh(); 
           }
			else
			{
				this.pnlSelection.Visible = true;
				this.pnlProps.Visible = false;
			}
		}

		private void SelectGrooveType()
		{
            // The wait cursor covers only the list fetch, not the time the dialog is open.
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
            ArrayList aPieces = SGHelper.oDA.GetSGGrooveTypeList();
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
            
            SGSelectPart oSelectPart = new SGSelectPart(aPieces, SGSelectPart.Type.GrooveType);
            
            if (oSelectPart.ShowDialog() == DialogResult.OK)
            {
                // This runs even when SourceGroove is null, since the selection panel's button
                // also calls this method.
                OnGrooveTypeSelected((AGroove)oSelectPart.SelectedPiece);
                RequestLimitationsUpdate();
            }
		}

        private void SelectMetalMaterial()
        {
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
            ArrayList aPieces = SGHelper.oDA.GetSGMetalMaterialList();
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;

            SGSelectPart oSelectPart = new SGSelectPart(aPieces, SGSelectPart.Type.MetalMaterial);

            // SourceGroove is checked only after the dialog closes; with no groove the choice is
            // discarded and no events are raised.
            if (oSelectPart.ShowDialog() == DialogResult.OK && SourceGroove!=null)
            {
                SourceGroove.MetalMaterial = (AMetalMaterial)oSelectPart.SelectedPiece;
                // Reload rebuilds the grid so the metal material row shows the new name.
                Reload();
                RequestLimitationsUpdate();
            }
        }
		#endregion

        #region UpdateLimitationsRequested

        private void RequestLimitationsUpdate()
        {
            OnUpdateLimitationsRequested();
        }

        protected virtual void OnUpdateLimitationsRequested()
        {
            if (UpdateLimitationsRequested != null)
            {
                UpdateLimitationsRequested(this, new System.EventArgs());
            }
        }

        #endregion

        #region GrooveTypeSelected

        protected virtual void OnGrooveTypeSelected(AGroove SelectedGrooveType)
        {
            if (GrooveTypeSelected != null)
            {
                GrooveTypeSelected(this, new GrooveTypeSelectedEventArgs(SelectedGrooveType));
            }
        }

        #endregion

        #region Control Events

        private void btnSelectPart_Click(object sender, System.EventArgs e)
		{
			SelectGrooveType();
		}

        private void ctlPropControl_PropertyChanged(object o, PropChangeEventArgs e)
        {

        }

        private void ctlPropControl_PropertySelected(object o, PropChangeEventArgs e)
        {

        }

        private void ctlPropControl_ButtonClick(object o, PropChangeEventArgs e)
        {
            // Only the two button labels added in LoadSourceGroove are handled; clicks on any
            // other label are ignored.
            switch (e.Attribute.Label)
            {
                case "Select Groove Type":
                    {
                        SelectGrooveType();
                        break;
                    }
                case "Select Metal Material":
                    {
                        SelectMetalMaterial();
                        break;
                    }
                default:
                    {
                        break;
                    }
            }
        }

        private void SGGroove_Load(object sender, EventArgs e)
        {
            OnLoaded();
        }

        #endregion

        #region Source Groove Events

        private void SourceGroove_PrimeContainerUpdated(object sender, System.EventArgs e)
        {
            // Assigns PrimeContainers its own current value so that its setter runs again whenever
            // the groove reports a container update.
            SGHelper.oRD.PrimeContainers = SGHelper.oRD.PrimeContainers;
        }

        #endregion
        #endregion

        #region Dispose

        /// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// Disposes the designer's component container only on an explicit dispose, not during
			// finalization.
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}
		#endregion

        #region Windows Form Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SGGroove));
            this.pnlSelection = new System.Windows.Forms.Panel();
            this.btnSelectPart = new System.Windows.Forms.Button();
            this.pnlProps = new System.Windows.Forms.Panel();
            this.ctlPropControl = new DorroTo.PropControl.PropControl();
            this.tabControl1 = new System.Windows.Forms.TabControl();
            this.tpGroove = new System.Windows.Forms.TabPage();
            this.pnlSelection.SuspendLayout();
            this.pnlProps.SuspendLayout();
            this.tabControl1.SuspendLayout();
            this.tpGroove.SuspendLayout();
            this.SuspendLayout();
            // 
            // pnlSelection
            // 
            this.pnlSelection.Controls.Add(this.btnSelectPart);
            resources.ApplyResources(this.pnlSelection, "pnlSelection");
            this.pnlSelection.Name = "pnlSelection";
            // 
            // btnSelectPart
            // 
            resources.ApplyResources(this.btnSelectPart, "btnSelectPart");
            this.btnSelectPart.Name = "btnSelectPart";
            this.btnSelectPart.Click += new System.EventHandler(this.btnSelectPart_Click);
            // 
            // pnlProps
            // 
            this.pnlProps.Controls.Add(this.ctlPropControl);
            resources.ApplyResources(this.pnlProps, "pnlProps");
            this.pnlProps.Name = "pnlProps";
            // 
            // ctlPropControl
            // 
            this.ctlPropControl.AutoAdvanceToAnyProperty = false;
            this.ctlPropControl.BackColor = System.Drawing.SystemColors.HotTrack;
            resources.ApplyResources(this.ctlPropControl, "ctlPropControl");
            this.ctlPropControl.EnableAutoAdvance = false;
            this.ctlPropControl.GoToNextControlOnEnter = true;
            this.ctlPropControl.HelpDisabled = false;
            this.ctlPropControl.HideSelection = true;
            this.ctlPropControl.Name = "ctlPropControl";
            this.ctlPropControl.SelectedID = new System.Guid("00000000-0000-0000-0000-000000000000");
            this.ctlPropControl.PropertyChanged += new DorroTo.PropControl.PropControl.OnPropertyChangeHandler(this.ctlPropControl_PropertyChanged);
            this.ctlPropControl.ButtonClick += new DorroTo.PropControl.PropControl.OnPropControlButtonClick(this.ctlPropControl_ButtonClick);
            this.ctlPropControl.PropertySelected += new DorroTo.PropControl.PropControl.OnPropertyChangeHandler(this.ctlPropControl_PropertySelected);
            // 
            // tabControl1
            // 
            this.tabControl1.Controls.Add(this.tpGroove);
            resources.ApplyResources(this.tabControl1, "tabControl1");
            this.tabControl1.Name = "tabControl1";
            this.tabControl1.SelectedIndex = 0;
            // 
            // tpGroove
            // 
            this.tpGroove.Controls.Add(this.pnlSelection);
            this.tpGroove.Controls.Add(this.pnlProps);
            resources.ApplyResources(this.tpGroove, "tpGroove");
            this.tpGroove.Name = "tpGroove";
            // 
            // SGGroove
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tabControl1);
            this.Name = "SGGroove";
            this.Load += new System.EventHandler(this.SGGroove_Load);
            this.pnlSelection.ResumeLayout(false);
            this.pnlProps.ResumeLayout(false);
            this.tabControl1.ResumeLayout(false);
            this.tpGroove.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        #endregion

    }


    #region Groove Type Selected Event Args
    /// <summary>
    /// Event data for GrooveTypeSelected, holding the groove type picked in the dialog.
    /// </summary>
    public class GrooveTypeSelectedEventArgs : System.EventArgs
    {
        private AGroove oSelectedGrooveType;

        public GrooveTypeSelectedEventArgs(AGroove NewSelectedGrooveType)
        {
            SelectedGrooveType = NewSelectedGrooveType;
        }

        public AGroove SelectedGrooveType
        {
            get { return oSelectedGrooveType; }
            // Protected, so outside code cannot change the value after construction.
            protected set
            {
                if (oSelectedGrooveType != value)
                {
                    oSelectedGrooveType = value;
                }
            }
        }
    }

    #endregion
}
