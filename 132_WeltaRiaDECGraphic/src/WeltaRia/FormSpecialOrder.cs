/*
 * Shows a dialog with one tab for each special-order line item. Each tab holds a text editor with
 * that item's special order changes text, and the edited text is written back when OK is pressed.
 * Callers construct the form and then call Initialize, which finds the image folder, hides the
 * drawing controls when custom drawings are off, and walks the line item tree to add tabs. Each
 * tab's editor keeps its item's LineItemID in Tag, and SaveData matches that ID against the tree
 * to store the text. The drawing button renders a chosen DXF file and attaches the result to the
 * top-level special-order items.
 */
namespace WeltaRia
{
	using System;
	using System.Collections;
	using System.Drawing;
	using System.Windows.Forms;
	using System.Xml.Schema;

	using ZALDETIA.CommonLibrary;
	using ZALDETIA.CommonLibrary.Quotation;
	using ZALDETIA.GeneralUI;
	using DorroTo.RenderControl.DrawDXF;
	using DorroTo.RenderControl.Primes;
	using WeltaRia.DECGraphic;

	public class FormSpecialOrder : System.Windows.Forms.Form
	{
		#region Member Variables

		private System.Windows.Forms.Panel pnlTop;
		private System.Windows.Forms.Panel pnlMain;
		private System.Windows.Forms.Label lblInstructions;
		private System.Windows.Forms.Panel pnlBottom;
		private System.Windows.Forms.Button butOK;

		// Help.
		private System.Windows.Forms.HelpProvider hpHelpProvider;
		private const string HELP_FILE_NAME = "CenterPoint.chm";
		private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";
		private System.Windows.Forms.Button btnDrawing;
		private System.Windows.Forms.TabControl tcMain;
		private System.Windows.Forms.PictureBox pbSpecialDrawing;
		private ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster m_oLineItemMaster;
		private System.Drawing.Image m_imgHaveSpecialDrawing;
		private string m_sRootDir;
		/// <summary>
		/// Both flags are fixed at construction. The first controls whether the drawing button and
		/// indicator are shown. The second makes tab building descend into the child lines of
		/// special-order items.
		/// </summary>
		private readonly bool m_bAllowCustomSpecialOrderDrawings;
		private readonly bool m_bSetSpecialOrderCommentsOnLineItemChildLines;
		private System.ComponentModel.Container components;

		#endregion
    
		#region Class Constructors/Destructors

		/// <summary>
		/// Builds only the help setup and stored state; no tabs exist until Initialize is called.
		/// </summary>
		public FormSpecialOrder(System.Drawing.Icon icon, ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster lineItemMaster, bool allowCustomSpecialOrderDrawings, bool setSpecialOrderCommentsOnLineItemChildLines)
        {
			InitializeComponent();

			//
			// Help.
			//
			hpHelpProvider = new HelpProvider();

			this.HelpButton = true;
			this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
			
			hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
			hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
			hpHelpProvider.SetShowHelp(this, true);

			m_bAllowCustomSpecialOrderDrawings = allowCustomSpecialOrderDrawings;
			m_bSetSpecialOrderCommentsOnLineItemChildLines = setSpecialOrderCommentsOnLineItemChildLines;

            this.Icon = icon;
			this.m_oLineItemMaster = lineItemMaster;
		}

		#region Dispose

		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		#endregion
			
		#endregion
		
		#region Public Methods

		/// <summary>
		/// Call once before showing the form; tabs are appended without clearing, so a second call
		/// adds duplicate tabs.
		/// </summary>
		public void Initialize()
		{
			//
			// Set RootDir.
			//
			string Drive = typeof(FormSpecialOrder).Assembly.Location;
			// Strips the file name and then three more folders from the assembly path, and appends
			// Images. For example, "D:\p\a\b\c\x.dll" gives "D:\p\Images\".
			m_sRootDir = System.IO.Path.GetDirectoryName(Drive);
			m_sRootDir = System.IO.Path.GetDirectoryName(m_sRootDir);
			m_sRootDir = System.IO.Path.GetDirectoryName(m_sRootDir);
			m_sRootDir = System.IO.Path.GetDirectoryName(m_sRootDir);

			m_sRootDir+="\\Images\\";

			if(!m_bAllowCustomSpecialOrderDrawings)
			{
				btnDrawing.Visible = false;
				this.pbSpecialDrawing.Visible = false;
			}
			else
			{
				// If the icon cannot be loaded, the error is swallowed and m_imgHaveSpecialDrawing
				// stays null, so the indicator below shows no image.
				try
				{
					m_imgHaveSpecialDrawing = Image.FromFile(m_sRootDir+"XPOverride.ico");
				}
				catch
				{
				}
			}

			// Walks the master itself rather than its LineItems list, and stops at the first item
			// that already has a drawing, marking the indicator once.
			foreach (ZALDETIA.CommonLibrary.Quotation.clsLineItem LI in this.m_oLineItemMaster)
			{
				if(LI.SpecialUnitDrawingSet)
				{
					this.pbSpecialDrawing.Image = m_imgHaveSpecialDrawing;
					break;					
				}
			}

			// Among top-level CenterPoint items, numbered special-order items get a tab. Items
			// numbered 0 are scanned only for their children, whether or not they are special
			// orders themselves.
			foreach (ZALDETIA.CommonLibrary.Quotation.clsLineItem LI in this.m_oLineItemMaster.LineItems)
			{
				if(LI.ConfiguratorType == ConfiguratorTypes.CenterPoint && 
				   LI.Number != 0 &&
				   LI.SpecialOrderUnit)
				{
					AddTab(LI, null);
					if(m_bSetSpecialOrderCommentsOnLineItemChildLines && LI.LineItems.Count > 0)
						Initialize(LI);
				}
				else if(LI.ConfiguratorType == ConfiguratorTypes.CenterPoint && LI.Number == 0)
				{
					Initialize(LI);
				}
			}
		}

		/// <summary>
		/// Recursive overload: unlike the top level, children numbered 0 are skipped, and nothing
		/// below them is searched.
		/// </summary>
		private void Initialize(ZALDETIA.CommonLibrary.Quotation.clsLineItem parentLineItem)
		{
			foreach (ZALDETIA.CommonLibrary.Quotation.clsLineItem LI in parentLineItem.LineItems)
			{
				if(LI.ConfiguratorType == ConfiguratorTypes.CenterPoint &&
				   LI.Number != 0 &&
				   LI.SpecialOrderUnit)
				{
					AddTab(LI, parentLineItem);
					if(m_bSetSpecialOrderCommentsOnLineItemChildLines && LI.LineItems.Count > 0)
						Initialize(LI);
				}
			}			
		}

		/// <summary>
		/// The editor's Tag holds the item's LineItemID as a Guid, and SaveData casts it back to
		/// match items. Name carries the line number.
		/// </summary>
		private void AddTab(ZALDETIA.CommonLibrary.Quotation.clsLineItem lineItem, ZALDETIA.CommonLibrary.Quotation.clsLineItem parentLineItem)
		{
			TabPage tabPage01 = new TabPage();
			SpecialOrderControl soc01 = new SpecialOrderControl();

            this.tcMain.SuspendLayout();
            tabPage01.SuspendLayout();
			this.SuspendLayout();

			//soc01
			soc01.Name = lineItem.Number.ToString();
			soc01.Document = lineItem.SpecialOrderChangesDocument;
			soc01.Tag = lineItem.LineItemID;
            soc01.Anchor = (System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
            soc01.Location = this.Location;
			soc01.Size = this.Size;
			soc01.TabIndex = 0;
			soc01.Dock = System.Windows.Forms.DockStyle.Fill;
            soc01.Visible = true;

            string sText = null;
            if(parentLineItem != null && lineItem.Number < 0 && m_bSetSpecialOrderCommentsOnLineItemChildLines)
            {
                sText = "Line " + parentLineItem.Number.ToString() + " - " + lineItem.Description;
            }
            else
            {
                sText = "Line " + lineItem.Number.ToString();
            }

			// tabPage01
			tabPage01.Name = "tabPage1";
			tabPage01.UseVisualStyleBackColor = true;
            tabPage01.ImageIndex = -1; // We dont want any images in the tabs of the component tables.
			tabPage01.Text = sText;
			tabPage01.Controls.Add(soc01);

			// tcMain
			this.tcMain.TabPages.Add(tabPage01);
            this.tcMain.ResumeLayout(true);
            tabPage01.ResumeLayout(true);
			this.ResumeLayout(true);
		}

		#endregion

		#region Component Designer generated code
        
		private void InitializeComponent()
		{
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormSpecialOrder));
            this.pnlTop = new System.Windows.Forms.Panel();
            this.lblInstructions = new System.Windows.Forms.Label();
            this.pnlMain = new System.Windows.Forms.Panel();
            this.tcMain = new System.Windows.Forms.TabControl();
            this.pnlBottom = new System.Windows.Forms.Panel();
            this.pbSpecialDrawing = new System.Windows.Forms.PictureBox();
            this.btnDrawing = new System.Windows.Forms.Button();
            this.butOK = new System.Windows.Forms.Button();
            this.pnlTop.SuspendLayout();
            this.pnlMain.SuspendLayout();
            this.pnlBottom.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pbSpecialDrawing)).BeginInit();
            this.SuspendLayout();
            // 
            // pnlTop
            // 
            resources.ApplyResources(this.pnlTop, "pnlTop");
            this.pnlTop.Controls.Add(this.lblInstructions);
            this.pnlTop.Name = "pnlTop";
            // 
            // lblInstructions
            // 
            resources.ApplyResources(this.lblInstructions, "lblInstructions");
            this.lblInstructions.Name = "lblInstructions";
            // 
            // pnlMain
            // 
            resources.ApplyResources(this.pnlMain, "pnlMain");
            this.pnlMain.Controls.Add(this.tcMain);
            this.pnlMain.Controls.Add(this.pnlBottom);
            this.pnlMain.Name = "pnlMain";
            // 
            // tcMain
            // 
            resources.ApplyResources(this.tcMain, "tcMain");
            this.tcMain.Name = "tcMain";
            this.tcMain.SelectedIndex = 0;
            // 
            // pnlBottom
            // 
            resources.ApplyResources(this.pnlBottom, "pnlBottom");
            this.pnlBottom.Controls.Add(this.pbSpecialDrawing);
            this.pnlBottom.Controls.Add(this.btnDrawing);
            this.pnlBottom.Controls.Add(this.butOK);
            this.pnlBottom.Name = "pnlBottom";
            // 
            // pbSpecialDrawing
            // 
            resources.ApplyResources(this.pbSpecialDrawing, "pbSpecialDrawing");
            this.pbSpecialDrawing.Name = "pbSpecialDrawing";
            this.pbSpecialDrawing.TabStop = false;
            // 
            // btnDrawing
            // 
            resources.ApplyResources(this.btnDrawing, "btnDrawing");
            this.btnDrawing.Name = "btnDrawing";
            this.btnDrawing.UseVisualStyleBackColor = true;
            this.btnDrawing.Click += new System.EventHandler(this.btnDrawing_Click);
            // 
            // butOK
            // 
            resources.ApplyResources(this.butOK, "butOK");
            this.butOK.Name = "butOK";
            this.butOK.Click += new System.EventHandler(this.butOK_Click);
            // 
            // FormSpecialOrder
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ControlBox = false;
            this.Controls.Add(this.pnlMain);
            this.Controls.Add(this.pnlTop);
            this.Name = "FormSpecialOrder";
            this.pnlTop.ResumeLayout(false);
            this.pnlMain.ResumeLayout(false);
            this.pnlBottom.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.pbSpecialDrawing)).EndInit();
            this.ResumeLayout(false);

		}
		#endregion

		#region Control Event Handlers

		/// <summary>
		/// The form stays open when validation fails, because only SaveData sets DialogResult.
		/// </summary>
		private void butOK_Click(object sender, System.EventArgs e)
		{
            this.SaveData();
		}

		/// <summary>
		/// For each tab, scans the top-level items in order until one's ID matches the tab's Tag
		/// and stores the editor text there. Each non-matching item passed on the way is searched
		/// through its children by the overload.
		/// </summary>
		private void SaveData()
		{
			if(ValidData())
			{
				foreach (TabPage TP in tcMain.TabPages)
				{
					// Index 0 is the SpecialOrderControl that AddTab placed on every tab.
					SpecialOrderControl soc01 = (SpecialOrderControl)TP.Controls[0];
					foreach(ZALDETIA.CommonLibrary.Quotation.clsLineItem LI in this.m_oLineItemMaster.LineItems)
					{
						if(LI.LineItemID == (Guid)soc01.Tag)
						{
							LI.SpecialOrderChangesDocument = soc01.Document;
							break;
						}
						else
							this.SaveData(LI);
					}							
				}
				// Setting DialogResult on a modal form closes it with OK.
				this.DialogResult = DialogResult.OK;
			}
		}

		private void SaveData(ZALDETIA.CommonLibrary.Quotation.clsLineItem LI)
		{
			if(ValidData())
			{
				foreach (TabPage TP in tcMain.TabPages)
				{
					SpecialOrderControl soc01 = (SpecialOrderControl)TP.Controls[0];
					foreach(ZALDETIA.CommonLibrary.Quotation.clsLineItem LI2 in LI.LineItems)
					{
						if(LI2.LineItemID == (Guid)soc01.Tag)
						{
							LI2.SpecialOrderChangesDocument = soc01.Document;
							break;
						}
						else
							this.SaveData(LI2);
					}							
				}
				this.DialogResult = DialogResult.OK;
			}
		}

		/// <summary>
		/// Stops at the first tab whose text is empty or only whitespace, shows one message and
		/// returns false.
		/// </summary>
		private bool ValidData()
		{
			bool bRet = true;

			foreach (TabPage TP in tcMain.TabPages)
			{
				SpecialOrderControl soc01 = (SpecialOrderControl)TP.Controls[0];
				if(soc01.Document.Trim().Length == 0)
				{
					MessageBox.Show(this, DECGraphic.DecGraphicResources.Strings.InstructionsAreRequired, this.Text);
					bRet = false;
					break;
				}
			}
			
			return bRet;
		}
	
		/// <summary>
		/// If the dialog is cancelled, fileName stays empty, FileInfo throws on it, and the empty
		/// catch ends the handler without a message.
		/// </summary>
		private void btnDrawing_Click(object sender, System.EventArgs e)
		{
			string fileName = "";
			using(OpenFileDialog openFileDialog1 = new OpenFileDialog())
				{
					// Typed names that do not exist are accepted here; the Exists check below
					// filters them out.
					openFileDialog1.CheckFileExists = false;
					openFileDialog1.InitialDirectory = "C:\\" ;
					openFileDialog1.Filter = "DXF files (*.dxf)|*.dxf";
					openFileDialog1.FilterIndex = 0 ;
					openFileDialog1.RestoreDirectory = true ;

					if(openFileDialog1.ShowDialog() == DialogResult.OK)
					{
						fileName = openFileDialog1.FileName ;
					}
				}
			
			try
			{

				if(new System.IO.FileInfo(fileName).Exists)
				{
					using (System.IO.StreamReader iStreamReader = System.IO.File.OpenText(fileName))
					{
						// Render the DXF and save a list of Primes.
						//
						ArrayList Primes = new DorroTo.RenderControl.DrawDXF.RenderDXF().RenderDXFDrawing(iStreamReader);
						// Line items are left unchanged when the DXF renders to nothing.
						if(Primes != null && Primes.Count > 0)
						{
							foreach(ZALDETIA.CommonLibrary.Quotation.clsLineItem LI in this.m_oLineItemMaster.LineItems)
							{
								if(LI.SpecialOrderUnit)
								{
									// Each special-order item gets its own conversion of the same
									// primes and is flagged as having a drawing.
									LI.SpecialUnitDrawing = new PrimeConverter().ConvertPrimeToStream(Primes);
									LI.SpecialUnitDrawingSet = true;
									this.pbSpecialDrawing.Image = m_imgHaveSpecialDrawing;
								}
							}				
						}
					}
				}
			} 
			catch
			{
			}
		}

		#endregion
	}
}
