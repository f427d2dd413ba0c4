namespace DorroTo.LineItemControl
{
	partial class ViewImage
	{
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		/// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		#region Windows Form Designer generated code

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ViewImage));
			this.renderControl1 = new DorroTo.RenderControl.RenderControl();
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
			this.renderControl1.OffsetX = 0.0D;
			this.renderControl1.OffsetY = 0.0D;
			this.renderControl1.PCasLayer = false;
			this.renderControl1.PrimeContainers = null;
			this.renderControl1.RemoveLeadingSpace = false;
			this.renderControl1.SelectedImageID = new System.Guid("00000000-0000-0000-0000-000000000000");
			this.renderControl1.ShowCursorPosition = false;
			this.renderControl1.UseVectorDrawLib = false;
			this.renderControl1.WindowFillInnerColor = System.Drawing.Color.White;
			this.renderControl1.WindowFillOption = DorroTo.RenderControl.Primes.WindowFillOptions.None;
			this.renderControl1.WindowFillOuterColor = System.Drawing.Color.Blue;
			this.renderControl1.WindowFillWithHotColor = true;
			this.renderControl1.WireOnly = false;
			this.renderControl1.ZeroStartPoint = true;
			this.renderControl1.Zoom = 1D;
			// 
			// ViewImage
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.renderControl1);
			this.Name = "ViewImage";
			this.ResumeLayout(false);

		}
		#endregion

		private DorroTo.RenderControl.RenderControl renderControl1;
	}
}
