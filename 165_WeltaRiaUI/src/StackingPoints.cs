/*
 * A dialog that lets the user pick stacking connection points one at a time on a drawing of the
 * lower window set. The constructor sets up help and the drawing colours. InitializeMe then asks
 * BusinessLogicStacking for the drawable prime containers and the stacking points, and keeps only
 * the unselected points as pickable. Each selection in the render control runs OnSelectedImage,
 * which updates the prompt and calls EnableButtons to decide whether Next and Finish are allowed.
 * After the dialog closes, the caller reads SelectedPoint, and PressedFinish and PressedBack tell
 * it which button ended the dialog.
 */
using WeltaRia.BusinessLogic;
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DorroTo.RenderControl;
using DorroTo.RenderControl.Primes;

namespace WeltaRia.UI
{
	public class StackingPoints : System.Windows.Forms.Form
	{
		private System.Windows.Forms.HelpProvider hpHelpProvider;
		private const string HELP_FILE_NAME = "CenterPoint.chm";
		private const string HELP_FILE_TOPIC = "CenterPoint/Window_and_Door_Configurator/Stacking_Points_Form.htm";

		private Panel panel1;
		private Panel panel2;
		private Button btnNext;
		private Button btnCancel;
		private Button btnFinish;
		private Label labelDescription;
		private RenderControl renderControl1;
		private Button btnBack;
		private System.ComponentModel.Container components;

		private AWindowset LowerWindowset
		{
			get;
			set;
		}

		/// <summary>
		/// Prime containers of the stacking points whose status is NotSelected; SelectedPoint and
		/// OnSelectedImage match the render control's selection only against this list.
		/// </summary>
		private List<PrimeContainer> SelectablePoints
		{
			get;
			set;
		}

		/// <summary>
		/// Number of points already chosen before this dialog opened, taken from the Count of the
		/// list passed to the constructor.
		/// </summary>
		int CurrentSelectedCount
		{
			get;
			set;
		}

		/// <summary>
		/// Prompt shown in labelDescription; a selected point's own description is appended after
		/// it, separated by a space.
		/// </summary>
		private string ExternalDescription
		{
			get;
			set;
		}

		public bool PressedFinish
		{
			get;
			private set;
		}

		public bool PressedBack
		{
			get;
			private set;
		}

		/// <summary>
		/// Exact number of points the connection must have to finish; null means any count above
		/// one can finish.
		/// </summary>
		private int? RequiredPointCount
		{
			get;
			set;
		}

		/// <summary>
		/// selectedPoints holds the points already chosen; its Count is read here and in
		/// InitializeMe without a null check, so it must not be null.
		/// </summary>
		public StackingPoints(AWindowset lowerWindowset, ArrayList selectedPoints, System.Drawing.Icon formIcon, bool fromUXConfigurator, int? requiredPointCount)
		{
			InitializeComponent();

			this.hpHelpProvider = new System.Windows.Forms.HelpProvider();

			this.HelpButton = true;
			this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
			this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
			this.hpHelpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
			this.hpHelpProvider.SetShowHelp(this, true);
			this.Icon = formIcon;
			this.RequiredPointCount = requiredPointCount;

			this.LowerWindowset = lowerWindowset;
			this.PressedFinish = false;
			// Back is offered only once at least one point has already been chosen.
			this.btnBack.Enabled = selectedPoints.Count != 0;

			renderControl1.OnSelectedImage += new DorroTo.RenderControl.RenderControl.OnSelectedImageHandler(this.OnSelectedImage);
			renderControl1.OnDoubleClick += new RenderControl.OnDoubleClickHandler(renderControl1_OnDoubleClick);
			// These colours from the window set's app config replace the designer defaults set in
			// InitializeComponent.
			this.renderControl1.HotColor = lowerWindowset.ParadigmPlusAppConfig.NonConfiguratorDrawingHighlightColor;
			this.renderControl1.WindowFillInnerColor = lowerWindowset.ParadigmPlusAppConfig.DrawingWindowFillInnerColor;
			this.renderControl1.WindowFillOuterColor = lowerWindowset.ParadigmPlusAppConfig.DrawingWindowFillOuterColor;
			this.renderControl1.WindowFillOption = lowerWindowset.ParadigmPlusAppConfig.DrawingWindowFillOption;
			this.renderControl1.FallbackBackgroundColor = lowerWindowset.ParadigmPlusAppConfig.DrawingBackgroundColor;
			this.renderControl1.LineColorInsteadOfWhite = lowerWindowset.ParadigmPlusAppConfig.DrawingLineColorInsteadOfWhite;
			this.renderControl1.SkipDuplicateCustomBackgroundSettings = fromUXConfigurator;

			// Runs after the colour setup so the first Redraw uses the configured colours.
			InitializeMe(selectedPoints);
		}

		public System.Drawing.Point FormLocation
		{
			get
			{
				return Location;
			}
			set
			{
				Location = value;
			}
		}

		public System.Drawing.Size FormSize
		{
			get
			{
				return Size;
			}
			set
			{
				Size = value;
			}
		}

		void InitializeMe(ArrayList selectedPoints)
		{
			this.CurrentSelectedCount = selectedPoints.Count;
			// With no points chosen yet the prompt asks for the start point; otherwise it asks for
			// the next point.
			this.ExternalDescription = selectedPoints.Count > 0 ? Strings.PleaseSelectTheNextConnectionPoint : Strings.PleaseSelectTheConnectionStartPoint;

			DorroTo.RenderControl.Primes.PrimeContainerList primeContainerList;
			List<StackingPoint> allStackingPoints;

			BusinessLogicStacking.GetAvailableStackingPointInfo(this.LowerWindowset, selectedPoints, true, out primeContainerList, out allStackingPoints);

			this.SelectablePoints = new List<PrimeContainer>();

			// Only points with NotSelected status become selectable. The others are still drawn, but
			// SelectedPoint returns null for them.
			foreach (StackingPoint sp in allStackingPoints)
			{
				if (sp.Status == StackingPointStatus.NotSelected)
				{
					this.SelectablePoints.Add(sp.PC);
				}
			}
			
			renderControl1.PrimeContainers = primeContainerList;
			renderControl1.Redraw();
			// Passing null refreshes the prompt and button states for the current selection before
			// the user clicks anything.
			OnSelectedImage(null);
		}

		public Point SelectedPoint
		{
			// Returns null when nothing is selected, or when the selected image is drawn but is
			// not one of the selectable points.
			get
			{
				foreach (PrimeContainer p in this.SelectablePoints)
				{
					if (p.ID == renderControl1.SelectedImageID)
					{
						return (Point)p.Tag;
					}
				}

				return null;
			}
		}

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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(StackingPoints));
            this.panel1 = new System.Windows.Forms.Panel();
            this.labelDescription = new System.Windows.Forms.Label();
            this.panel2 = new System.Windows.Forms.Panel();
            this.btnBack = new System.Windows.Forms.Button();
            this.btnFinish = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnNext = new System.Windows.Forms.Button();
            this.renderControl1 = new DorroTo.RenderControl.RenderControl();
            this.panel1.SuspendLayout();
            this.panel2.SuspendLayout();
            this.SuspendLayout();
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.labelDescription);
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Name = "panel1";
            // 
            // labelDescription
            // 
            resources.ApplyResources(this.labelDescription, "labelDescription");
            this.labelDescription.Name = "labelDescription";
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this.btnBack);
            this.panel2.Controls.Add(this.btnFinish);
            this.panel2.Controls.Add(this.btnCancel);
            this.panel2.Controls.Add(this.btnNext);
            resources.ApplyResources(this.panel2, "panel2");
            this.panel2.Name = "panel2";
            // 
            // btnBack
            // 
            resources.ApplyResources(this.btnBack, "btnBack");
            this.btnBack.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnBack.Name = "btnBack";
            this.btnBack.Click += new System.EventHandler(this.btnBack_Click);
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
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Name = "btnCancel";
            // 
            // btnNext
            // 
            resources.ApplyResources(this.btnNext, "btnNext");
            this.btnNext.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnNext.Name = "btnNext";
            // 
            // renderControl1
            // 
            this.renderControl1.AllowRotation = true;
            resources.ApplyResources(this.renderControl1, "renderControl1");
            this.renderControl1.BackColor = System.Drawing.Color.Black;
            this.renderControl1.BlackOnWhite = false;
            this.renderControl1.CloseTolerance = 0.1F;
            this.renderControl1.CopyPrimeContainers = true;
            this.renderControl1.DisableHotSelect = false;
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
            this.renderControl1.RemoveLeadingSpace = true;
            this.renderControl1.SelectedImageID = new System.Guid("00000000-0000-0000-0000-000000000000");
            this.renderControl1.ShowCursorPosition = false;
            this.renderControl1.SkipDuplicateCustomBackgroundSettings = false;
            this.renderControl1.UseVectorDrawLib = false;
            this.renderControl1.WindowFillInnerColor = System.Drawing.Color.White;
            this.renderControl1.WindowFillOption = DorroTo.RenderControl.Primes.WindowFillOptions.Solid;
            this.renderControl1.WindowFillOuterColor = System.Drawing.Color.Blue;
            this.renderControl1.WindowFillWithHotColor = true;
            this.renderControl1.WireOnly = false;
            this.renderControl1.ZeroStartPoint = false;
            this.renderControl1.Zoom = 1D;
            // 
            // StackingPoints
            // 
            this.AcceptButton = this.btnNext;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.Controls.Add(this.renderControl1);
            this.Controls.Add(this.panel2);
            this.Controls.Add(this.panel1);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "StackingPoints";
            this.ShowInTaskbar = false;
            this.panel1.ResumeLayout(false);
            this.panel2.ResumeLayout(false);
            this.ResumeLayout(false);

		}
		#endregion

		void OnSelectedImage(object o)
		{
			if (this.renderControl1.SelectedImageID != Guid.Empty)
			{
				foreach (PrimeContainer p in this.SelectablePoints)
				{
					if (p.ID == renderControl1.SelectedImageID)
					{
						if (((Point)p.Tag).Description != null && ((Point)p.Tag).Description.Length > 0)
						{
							this.labelDescription.Text = this.ExternalDescription + " " + ((Point)p.Tag).Description;
						}
						else
						{
							this.labelDescription.Text = this.ExternalDescription;
						}
						break;
					}
				}
				// EnableButtons receives true only when the selection is a selectable point; a
				// selected non-selectable image leaves the label with its previous text and
				// disables Next and Finish.
				EnableButtons(this.SelectedPoint != null);
			}
			else
			{
				this.labelDescription.Text = this.ExternalDescription;
				EnableButtons(false);
			}
		}


		/// <summary>
		/// See if either "next" or "finish" buttons should be enabled.
		/// </summary>
		/// <param name="hasNextSelection">If the user has a valid next selection.</param>
		void EnableButtons(bool hasNextSelection)
		{
			// Example: with 2 points already chosen and a valid selection the count becomes 3;
			// with no RequiredPointCount both Finish (3 > 1) and Next are enabled, while with
			// RequiredPointCount 3 Finish is enabled (3 == 3) and Next is disabled (3 < 3 is
			// false).
			int numberOfConnectionPoints = this.CurrentSelectedCount;
			if (hasNextSelection)
			{
				numberOfConnectionPoints++;
			}

			if (!this.RequiredPointCount.HasValue)
			{
				this.btnFinish.Enabled = (numberOfConnectionPoints > 1);
				this.btnNext.Enabled = hasNextSelection;
			}
			else
			{
				this.btnFinish.Enabled = (numberOfConnectionPoints > 1) && ((int)this.RequiredPointCount == numberOfConnectionPoints);

				if (hasNextSelection)
				{
					this.btnNext.Enabled = (numberOfConnectionPoints < this.RequiredPointCount.Value);
				}
				else
				{
					this.btnNext.Enabled = false;
				}
			}

			// Next is also disabled when the selection is the last entry of the window set's
			// StackingConnectionPoints, so choosing that point cannot lead on to another point.
			if (hasNextSelection && this.SelectedPoint == this.LowerWindowset.StackingConnectionPoints[((ArrayList)this.LowerWindowset.StackingConnectionPoints).Count - 1])
			{
				this.btnNext.Enabled = false;
			}

		}

		private void btnFinish_Click(object sender, System.EventArgs e)
		{
			// The dialog still closes with the designer's OK result; this flag tells the caller
			// that Finish rather than Next was used.
			this.PressedFinish = true;
		}

		private void btnBack_Click(object sender, System.EventArgs e)
		{
			// The designer gives Back a DialogResult of OK, so the handler overrides it with
			// Cancel; callers must check PressedBack to tell Back apart from Cancel.
			this.PressedBack = true;
			this.DialogResult = DialogResult.Cancel;
		}

		private void renderControl1_OnDoubleClick(float X, float Y)
		{
			// A double-click accepts the selection like Next, but only when an image is selected
			// and EnableButtons has left Next enabled.
			if (renderControl1.SelectedImageID != Guid.Empty)
			{
				if (this.btnNext.Enabled)
				{
					this.DialogResult = DialogResult.OK;
				}
			}
		}
	}
}
