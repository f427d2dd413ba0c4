/*
 * Edits the cluster layers of the shared stained glass design in a WinForms tab control.
 * Initialize takes the design, render control and data access from SGHelper, and then Reload
 * builds one tab per ClusterLayer, each holding a PropControl that lists its pieces. A last tab
 * holds one "Add" button per cluster type. Adding loads a part's DXF containers, centres them and
 * appends cloned caming and cluster containers to the design lists; removing deletes the piece,
 * its caming and its layers. Both raise ClusterModified and leave the tabs as they are. Selection
 * runs both ways: OnImageSelected picks the matching tab and attribute, and OnPropSelected asks
 * SGHelper to highlight the image.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Data;
using System.Windows.Forms;
using System.Text.RegularExpressions;

using WeltaRia;
using DorroTo.PropControl;
using DorroTo.RenderControl;
using DorroTo.RenderControl.Primes;
using WeltaRia.Data;
using WeltaRia.DEC.DECResources;

namespace WeltaRia.DEC
{
	public class SGClusterLayer : System.Windows.Forms.UserControl
	{
		private System.ComponentModel.Container components = null;
		/// <summary>
		/// Design shared through SGHelper; it supplies ClusterList, CamingList, PrimeContainers and
		/// the Width and Height used for centring. It is null until Initialize runs.
		/// </summary>
		private WeltaRia.AStainedGlass oSG;
		private DorroTo.RenderControl.RenderControl oRD;
		private System.Windows.Forms.Panel pnlAddComponents;
		private WeltaRia.Data.IDataAccess oDA;
		/// <summary>
		/// Holds only the PropControl most recently built by Reload; other members go through
		/// oPropControls.
		/// </summary>
		private DorroTo.PropControl.PropControl oPropControl;
		/// <summary>
		/// One PropControl per cluster tab, in ClusterList order; Reload replaces the whole list.
		/// </summary>
		private System.Collections.ArrayList oPropControls;
		private System.Windows.Forms.Button btnAddCluster;
		/// <summary>
		/// When false, the next OnPropSelected skips highlighting. OnImageSelected clears it before
		/// selecting a control so its own selection is not echoed back to the image. Because it
		/// starts false, the first selection event is skipped.
		/// </summary>
		private bool bValid = false;
		/// <summary>
		/// Pieces whose part number CheckPartNumbers could not find. Initialize creates the list,
		/// and OnButtonClick removes a piece's entries by ID.
		/// </summary>
		public ArrayList alInvalidPieces;
		/// <summary>
		/// Set to inches by Initialize, like eAreaUnit to square inches.
		/// </summary>
		public SGHelper.Unit eLengthUnit;
		private System.Windows.Forms.TabControl tcCluster;
		private System.Windows.Forms.TabPage tpAddComponents;
		private System.Windows.Forms.FlowLayoutPanel flpnlAdditionalComponents;
		public SGHelper.Unit eAreaUnit;

		public delegate void OnClusterModified();
		/// <summary>
		/// Raised after a cluster is added or removed; it is invoked directly, so a handler must be
		/// attached before either action.
		/// </summary>
		public event OnClusterModified ClusterModified;

		public delegate void OnUpdateStatus(string status);
		/// <summary>
		/// Invoked directly as well, so a handler must be attached before Initialize, whose first
		/// step reports status.
		/// </summary>
		public event OnUpdateStatus UpdateStatus;

		public SGClusterLayer()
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
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SGClusterLayer));
			this.pnlAddComponents = new System.Windows.Forms.Panel();
			this.btnAddCluster = new System.Windows.Forms.Button();
			this.tcCluster = new System.Windows.Forms.TabControl();
			this.tpAddComponents = new System.Windows.Forms.TabPage();
			this.flpnlAdditionalComponents = new System.Windows.Forms.FlowLayoutPanel();
			this.pnlAddComponents.SuspendLayout();
			this.tcCluster.SuspendLayout();
			this.tpAddComponents.SuspendLayout();
			this.SuspendLayout();
			// 
			// pnlAddComponents
			// 
			this.pnlAddComponents.Controls.Add(this.flpnlAdditionalComponents);
			this.pnlAddComponents.Controls.Add(this.btnAddCluster);
			resources.ApplyResources(this.pnlAddComponents, "pnlAddComponents");
			this.pnlAddComponents.Name = "pnlAddComponents";
			// 
			// btnAddCluster
			// 
			resources.ApplyResources(this.btnAddCluster, "btnAddCluster");
			this.btnAddCluster.Name = "btnAddCluster";
			this.btnAddCluster.Click += new System.EventHandler(this.btnAddCluster_Click);
			// 
			// tcCluster
			// 
			this.tcCluster.Controls.Add(this.tpAddComponents);
			resources.ApplyResources(this.tcCluster, "tcCluster");
			this.tcCluster.Name = "tcCluster";
			this.tcCluster.SelectedIndex = 0;
			// 
			// tpAddComponents
			// 
			this.tpAddComponents.Controls.Add(this.pnlAddComponents);
			resources.ApplyResources(this.tpAddComponents, "tpAddComponents");
			this.tpAddComponents.Name = "tpAddComponents";
			// 
			// flpnlAdditionalComponents
			// 
			resources.ApplyResources(this.flpnlAdditionalComponents, "flpnlAdditionalComponents");
			this.flpnlAdditionalComponents.Name = "flpnlAdditionalComponents";
			// 
			// SGClusterLayer
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.tcCluster);
			this.Name = "SGClusterLayer";
			this.pnlAddComponents.ResumeLayout(false);
			this.tcCluster.ResumeLayout(false);
			this.tpAddComponents.ResumeLayout(false);
			this.ResumeLayout(false);
		}
		#endregion

		/// <summary>
		/// Initializes the UserControl.
		/// </summary>
		public void Initialize()
		{
			UpdateStatus("Loading Cluster tab ...");
			this.alInvalidPieces = new ArrayList();
			this.oSG = SGHelper.oSG;
			this.oRD = SGHelper.oRD;
			this.oDA = SGHelper.oDA;
			// Units default to inches and square inches on every Initialize.
			this.eLengthUnit = SGHelper.Unit.Inch;
			this.eAreaUnit = SGHelper.Unit.SqIn;
			// Reload needs oSG and oDA, which are assigned just above.
			this.Reload();
			UpdateStatus("");
		}

		/// <summary>
		/// Reloads the UserControl.
		/// </summary>
		public void Reload()
		{
			// Layout is suspended on all four containers while the tabs are rebuilt and resumed in
			// the same order at the end.
			this.pnlAddComponents.SuspendLayout();
			this.tcCluster.SuspendLayout();
			this.tpAddComponents.SuspendLayout();
			this.SuspendLayout();
			// Clearing also removes tpAddComponents; it is added back after the cluster tabs so it
			// always stays the last page.
			this.tcCluster.TabPages.Clear();
			this.oPropControls = new ArrayList();
			for (int i = 0; i < this.oSG.ClusterList.Count; i++)
			{
				// Tab i and PropControl i both correspond to ClusterList[i].
				this.oPropControl = new DorroTo.PropControl.PropControl();
				this.oPropControl.GoToNextControlOnEnter = true;
				this.oPropControl.BackColor = System.Drawing.SystemColors.HotTrack;
				this.oPropControl.Dock = System.Windows.Forms.DockStyle.Fill;
				this.oPropControl.Location = new System.Drawing.Point(0, 24);
				this.oPropControl.Size = new System.Drawing.Size(440, 256);
				this.oPropControl.Name = "oPC" + i.ToString();
				this.oPropControl.TabIndex = i;
				this.oPropControl.PropertySelected += new DorroTo.PropControl.PropControl.OnPropertyChangeHandler(OnPropSelected);
				this.oPropControl.ButtonClick += new DorroTo.PropControl.PropControl.OnPropControlButtonClick(this.OnButtonClick);
				this.oPropControls.Add(this.oPropControl);
				TabPage tpTemp = new TabPage();
				tpTemp.Name = "tabPage" + i.ToString();
				// OnImageSelected and ImageSelected find tabs by this text, so when two layers
				// share a name the first tab wins.
				tpTemp.Text = ((ClusterLayer)this.oSG.ClusterList[i]).Name;
				tpTemp.Controls.Add(this.oPropControl);
				this.tcCluster.TabPages.Add(tpTemp);
				for (int j = 0; j < ((ClusterLayer)this.oSG.ClusterList[i]).Pieces.Count; j++)
				{
					ClusterPiece cpPiece = (ClusterPiece)((ClusterLayer)this.oSG.ClusterList[i]).Pieces[j];
					// Each piece becomes a category identified by the returned Guid.
					Guid gCluster = this.oPropControl.AddCategory(cpPiece.Name);
					// OnImageSelected matches this "Name" attribute against the selected piece's
					// name.
					DorroTo.PropControl.PropAttributeItem pai = new PropAttributeItem("Name", cpPiece.Name);
					this.oPropControl.AddCategoryAttribute(gCluster, ref pai);
					pai = new PropAttributeItem("Part Number", cpPiece.PartNumber);
					this.oPropControl.AddCategoryAttribute(gCluster, ref pai);
					pai = new PropAttributeItem("Cluster Type", cpPiece.ClusterType);
					this.oPropControl.AddCategoryAttribute(gCluster, ref pai);
					pai = new PropAttributeItem("Description", cpPiece.Description);
					this.oPropControl.AddCategoryAttribute(gCluster, ref pai);
					pai = new PropAttributeItem("Has Bevel", cpPiece.HasBevel.ToString());
					this.oPropControl.AddCategoryAttribute(gCluster, ref pai);					
					pai = new PropAttributeItem("Solder Count", cpPiece.SolderCount.ToString());
					this.oPropControl.AddCategoryAttribute(gCluster, ref pai);					
					// A CustomA attribute carries the piece itself in Values[0], which
					// OnButtonClick casts back to identify what to remove.
					pai = new PropAttributeItem("Remove this cluster", "");
					pai.Type = PropAttributeType.CustomA;
					pai.Values.Add(cpPiece);
					this.oPropControl.AddCategoryAttribute(gCluster, ref pai);
				}
			}
			this.tcCluster.TabPages.Add(tpAddComponents);

			Int32 xdes, ydes;
			this.flpnlAdditionalComponents.Controls.Clear();
			xdes = btnAddCluster.Location.X + btnAddCluster.Width + 20;
			ydes = 24;
			// One button per cluster type. Its Tag keeps the type string, which
			// btnAddCluster_Click passes to GetSGClusterList as a filter.
			foreach (string strValue in this.oDA.GetSGClusterTypes())
			{
				Button btn = new Button();
				btn.Location = new System.Drawing.Point(xdes, ydes);
				btn.Name = "buttonAdd" + strValue;
				btn.Size = new System.Drawing.Size(120, 24);
				btn.Margin = new System.Windows.Forms.Padding(3, 0, 3, 8);
				btn.Text = "Add " + strValue;
				btn.Tag = strValue;
				btn.Click += new System.EventHandler(this.btnAddCluster_Click);
				this.flpnlAdditionalComponents.Controls.Add(btn);
				ydes += 32;
			}
			this.pnlAddComponents.ResumeLayout(false);
			this.tcCluster.ResumeLayout(false);
			this.tpAddComponents.ResumeLayout(false);
			this.ResumeLayout(false);
			this.pnlAddComponents.Refresh();
			// Ends with the first tab selected.
			this.ResetTabs();
		}

		public ArrayList CheckPartNumbers()
		{
			// With no clusters nothing is checked and the current list is returned as it stands.
			if (this.oSG.ClusterList != null && this.oSG.ClusterList.Count > 0)
			{
				UpdateStatus("Checking clusters ...");
				Cursor.Current = Cursors.WaitCursor;
				// The catalogue is fetched once, and each piece is compared against it.
				ArrayList alClusterTypes = this.oDA.GetSGClusterList("");
				foreach (ClusterLayer cl in this.oSG.ClusterList)
				{
					foreach (ClusterPiece cpPiece1 in cl.Pieces)
					{
						bool fMatch = false;
						foreach (ClusterPiece cpPiece2 in alClusterTypes)
						{
							// A piece with no part number counts as matched. The test sits inside
							// the catalogue loop, so if the catalogue is empty such a piece is
							// still reported as invalid.
							if (cpPiece1.PartNumber == null || cpPiece1.PartNumber.Length <= 0)
							{
								fMatch = true;
								continue;
							}
							else if (cpPiece1.PartNumber.Equals(cpPiece2.PartNumber))
							{
								// The first catalogue entry with an equal part number wins, and
								// its data overwrites the piece's own fields.
								fMatch = true;
								cpPiece1.ClusterType = cpPiece2.ClusterType;
								cpPiece1.Description = cpPiece2.Description;
								cpPiece1.HasBevel = cpPiece2.HasBevel;
								cpPiece1.Image = cpPiece2.Image;
								cpPiece1.PartName = cpPiece2.PartName;
								cpPiece1.Thickness = cpPiece2.Thickness;
								cpPiece1.SolderCount = cpPiece2.SolderCount;
								cpPiece1.GlassPieces = cpPiece2.GlassPieces;
								cpPiece1.CamingPieces = cpPiece2.CamingPieces;
								cpPiece1.CamingTotalLength = cpPiece2.CamingTotalLength;
								cpPiece1.CamingArchedPieces = cpPiece2.CamingArchedPieces;
								break;
							}
						}
						// The list is not cleared here, so each call appends unmatched pieces
						// again.
						if (!fMatch)
							this.alInvalidPieces.Add(cpPiece1);
					}
				}
				Cursor.Current = Cursors.Default;
				UpdateStatus("");
			}
			return this.alInvalidPieces;
		}

        /// <summary>
        /// Returns true once any layer has at least one piece; a null or empty list, or only empty
        /// layers, gives false.
        /// </summary>
        public bool HasClusterListData()
		{
			if (this.oSG.ClusterList != null && this.oSG.ClusterList.Count > 0)
			{
				foreach (ClusterLayer cl in this.oSG.ClusterList)
				{
					if (cl.Pieces != null && cl.Pieces.Count > 0)
					{
						return true;
					}
				}
			}
			return false;
		}
		
		/// <summary>
		/// Call when an object on the RenderControl has been selected to broadcast the information to all
		/// editing tables.
		/// </summary>
		/// <returns>True if the object selected belongs on this UserControl</returns>
		public bool OnImageSelected()
		{
			// Uses the render control's current selection.
			return OnImageSelected(this.oRD.SelectedImageID);
		}

		/// <summary>
		/// Call when an object on the RenderControl has been selected to broadcast the information to all
		/// editing tables.
		/// </summary>
		/// <param name="ID">Unique GUID that relates to the object clicked.</param>
		/// <returns>True if the object selected belongs on this UserControl</returns>
		public bool OnImageSelected(Guid ID)
		{
			bool fResult = false;
			Guid guidSelection = ID;
			string sSelection = "";
			string sTab = "";
			// First pass: finds the layer that owns a piece with this ID and remembers the piece
			// name and layer name.
			foreach (ClusterLayer cl in this.oSG.ClusterList)
			{
				foreach (ClusterPiece cp in cl.Pieces)
				{
					if (guidSelection == cp.ID)
					{
						sSelection = cp.Name;
						fResult = true;
						break;
					}
				}
				if (fResult)
				{
					sTab = cl.Name;
					break;
				}
			}
			if (fResult)
			{
				// Reset so the result reports whether an attribute was actually selected in the
				// UI, not just found in the data.
				fResult = false;
				for (int i = 0; i < this.tcCluster.TabPages.Count; i++)
				{
					if (this.tcCluster.TabPages[i].Text.Equals(sTab))
					{
						this.tcCluster.SelectedIndex = i;
						// Searches every PropControl, not just the one on the selected tab, for
						// the first "Name" attribute equal to the piece name.
						foreach (PropControl pc in this.oPropControls)
						{
							foreach (PropCategoryItem pi in pc.Categories)
							{
								foreach (PropAttributeItem pai in pi.AttributePropItems)
								{
									if (pai.Label.Equals("Name") && pai.Attribute.Equals(sSelection))
									{
										// Cleared before SelectControl so a PropertySelected
										// raised by this selection does not re-highlight the
										// image.
										this.bValid = false;
										pc.SelectControl(pai.ID);
										fResult = true;
										break;
									}
								}
								if (fResult)
								{
									pi.Expanded = true;
									break;
								}
							}
							if (fResult)
								break;
						}
						// Only the first tab with matching text is tried, even if no attribute was
						// found on it.
						break;
					}
				}
			}
			return fResult;
		}

		/// <summary>
		/// Call when an object on the RenderControl has been selected to broadcast the information to all
		/// editing tables.
		/// </summary>
		/// <returns>True if the object selected belongs on this UserControl</returns>
		public bool ImageSelected()
		{
			bool fResult = false;
			Guid guidSelection = this.oRD.SelectedImageID;
			string sTab = "";
			foreach (ClusterLayer cl in this.oSG.ClusterList)
			{
				// Compares against the layer's ID rather than a piece ID.
				if (guidSelection == cl.LayerID)
				{
					sTab = cl.Name;
					break;
				}
			}
			// If no layer matched, sTab stays empty and only a tab with empty text could match,
			// otherwise the result is false.
			for (int i = 0; i < this.tcCluster.TabPages.Count; i++)
			{
				if (this.tcCluster.TabPages[i].Text.Equals(sTab))
				{
					this.tcCluster.SelectedIndex = i;
					fResult = true;
					break;
				}
			}
			return fResult;
		}

		public void ResetTabs()
		{
			// Steps through every tab from last to first, leaving index 0 selected.
			for (int i = this.tcCluster.TabPages.Count - 1; i >= 0; i--)
				this.tcCluster.SelectedIndex = i;
			this.Refresh();
		}

		#region Event_Handlers

		/// <summary>
		/// Event handler for the PropertyGrid about to be selected that catches the prior existence
		/// of a selection.
		/// </summary>
		private void OnPropSelected(object o, PropChangeEventArgs e)
		{
			// A selection made while bValid is false is skipped. Resetting to true afterwards lets
			// the next user selection highlight.
			if (this.bValid)
			{
				UpdateStatus("Highlighting selected cluster ...");
				SGHelper.HighlightImage(e, this.oPropControls);
				UpdateStatus("");
			}
			this.bValid = true;
		}

		/// <summary>
		/// When the user clicks on the individual Add Cluster button, this function is called
		/// and dispays the Select Cluster Form.  The selected part is then added to the current
		/// set of Clusters being viewed.
		/// </summary>
		private void btnAddCluster_Click(object sender, System.EventArgs e)
		{
			Cursor.Current = Cursors.WaitCursor;
			UpdateStatus("Loading clusters ...");
			// The sender must be a Button. Its Tag filters the cluster list offered in the dialog.
			Button b = (Button)sender;
			SGSelectPart SelectPart = new SGSelectPart(this.oDA.GetSGClusterList((string)b.Tag), SGSelectPart.Type.Cluster);
			Cursor.Current = Cursors.Default;
			UpdateStatus("");
			SelectPart.ShowDialog();

			if (SelectPart.DialogResult == DialogResult.OK)
			{
				Cursor.Current = Cursors.WaitCursor;
				ClusterPiece ccSelected = (ClusterPiece)SelectPart.SelectedPiece;
				UpdateStatus("Adding cluster " + ccSelected.Name + " ...");
				// The chosen part's DXF is turned into PrimeContainers, each holding named layers.
				ArrayList alContainers = SGHelper.GetPCfromDXF(ccSelected.DXF);
				int nQuantity = SelectPart.SelectedQuantity;
				// Layer names are tested for "caming" before "cluster", so a name containing both
				// counts as caming.
				Regex rxCluster = new Regex("cluster", RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace);
				Regex rxCaming = new Regex("caming", RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace);
				if (alContainers.Count > 0)
				{
					bool fDoIt = true;
					PrimeContainer pcCluster = null;
					PrimeContainer pcCaming = null;
					// At most one container may hold each kind of layer. A second one shows a
					// message and blocks the add, but the scan carries on, so several messages can
					// appear.
					foreach (PrimeContainer pc in alContainers)
					{
						foreach (LayerContainer lc in pc.oLayers)
						{
							if (rxCaming.IsMatch(lc.sLayerName))
							{
								if (pcCaming == null)
								{
									pcCaming = pc;
								}
								else
								{
									fDoIt = false;
									MessageBox.Show(ccSelected.PartNumber + DECResources.Strings.SDXFContainsMoreThanOneCamingLayer, DECResources.Strings.StainedGlassConfigurator, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
								}
							}
							else if (rxCluster.IsMatch(lc.sLayerName))
							{
								if (pcCluster == null)
								{
									pcCluster = pc;
								}
								else
								{
									fDoIt = false;
									MessageBox.Show(ccSelected.PartNumber + DECResources.Strings.SDXFContainsMoreThanOneClusterLayer, DECResources.Strings.StainedGlassConfigurator, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
								}
							}
						}
					}

					if (fDoIt)
					{
						RectangleF rcLimit = PrimeHelper.RecalculateLimits(ref alContainers);
						// Offsets centre the part's bounds on the design. For example, a width of
						// 40 and a part width of 10 give xMove = 15.
						float xMove = (this.oSG.Width - rcLimit.Width) / 2;
						float yMove = (this.oSG.Height - rcLimit.Height) / 2;
						PrimeHelper.SetStartPointBy(ref alContainers, xMove, yMove, false);
						for (int i = 0; i < nQuantity; i++)
						{
							// The caming clone, the cluster clone and their first layers share
							// this ID. OnButtonClick compares Caming IDs and layer IDs against it.
							Guid gID = Guid.NewGuid();
							// First instance were Caming is
							if (pcCaming != null)
							{
								PrimeContainer pcTemp = pcCaming.GetClone();
								pcTemp.ID = gID;
								// Only the first layer of the clone gets the new ID and name.
								LayerContainer lc = (LayerContainer)pcTemp.oLayers[0];
								lc.oLayerID = gID;
								lc.sLayerName = SGHelper.GetCorrectNameForm(lc.sLayerName + " " + ccSelected.PartNumber);
								// Counts caming entries whose name contains the part name. With
								// two such entries the suffix becomes "_3".
								int nCount = 0;
								foreach (Caming cm in this.oSG.CamingList)
								{
									if (cm.Name.IndexOf(ccSelected.Name) >= 0)
										nCount++;
								}
								if (nCount != 0)
									lc.sLayerName += "_" + (nCount + 1).ToString();
								this.oSG.PrimeContainers.Add(pcTemp);
								this.oSG.CamingList.Add(new Caming(pcTemp, this.oRD));
							}
							// A DXF without a cluster layer still yields a ClusterLayer, built
							// from an empty container with one blank layer; later copies reuse
							// that container.
							if (pcCluster == null)
							{
								pcCluster = new PrimeContainer();
								pcCluster.AddLayer(new LayerContainer());
							}
							// Second instance were Cluster is
							if (pcCluster != null)
							{
								PrimeContainer pcTemp = pcCluster.GetClone();
								pcTemp.ID = gID;
								LayerContainer lc = (LayerContainer)pcTemp.oLayers[0];
								lc.oLayerID = gID;
								// The selected part's Name is overwritten with the normalized part
								// number, and that name drives the count below.
								ccSelected.Name = SGHelper.GetCorrectNameForm(ccSelected.PartNumber);
								lc.sLayerName = ccSelected.PartNumber;
								int nCount = 0;
								foreach (ClusterLayer cl in this.oSG.ClusterList)
								{
									foreach (ClusterPiece c in cl.Pieces)
									{
										// Matching is by substring, so part "A1" also counts
										// pieces whose names contain "A10".
										if (c.Name.IndexOf(ccSelected.Name) >= 0)
											nCount++;
									}
								}
								if (nCount != 0)
									lc.sLayerName += "_" + (nCount + 1).ToString();
								// A name from the DXF is kept, with the count appended without an
								// underscore; otherwise the container takes the layer name.
								if (pcTemp.sName.Length > 0)
								{
									if (nCount != 0)
										pcTemp.sName += (nCount + 1).ToString();
									pcTemp.sName = SGHelper.GetCorrectNameForm(pcTemp.sName);
								}
								else
								{
									pcTemp.sName = lc.sLayerName;
								}
								// The prefix is added after the container is named, so
								// pcTemp.sName never includes it.
								lc.sLayerName = SGHelper.GetCorrectNameForm("Cluster ") + lc.sLayerName;
								this.oSG.PrimeContainers.Add(pcTemp);
								ClusterLayer clNew = new ClusterLayer(pcTemp);
								this.oSG.ClusterList.Add(clNew);									
								// The new layer's first piece takes the prefixed layer name, and
								// its catalogue data comes from the selected part.
								ClusterPiece cp = (ClusterPiece)clNew.Pieces[0];
								cp.Name = lc.sLayerName;
								cp.PartNumber = ccSelected.PartNumber;
								cp.HasBevel = ccSelected.HasBevel;
								cp.Description = ccSelected.Description;
								cp.DXF = ccSelected.DXF;
								cp.SolderCount = ccSelected.SolderCount;
								cp.CamingArchedPieces = ccSelected.CamingArchedPieces;
								cp.GlassPieces = ccSelected.GlassPieces;
								cp.CamingPieces = ccSelected.CamingPieces;
								cp.CamingTotalLength = ccSelected.CamingTotalLength;
							}
						}
						// Raised once, after all requested copies have been added.
						this.ClusterModified();
					}
				}
			}
			Cursor.Current = Cursors.Default;
			UpdateStatus("");
		}

		/// <summary>
		/// When the user clicks on the remove button that is located next to a cluster piece, this 
		/// function is called to remove that cluster piece from the design.
		/// </summary>
		private void OnButtonClick(object o, PropChangeEventArgs e)
		{
			Cursor.Current = Cursors.WaitCursor;
			// Any attribute button can end up here; only attributes carrying a value are handled,
			// and Values[0] must be a ClusterPiece.
			if (e.Attribute.Values.Count <= 0)
				return;
			ClusterPiece pcSelected = (ClusterPiece)e.Attribute.Values[0];
			// Only the "Remove this cluster" attribute created in Reload triggers removal.
			if (e.Attribute.Label == "Remove this cluster")
			{
				if (!SGHelper.YesNoDialog(pcSelected.Name + " will be deleted.\nContinue?", "Remove Cluster Piece"))
					return;
				UpdateStatus("Removing cluster ...");
				// Removes the piece from its layer and drops any matching entries in
				// alInvalidPieces; k-- keeps the index right after each RemoveAt.
				for (int i = 0; i < this.oSG.ClusterList.Count; i++)
				{
					ClusterLayer cl = (ClusterLayer)this.oSG.ClusterList[i];
					bool bFound = false;
					for (int j = 0; j < cl.Pieces.Count; j++)
					{
						ClusterPiece cp = (ClusterPiece)cl.Pieces[j];
						if (cp.ID.Equals(pcSelected.ID))
						{
							cl.Pieces.RemoveAt(j);
							for (int k = 0; k < this.alInvalidPieces.Count; k++)
							{
								if (((ClusterPiece)this.alInvalidPieces[k]).ID.Equals(cp.ID))
									this.alInvalidPieces.RemoveAt(k--);
							}
							bFound = true;
							break;
						}
					}
					if (bFound)
					{
						// A layer left without pieces is removed from ClusterList as well.
						if (cl.Pieces.Count <= 0)
						{
							this.oSG.ClusterList.RemoveAt(i--);
						}
						break;
					}
				}
				// Only the first caming entry with the piece's ID is removed.
				for (int i = 0; i < this.oSG.CamingList.Count; i++)
				{
					if (((Caming)this.oSG.CamingList[i]).ID.Equals(pcSelected.ID))
					{
						this.oSG.CamingList.RemoveAt(i);
						break;
					}
				}
				// Removes every layer with the piece's ID from every container and drops a
				// container once it is empty; j-- and i-- make up for the shifted indices.
				for (int i = 0; i < this.oSG.PrimeContainers.Count; i++)
				{
					PrimeContainer pc = (PrimeContainer)this.oSG.PrimeContainers[i];
					for (int j = 0; j < pc.oLayers.Count; j++)
					{
						LayerContainer lc = (LayerContainer)pc.oLayers[j];
						if (lc.oLayerID.Equals(pcSelected.ID))
						{
							pc.oLayers.RemoveAt(j--);
							if (pc.oLayers.Count <= 0)
								this.oSG.PrimeContainers.RemoveAt(i--);
						}
					}
				}
				// The tabs are not rebuilt here; the change is only reported through
				// ClusterModified.
				this.ClusterModified();
				Cursor.Current = Cursors.Default;
			}
			Cursor.Current = Cursors.Default;
			UpdateStatus("");
		}

		#endregion
	}
}
