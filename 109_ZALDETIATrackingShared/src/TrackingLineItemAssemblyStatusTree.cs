/*
 * Shows a dialog with one tab per line item. Each tab holds a tree of that line's work orders,
 * with their assemblies and ordered purchase orders beneath them, built from a DataSet passed in
 * with the line. The constructor creates the tabs and stores each DataSet in its TreeView's Tag,
 * loads the shared image list, then builds every tree with RefreshTreeDisplayV2. While building,
 * that method sets form-wide flags for invoiced, completed and shipped work orders. These flags
 * decide the unlock button, the message panel and CanUnlockLineItem, and the caller reads the
 * choice from DialogResult.
 */
using System;
using System.Windows.Forms;
using System.Data;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Reflection;

using ZALDETIA.CommonLibrary.Scheduling;



namespace ZALDETIA.TrackingShared
{
	public class TrackingLineItemAssemblyStatusTree : System.Windows.Forms.Form
	{
		/// <summary>
		/// Links the form's title-bar help button and F1 to a topic inside the compiled help file
		/// named below.
		/// </summary>
		private System.Windows.Forms.HelpProvider hpHelpProvider;

		private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Order_Tracking/Unlocking_Line_Items.htm";


		/// <summary>
		/// Built by LoadImages and shared by every tree; node images and the message icon are
		/// looked up in it by string key, such as "WO_INV" or "WARNING".
		/// </summary>
		System.Windows.Forms.ImageList m_ilMain;

		/// <summary>
		/// Set by RefreshTreeDisplayV2 and not reset between tabs, so each flag is true once any
		/// work order on any tab built so far has that status.
		/// </summary>
		bool m_SomeInvoiced = false;
		bool m_SomeCompleted = false;
		bool m_SomeShipped = false;

		#region ctor / On / dtor

		/// <summary>
		/// lines and lAssemblyDataSets are read in parallel by index, so the dataset list needs at
		/// least as many entries as the line list. Each dataset needs three tables (work orders,
		/// assemblies, purchase orders) joined by WorkOrderID.
		/// </summary>
		public TrackingLineItemAssemblyStatusTree(List<LineItem> lines, List<DataSet> lAssemblyDataSets, System.Drawing.Icon icon)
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

			this.Icon = icon;

			for (int i = 0; i < lines.Count; i++)
			{

				LineItem linex = lines[i];
				DataSet assemblyDataSet = lAssemblyDataSets[i];
				TabPage tabPage = new TabPage(
					"Line " + 
                    linex.LineItemMasterNumber.ToString() + 
                    "-" +
                    linex.LineNumber.ToString()
                    );


				TreeView tvw= new TreeView();

				// The DataSet rides on the Tag so the build loop below can fetch it back from each
				// tab without a second list.
				tvw.Tag = assemblyDataSet;
				tvw.Dock = DockStyle.Fill;

				tabPage.Controls.Add(tvw);

				this.tabControl1.TabPages.Add(tabPage);

			}


			// Must run after the tabs exist, because it attaches the image list to each tree. Must
			// also run before the trees are built, because node image keys and the message icon
			// are resolved against that list.
			LoadImages();

			// The status flags gather over every tab, so they are cleared once before the trees are built.
			m_SomeInvoiced = false;
			m_SomeCompleted = false;
			m_SomeShipped = false;

			foreach (TabPage pageX in this.tabControl1.TabPages)
			{
				// Relies on the TreeView being the first and only control added to each tab above.
				TreeView tvwX = (TreeView)pageX.Controls[0];
				DataSet dataSetX = tvwX.Tag as DataSet;
				RefreshTreeDisplayV2(tvwX, dataSetX);
			}
		}

		#endregion

		/// <summary>
		/// Meaningful only after the constructor has built all trees; it is false as soon as any
		/// work order on any tab is invoiced.
		/// </summary>
		public bool CanUnlockLineItem { get { return (!m_SomeInvoiced); } }

		/// <summary>
		/// Rebuilds one tree from scratch with one root node per row of table 0, each with optional
		/// assembly and PO branches filled from tables 1 and 2. It then sets the buttons and
		/// message panel from the accumulated flags; since these are rewritten after every tree,
		/// the state after the last tab reflects all tabs.
		/// </summary>
		private void RefreshTreeDisplayV2(TreeView tvwMain, DataSet dsAssemblyData)
		{
			// BeginUpdate and EndUpdate suppress repainting while the nodes are added.
			tvwMain.BeginUpdate();
			tvwMain.Nodes.Clear();

			foreach (DataRow dr in dsAssemblyData.Tables[0].Rows)
			{
				// -1 marks a null Status; it adds no status text and falls to the default image
				// case below.
				int intStatus = -1;
				String szStatus = "";
                if (dr["Status"] != System.DBNull.Value)
                    intStatus = System.Convert.ToInt32((byte)dr["Status"]);

                if (intStatus != -1)
                {
                    ZALDETIA.CommonLibrary.Scheduling.ScheduledStatus status =
                        ((ZALDETIA.CommonLibrary.Scheduling.ScheduledStatus)intStatus);
                    szStatus = status.ToString();
                }

				// Work order "WO100" with status Scheduled and description "Frame" gives "WO100
				// (Scheduled) Frame".
				String sNodeText = dr["WorkOrderNumber"].ToString() + " ";
				if (intStatus != -1)
				{
					sNodeText += "(" + szStatus + ") ";
				}
				sNodeText += dr["Description"].ToString();

				// The WorkOrderID is the node key and is reused below to pick this work order's
				// child rows.
				TreeNode tvWO = tvwMain.Nodes.Add(dr["WorkOrderID"].ToString(), sNodeText);

				//0 = Unknown, 1 = Scheduled, 2 = Manufactured, 3 = Shipped, 5 = WIP, 6 =Invoiced
				switch (((ZALDETIA.CommonLibrary.Scheduling.ScheduledStatus)intStatus))
				{
					case (ScheduledStatus.WIP):
						tvWO.ImageKey = "WO_WIP";
						tvWO.SelectedImageKey = tvWO.ImageKey;
						break;
					case (ScheduledStatus.Manufactured):
						tvWO.ImageKey = "WO_MFG";
						tvWO.SelectedImageKey = tvWO.ImageKey;
						m_SomeCompleted = true;
						break;
					case (ScheduledStatus.Scheduled):
						tvWO.ImageKey = "WO_SCH";
						tvWO.SelectedImageKey = tvWO.ImageKey;
						break;
					case (ScheduledStatus.Invoiced):
						tvWO.ImageKey = "WO_INV";
						tvWO.SelectedImageKey = tvWO.ImageKey;
						m_SomeInvoiced = true;
						break;
					case (ScheduledStatus.Shipped):
						tvWO.ImageKey = "WO_SHP";
						tvWO.SelectedImageKey = tvWO.ImageKey;
						m_SomeShipped = true;
						break;
					default:
						tvWO.ImageIndex = -1;
						tvWO.SelectedImageIndex = tvWO.ImageIndex;
						break;
				}

				// Filters assembly rows on WorkOrderID compared as a quoted string; the branch is
				// added only when at least one row matches.
				DataRow[] arWAs = dsAssemblyData.Tables[1].Select("WorkOrderID = '" + dr["WorkOrderID"].ToString() + "'");
				TreeNode tvRootWAs = null;
				if (arWAs.Length != 0)
				{
					tvRootWAs = tvWO.Nodes.Add("Work order assemblies");
					tvRootWAs.ImageIndex = -1;
					tvRootWAs.Expand();

					// Counter for key suffixes of assemblies with no MSID; it restarts at 0 for
					// each work order.
					int foo = 0;
					for (int i = 0; i < arWAs.Length; i++)
					{
						int intWAStatus = -1;
						String szWAStatus = "";

						if (arWAs[i]["Status"] != System.DBNull.Value)
                        {
                            intWAStatus = System.Convert.ToInt32((byte)arWAs[i]["Status"]);
                        }

						if (intWAStatus != -1)
						{
							// Zero is shown as "Not Started" instead of an AssemblyStatus name,
							// while the switch below still maps it by enum value.
							if (intWAStatus == 0)
							{
								szWAStatus = "Not Started";
							}
							else
							{
                                AssemblyStatus wastatus =
                                    ((AssemblyStatus)intWAStatus);
                                szWAStatus = wastatus.ToString();
                            }
						}


						// Key is AssemblyInstanceID, "|", then the MSID (e.g. "42|7") or, when
						// MSID is null, the counter (e.g. "42|0", "42|1").
						string sWAIndex = arWAs[i]["AssemblyInstanceID"]?.ToString() + "|";


						if (arWAs[i]["MSID"] != System.DBNull.Value)
						{
							sWAIndex += arWAs[i]["MSID"]?.ToString();
						}
						else 
						{
							// Have to have unique key (in the tv), so add a number ... possibly happens with consignment
							sWAIndex += foo++.ToString();
						}

						string sWANodeText = "";

						if (intWAStatus != -1)
						{
							sWANodeText += "(" + szWAStatus + ") ";
						}

						sWANodeText += "assembly: [" + arWAs[i]["AssmName"]?.ToString() + "]";
						if (arWAs[i]["MSname"] != System.DBNull.Value)
						{
							sWANodeText += " ...schedule: [" + arWAs[i]["MSname"]?.ToString() + "]";
						}


						// tvRootWAs is non-null here because this loop only runs when arWAs has
						// rows.
						TreeNode tvWA = tvRootWAs.Nodes.Add(sWAIndex, sWANodeText);

						//1 = WIP, 2 = Manufactured, 0 = Scheduled
						switch (((ZALDETIA.CommonLibrary.Scheduling.AssemblyStatus)intWAStatus))
						{
							case (AssemblyStatus.Started):
								tvWA.ImageKey = "ASM_WIP";
								tvWA.SelectedImageKey = tvWA.ImageKey;
								break;
							case (AssemblyStatus.Manufactured):
								tvWA.ImageKey = "ASM_MFG";
								tvWA.SelectedImageKey = tvWA.ImageKey;
								break;
							case (AssemblyStatus.Scheduled):
								tvWA.ImageKey = "ASM_SCH";
								tvWA.SelectedImageKey = tvWA.ImageKey;
								break;
							default:
								tvWA.ImageIndex = -1;
								tvWA.SelectedImageIndex = tvWA.ImageIndex;
								break;
						}
					}
				}

				// Purchase orders use the same WorkOrderID filter against table 2.
				DataRow[] arPOs = dsAssemblyData.Tables[2].Select("WorkOrderID = '" + dr["WorkOrderID"].ToString() + "'");
				TreeNode tvRootPOs = null;
				if (arPOs.Length != 0)
				{
					tvRootPOs = tvWO.Nodes.Add("Ordered POs");
					tvRootPOs.Expand();
					tvRootPOs.ImageIndex = -1;

					for (int i = 0; i < arPOs.Length; i++)
					{
                        // Status is read without a DBNull test, so each PO row must hold a byte
                        // Status for this cast to succeed.
                        String szPOName = ((PurchasedPartStatusEnum)System.Convert.ToInt32((byte)arPOs[i]["Status"])).ToString();

						string sWAIndex = arPOs[i]["PurchaseOrderID"].ToString();

						
						string sPONodeText =
							"(" + szPOName + ") " +
							"po number: [" + arPOs[i]["PurchaseOrderNumber"].ToString() + "]";

						if (arPOs[i]["VendorName"] != System.DBNull.Value)
						{
							sPONodeText +=
								" ...vendor: [" + arPOs[i]["VendorName"].ToString() + "]";
						}
						
						
						TreeNode tvWA = tvRootPOs.Nodes.Add(sWAIndex, sPONodeText);

						// Every PO node gets the assembly "manufactured" image whatever its
						// status.
						tvWA.ImageKey = "ASM_MFG";
						tvWA.SelectedImageKey = tvWA.ImageKey;
					}
				}
			}
			
			tvwMain.EndUpdate();

			// Unlocking is offered only when no work order built so far is invoiced. Invoiced
			// takes precedence; completed or shipped only produce an informational note and leave
			// the button visible.
			btnUnlock.Visible = (!m_SomeInvoiced);
			lblIcon.ImageAlign = ContentAlignment.TopRight;
			lblMessage.TextAlign = ContentAlignment.TopLeft;

			if (m_SomeInvoiced)
			{
                lblMessage.Text = "One or more of the workorders listed above have been invoiced. You will not be able to unlock this line item.";
				btnCancel.Text = "&OK";
				lblIcon.Image = m_ilMain.Images["WARNING"];
				pnlMessage.Visible = true;
			}
			else
			{
				btnCancel.Text = "&Cancel";
				if ((m_SomeShipped) || (m_SomeCompleted))
				{
                    lblMessage.Text = "One or more of the workorders listed above have already been completed or shipped.";
					lblIcon.Image = m_ilMain.Images["INFO"];
					pnlMessage.Visible = true;
				}
				else
				{
					 // With no flagged work order the message panel is hidden.
					 pnlMessage.Visible = false;
					lblIcon.Image = null;
				}
			}
		}

		#region Image List

		/// <summary>
		/// Loads icon files from an Images folder beside the executing assembly into a new keyed
		/// image list, then gives that list to every tab's tree.
		/// </summary>
		private void LoadImages()
		{
			// Any failure while loading icons is swallowed; the loop after the try still runs and
			// attaches whatever m_ilMain holds at that point.
			try
			{
				String szImagePath = Path.Combine(Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location), @"Images\");

				m_ilMain = new ImageList();

				Icon iBlank = new Icon(szImagePath + @"blank.ico");
				Icon iWOSchedule = new Icon(szImagePath + @"XPMfgStatusScheduled.ico");
				Icon iWOManufactured = new Icon(szImagePath + @"XPMfgStatusManufactured.ico");
				Icon iWOWIP = new Icon(szImagePath + @"XPMfgStatusInProduction.ico");
				Icon iWOInvoiced = new Icon(szImagePath + @"XPMfgStatusInvoiced.ico");
				Icon iWOShipped = new Icon(szImagePath + @"XPMfgStatusShipped.ico");
				// Assembly images reuse the same icon files as the work-order images under
				// separate keys.
				Icon iASSchedule = new Icon(szImagePath + @"XPMfgStatusScheduled.ico");
				Icon iASWIP = new Icon(szImagePath + @"XPMfgStatusInProduction.ico");
				Icon iASManufactured = new Icon(szImagePath + @"XPMfgStatusManufactured.ico");
				Icon iUnknown = new Icon(szImagePath + @"XPMfgStatusUnkown.ico");


				m_ilMain.Images.Add("BLANK", iBlank);
				m_ilMain.Images.Add("WO_SCH", iWOSchedule);
				m_ilMain.Images.Add("WO_MFG", iWOManufactured);
				m_ilMain.Images.Add("WO_WIP", iWOWIP);
				m_ilMain.Images.Add("WO_INV", iWOInvoiced);
				m_ilMain.Images.Add("WO_SHP", iWOShipped);
				m_ilMain.Images.Add("ASM_SCH", iASSchedule);
				m_ilMain.Images.Add("ASM_MFG", iASManufactured);
				m_ilMain.Images.Add("ASM_WIP", iASWIP);
				m_ilMain.Images.Add("UNKNOWN", iUnknown);
				m_ilMain.Images.Add("WARNING", SystemIcons.Warning);
				m_ilMain.Images.Add("INFO", SystemIcons.Information);

				m_ilMain.ColorDepth = ColorDepth.Depth32Bit;
			}
			catch 
			{
			}

			foreach (TabPage pageX in this.tabControl1.TabPages)
			{
				TreeView tvwX = (TreeView)pageX.Controls[0];
				tvwX.ImageList = m_ilMain;

				tvwX.ImageIndex = -1;
			}
		}
		#endregion

		#region Form Events

		private void btnCancel_Click(object sender, System.EventArgs e)
		{
			// Closes the modal form with Cancel, the same result btnCancel's designer DialogResult
			// gives.
			this.DialogResult = DialogResult.Cancel;
		}

		private void btnUnlock_Click(object sender, System.EventArgs e)
		{
			// Returns OK from ShowDialog; this button is hidden whenever any work order is
			// invoiced.
			this.DialogResult = DialogResult.OK;
		}

		#endregion

		#region Windows Form Designer generated code


		#region Designer-specific
		private System.ComponentModel.IContainer components;

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null) components.Dispose();
			base.Dispose(disposing);
		}


		#region Form Components

		private System.Windows.Forms.Panel pnlButtons;
		private System.Windows.Forms.Button btnUnlock;
		private System.Windows.Forms.Button btnCancel;
		private System.Windows.Forms.Panel pnlMessage;
		private System.Windows.Forms.Label lblIcon;
		private System.Windows.Forms.Label lblMessage;
		private System.Windows.Forms.TabControl tabControl1;
	
		#endregion

		/// <summary>
		/// *Designer-specific*
		/// Required method for Designer support
		/// </summary>
		private void InitializeComponent()
		{
            components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(TrackingLineItemAssemblyStatusTree));
            this.pnlButtons = new System.Windows.Forms.Panel();
            this.btnUnlock = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.pnlMessage = new System.Windows.Forms.Panel();
            this.lblIcon = new System.Windows.Forms.Label();
            this.lblMessage = new System.Windows.Forms.Label();
            this.tabControl1 = new System.Windows.Forms.TabControl();
            this.pnlButtons.SuspendLayout();
            this.pnlMessage.SuspendLayout();
            this.SuspendLayout();
            // 
            // pnlButtons
            // 
            this.pnlButtons.BackColor = System.Drawing.Color.Transparent;
            this.pnlButtons.Controls.Add(this.btnUnlock);
            this.pnlButtons.Controls.Add(this.btnCancel);
            resources.ApplyResources(this.pnlButtons, "pnlButtons");
            this.pnlButtons.Name = "pnlButtons";
            // 
            // btnUnlock
            // 
            resources.ApplyResources(this.btnUnlock, "btnUnlock");
            this.btnUnlock.Name = "btnUnlock";
            this.btnUnlock.UseVisualStyleBackColor = true;
            this.btnUnlock.Click += new System.EventHandler(this.btnUnlock_Click);
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // pnlMessage
            // 
            this.pnlMessage.Controls.Add(this.lblIcon);
            this.pnlMessage.Controls.Add(this.lblMessage);
            resources.ApplyResources(this.pnlMessage, "pnlMessage");
            this.pnlMessage.Name = "pnlMessage";
            // 
            // lblIcon
            // 
            resources.ApplyResources(this.lblIcon, "lblIcon");
            this.lblIcon.Name = "lblIcon";
            // 
            // lblMessage
            // 
            resources.ApplyResources(this.lblMessage, "lblMessage");
            this.lblMessage.Name = "lblMessage";
            // 
            // tabControl1
            // 
            resources.ApplyResources(this.tabControl1, "tabControl1");
            this.tabControl1.Name = "tabControl1";
            this.tabControl1.SelectedIndex = 0;
            // 
            // TrackingLineItemAssemblyStatusTree
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tabControl1);
            this.Controls.Add(this.pnlMessage);
            this.Controls.Add(this.pnlButtons);
            this.Name = "TrackingLineItemAssemblyStatusTree";
            this.pnlButtons.ResumeLayout(false);
            this.pnlMessage.ResumeLayout(false);
            this.ResumeLayout(false);

		}
		#endregion



		#endregion
	}
}
