/*
 * A user control that builds title-block text for a stained-glass drawing, lets the user edit it,
 * and writes it into the drawing as text primes. Initialize must run first: it takes the shared
 * objects from SGHelper, sets the font size and calls Reload, which finds the title layer and
 * restores the checkbox flags from a stored dimension. The Refresh button writes a summary of the
 * checked categories into the text box. The Apply button turns each line of that box into a
 * DrawText on the title layer, and the font buttons resize and restack those texts. Handlers raise
 * UpdateStatus without a null check, so a subscriber must be attached before any button is used.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Drawing.Text;
using WeltaRia.Data;
using System.Windows.Forms;
using DorroTo.RenderControl.Primes;

namespace WeltaRia.DEC
{
	public class SGTitleBlock : System.Windows.Forms.UserControl
	{
		private System.ComponentModel.Container components = null;
		private System.Windows.Forms.TextBox txtText;
		private System.Windows.Forms.Panel pnlBottom;
		private System.Windows.Forms.Button btnApply;
		private System.Windows.Forms.Button btnRefresh;
		private System.Windows.Forms.Button btnFontUp;
		private System.Windows.Forms.Button btnFontDown;
		private System.Windows.Forms.Panel pnlTop;
		private System.Windows.Forms.CheckBox cbSpacer;
		private System.Windows.Forms.CheckBox cbBacker;
		private System.Windows.Forms.CheckBox cbCaming;
		private System.Windows.Forms.CheckBox cbChannel;
		private System.Windows.Forms.CheckBox cbComponents;
		private System.Windows.Forms.CheckBox cbGlass;
		private System.Windows.Forms.TabControl tcMain;
		private System.Windows.Forms.TabPage tpTitle;
		/// <summary>
		/// Text height in drawing units. Initialize sets it to 0.5, and the font buttons scale it
		/// by 1.25 or 0.75.
		/// </summary>
		float fFontSize;
		WeltaRia.AStainedGlass oSG;
		DorroTo.RenderControl.RenderControl oRD;
		private System.Windows.Forms.Panel pnlAll;
		private IDataAccess oDA;
		/// <summary>
		/// Holds the container and layer that carry the title text. Reload replaces it, so oPC and
		/// oLC stay null until a matching layer is found or Apply creates one.
		/// </summary>
		SGTitleArea oTitleAreaH;

		public SGTitleBlock()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();
		}

		/// <summary> 
		/// Clean up any resources being used.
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
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SGTitleBlock));
			pnlAll = new System.Windows.Forms.Panel();
			pnlTop = new System.Windows.Forms.Panel();
			tcMain = new System.Windows.Forms.TabControl();
			tpTitle = new System.Windows.Forms.TabPage();
			txtText = new System.Windows.Forms.TextBox();
			pnlBottom = new System.Windows.Forms.Panel();
			btnFontDown = new System.Windows.Forms.Button();
			btnFontUp = new System.Windows.Forms.Button();
			btnRefresh = new System.Windows.Forms.Button();
			btnApply = new System.Windows.Forms.Button();
			cbSpacer = new System.Windows.Forms.CheckBox();
			cbComponents = new System.Windows.Forms.CheckBox();
			cbChannel = new System.Windows.Forms.CheckBox();
			cbCaming = new System.Windows.Forms.CheckBox();
			cbBacker = new System.Windows.Forms.CheckBox();
			cbGlass = new System.Windows.Forms.CheckBox();
			pnlAll.SuspendLayout();
			pnlTop.SuspendLayout();
			tcMain.SuspendLayout();
			tpTitle.SuspendLayout();
			pnlBottom.SuspendLayout();
			SuspendLayout();
			// 
			// pnlAll
			// 
			pnlAll.Controls.Add(pnlTop);
			pnlAll.Controls.Add(pnlBottom);
			resources.ApplyResources(pnlAll, "pnlAll");
			pnlAll.Name = "pnlAll";
			// 
			// pnlTop
			// 
			pnlTop.Controls.Add(tcMain);
			resources.ApplyResources(pnlTop, "pnlTop");
			pnlTop.Name = "pnlTop";
			// 
			// tcMain
			// 
			tcMain.Controls.Add(tpTitle);
			resources.ApplyResources(tcMain, "tcMain");
			tcMain.Name = "tcMain";
			tcMain.SelectedIndex = 0;
			// 
			// tpTitle
			// 
			tpTitle.Controls.Add(txtText);
			resources.ApplyResources(tpTitle, "tpTitle");
			tpTitle.Name = "tpTitle";
			// 
			// txtText
			// 
			resources.ApplyResources(txtText, "txtText");
			txtText.Name = "txtText";
			// 
			// pnlBottom
			// 
			pnlBottom.Controls.Add(btnFontDown);
			pnlBottom.Controls.Add(btnFontUp);
			pnlBottom.Controls.Add(btnRefresh);
			pnlBottom.Controls.Add(btnApply);
			pnlBottom.Controls.Add(cbSpacer);
			pnlBottom.Controls.Add(cbComponents);
			pnlBottom.Controls.Add(cbChannel);
			pnlBottom.Controls.Add(cbCaming);
			pnlBottom.Controls.Add(cbBacker);
			pnlBottom.Controls.Add(cbGlass);
			resources.ApplyResources(pnlBottom, "pnlBottom");
			pnlBottom.Name = "pnlBottom";
			// 
			// btnFontDown
			// 
			resources.ApplyResources(btnFontDown, "btnFontDown");
			btnFontDown.Name = "btnFontDown";
			btnFontDown.Click += new System.EventHandler(btnFontDown_Click);
			// 
			// btnFontUp
			// 
			resources.ApplyResources(btnFontUp, "btnFontUp");
			btnFontUp.Name = "btnFontUp";
			btnFontUp.Click += new System.EventHandler(btnFontUp_Click);
			// 
			// btnRefresh
			// 
			resources.ApplyResources(btnRefresh, "btnRefresh");
			btnRefresh.Name = "btnRefresh";
			btnRefresh.Click += new System.EventHandler(btnRefresh_Click);
			// 
			// btnApply
			// 
			resources.ApplyResources(btnApply, "btnApply");
			btnApply.Name = "btnApply";
			btnApply.Click += new System.EventHandler(btnApply_Click);
			// 
			// cbSpacer
			// 
			resources.ApplyResources(cbSpacer, "cbSpacer");
			cbSpacer.Name = "cbSpacer";
			cbSpacer.Click += new System.EventHandler(cb_CheckedChanged);
			// 
			// cbComponents
			// 
			cbComponents.Checked = true;
			cbComponents.CheckState = System.Windows.Forms.CheckState.Checked;
			resources.ApplyResources(cbComponents, "cbComponents");
			cbComponents.Name = "cbComponents";
			cbComponents.Click += new System.EventHandler(cb_CheckedChanged);
			// 
			// cbChannel
			// 
			resources.ApplyResources(cbChannel, "cbChannel");
			cbChannel.Name = "cbChannel";
			cbChannel.Click += new System.EventHandler(cb_CheckedChanged);
			// 
			// cbCaming
			// 
			cbCaming.Checked = true;
			cbCaming.CheckState = System.Windows.Forms.CheckState.Checked;
			resources.ApplyResources(cbCaming, "cbCaming");
			cbCaming.Name = "cbCaming";
			cbCaming.Click += new System.EventHandler(cb_CheckedChanged);
			// 
			// cbBacker
			// 
			resources.ApplyResources(cbBacker, "cbBacker");
			cbBacker.Name = "cbBacker";
			cbBacker.Click += new System.EventHandler(cb_CheckedChanged);
			// 
			// cbGlass
			// 
			cbGlass.Checked = true;
			cbGlass.CheckState = System.Windows.Forms.CheckState.Checked;
			resources.ApplyResources(cbGlass, "cbGlass");
			cbGlass.Name = "cbGlass";
			cbGlass.Click += new System.EventHandler(cb_CheckedChanged);
			// 
			// SGTitleBlock
			// 
			resources.ApplyResources(this, "$this");
			AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			Controls.Add(pnlAll);
			Name = "SGTitleBlock";
			pnlAll.ResumeLayout(false);
			pnlTop.ResumeLayout(false);
			tcMain.ResumeLayout(false);
			tpTitle.ResumeLayout(false);
			tpTitle.PerformLayout();
			pnlBottom.ResumeLayout(false);
			ResumeLayout(false);

		}
		#endregion

		/// <summary>
		/// Must be called before any handler runs, because oSG, oDA and oTitleAreaH are null until
		/// then.
		/// </summary>
		public void Initialize()
		{
			oSG = SGHelper.oSG;
			oRD = SGHelper.oRD;
			oDA = SGHelper.oDA;

			fFontSize = 0.5f;

			Reload();

		}


		public void Reload()
		{
			txtText.Clear();

			// Find Title Block
			oTitleAreaH = new SGTitleArea();

			bool blnFound = false;
			// The first layer, in container order, whose name contains this string is used.
			// Breaking out of the inner loop and then testing blnFound stops both loops.
			string sLayer = SGHelper.GetCorrectNameForm("Title Block");
			foreach (PrimeContainer pc in oSG.PrimeContainers)
			{
				foreach (LayerContainer lc in pc.oLayers)
				{
					if (lc.sLayerName.IndexOf(sLayer) >= 0)
					{
						oTitleAreaH.oPC = pc;
						oTitleAreaH.oLC = lc;
						blnFound = true;
						break;
					}
				}
				if (blnFound)
					break;
			}

			// Read Current Values
			string sEntity = "TitleBlock";
			double dData = oDA.GetSGDimension(ref sEntity);
			string sData = dData == 0 ? "" : dData.ToString().PadLeft(6, '0');
			// Flags are read in the order backer, spacer, channel, caming, glass, components, one
			// character each. Shorter values are padded with leading zeros to six characters; zero
			// (also what a missing row gives) or a longer value leaves the checkboxes at their
			// designer defaults.
			if (sData.Length==6)
			{
				// Example: a stored 11011 becomes "011011", so backer is unchecked, spacer and
				// channel are checked, caming is unchecked, and glass and components are checked.
				int iIndex=0;
				cbBacker.Checked = (sData.Substring(iIndex++, 1).Equals("1"));
				cbSpacer.Checked = (sData.Substring(iIndex++, 1).Equals("1"));
				cbChannel.Checked = (sData.Substring(iIndex++, 1).Equals("1"));
				cbCaming.Checked = (sData.Substring(iIndex++, 1).Equals("1"));
				cbGlass.Checked = (sData.Substring(iIndex++, 1).Equals("1"));
				cbComponents.Checked = (sData.Substring(iIndex++, 1).Equals("1"));
			}


		}

		/// <summary>
		/// Text starts 1.5 units below the Y of the caming limits, else the backer limits, else the
		/// start point. Apply and ChangeFontSize both use this value, so restacked lines line up
		/// with the ones Apply drew.
		/// </summary>
		float GetBaseY()
		{
			if (oSG.Caming!=null)
				return oSG.Caming.PC.Limits.Y - 1.5f;
			else if (oSG.Backer!=null)
				return oSG.Backer.PC.Limits.Y - 1.5f;
			else
				return oSG.StartPoint.Y - 1.5f;

		}

		private void btnApply_Click(object sender, System.EventArgs e)
		{
			UpdateStatus("Applying to drawing ...");
			Cursor.Current = Cursors.WaitCursor;

			// Starting at 1 puts the first line one step below the base. With size 0.5 the step is
			// 0.65, so a base of 10 gives Y values 9.35, 8.7 and so on.
			int iLine = 1;

			// Create layer and primecontainer if not found
			if (oTitleAreaH.oPC==null)
			{
				PrimeContainer pc = new PrimeContainer();
				LayerContainer lc = new LayerContainer(SGHelper.GetCorrectNameForm("Title Block Text"));
				pc.AddLayer(lc);
				oTitleAreaH.oLC = lc;
				oTitleAreaH.oPC = pc;
				oSG.PrimeContainers.Add(pc);
			}
			else
			{
				oTitleAreaH.oLC.ClearPrimes();
			}

			// Draw Text

			// create a new text item
			float fBaseY = GetBaseY();
			// Empty lines still get a DrawText and still take up a line step.
			foreach (string sLine in txtText.Lines)
			{
				DrawText dt = new DrawText();
				dt.Face = new System.Drawing.FontFamily(GenericFontFamilies.Monospace).ToString();

				dt.Style = (int)FontStyle.Regular;
				
				dt.X1 = 0;
				dt.Y1 = fBaseY - (iLine++ * fFontSize * 1.3f);
				
				dt.TextToDraw = sLine;
				dt.Angle = 0;
				dt.RotateAtCorner = true;
				dt.Size = fFontSize;
				dt.FontColor = Color.YellowGreen;
				dt.ScaleSize = true;
				oTitleAreaH.oLC.AddPrime(dt);
			}
			
			// repaint drawing
			SGHelper.RefreshRD();

			UpdateStatus("");
			Cursor.Current = Cursors.Default;
		}

		public delegate void OnUpdateStatus(string status);
		public event OnUpdateStatus UpdateStatus;


		private void btnRefresh_Click(object sender, System.EventArgs e)
		{
			UpdateStatus("Retrieving StainedGlass info ...");
			Cursor.Current = Cursors.WaitCursor;

			// The name always comes first. Inch dimensions follow only for a Cutted unit with a
			// backer or a Cameed unit with caming.
			string sText = oSG.Name + "\r\n";

			if (oSG.UnitType == SGUnitType.Cutted && oSG.Backer != null) 
			{
				sText += (SGHelper.Text(oSG.Backer.PC.Limits.Width, SGHelper.Unit.Inch) + " x " + SGHelper.Text(oSG.Backer.PC.Limits.Height, SGHelper.Unit.Inch) + "\r\n");
			}
			else if (oSG.UnitType == SGUnitType.Cameed && oSG.Caming != null)
			{
				sText += (SGHelper.Text(oSG.Caming.PC.Limits.Width, SGHelper.Unit.Inch) + " x " + SGHelper.Text(oSG.Caming.PC.Limits.Height, SGHelper.Unit.Inch) + "\r\n");
			}

			sText += "\r\n";

			// alPartnumbers keeps part numbers in first-seen order, and htCount counts them.
			// alParts keeps the first piece of each number, and that piece's Description is
			// printed. For pieces A, B, A the output is "A - … [2]" followed by "B - … [1]".
			ArrayList alPartnumbers = new ArrayList();
			ArrayList alParts = new ArrayList();
			Hashtable htCount = new Hashtable();

			// Glass Types
			if (cbGlass.Checked)
			{
				foreach (WeltaRia.SGLayer sgl in this.oSG.SGList)
					foreach (WeltaRia.SGPiece sgp in sgl.Pieces)
					{
						if (alPartnumbers.Contains(sgp.PartNumber))
						{
							htCount[sgp.PartNumber] = (int)htCount[sgp.PartNumber] + 1;
						}
						else
						{
							alPartnumbers.Add(sgp.PartNumber);
							alParts.Add(sgp);
							htCount.Add(sgp.PartNumber, 1);
						}
					}
				sText += "GLASS TYPES:\r\n";
				foreach (WeltaRia.SGPiece sgp in alParts)
				{
					sText += (sgp.PartNumber + " - " + sgp.Description + " [" + ((int)htCount[sgp.PartNumber]).ToString() + "] \r\n");
				}
				sText += "\r\n";
			}

			// Components
			if (cbComponents.Checked)
			{
				// The same lists are reused, so they must be emptied of glass entries before
				// components are counted.
				alPartnumbers.Clear();
				alParts.Clear();
				htCount.Clear();

				foreach (WeltaRia.ClusterLayer cl in this.oSG.ClusterList)
					foreach (WeltaRia.ClusterPiece sgp in cl.Pieces)
					{
						if (alPartnumbers.Contains(sgp.PartNumber))
						{
							htCount[sgp.PartNumber] = (int)htCount[sgp.PartNumber] + 1;
						}
						else
						{
							alPartnumbers.Add(sgp.PartNumber);
							alParts.Add(sgp);
							htCount.Add(sgp.PartNumber, 1);
						}
					}
				sText += "COMPONENTS:\r\n";
				foreach (WeltaRia.ClusterPiece sgp in alParts)
				{
					sText += (sgp.PartNumber + " - " + sgp.Description + " [" + ((int)htCount[sgp.PartNumber]).ToString() + "] \r\n");
				}
				sText += "\r\n";
			}

			if (cbBacker.Checked)
			{
				if (this.oSG.Backer!=null) 
				{
					sText += "BACKER: " + this.oSG.Backer.Thickness + " " + this.oSG.Backer.PartName + "\r\n";
				}
				if (this.oSG.Backer2!=null) 
				{
					sText += "BACKER2: " + this.oSG.Backer2.Thickness + " " + this.oSG.Backer2.PartName + "\r\n";
				}
			}

			if (cbSpacer.Checked && this.oSG.Spacer!=null)
				sText += "SPACER: " + this.oSG.Spacer.WidthInch + " " + this.oSG.Spacer.PartName + "\r\n";

			if (cbChannel.Checked && this.oSG.Box!=null)
				sText += "CHANNEL: " + this.oSG.Box.WidthInch + " " + this.oSG.Box.PartName + "\r\n";

			if (cbCaming.Checked && this.oSG.Caming!=null)
				sText += "CAMING: " + this.oSG.Caming.WidthInch + " " + this.oSG.Caming.PartName + "\r\n";

			txtText.Text = sText;

			UpdateStatus("");
			Cursor.Current = Cursors.Default;
		}

		/// <summary>
		/// Restacks every DrawText in layer order with the same formula Apply uses, so the result
		/// matches what Apply would draw at that size. Primes of other types are skipped and do not
		/// advance iLine.
		/// </summary>
		void ChangeFontSize(float FontSize)
		{
			UpdateStatus("Updating font size ...");
			Cursor.Current = Cursors.WaitCursor;

			float fBaseY = GetBaseY();
			
			int iLine = 1;

			foreach (object prime in oTitleAreaH.oLC.oPrimes)
			{
				if (prime is DorroTo.RenderControl.Primes.DrawText)
				{
                    ((DrawText)prime).Size = FontSize;
                    ((DrawText)prime).Y1 = fBaseY - (iLine++ * FontSize * 1.3f);
                }
			}

			SGHelper.RefreshRD();

			UpdateStatus("");
			Cursor.Current = Cursors.Default;
		}

		private void btnFontUp_Click(object sender, System.EventArgs e)
		{
			// Growth stops once the size reaches 5: from 0.5, eleven presses reach about 5.8 and
			// further presses do nothing. Shrinking has no lower bound.
			if (oTitleAreaH.oLC!=null && fFontSize < 5)
			{
				fFontSize *= 1.25f;
				ChangeFontSize(fFontSize);
			}
		}

		private void btnFontDown_Click(object sender, System.EventArgs e)
		{
			if (oTitleAreaH.oLC!=null)
			{
				fFontSize *= .75f;
				ChangeFontSize(fFontSize);
			}
		}

		/// <summary>
		/// Builds the six flags in the order Reload reads them. double.Parse drops leading zeros,
		/// so "011011" is stored as 11011. All unchecked stores 0, which Reload treats as no data,
		/// so the designer defaults come back on the next load.
		/// </summary>
		private void cb_CheckedChanged(object sender, System.EventArgs e)
		{
			string sData = "";
			sData += (cbBacker.Checked?"1":"0");
			sData += (cbSpacer.Checked?"1":"0");
			sData += (cbChannel.Checked?"1":"0");
			sData += (cbCaming.Checked?"1":"0");
			sData += (cbGlass.Checked?"1":"0");
			sData += (cbComponents.Checked?"1":"0");
			oDA.SetSGDimension("TitleBlock", double.Parse(sData));
		}
	}

	/// <summary>
	/// Pairs the prime container and layer that SGTitleBlock finds or creates, and draws title text
	/// into.
	/// </summary>
	public class SGTitleArea
	{
		string sText;
		float iTextSize;
		public PrimeContainer oPC;
		public LayerContainer oLC;
		public DrawText oText;

		public SGTitleArea()
		{
			sText = "";
			// The text size starts at 1, apart from the control's own fFontSize.
			iTextSize = 1;
		}

		public string Text
		{
			get {return sText;}
			set {sText = value;}
		}

		public float TextSize
		{
			get {return iTextSize;}
			set {iTextSize = value;}
		}


		public bool IncreaseTextSize() 
		{
			return false;
		}

		public bool DecreaseTextSize()
		{
			return false;
		}

		public void AddLine(string sText)
		{
			
		}



	}

}
