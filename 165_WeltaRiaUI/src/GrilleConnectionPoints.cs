using System;
using System.Drawing;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using DorroTo.RenderControl;
using DorroTo.RenderControl.Primes;

namespace WeltaRia.UI
{
	/// <summary>
	/// Summary description for GrilleConnectionPoints.
	/// </summary>
	public class GrilleConnectionPoints : System.Windows.Forms.Form
	{
		AWindow m_oWindow = null;
		AWindowset m_oWindowset = null;
		PointList m_oSelectedPoints = null;
		PointList m_oPossiblePoints = null;
		ArrayList m_alSelectablePoints = null;
		private int currentselectedcount=-1;

		private System.Windows.Forms.HelpProvider hpHelpProvider;
		private const string HELP_FILE_NAME = "CenterPoint.chm";
		private const string HELP_FILE_TOPIC = "CenterPoint/Window_and_Door_Configurator/Layout_Questions_Form.htm";
		public bool PressedFinish;
		private System.ComponentModel.Container components = null;
		#region Form Elements
		private DorroTo.RenderControl.RenderControl renderControl1;
		private System.Windows.Forms.Panel panel1;
		private System.Windows.Forms.Panel panel2;
		private System.Windows.Forms.Button btnFinish;
		private System.Windows.Forms.Button btnCancel;
		private System.Windows.Forms.Button btnOK;
		private System.Windows.Forms.Label label1;
		#endregion
		
		/// <summary>
		/// Draws the window, or the window set when oW is null, with the candidate grille points on
		/// top. Points that are already selected are drawn but cannot be clicked.
		/// </summary>
		public GrilleConnectionPoints(AWindow oW, AWindowset oWS, PointList oPossiblePoints, PointList oSelectedPoints, ParadigmPlusAppConfig AppConfig, bool FromUXConfigurator)
		{
			InitializeComponent();

			// Add logic for help files.
			this.hpHelpProvider = new HelpProvider();
			this.HelpButton = true;
			this.hpHelpProvider.HelpNamespace    = HELP_FILE_NAME;
			this.hpHelpProvider.SetHelpKeyword(this,     HELP_FILE_TOPIC);
			this.hpHelpProvider.SetHelpNavigator(this,   HelpNavigator.Topic);
			this.hpHelpProvider.SetShowHelp(this, true);

			m_oWindow = oW;
			m_oWindowset = oWS;
			m_oPossiblePoints = oPossiblePoints;
			m_oSelectedPoints = oSelectedPoints;
			m_alSelectablePoints = new ArrayList();
			PressedFinish = false;
			//add event handler for render control
			renderControl1.OnSelectedImage += new DorroTo.RenderControl.RenderControl.OnSelectedImageHandler(OnSelectedImage);
			renderControl1.HotColor = AppConfig.NonConfiguratorDrawingHighlightColor;
            renderControl1.WindowFillInnerColor = AppConfig.DrawingWindowFillInnerColor;
            renderControl1.WindowFillOuterColor = AppConfig.DrawingWindowFillOuterColor;
            renderControl1.WindowFillOption = AppConfig.DrawingWindowFillOption;
            renderControl1.FallbackBackgroundColor = AppConfig.DrawingBackgroundColor;
            renderControl1.LineColorInsteadOfWhite = AppConfig.DrawingLineColorInsteadOfWhite;
			// Mirrors the caller's FromUXConfigurator flag.
			renderControl1.SkipDuplicateCustomBackgroundSettings = FromUXConfigurator;

			//if we have points selected, then allow the user to press finsih
			this.btnFinish.Enabled = m_oSelectedPoints.Count > 0;
			//can't press ok until a point is selected
			this.btnOK.Enabled = false;
			InitializeMe();
		}

		//build the point items that need to be drawn
		void InitializeMe()
		{
			// pc is reused below for the point markers once the window containers have been
			// cloned.
			PrimeContainer pc = new PrimeContainer();
			ArrayList alDrawWindows = new ArrayList();
			//get the drawings of the selected windows
			if(m_oWindow!=null)
			{
				//draw the window
				m_oWindow.DrawMe();
				pc = m_oWindow.oPC;
			}
			else if(m_oWindowset!=null)
			{
				//draw the window
				m_oWindowset.DrawMe();
				alDrawWindows = m_oWindowset.GetPrimeContainers();
			}

			//create a new array of priem containers
			ArrayList alContainers = new ArrayList();

			//create a new prime container
			DorroTo.RenderControl.Primes.PrimeContainer pcNew = new PrimeContainer();

			//first add the window pc
			if(m_oWindow!=null)
			{
				pcNew = pc.SmartClone();
				// The window outlines are clones marked unselectable, so only point markers
				// respond to clicks.
				pcNew.Selectable = false;
				alContainers.Add(pcNew);
			}
			else
			{
				foreach(DorroTo.RenderControl.Primes.PrimeContainer oPC in alDrawWindows)
				{
					pcNew = oPC.SmartClone();
					pcNew.Selectable = false;
					alContainers.Add(pcNew);
				}
			}

			//set the containers to be drawn by the render control
			this.renderControl1.PrimeContainers = alContainers;

			//figure out how big to draw the red collar point cirlcle
			int iPointSize = (int) (this.renderControl1.CalulatedWidth * .05);
			if(iPointSize<=0) iPointSize=1;

			//used for point to point comparison
			float lastX = 0;
			float lastY = 0;

			//used to count the number of points
			int iPointCount = 1;

			//loop through and draw the points that are possible to select
			foreach(Point oP in m_oPossiblePoints)
			{
				//filter the point
				PointAction oLastAction = FilterPoint(oP, m_oSelectedPoints);

				//get the cordinates
				float ypos = oP.Y;
				float xpos = oP.X;

				//see if the y adjustment should be made
				if (xpos<lastX)
				{
					ypos = lastY;
				}

				//update the last point information
				lastY = ypos+(iPointSize*2);
				lastX = xpos+iPointSize;

				//check if the point is selected
				if(oLastAction == PointAction.AddSelected)
				{
					//Create a color red circle
					DrawConnectionPoint oDP = new DrawConnectionPoint(xpos, ypos, iPointSize);

					//create a new prime container
					pc = new PrimeContainer();
					pc.ID = Guid.NewGuid();
					pc.TopOrder = true;
					pc.AddPrime(oDP);
					pc.Selectable = false;
					pc.Tag = oP;
					alContainers.Add(pc);
				}
				else
				{
					//Create a color white circle with a number
					DrawConnectionPoint oDP = new DrawConnectionPoint(xpos, ypos, iPointSize, iPointCount.ToString());
					pc = new PrimeContainer();
					pc.ID = Guid.NewGuid();
					pc.TopOrder = true;
					pc.AddPrime(oDP);
					pc.Tag = oP;
					alContainers.Add(pc);
					m_alSelectablePoints.Add(pc);
				}
				// The count rises for selected points too, so numbers follow the position in the
				// list of possible points.
				iPointCount++;
			}
			//add the selectable points to the end of the array
			alContainers.AddRange(m_alSelectablePoints);

			//set the containers to be drawn by the render control
			this.renderControl1.PrimeContainers = alContainers;

			//redraw
			this.renderControl1.Redraw();
		}

		/// <summary>
		/// Compares by ==, which without an operator overload on Point means reference identity.
		/// Despite the parameter, it always searches m_oSelectedPoints.
		/// </summary>
		private PointAction FilterPoint(Point oPQuery, ZALDETIA.CommonLibrary.ZALDETIAArrayList oALSelectedPoints)
		{
			//returns the assigned action to perform on a point

			//check if there are any items in the selected points collection, if not don't
			//bother looping
			if(m_oSelectedPoints.Count<=0) return PointAction.AddNormal;

			//if we get this far then we need to loop through the array to see if the point
			//was found or not

			//loop and try to find the point
			for(int i=0; i<m_oSelectedPoints.Count; i++)
			{
				Point oP = (Point) m_oSelectedPoints[i];
				if(oP==oPQuery)
				{
					//found the point, add it to the selected points color red
					return PointAction.AddSelected;
				}
			}
			return PointAction.AddNormal;
		}

		public string Description
		{
			set
			{
				this.label1.Text = value;
			}
		}

		/// <summary>
		/// Returns null when the selected image is not a clickable marker, or when nothing is
		/// selected.
		/// </summary>
		public Point SelectedPoint
		{
			get
			{
				foreach(PrimeContainer oPC in this.m_alSelectablePoints)
				{
					if(oPC.ID == this.renderControl1.SelectedImageID)
					{
						return (Point) oPC.Tag;
					}
				}
				return null;
			}
		}//end property

		#region members used to determine if points can be clicked.
		/// <summary>
		/// Cleans up any resources being used.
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
			//remove the event handler so it does not get fired when
			//we release the OCX
			if(renderControl1 != null)
			{
				renderControl1.OnSelectedImage-=new DorroTo.RenderControl.RenderControl.OnSelectedImageHandler(OnSelectedImage);
				renderControl1.Dispose();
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
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(GrilleConnectionPoints));
			this.renderControl1 = new DorroTo.RenderControl.RenderControl();
			this.panel2 = new System.Windows.Forms.Panel();
			this.btnFinish = new System.Windows.Forms.Button();
			this.btnCancel = new System.Windows.Forms.Button();
			this.btnOK = new System.Windows.Forms.Button();
			this.panel1 = new System.Windows.Forms.Panel();
			this.label1 = new System.Windows.Forms.Label();
			this.panel2.SuspendLayout();
			this.panel1.SuspendLayout();
			this.SuspendLayout();
			// 
			// renderControl1
			// 
			this.renderControl1.AllowRotation = true;
			this.renderControl1.BackColor = System.Drawing.Color.Black;
			this.renderControl1.BlackOnWhite = false;
			this.renderControl1.CloseTolerance = 0.1F;
			this.renderControl1.CopyPrimeContainers = true;
			this.renderControl1.DisableHotSelect = false;
			resources.ApplyResources(this.renderControl1, "renderControl1");
			this.renderControl1.DragDropTempFileName = "";
			this.renderControl1.EnableDragDrop = true;
			this.renderControl1.ExportDimensionLine = true;
			this.renderControl1.ExportDXFLayerInfo = false;
			this.renderControl1.ExportPolylineAsLineArcs = false;
			this.renderControl1.FallbackBackgroundColor = System.Drawing.Color.Black;
			this.renderControl1.HideDimensions = false;
			this.renderControl1.HideTextPrimes = false;
			this.renderControl1.HotColor = System.Drawing.Color.Red;
			this.renderControl1.HotLayerSelectable = false;
			this.renderControl1.LineColorInsteadOfWhite = System.Drawing.Color.White;
			this.renderControl1.MultiSelect = false;
			this.renderControl1.Name = "renderControl1";
			this.renderControl1.NotHotOpacity = ((byte)(255));
			this.renderControl1.OffsetX = 0;
			this.renderControl1.OffsetY = 0;
			this.renderControl1.PCasLayer = false;
			this.renderControl1.PrimeContainers = null;
			this.renderControl1.RemoveLeadingSpace = false;
			this.renderControl1.SelectedImageID = new System.Guid("00000000-0000-0000-0000-000000000000");
			this.renderControl1.ShowCursorPosition = false;
			this.renderControl1.SkipDuplicateCustomBackgroundSettings = false;
			this.renderControl1.UseVectorDrawLib = false;
			this.renderControl1.WindowFillInnerColor = System.Drawing.Color.White;
			this.renderControl1.WindowFillOption = DorroTo.RenderControl.Primes.WindowFillOptions.Solid;
			this.renderControl1.WindowFillOuterColor = System.Drawing.Color.Blue;
			this.renderControl1.WindowFillWithHotColor = true;
			this.renderControl1.WireOnly = false;
			this.renderControl1.ZeroStartPoint = true;
			this.renderControl1.Zoom = 1;
			// 
			// panel2
			// 
			this.panel2.Controls.Add(this.btnFinish);
			this.panel2.Controls.Add(this.btnCancel);
			this.panel2.Controls.Add(this.btnOK);
			resources.ApplyResources(this.panel2, "panel2");
			this.panel2.Name = "panel2";
			// 
			// btnFinish
			// 
			resources.ApplyResources(this.btnFinish, "btnFinish");
			this.btnFinish.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.btnFinish.Name = "btnFinish";
			this.btnFinish.Click += new System.EventHandler(this.btnFinish_Click);
			// 
			// btnCancel
			// 
			this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			resources.ApplyResources(this.btnCancel, "btnCancel");
			this.btnCancel.Name = "btnCancel";
			// 
			// btnOK
			// 
			resources.ApplyResources(this.btnOK, "btnOK");
			this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.btnOK.Name = "btnOK";
			// 
			// panel1
			// 
			this.panel1.Controls.Add(this.label1);
			resources.ApplyResources(this.panel1, "panel1");
			this.panel1.Name = "panel1";
			// 
			// label1
			// 
			resources.ApplyResources(this.label1, "label1");
			this.label1.Name = "label1";
			// 
			// GrilleConnectionPoints
			// 
			this.AcceptButton = this.btnOK;
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.CancelButton = this.btnCancel;
			this.ControlBox = false;
			this.Controls.Add(this.renderControl1);
			this.Controls.Add(this.panel2);
			this.Controls.Add(this.panel1);
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "GrilleConnectionPoints";
			this.panel2.ResumeLayout(false);
			this.panel1.ResumeLayout(false);
			this.ResumeLayout(false);
		}
		#endregion
		#endregion
		public bool FinishEnable
		{
			get
			{
				return this.btnFinish.Enabled;
			}
			set
			{
				this.btnFinish.Enabled = value;
			}
		}
		public int CurrentSelectedCount
		{
			get
			{
				return this.currentselectedcount;
			}
			set
			{
				this.currentselectedcount = value;
			}
		}

		/// <summary>
		/// Finish stays enabled when nothing is clicked only if CurrentSelectedCount, which starts
		/// at -1, was set above zero by the caller.
		/// </summary>
		private void OnSelectedImage(object o)
		{
			//fired when a image is clicked in the render control
			//check if a prime container is selected
			if(this.renderControl1.SelectedImageID != System.Guid.Empty)
			{
				//enable ok and finish
				this.btnOK.Enabled = true;
				this.btnFinish.Enabled = true;
			}
			else
			{
				//disable ok, finish only if points were already selected
				this.btnOK.Enabled = false;
				this.btnFinish.Enabled = this.currentselectedcount>0;
			}
		}

		private void btnFinish_Click(object sender, System.EventArgs e)
		{
			this.PressedFinish = true;
		}

		private enum PointAction: int
		{
			Filter = 0,
			AddNormal = 1,
			AddSelected = 2
		}
	}
}
