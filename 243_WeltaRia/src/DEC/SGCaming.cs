using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Text.RegularExpressions;
using WeltaRia;
using WeltaRia.DEC.DECResources;
using DorroTo.PropControl;
using DorroTo.RenderControl;
using DorroTo.RenderControl.Primes;
using WeltaRia.Data;

namespace WeltaRia.DEC {
	/// <summary>
	/// Tab page control that manages the caming of a stained glass unit.
	/// </summary>
	public class SGCaming : UserControl {
		// delegates for handling raised events
		public delegate void OnCamingWidthChanged(float CamingWidth, float CamingHeartlineOffset, bool Redraw);
		public event OnCamingWidthChanged CamingWidthChanged;

		public delegate void OnUpdateStatus(string status);
		public event OnUpdateStatus UpdateStatus;

		public delegate void OnConstructionLineChanged(float Width);
		public event OnConstructionLineChanged ConstructionLineChanged;

		public delegate void OnPartsChangedDb(bool CheckDatabase);
		public event OnPartsChangedDb PartsChangedDb;

		// member variables for stained glass, render window, and database management system
		private AStainedGlass m_oSG;
		private DorroTo.RenderControl.RenderControl m_oRD;
		private IDataAccess m_oDA;
		private double m_dDistanceFromBox;
		private bool m_bShowSpaceGap;
		private float m_fCabinetWidth;
		private bool m_bIsInvalid = false;
		private SGHelper.Unit m_eLengthUnit;
		private bool m_bLoading = false;
		private bool m_bUpdateError = false;

		// component designer generated code
		private System.Windows.Forms.Panel pnlCaming;
		private System.Windows.Forms.Button btnSelectPart;
		private System.Windows.Forms.CheckBox chkCamingExcluded;
		private System.Windows.Forms.TabControl tcCaming;
		private System.Windows.Forms.TabPage tpCaming;
		private PropControl propControlCaming;
		private System.ComponentModel.Container components = null;	// required designer variable
		
		/// <summary>
		/// Constructor
		/// </summary>
		public SGCaming() {
			// form initialization
			InitializeComponent();
		}

		/// <summary>
		/// Accessor for m_bIsInvalid.
		/// </summary>
		public bool IsInvalid {
			get { return m_bIsInvalid; }
		}

		/// <summary>
		/// Initializes member variables.
		/// </summary>
		public void Initialize() {
			// set member variables
			m_oSG = SGHelper.oSG;
			m_oRD = SGHelper.oRD;
			m_oDA = SGHelper.oDA;
			m_bIsInvalid = false;
			m_eLengthUnit = SGHelper.GetDisplayUnit(this, SGHelper.Unit.Inch);
			// reload
			Reload();
		} // Initialize

		/// <summary>
		/// Updates all controls on this tab page.
		/// </summary>
		public void Reload() {
			m_bLoading = true;
			// UpdateStatus and the other events are raised without a null check, so a handler must
			// be attached before Initialize is called.
			UpdateStatus("Loading Caming tab ...");

			// initialize member variables
			m_fCabinetWidth = 0;
			// The distance and space gap flag are read again on every reload so configuration
			// changes take effect the next time the tab loads.
			m_dDistanceFromBox = SGHelper.oAppConfig.CamingDistanceFromBox;
			m_bShowSpaceGap = SGHelper.oAppConfig.ShowSpaceGap;

			// initialize property control
			propControlCaming.ClearMe();

			// set camingexcluded checkbox
			chkCamingExcluded.Checked = m_oSG.CamingExcluded;

			// determine if a caming exists
			if (m_oSG.Caming == null) {
				// set selectpart button
				chkCamingExcluded.Enabled = m_oSG.SGList != null && m_oSG.SGList.Count == 0;
				pnlCaming.Visible = true;
				tcCaming.Visible = false;
				m_bLoading = false;
				// return from function
				return;
			} // caming does not exist

			// set appropriate visibilities
			pnlCaming.Visible = false;
			tcCaming.Visible = true;

			// update tab page title
			tpCaming.Text = m_oSG.Caming.Name;

			// add the caming category to the property control
			ACaming oC = m_oSG.Caming;
			Guid oCamingCategoryID = propControlCaming.AddCategory(oC.Name);

			// create general section
			PropAttributeItem oProp;
			oProp = new PropAttributeItem("Name", oC.Name);
			propControlCaming.AddCategoryAttribute(oCamingCategoryID, ref oProp);

			oProp = new PropAttributeItem("Select Part", "");
			oProp.Type = PropAttributeType.CustomA;
			oProp.Values.Add(oC);
			propControlCaming.AddCategoryAttribute(oCamingCategoryID, ref oProp);

			// do not add this attribute if there is dec type answer
			if (oC.PartNumber != "" && oC.Width <= 0.0f) {
				oProp = new PropAttributeItem("Redraw Caming Width", "");
				oProp.Type = PropAttributeType.CustomA;
				oProp.Values.Add(oC);
				propControlCaming.AddCategoryAttribute(oCamingCategoryID, ref oProp);
			}

			// show space gaps
			if (m_bShowSpaceGap) {
				// set up the space gap property
				string strSpaceGap = SGHelper.oAppConfig.DefaultSpaceGap;
				oProp = new PropAttributeItem("Space Gap", strSpaceGap);
				oProp.Type = PropAttributeType.DropList;
				oProp.Values.Add("0");
				oProp.Values.Add("1/64");
				oProp.Values.Add("1/32");
				oProp.Values.Add("2/32");
				propControlCaming.AddCategoryAttribute(oCamingCategoryID, ref oProp);
			}

			PropAttributeItem oPropPartName = new PropAttributeItem("Part Name", oC.PartName);
			propControlCaming.AddCategoryAttribute(oCamingCategoryID, ref oPropPartName);
			PropAttributeItem oPropPartNumber = new PropAttributeItem("Part Number", oC.PartNumber);
			propControlCaming.AddCategoryAttribute(oCamingCategoryID, ref oPropPartNumber);
			PropAttributeItem oPropMaterial = new PropAttributeItem("Material", oC.Material);
			propControlCaming.AddCategoryAttribute(oCamingCategoryID, ref oPropMaterial);
			PropAttributeItem oPropWidth = new PropAttributeItem("Width", oC.WidthInch);
			propControlCaming.AddCategoryAttribute(oCamingCategoryID, ref oPropWidth);
			PropAttributeItem oPropHeartlineOffset = new PropAttributeItem("Heartline Offset", oC.HeartlineInch);
			propControlCaming.AddCategoryAttribute(oCamingCategoryID, ref oPropHeartlineOffset);
			PropAttributeItem oPropTotalLength = new PropAttributeItem("Total Length", SGHelper.Text(oC.TotalLength, m_eLengthUnit));
			propControlCaming.AddCategoryAttribute(oCamingCategoryID, ref oPropTotalLength);
			PropAttributeItem oPropSolder = new PropAttributeItem("Solder Points", oC.CountSolderPoints().ToString());
			oPropSolder.Locked = true;
			propControlCaming.AddCategoryAttribute(oCamingCategoryID, ref oPropSolder);

			// refresh
			propControlCaming.Refresh();
			UpdateStatus("");
			m_bLoading = false;
		} // Reload

		/// <summary>
		/// Checks the database to see if the selected caming type still exists.
		/// Return true to indicate that the caming type was not found, otherwise
		/// return false to indicate that the caming type was found.
		/// </summary>
		public bool CheckPartNumber() {
			// initialize variables
			bool bPartFound = false;

			if (m_oSG.Caming != null &&
				m_oSG.Caming.PartNumber != null &&
				m_oSG.Caming.PartNumber.Length > 0) {
				// create a regular expression object
				Regex oRegEx = new Regex("^" + Regex.Escape(m_oSG.Caming.PartNumber) + "$", RegexOptions.IgnoreCase);
				UpdateStatus("Checking caming types ...");
				
				// loop through the list of caming types without a box material requirement
				foreach (Caming oCM in m_oDA.GetSGCamingList("")) {
					// match the part number
					if (oRegEx.IsMatch(oCM.PartNumber)) {
						// mark part as found
						bPartFound = true;

						// update caming primecontainer
						m_oSG.Caming.PartName = oCM.PartName;
						m_oSG.Caming.PartNumber = oCM.PartNumber;
						m_oSG.Caming.Description = oCM.Description;
						m_oSG.Caming.Width = oCM.Width;
						m_oSG.Caming.WidthInch = oCM.WidthInch;
						m_oSG.Caming.HeartlineInch = oCM.HeartlineInch;
						m_oSG.Caming.Material = oCM.Material;

						// update outer caming primecontainer
						if (m_oSG.Caming.OuterCaming != null)
						{
							m_oSG.Caming.OuterCaming.PartName = oCM.PartName;
							m_oSG.Caming.OuterCaming.PartNumber = oCM.PartNumber;
							m_oSG.Caming.OuterCaming.Description = oCM.Description;
							m_oSG.Caming.OuterCaming.Width = oCM.Width;
							m_oSG.Caming.OuterCaming.WidthInch = oCM.WidthInch;
							m_oSG.Caming.OuterCaming.HeartlineInch = oCM.HeartlineInch;
							m_oSG.Caming.OuterCaming.Material = oCM.Material;
						}

						// update cabinet width parameters
						float fWidthInch = (float)SGFunctions.GetDecimal(m_oSG.Caming.WidthInch);
						float fConstructionLine = (float)SGFunctions.GetDecimal(m_oSG.Caming.HeartlineInch);
						// Redraw is false here because only the stored width values are refreshed;
						// pieces are regenerated later through UpdateCamingPieces.
						CamingWidthChanged(fWidthInch, fConstructionLine, false);
						
						// update property control, and break out of for loop
						Reload();
						break;
					} // regex match
				} // camingtype for loop

				// invalidate stained glass if piece is not found
				if (!bPartFound)
					m_bIsInvalid = true;
			} // caming type is not empty

			// Returns the member flag, not bPartFound, so a part that was found does not clear an
			// earlier invalid state; only picking a part through Select Part resets it.
			return m_bIsInvalid;
		} // CheckPartNumber

		/// <summary>
		/// Regenerates the caming pieces when the part number changes.
		/// </summary>
		public void UpdateCamingPieces() {
			// An empty width string means no part has been chosen yet, so there is nothing to size
			// the pieces with.
			if (m_oSG.Caming == null || m_oSG.Caming.WidthInch == "")
				return;

			// initialize variables
			Cursor.Current = Cursors.WaitCursor;
			UpdateStatus("Generating caming pieces ...");

			// update space gap
			PropAttributeItem oPropSpaceGap = null;
			if (m_bShowSpaceGap) {
				// find the space gap property
				foreach (PropCategoryItem oCatItem in propControlCaming.Categories) {
					foreach (PropAttributeItem oAttrItem in oCatItem.AttributePropItems) {
						if (oAttrItem.Label.Equals("Space Gap")) {
							// No break, so if several attributes carry this label the last one
							// found is used.
							oPropSpaceGap = oAttrItem;
						}
					} // attribute item loop
				} // category item loop
			} // get reference of space gap

			try {
				// determine space gap if enabled
				double dGap = 0;
				string strGap = SGHelper.oAppConfig.DefaultSpaceGap;
				// The gap falls back to the configured default when the property is hidden,
				// missing or blank; a value of "0" leaves the gap at zero without parsing.
				if (m_bShowSpaceGap &&
					oPropSpaceGap != null &&
					oPropSpaceGap.Attribute.ToString().Length > 0) {
					strGap = oPropSpaceGap.Attribute.ToString();
				}
				// if specified, set gap on truncation
				if (strGap != "0") {
					dGap = SGFunctions.GetDecimal(strGap);
				}
				m_oSG.Caming.Truncation.Gap = dGap;


				// get width information
				double dWidth = 0;
				double dHeartlineOffset = 0;
				// A width or heartline that cannot be parsed ends the update quietly, without a
				// message and without touching m_bUpdateError.
				try {
					dWidth = SGFunctions.GetDecimal(m_oSG.Caming.WidthInch);
					dHeartlineOffset = SGFunctions.GetDecimal(m_oSG.Caming.HeartlineInch);
				} catch {
					Cursor.Current = Cursors.Default;
					UpdateStatus("");
					return;
				}

				// Falls back to the outer caming part number when the inner one is empty; this
				// value is appended to the width layer name below.
				string strCamingWidthNumber = string.IsNullOrEmpty(m_oSG.Caming.PartNumber) ? m_oSG.Caming.OuterCaming.PartNumber : m_oSG.Caming.PartNumber;

				// update the pieces
				m_oSG.Caming.SetWidth((float)dWidth);		// for the inner caming pieces
				// Only cabinet units carry an outer caming that needs resizing.
				if (m_oSG.UnitType == SGUnitType.Cabinet) {
					m_oSG.Caming.OuterCaming.SetWidth((float)dWidth);		// for the outer_pieces
				}
				if (m_oSG.CamingList != null) {
					foreach (Caming oOtherCaming in m_oSG.CamingList) {
						// other caming width same as main caming width, do not need to calculate offset
						// since gap was considered already in main caming truncation
						oOtherCaming.SetWidth((float)dWidth);
						// Distances are set both ways so each caming truncation keeps the gap from
						// the other.
						oOtherCaming.Truncation.SetDistance(m_oSG.Caming.Truncation, (float)dGap);
						m_oSG.Caming.Truncation.SetDistance(oOtherCaming.Truncation, (float)dGap);
					} // for each other caming
				} // other caming is not null

				// update all caming pieces
				if (m_oSG.CamingList != null && m_oSG.Box != null) {
					// distance from box border
					m_oSG.Caming.Truncation.SetDistance(m_oSG.Box.Truncation, (float)m_dDistanceFromBox);
					// update all other caming pieces
					if (m_oSG.CamingList != null) {
						// Every caming is kept m_dDistanceFromBox away from the box border, read
						// from configuration in Reload.
						foreach (Caming oThirdCaming in m_oSG.CamingList) {
							oThirdCaming.Truncation.SetDistance(m_oSG.Box.Truncation, (float)m_dDistanceFromBox);
						} // for each caming piece
					} // other caming is not null
				} // from box distance

				// update id layers if required
				if (SGHelper.oAppConfig.CamingIDLayer) {
					if (m_oSG.Caming.Truncation != null && m_oSG.Caming.Truncation.PieceList.Count > 0) {
						m_oSG.Caming.Truncation.SetID(SGHelper.GetCorrectNameForm("Caming Pieces ID"));
					}
					if (m_oSG.UnitType == SGUnitType.Cabinet && m_oSG.Caming.OuterCaming.Truncation != null && m_oSG.Caming.OuterCaming.Truncation.PieceList.Count > 0) {
						m_oSG.Caming.OuterCaming.Truncation.SetID(SGHelper.GetCorrectNameForm("caming outer cabinet pieces ID"));
					}
				} // camingidlayer

				// update the width primes
				Regex oRegex = new Regex("width", RegexOptions.IgnorePatternWhitespace | RegexOptions.IgnoreCase);
				foreach (LayerContainer oLC in m_oSG.Caming.PC.oLayers) {
					// if the layer does not already contain the number wrap in the width, then add it
					if (oRegex.IsMatch(oLC.sLayerName) && !oLC.sLayerName.Contains(strCamingWidthNumber)) {
						oLC.sLayerName = SGHelper.GetCorrectNameForm(oLC.sLayerName + " #" + strCamingWidthNumber);
						// break out when done
						break;
					} // regex matches
				} // layer for loop

				// tell the piecelist that caming has changed
				CamingWidthChanged((float)dWidth, (float)dHeartlineOffset, true);
				// clear out error
				m_bUpdateError = false;
			} catch (Exception oErr) {
				// flag error
				m_bUpdateError = true;

				// give user message that width is bad
				MessageBox.Show(DECResources.Strings.ErrorFoundWhileGeneratingCamingPieces + oErr.Message);
			}

			// reset the cursor
			Cursor.Current = Cursors.Default;
			UpdateStatus("");
		} // UpdateCamingPieces

		/// <summary>
		/// Updates the tab page whenever the caming type is changed.
		/// </summary>
		private void OnCamingTypeChanged() {
			// update the caming pieces
			Reload();
		} // OnCamingTypeChanged

		/// <summary>
		/// Fires off when any of the buttons in the property control is pressed.
		/// </summary>
		/// <param name="o">Object that called this method.</param>
		/// <param name="e">Event arguments which contains attribute information.</param>
		private void OnButtonClick(object o, PropChangeEventArgs e) {
			// only do this if there are no values
			if (e.Attribute.Values.Count <= 0)
				return;

			// Buttons are matched by their label text, so these strings must stay equal to the
			// labels created in Reload.
			switch (e.Attribute.Label) {
				case "Redraw Caming Width":
					UpdateCamingPieces();
					break;

				case "Select Part":
					// update the cursor
					Cursor.Current = Cursors.WaitCursor;
					UpdateStatus("Loading caming types ...");

					// get box material if it exists
					string strBoxMaterial = "";
					if (m_oSG.Box != null && m_oSG.Box.Material != null) {
						strBoxMaterial = m_oSG.Box.Material;
					}

					// initialize variables
					SGSelectPart oSGSP = new SGSelectPart(m_oDA.GetSGCamingList(strBoxMaterial), SGSelectPart.Type.Caming);
					Cursor.Current = Cursors.Default;
					UpdateStatus("");
					oSGSP.ShowDialog();

					// determine what to do when dialog returns
					if (oSGSP.DialogResult == DialogResult.OK) {
						UpdateStatus("Updating caming pieces ...");
						// update attributes
						SGHelper.UpdateAttributes(propControlCaming, e.Attribute.ID, (Caming)(oSGSP.SelectedPiece));
						pnlCaming.Refresh();

						// check to see if we need to update outer pieces, that means something with
						// a width different than what database originally had
						Caming oCM = (Caming)(oSGSP.SelectedPiece);

						// refresh caming outer pieces
						if (m_oSG.UnitType == SGUnitType.Cabinet) {
							// The outer pieces are regenerated only when the new width differs
							// from the current outer width or the last update failed; an unchanged
							// width keeps the existing pieces.
							if (m_bUpdateError || SGFunctions.GetDecimal(oCM.WidthInch) != SGFunctions.GetDecimal(m_oSG.Caming.OuterCaming.WidthInch)) {
								// m_fCabinetWidth only grows, keeping the widest outer extent seen
								// since the last Reload reset it to zero.
								if (m_oSG.Caming.OuterCaming.PC.Limits.Width > m_fCabinetWidth) {
									m_fCabinetWidth = m_oSG.Caming.OuterCaming.PC.Limits.Width;
								}

								// initialize variables
								SGGenerator oSGG = new SGGenerator();
								PrimeContainer oPCx;
								Truncation oTruncationx;

								// add prime container if we need to
								if (m_oSG.Caming.OriginalCabinetPrimes == null) {
									m_oSG.Caming.OriginalCabinetPrimes = new PrimeContainer();
								}
								oPCx = m_oSG.Caming.OriginalCabinetPrimes.GetClone();

								// add initial layers if need be
								if (oPCx.oLayers.Count == 0) {
									// loop through to find the single piece layer to generate the truncation data
									Regex oRegex = new Regex("single",RegexOptions.IgnorePatternWhitespace | RegexOptions.IgnoreCase);
									foreach (LayerContainer oLC in m_oSG.Caming.OuterCaming.PC.oLayers) {
										if (oRegex.IsMatch(oLC.sLayerName)) {
											// clone this layer
											LayerContainer lclone = oLC.GetClone();

											// save off the original css
											lclone.sLayerName = lclone.sLayerName.Replace("single","original");
											lclone.sLayerName = lclone.sLayerName.Replace("Single","Original");
											lclone.sLayerName = lclone.sLayerName.Replace("SINGLE","ORIGINAL");
											oPCx.sName = lclone.sLayerName;
											oPCx.AddLayer(lclone);
											
											// add to prlist
											m_oSG.PrimeContainers.Add(oPCx);
										}
									}
								}

								// we must generate the truncation with the original pc
								oTruncationx = m_oSG.Caming.OuterCaming.Truncation;
								// A count is never negative, so this branch always runs and the
								// truncation always comes from a clone of the original container.
								if (oPCx.oLayers.Count >= 0) {
									oTruncationx = new Caming(oPCx.GetClone(), m_oRD).Truncation;
								}

								// get the generated single piece
								PrimeContainer oNewSingle = oSGG.GenerateSingle(oTruncationx, m_oSG.Caming.OuterCaming.Name, (float)SGFunctions.GetDecimal(oCM.WidthInch) / 2.0f, m_oSG.Caming.OuterCaming.LineColor);

								// remove the original outer pieces from the pr list
								m_oSG.PrimeContainers.Remove(m_oSG.Caming.OuterCaming.PC);
								// set the new caming outer pieces
								m_oSG.Caming.OuterCaming = new Caming(oNewSingle, m_oRD);
								m_oSG.Caming.OuterCaming.SG = m_oSG;
								m_oSG.Caming.OriginalCabinetPrimes = oPCx;
								// add back the pc to the primecontainer list
								m_oSG.PrimeContainers.Add(m_oSG.Caming.OuterCaming.PC);
							} // width is not the same
						} // unit type is cabinet

						// update caming primecontainer
						m_oSG.Caming.PartName = oCM.PartName;
						m_oSG.Caming.PartNumber = oCM.PartNumber;
						m_oSG.Caming.Description = oCM.Description;
						m_oSG.Caming.Width = oCM.Width;
						m_oSG.Caming.Material = oCM.Material;
						m_oSG.Caming.WidthInch = oCM.WidthInch;
						m_oSG.Caming.HeartlineInch = oCM.HeartlineInch;

						// update outer caming primecontainer
						if (m_oSG.Caming.OuterCaming != null) {
							m_oSG.Caming.OuterCaming.PartName = oCM.PartName;
							m_oSG.Caming.OuterCaming.PartNumber = oCM.PartNumber;
							m_oSG.Caming.OuterCaming.Description = oCM.Description;
							m_oSG.Caming.OuterCaming.Width = oCM.Width;
							m_oSG.Caming.OuterCaming.Material = oCM.Material;
							m_oSG.Caming.OuterCaming.WidthInch = oCM.WidthInch;
							m_oSG.Caming.OuterCaming.HeartlineInch = oCM.HeartlineInch;
						}

						// update stained glass validity
						if (m_oSG.Caming.PartNumber.Equals(oCM.PartNumber))
							m_bIsInvalid = false;
						
						// update caming pieces
						UpdateCamingPieces();
						// The construction line follows the heartline of the chosen part, raised
						// after the pieces are rebuilt.
						float fConstructionLine = (float)SGFunctions.GetDecimal(oCM.HeartlineInch);
						ConstructionLineChanged(fConstructionLine);
					}
					break;
			} // switch statement

			// update the cursor
			Cursor.Current = Cursors.Default;
			UpdateStatus("");
		} // OnButtonClick

		/// <summary>
		/// Fires off when any of the text boxes in the property control is changed.
		/// </summary>
		/// <param name="o">Object that called this method.</param>
		/// <param name="e">Event arguments which contains attribute information.</param>
		private void OnPropChanged(object o, PropChangeEventArgs e) {
			// if answer is null, there is no need to do anything
			if (e.Answer == null)
				return;

			// figure out which property on the attribute the user changed
			switch (e.Attribute.Label) {
				case "Material":
					// nothing to regenerate
					break;
				
				// Changing the space gap or part number regenerates the pieces; Material only
				// changes a displayed value.
				case "Space Gap":
				case "Part Number":
					UpdateCamingPieces();
					break;
			} // property switch statement
		} // OnPropChanged

		/// <summary>
		/// Highlights the corresponding object depending on the attribute name.
		/// </summary>
		/// <param name="o">Control that fired off the event.</param>
		/// <param name="e">Attribute</param>
		private void OnPropSelected(object o, PropChangeEventArgs e) {
			// highlight the item that the user clicked
			UpdateStatus("Highlighting caming ...");
			SGHelper.HighlightImage(e, propControlCaming);
			UpdateStatus("");
		} // OnPropSelected

		#region EVENT HANDLERS

		/// <summary>
		/// Shows the list of all caming types.
		/// </summary>
		/// <param name="sender">Unused.</param>
		/// <param name="e">Unused.</param>
		private void btnSelectPart_Click(object sender, EventArgs e) {
			// update the cursor
			Cursor.Current = Cursors.WaitCursor;
			UpdateStatus("Loading caming types ...");

			// get box material if it exists
			String strBoxMaterial = "";
			if (m_oSG.Box != null && m_oSG.Box.Material != null)
				strBoxMaterial = m_oSG.Box.Material;

			// initialize variables
			SGSelectPart oSGSP = new SGSelectPart(m_oDA.GetSGCamingList(strBoxMaterial), SGSelectPart.Type.Caming);
			Cursor.Current = Cursors.Default;
			UpdateStatus("");
			oSGSP.ShowDialog();

			// determine what to do when dialog returns
			if (oSGSP.DialogResult == DialogResult.OK) {
				// update the cursor
				Cursor.Current = Cursors.WaitCursor;

				// get the selected piece
				m_oSG.CamingExcluded = false;
				// Choosing a part here clears the excluded flag, since a caming now exists.
				Caming oC = (Caming)(oSGSP.SelectedPiece);

				// create a blank container
				PrimeContainer oPC = new PrimeContainer();

				// add the stained glass primes
				oPC.AddLayer(new LayerContainer("caming single"));

				// The width layer name carries the part number, which UpdateCamingPieces checks to
				// avoid tagging it twice.
				oPC.AddLayer(new LayerContainer(SGHelper.GetCorrectNameForm("caming width #" + oC.PartNumber)));

				// add this primecontainer to prime container list
				m_oSG.PrimeContainers.Add(oPC);

				// create stained glass object
				Caming oCaming = new Caming(oPC, null);
				oCaming.PartName = oC.PartName;
				oCaming.PartNumber = oC.PartNumber;
				oCaming.Description = oC.Description;
				oCaming.Width = oC.Width;
				oCaming.Material = oC.Material;
				oCaming.WidthInch = oC.WidthInch;
				oCaming.HeartlineInch = oC.HeartlineInch;

				// set the appropriate properties for the selected piece
				m_oSG.Caming = oCaming;

				// update caming pieces
				float fConstructionLine = (float)SGFunctions.GetDecimal(oC.HeartlineInch);
				ConstructionLineChanged(fConstructionLine);

				// create pieces
				CamingWidthChanged(0, 0, true);

				// reload
				Reload();

				// reset cursor back
				Cursor.Current = Cursors.Default;
			}
		} // btnSelectPart_Click

		/// <summary>
		/// Updates the object depending on whether or not the checkbox is supposed
		/// to be checked.
		/// </summary>
		/// <param name="sender">Unused.</param>
		/// <param name="e">Unused.</param>
		private void chkCamingExists_CheckedChanged(object sender, EventArgs e) {
			// make sure caming does not exist
			if (m_oSG.Caming == null) {
				// update caming flags
				btnSelectPart.Enabled = !chkCamingExcluded.Checked;
				m_oSG.CamingExcluded = chkCamingExcluded.Checked;

				// raise the event off to get MAC values
				if (!m_bLoading)
					PartsChangedDb(false);
			} // caming does not exists
		} // chkCamingExists_CheckedChanged
		#endregion

		protected override void Dispose(bool disposing) {
			if( disposing ) {
				if (components != null)
					components.Dispose();
			}
			base.Dispose( disposing );
		}

		#region Component Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent() {
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SGCaming));
			this.pnlCaming = new System.Windows.Forms.Panel();
			this.chkCamingExcluded = new System.Windows.Forms.CheckBox();
			this.btnSelectPart = new System.Windows.Forms.Button();
			this.tcCaming = new System.Windows.Forms.TabControl();
			this.tpCaming = new System.Windows.Forms.TabPage();
			this.propControlCaming = new PropControl();
			this.pnlCaming.SuspendLayout();
			this.tcCaming.SuspendLayout();
			this.tpCaming.SuspendLayout();
			this.SuspendLayout();
			// 
			// pnlCaming
			// 
			this.pnlCaming.Controls.Add(this.chkCamingExcluded);
			this.pnlCaming.Controls.Add(this.btnSelectPart);
			resources.ApplyResources(this.pnlCaming, "pnlCaming");
			this.pnlCaming.Name = "pnlCaming";
			// 
			// chkCamingExcluded
			// 
			resources.ApplyResources(this.chkCamingExcluded, "chkCamingExcluded");
			this.chkCamingExcluded.Name = "chkCamingExcluded";
			this.chkCamingExcluded.UseVisualStyleBackColor = true;
			this.chkCamingExcluded.CheckedChanged += new System.EventHandler(this.chkCamingExists_CheckedChanged);
			// 
			// btnSelectPart
			// 
			resources.ApplyResources(this.btnSelectPart, "btnSelectPart");
			this.btnSelectPart.Name = "btnSelectPart";
			this.btnSelectPart.Click += new System.EventHandler(this.btnSelectPart_Click);
			// 
			// tcCaming
			// 
			this.tcCaming.Controls.Add(this.tpCaming);
			resources.ApplyResources(this.tcCaming, "tcCaming");
			this.tcCaming.Name = "tcCaming";
			this.tcCaming.SelectedIndex = 0;
			// 
			// tpCaming
			// 
			this.tpCaming.Controls.Add(this.propControlCaming);
			resources.ApplyResources(this.tpCaming, "tpCaming");
			this.tpCaming.Name = "tpCaming";
			// 
			// propControlCaming
			// 
			this.propControlCaming.AutoAdvanceToAnyProperty = false;
			this.propControlCaming.BackColor = System.Drawing.SystemColors.HotTrack;
			resources.ApplyResources(this.propControlCaming, "propControlCaming");
			this.propControlCaming.EnableAutoAdvance = false;
			this.propControlCaming.GoToNextControlOnEnter = true;
			this.propControlCaming.HelpDisabled = false;
			this.propControlCaming.HideSelection = true;
			this.propControlCaming.Name = "propControlCaming";
			this.propControlCaming.SelectedID = new System.Guid("00000000-0000-0000-0000-000000000000");
			this.propControlCaming.PropertyChanged += new PropControl.OnPropertyChangeHandler(this.OnPropChanged);
			this.propControlCaming.ButtonClick += new PropControl.OnPropControlButtonClick(this.OnButtonClick);
			this.propControlCaming.PropertySelected += new PropControl.OnPropertyChangeHandler(this.OnPropSelected);
			// 
			// SGCaming
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.pnlCaming);
			this.Controls.Add(this.tcCaming);
			this.Name = "SGCaming";
			this.pnlCaming.ResumeLayout(false);
			this.pnlCaming.PerformLayout();
			this.tcCaming.ResumeLayout(false);
			this.tpCaming.ResumeLayout(false);
			this.ResumeLayout(false);
		}
		#endregion

	}
}
