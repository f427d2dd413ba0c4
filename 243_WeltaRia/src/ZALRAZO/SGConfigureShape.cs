/*
 * Lets the user edit a shared AWindowGroup through a windowset control and a draw control, choose
 * a unit type, and on Next turn the group's outer outline into one prime container. The
 * constructor hands the same group to both controls and subscribes to their events, so a change or
 * selection in either one refreshes the other. The unit-type combo is bound to AvailableUnitTypes
 * and rebinds whenever a different list is assigned. After the form closes with OK, the caller
 * reads the outline from alPrimeContainers.
 */
using System;
using System.Drawing;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using System.Data.SqlClient;
using System.Data.OleDb;
using System.Runtime.InteropServices;
using Microsoft.Win32;

using WeltaRia;
using ZALDETIA.CommonLibrary;
using DorroTo.RenderControl;
using DorroTo.RenderControl.Primes;
using WeltaRia.BusinessLogic;
using WeltaRia.Data;
using WeltaRia.CommonQAManagement;

namespace WeltaRia.DEC
{
	public class SGConfigureShape : System.Windows.Forms.Form
	{
		private HelpProvider hpHelpProvider;
		private const string HELP_FILE_NAME = "CenterPoint.chm";
		private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";

		private WindowsetControl windowsetControl1;

		private System.Windows.Forms.Button btnNext;
		
		private System.ComponentModel.Container components = null;
		/// <summary>
		/// Stays null until Next succeeds with a unit type chosen; it then holds one PrimeContainer
		/// with a single layer.
		/// </summary>
		public ArrayList alPrimeContainers;

		private DrawControl drawControl1;
		private System.Windows.Forms.ComboBox cboUnitTypes;
		private WeltaRia.AWindowGroup oWG;
		private System.Windows.Forms.Label label1;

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

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SGConfigureShape));
			this.btnNext = new System.Windows.Forms.Button();
			this.cboUnitTypes = new System.Windows.Forms.ComboBox();
			this.drawControl1 = new WeltaRia.DEC.DrawControl();
			this.windowsetControl1 = new WeltaRia.DEC.WindowsetControl();
			this.label1 = new System.Windows.Forms.Label();
			this.SuspendLayout();
			// 
			// btnNext
			// 
			resources.ApplyResources(this.btnNext, "btnNext");
			this.btnNext.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.btnNext.Name = "btnNext";
			this.btnNext.Click += new System.EventHandler(this.btnNext_Click);
			// 
			// cboUnitTypes
			// 
			resources.ApplyResources(this.cboUnitTypes, "cboUnitTypes");
			this.cboUnitTypes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboUnitTypes.FormattingEnabled = true;
			this.cboUnitTypes.Name = "cboUnitTypes";
			// 
			// drawControl1
			// 
			resources.ApplyResources(this.drawControl1, "drawControl1");
			this.drawControl1.BackColor = System.Drawing.SystemColors.Desktop;
			this.drawControl1.HotLayerSelectable = false;
			this.drawControl1.LayerSelectable = false;
			this.drawControl1.MultiSelect = false;
			this.drawControl1.Name = "drawControl1";
			this.drawControl1.NotHotOpacity = ((byte)(255));
			this.drawControl1.StandardlyDisplayDimensions = false;
			this.drawControl1.UseStandardLogicForDisplayingDimensions = false;
			// 
			// windowsetControl1
			// 
			resources.ApplyResources(this.windowsetControl1, "windowsetControl1");
			this.windowsetControl1.Name = "windowsetControl1";
			// 
			// label1
			// 
			resources.ApplyResources(this.label1, "label1");
			this.label1.Name = "label1";
			// 
			// SGConfigureShape
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.label1);
			this.Controls.Add(this.cboUnitTypes);
			this.Controls.Add(this.drawControl1);
			this.Controls.Add(this.btnNext);
			this.Controls.Add(this.windowsetControl1);
			this.Name = "SGConfigureShape";
			this.Activated += new System.EventHandler(this.SGConfigureShape_Activated);
			this.ResumeLayout(false);
			this.PerformLayout();

		}
		#endregion

		/// <summary>
		/// Field initializers run before the constructor body, so the constructor's
		/// ResetUnitTypesBindings call binds this empty list rather than null.
		/// </summary>
		private SGUnitTypeOptionList oAvailableUnitTypes = new SGUnitTypeOptionList();

		
		public SGConfigureShape(ref AWindowGroup WG, IDataAccess DA, ParadigmPlusAppConfig appConfig)
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
			hpHelpProvider = new System.Windows.Forms.HelpProvider();
			this.HelpButton = true;

			hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
			hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
			hpHelpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
			hpHelpProvider.SetShowHelp(this, true);
			// Binds the combo before oWG is set; a real list only shows up when a caller assigns
			// AvailableUnitTypes.
			ResetUnitTypesBindings();

			oWG = WG;

			windowsetControl1.Initialize(oWG, DA, new NumericDisplayParameters(ManufacturerMeasurementTypes.Decimal, 
			                                                                   ManufacturerMeasurementTypes.Decimal,CommonFunctions.GetTolerance(MeasurementTypesFractionTolerance.ThirtyTwo)),
			                             appConfig, false, false, null);

			drawControl1.Initialize(oWG);
			
			// Tab changes and image selection are forwarded in both directions, so the active item
			// in the windowset and in the drawing stay on the same ID.
			windowsetControl1.TabChanged+=new WindowsetControl.OnTabChangeHandler(OnWindowSetTabChanged);
			windowsetControl1.PropertyChanged += new WindowsetControl.OnPropertyChangeHandler(OnWindowSetPropertyChanged);
			windowsetControl1.MajorChanged += new WindowsetControl.OnMajorChangeHandler(OnWindowSetMajorChanged);
			drawControl1.SelectedImage += new DrawControl.OnSelectedImageHandler(SetActiveWindowItem);
			drawControl1.ImageRotation += new DrawControl.OnImageRotationHandler(ImageRotated);

			// The first refresh runs only after the handlers are attached, so both controls start
			// from the same group state.
			windowsetControl1.UpdateMe();
			drawControl1.Update();
		}

		public WeltaRia.SGUnitTypeOptionList AvailableUnitTypes
		{
			get 
			{ 
				return oAvailableUnitTypes; 
			}
			set
			{
				// This is a reference comparison: assigning the same list again does not rebind,
				// while any other list, including null, triggers OnAvailableUnitTypesChanged.
				if (this.oAvailableUnitTypes != value)
				{
					this.oAvailableUnitTypes = value;
					this.OnAvailableUnitTypesChanged();
				}
			}
		}

		public WeltaRia.SGUnitTypeOption SelectedUnitType
		{
			get 
			{ 
				// Null when nothing is selected, for example while the bound list is empty.
				return ((WeltaRia.SGUnitTypeOption)cboUnitTypes.SelectedItem); 
			}
			set
			{
				cboUnitTypes.SelectedItem = value;
			}
		}

		protected void ResetUnitTypesBindings()
		{
			// Clearing DataSource first lets the new list and its Name/ID members apply afresh; if
			// the list is null, the combo is left unbound.
			cboUnitTypes.DataSource = null;
			if (this.AvailableUnitTypes != null)
			{
				cboUnitTypes.DataSource = this.AvailableUnitTypes;
				cboUnitTypes.DisplayMember = "Name";
				cboUnitTypes.ValueMember = "ID";
			}
		}
		
		/// <summary>
		/// Overrides must still call ResetUnitTypesBindings, or the combo keeps showing the
		/// previous list.
		/// </summary>
		protected virtual void OnAvailableUnitTypesChanged()
		{
			ResetUnitTypesBindings();
		}

		#region Event Handlers
		/// <summary>
		/// btnNext has DialogResult OK, so the form closes after this handler builds the outline.
		/// With no unit type chosen the handler clears the result and the form stays open.
		/// </summary>
		private void btnNext_Click(object sender, System.EventArgs e)
		{
			if (SelectedUnitType == null)
			{
				this.DialogResult = System.Windows.Forms.DialogResult.None;
				return;
			}
			alPrimeContainers = new ArrayList();
			// Takes the outer primes of the group's current prime containers, passing the flags
			// and 0.01F tolerance exactly as shown.
			ArrayList alPrimes = DorroTo.RenderControl.Primes.PrimeHelper.GetOuterPrimes(oWG.GetPrimeContainers(), true, false, 0.01F);			
			LayerContainer newLC = new LayerContainer();
			newLC.sLayerName = SelectedUnitType.BaseLayerName;
			newLC.color = System.Drawing.Color.Yellow;
			for(int i=0;i<alPrimes.Count;i++)
			{
				// The type is matched by the suffix of its full name; primes that match neither
				// suffix are added with their colour unchanged.
				string sTypeName = alPrimes[i].GetType().ToString();

				if(sTypeName.EndsWith("DrawLine"))
					((DrawLine)(alPrimes[i])).LineColor = System.Drawing.Color.White;
				else if(sTypeName.EndsWith("DrawArc"))
					((DrawArc)(alPrimes[i])).LineColor = System.Drawing.Color.White; 
				newLC.AddPrime(alPrimes[i]);
			}
			// Limits are recalculated only after every prime is added, so the layer bounds cover
			// the whole outline.
			DorroTo.RenderControl.Primes.PrimeHelper.RecalculateLimits(newLC);
			PrimeContainer pc = new PrimeContainer();
			pc.sName = SelectedUnitType.BasePrimeContainerName;
			pc.AddLayer(newLC);
			alPrimeContainers.Add(pc);
			// Runs on the finished list, which holds the single new container.
			DorroTo.RenderControl.Primes.PrimeHelper.ZeroStartPoint(ref alPrimeContainers);
			
		}

		private void ImageRotated(float Angle)
		{
			// Rotation done in the drawing is stored on the shared group, so the other views read
			// the same angle.
			oWG.RotationAngle = Angle;
		}
		
		private void SetActiveWindowItem(Guid gID)
		{

			windowsetControl1.SetActiveWindowItem(gID);
			drawControl1.SetActiveImageItem(gID);
		}
		
		#endregion Event Handlers
		
		private void OnWindowSetTabChanged(string sText, Guid gID)
		{
			drawControl1.SetActiveImageItem(gID);
			drawControl1.Update();
		}
		
		/// <summary>
		/// The legacy structures are updated before the refresh, and Guid.Empty clears the active
		/// image, because a major change can replace the items.
		/// </summary>
		private void OnWindowSetMajorChanged(Guid gID)
		{ 
			Interrogator2Q.UpdateLegacyCommonStructures(oWG, false, true);
			windowsetControl1.Refresh(false);
			drawControl1.SetActiveImageItem(Guid.Empty);
			drawControl1.Update();
		}

		private void OnWindowSetPropertyChanged()
		{
			windowsetControl1.Refresh(false);
			drawControl1.Update();
		}

		/// <summary>
		/// Runs on every activation, not just the first, so focus returns to the first item each
		/// time the form regains focus.
		/// </summary>
		private void SGConfigureShape_Activated(object sender, System.EventArgs e)
		{
			this.windowsetControl1.SetFocusToFirstItem();
		}
	}
}
