/*
 * User control that shows the current stained glass object's spacer as an editable property list,
 * or, when there is no spacer, a panel with a color button and a generate button. Initialize takes
 * the shared glass, data access and render objects from SGHelper and must run first, because
 * Reload reads them. Reload then rebuilds the list from the spacer. Picking a catalog part, from
 * the list's Select Part button or after the generate button, copies that part's fields onto the
 * spacer and redraws it through UpdateWidth. The four events are raised without a null check, so
 * the host must subscribe to each one it can trigger.
 */
using WeltaRia;

using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Text.RegularExpressions;

using DorroTo.RenderControl;
using DorroTo.RenderControl.Primes;
using DorroTo.PropControl;

namespace WeltaRia.DEC
{
	/// <summary>
	/// Summary description for Spacer.
	/// </summary>
	public class SGSpacer : UserControl
	{
		#region Variables
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private Container components = null;
		/// <summary>
		/// The shared glass object taken from SGHelper in Initialize; its Spacer drives what Reload
		/// shows.
		/// </summary>
		private AStainedGlass oSG;
		/// <summary>
		/// Catalog access used to fetch the spacer list in CheckPartNumber and SelectMaterial.
		/// </summary>
		private WeltaRia.Data.IDataAccess oDA;
		private RenderControl oRD;
		private Panel pnlNoSpacer;
		private PropControl propControlSpacer;
		private Button btnSpacerColor;
		private ColorDialog colorDialog1;
		private Button btnGenerateSpacer;
		private TabControl tcSpacer;
		private TabPage tpSpacer;
		/// <summary>
		/// When true, UpdateWidth resizes the drawn spacer; otherwise it only raises
		/// SpacerTypeChanged and clears the status.
		/// </summary>
		private bool bApplyToDrawing;
		/// <summary>
		/// Last answer of the reset drop list; Reload sets it to true to match the list's default
		/// of Yes.
		/// </summary>
		private bool bResetBox;
		/// <summary>
		/// Display units used by Reload to format perimeters (length) and areas.
		/// </summary>
		public SGHelper.Unit eLengthUnit;
		public SGHelper.Unit eAreaUnit;
		/// <summary>
		/// Set by CheckPartNumber when the stored part number is not in the catalog, and cleared by
		/// Initialize or by a confirmed part choice in SelectMaterial.
		/// </summary>
		public bool bIsInvalid;
		#endregion

		/// <summary>
		/// Raised with the color on the color button before a part is picked; SelectMaterial reads
		/// oSG.Spacer right after, so the handler has to leave a spacer in place.
		/// </summary>
		public event OnBtnGenerateSpacerClicked BtnGenerateSpacerClicked;
		public delegate void OnBtnGenerateSpacerClicked(Color SpacerColor);

		/// <summary>
		/// Raised with false after CheckPartNumber finds a match, and with true at the end of each
		/// UpdateWidth.
		/// </summary>
		public event OnSpacerTypeChanged SpacerTypeChanged;
		public delegate void OnSpacerTypeChanged(bool Redraw);

		public event OnResetBox ResetBox;
		public delegate void OnResetBox(bool bResetBox);

		/// <summary>
		/// Receives progress text; an empty string clears the status.
		/// </summary>
		public event OnUpdateStatus UpdateStatus;
		public delegate void OnUpdateStatus(string status);

		/// <summary>
		/// Only builds the child controls; Initialize has to be called before the control shows any
		/// spacer.
		/// </summary>
		public SGSpacer()
		{
			InitializeComponent();
		}

		protected override void Dispose( bool disposing )
		{
			if( disposing && components != null )
				components.Dispose();
			base.Dispose( disposing );
		}

		#region Designer-generated
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SGSpacer));
			this.pnlNoSpacer = new System.Windows.Forms.Panel();
			this.btnGenerateSpacer = new System.Windows.Forms.Button();
			this.btnSpacerColor = new System.Windows.Forms.Button();
			this.colorDialog1 = new System.Windows.Forms.ColorDialog();
			this.tcSpacer = new System.Windows.Forms.TabControl();
			this.tpSpacer = new System.Windows.Forms.TabPage();
			this.propControlSpacer = new DorroTo.PropControl.PropControl();
			this.pnlNoSpacer.SuspendLayout();
			this.tcSpacer.SuspendLayout();
			this.tpSpacer.SuspendLayout();
			this.SuspendLayout();
			// 
			// pnlNoSpacer
			// 
			this.pnlNoSpacer.Controls.Add(this.btnGenerateSpacer);
			this.pnlNoSpacer.Controls.Add(this.btnSpacerColor);
			resources.ApplyResources(this.pnlNoSpacer, "pnlNoSpacer");
			this.pnlNoSpacer.Name = "pnlNoSpacer";
			// 
			// btnGenerateSpacer
			// 
			resources.ApplyResources(this.btnGenerateSpacer, "btnGenerateSpacer");
			this.btnGenerateSpacer.Name = "btnGenerateSpacer";
			this.btnGenerateSpacer.Click += new System.EventHandler(this.btnGenerateSpacer_Click);
			// 
			// btnSpacerColor
			// 
			this.btnSpacerColor.BackColor = System.Drawing.Color.Magenta;
			resources.ApplyResources(this.btnSpacerColor, "btnSpacerColor");
			this.btnSpacerColor.Name = "btnSpacerColor";
			this.btnSpacerColor.UseVisualStyleBackColor = false;
			this.btnSpacerColor.Click += new System.EventHandler(this.btnSpacerColor_Click);
			// 
			// tcSpacer
			// 
			this.tcSpacer.Controls.Add(this.tpSpacer);
			resources.ApplyResources(this.tcSpacer, "tcSpacer");
			this.tcSpacer.Name = "tcSpacer";
			this.tcSpacer.SelectedIndex = 0;
			// 
			// tpSpacer
			// 
			this.tpSpacer.Controls.Add(this.propControlSpacer);
			resources.ApplyResources(this.tpSpacer, "tpSpacer");
			this.tpSpacer.Name = "tpSpacer";
			// 
			// propControlSpacer
			// 
			this.propControlSpacer.AutoAdvanceToAnyProperty = false;
			this.propControlSpacer.BackColor = System.Drawing.SystemColors.HotTrack;
			resources.ApplyResources(this.propControlSpacer, "propControlSpacer");
			this.propControlSpacer.EnableAutoAdvance = false;
			this.propControlSpacer.GoToNextControlOnEnter = true;
			this.propControlSpacer.HelpDisabled = false;
			this.propControlSpacer.HideSelection = true;
			this.propControlSpacer.Name = "propControlSpacer";
			this.propControlSpacer.SelectedID = new System.Guid("00000000-0000-0000-0000-000000000000");
			this.propControlSpacer.PropertyChanged += new DorroTo.PropControl.PropControl.OnPropertyChangeHandler(this.OnPropChanged);
			this.propControlSpacer.ButtonClick += new DorroTo.PropControl.PropControl.OnPropControlButtonClick(this.OnButtonClick);
			this.propControlSpacer.PropertySelected += new DorroTo.PropControl.PropControl.OnPropertyChangeHandler(this.OnPropSelected);
			// 
			// SGSpacer
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.pnlNoSpacer);
			this.Controls.Add(this.tcSpacer);
			this.Name = "SGSpacer";
			this.pnlNoSpacer.ResumeLayout(false);
			this.tcSpacer.ResumeLayout(false);
			this.tpSpacer.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion

		public void Initialize()
		{
			oSG	= SGHelper.oSG;
			oDA = SGHelper.oDA;
			oRD = SGHelper.oRD;

			bIsInvalid = false;
			// Inch and square inch are passed in as the base units for length and area.
			eLengthUnit = SGHelper.GetDisplayUnit(this, SGHelper.Unit.Inch);
			eAreaUnit = SGHelper.GetDisplayUnit(this, SGHelper.Unit.SqIn);

			Reload();
		}

		public void Reload()
		{
			UpdateStatus("Loading Spacer tab ...");
			// The list is cleared on both branches, so it is empty whenever the no-spacer panel is
			// showing.
			propControlSpacer.ClearMe();

			if (oSG.Spacer == null)
			{
				tcSpacer.Visible = false;
				pnlNoSpacer.Visible = true;
			}
			else
			{
				tcSpacer.Visible = true;
				pnlNoSpacer.Visible = false;
				bApplyToDrawing = false;
				bResetBox = false;

				// The property list is rebuilt from scratch under one category named after the
				// spacer, so a Reload after any change shows the current values.
				Spacer oSpacer = (Spacer)oSG.Spacer;

				Guid newID = propControlSpacer.AddCategory(oSpacer.Name);

				PropAttributeItem attribName = new PropAttributeItem("Name", oSpacer.Name);
				propControlSpacer.AddCategoryAttribute(newID, ref attribName);

				PropAttributeItem attribSelect = new PropAttributeItem("Select Part", "");
				// CustomA gives this row a button; OnButtonClick needs at least one entry in
				// Values, which is why the spacer object is added to it.
				attribSelect.Type = PropAttributeType.CustomA;
				attribSelect.Values.Add(oSpacer);
				propControlSpacer.AddCategoryAttribute(newID, ref attribSelect);

				PropAttributeItem attribPartName = new PropAttributeItem("Part Name", oSpacer.PartName);
				propControlSpacer.AddCategoryAttribute(newID, ref attribPartName);

				PropAttributeItem attribPartNumber = new PropAttributeItem("Part Number", oSpacer.PartNumber);
				propControlSpacer.AddCategoryAttribute(newID, ref attribPartNumber);

				// The width row shows WidthInch, the same value UpdateWidth applies to the
				// drawing.
				PropAttributeItem attribWidth = new PropAttributeItem("Width", oSpacer.WidthInch);
				propControlSpacer.AddCategoryAttribute(newID, ref attribWidth);

				PropAttributeItem attribHeartline = new PropAttributeItem("Heartline", oSpacer.Heartline);
				propControlSpacer.AddCategoryAttribute(newID, ref attribHeartline);

				PropAttributeItem attribType = new PropAttributeItem("Type", oSpacer.Type.ToString());
				propControlSpacer.AddCategoryAttribute(newID, ref attribType);

				PropAttributeItem attribChannelType = new PropAttributeItem(SGHelper.sBoxChannel + "Type", oSpacer.ChannelType.ToString());
				propControlSpacer.AddCategoryAttribute(newID, ref attribChannelType);

				PropAttributeItem attribThickness = new PropAttributeItem("Thickness", oSpacer.Thickness);
				propControlSpacer.AddCategoryAttribute(newID, ref attribThickness);

				PropAttributeItem attribDescription = new PropAttributeItem("Description", oSpacer.Description);
				propControlSpacer.AddCategoryAttribute(newID, ref attribDescription);

				PropAttributeItem attribArea = new PropAttributeItem("Area", SGHelper.Text(oSpacer.Area, eAreaUnit));
				propControlSpacer.AddCategoryAttribute(newID, ref attribArea);

				PropAttributeItem attribPerimeter = new PropAttributeItem("Perimeter", SGHelper.Text(oSpacer.Perimeter, eLengthUnit));
				propControlSpacer.AddCategoryAttribute(newID, ref attribPerimeter);

				PropAttributeItem attribBoxArea = new PropAttributeItem("Box Area", SGHelper.Text(oSpacer.BoxArea, eAreaUnit));
				propControlSpacer.AddCategoryAttribute(newID, ref attribBoxArea);

				PropAttributeItem attribBoxPerimeter = new PropAttributeItem("Box Perimeter", SGHelper.Text(oSpacer.BoxPerimeter, eLengthUnit));
				propControlSpacer.AddCategoryAttribute(newID, ref attribBoxPerimeter);

				bApplyToDrawing = true;
				bResetBox = true;

				// The label is built from SGHelper.sBoxChannel, and OnPropChanged raises ResetBox
				// only for the labels "Reset Box" and "Reset Channel".
				PropAttributeItem attribResetBox = new PropAttributeItem("Reset " + SGHelper.sBoxChannel, "Yes");
				attribResetBox.Type = PropAttributeType.DropList;

				//Clear original values
				attribResetBox.Values.Clear();
				attribResetBox.Values.Add("Yes");
				attribResetBox.Values.Add("No");

				propControlSpacer.AddCategoryAttribute(newID, ref attribResetBox);

				propControlSpacer.Refresh();
			}

			UpdateStatus("");
		}

		/// <summary>
		/// Check the part number to get the correct spacer type.
		/// </summary>
		/// <returns></returns>
		public bool CheckPartNumber()
		{
			bool bFound = false;
			// With no spacer or an empty part number, no lookup is made and the flag is returned
			// unchanged.
			if(oSG.Spacer != null && oSG.Spacer.PartNumber != null && oSG.Spacer.PartNumber.Length > 0)
			{
				// The stored part number is matched literally and in full, with case ignored, and
				// the first match in list order wins.
				Regex regex = new Regex("^" + Regex.Escape(oSG.Spacer.PartNumber) + "$", RegexOptions.IgnoreCase);

				UpdateStatus("Checking spacer types ...");
				// Fetched with empty limitation arguments and zero width, unlike the call in
				// SelectMaterial, which passes the spacer's limits and a part width.
				System.Collections.ArrayList aSpacer = oDA.GetSGSpacerList("", "", 0f);
				foreach (Spacer oSpacer in aSpacer)
				{
					if(regex.IsMatch(oSpacer.PartNumber))
					{
						bFound = true;

						oSG.Spacer.PartName	= oSpacer.PartName;
						// The catalog's own spelling replaces the stored one; for example, a
						// stored "ab-1" that matches catalog "AB-1" becomes "AB-1".
						oSG.Spacer.PartNumber = oSpacer.PartNumber;
						oSG.Spacer.Description = oSpacer.Description;
						oSG.Spacer.Type = oSpacer.Type;
						oSG.Spacer.ChannelType = oSpacer.ChannelType;
						oSG.Spacer.Width = oSpacer.Width;
						oSG.Spacer.Thickness = oSpacer.Thickness;
						oSG.Spacer.WidthInch = oSpacer.WidthInch;
						oSG.Spacer.Heartline = oSpacer.Heartline;

						break;
					}
				}
				if(bFound)
				{
					// The list is rebuilt so that it shows the copied catalog values.
					Reload();
					SpacerTypeChanged(false);
				}
				else
				{
					bIsInvalid = true;
				}
			}

			// A match leaves the flag as it was, so a spacer marked invalid earlier still returns
			// true.
			return bIsInvalid;
		}

		#region Events
		private void OnButtonClick(object o, PropChangeEventArgs e)
		{
			// Rows without any value, which excludes Select Part because Reload puts the spacer in
			// its Values, do nothing.
			if (e.Attribute.Values.Count <= 0)
			{
				return;
			}
			if (e.Attribute.Label == "Select Part") 
			{
				SelectMaterial(e);
			}

			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
			UpdateStatus("");
		}

		/// <summary>
		/// The argument is null when called from the generate button, and then the property list is
		/// not updated. Cancelling the dialog changes nothing.
		/// </summary>
		private void SelectMaterial(PropChangeEventArgs e) 
		{

			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;

			UpdateStatus("Loading spacer types ...");

			float fPartWidth = 0;
			// Without a backer or a total thickness, zero is passed as the width. For example, a
			// total of 1.0 and a backer thickness of 0.25 give 1.0 - 2 * 0.25 = 0.5.
			if(SGHelper.oSG.Backer != null && SGHelper.oSG.TotalThickness.Length > 0)
			{
				fPartWidth = (float)(WeltaRia.SGFunctions.GetDecimal(SGHelper.oSG.TotalThickness) - 2 * WeltaRia.SGFunctions.GetDecimal(SGHelper.oSG.Backer.Thickness));
			}

			System.Collections.ArrayList arrSpacer = oDA.GetSGSpacerList(oSG.Spacer.LimitationType, oSG.Spacer.LimitationWidth, fPartWidth);
			SGSelectPart oSGSelectPart = new SGSelectPart(arrSpacer, SGSelectPart.Type.Spacer);

			// The wait cursor is reset before the modal dialog opens so the dialog does not show
			// it.
			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
			UpdateStatus("");
			oSGSelectPart.ShowDialog();

			if (oSGSelectPart.DialogResult == DialogResult.OK)
			{
				UpdateStatus("Updating spacer ...");

				if (e != null)
				{
					SGHelper.UpdateAttributes(propControlSpacer, e.Attribute.ID, (Spacer)oSGSelectPart.SelectedPiece);
					pnlNoSpacer.Refresh();
				}

				Spacer oSpacer  = (Spacer)oSGSelectPart.SelectedPiece;
				SGHelper.oSG.Spacer.PartName = oSpacer.PartName;
				SGHelper.oSG.Spacer.PartNumber = oSpacer.PartNumber;
				SGHelper.oSG.Spacer.Description = oSpacer.Description;
				SGHelper.oSG.Spacer.Type = oSpacer.Type;
				SGHelper.oSG.Spacer.ChannelType = oSpacer.ChannelType;
				SGHelper.oSG.Spacer.Width = oSpacer.Width;
				SGHelper.oSG.Spacer.Thickness = oSpacer.Thickness;
				SGHelper.oSG.Spacer.WidthInch = oSpacer.WidthInch;
				SGHelper.oSG.Spacer.Heartline = oSpacer.Heartline;

				// This compares the stored part number with the one copied into it just above, so
				// a confirmed choice clears the invalid flag.
				if(oSG.Spacer.PartNumber.Equals(oSpacer.PartNumber))
					bIsInvalid = false;

				UpdateWidth();
			}
		}

		private void OnPropChanged(object o, PropChangeEventArgs e)
		{
			// Changes with no answer or with empty text are ignored.
			if(e.Answer == null)
				return;

			PropAttributeItem Attribute = e.Attribute;
			if(Attribute.Attribute.ToString().Length <= 0)
				return;

			string strAnswer = Attribute.Attribute.ToString();
			
			//Apply Width To Drawing
			//Reset Box
			switch(Attribute.Label)
			{
				// This label is handled here, but Reload does not add a row with it.
				case "Apply width to drawing":
					if(strAnswer == "Yes")
					{
						bApplyToDrawing = true;
						UpdateWidth();
					}
					else
						bApplyToDrawing = false;
					break;

				case "Reset Box":
					if(strAnswer == "Yes")
						bResetBox = true;
					else
						bResetBox = false;

				    // The host receives the new reset choice at once, whether it is Yes or No.
				    ResetBox(bResetBox);
					break;
				case "Reset Channel":
					if (strAnswer == "Yes")
						bResetBox = true;
					else
						bResetBox = false;

					ResetBox(bResetBox);
					break;
				default:
					break;
			}
		}

		private void UpdateWidth()
		{
			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;

			UpdateStatus("Redrawing spacer ...");
			try
			{
				// When the flag is false, nothing is redrawn, but SpacerTypeChanged(true) is still
				// raised below.
				if(bApplyToDrawing)
				{
					double width = WeltaRia.SGFunctions.GetDecimal(oSG.Spacer.WidthInch);

					// if the use corner cut is selected remove corner cut
					if (SGHelper.oAppConfig.RemoveSpacerCornerCut )
						oSG.Spacer.Truncation.Tag = "RemoveSpacerCornerCut";
					else
						oSG.Spacer.Truncation.Tag = "";


					// The truncation tag is set first, from the app config, so that SetWidth sees
					// the corner-cut choice.
					oSG.Spacer.SetWidth(Convert.ToSingle(width));

					//Fix the Top layer name
					Regex regex = new Regex(@"width", RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace);
					// Only the first layer whose name contains "width" in any case gets " #" and
					// the part number appended, passed through GetCorrectNameForm.
					foreach(LayerContainer layer in oSG.Spacer.PC.oLayers)
					{
						if(regex.IsMatch(layer.sLayerName))
						{
							layer.sLayerName = SGHelper.GetCorrectNameForm(layer.sLayerName + " #" + oSG.Spacer.PartNumber);
							break;
						}
					}

					SGHelper.RefreshRD();
				}
			}
			catch
			{
				// An exception during the resize is swallowed after the cursor is reset, and the
				// steps after this block still run.
				System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
			}

			SpacerTypeChanged(true);

			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
			UpdateStatus("");
		}

		private void OnPropSelected(object o, PropChangeEventArgs e)
		{
			UpdateStatus("Highlighting spacer ...");
			SGHelper.HighlightImage(e, propControlSpacer);
			UpdateStatus("");
		}

		private void btnSpacerColor_Click(object sender, EventArgs e)
		{
			colorDialog1.ShowDialog();
			// The button's back color stores the chosen spacer color that the generate button
			// passes on.
			btnSpacerColor.BackColor = colorDialog1.Color;
		}

		private void btnGenerateSpacer_Click(object sender, EventArgs e)
		{
			// Order matters: the host creates the spacer from the event, SelectMaterial then picks
			// its part, and Reload finally shows the result.
			BtnGenerateSpacerClicked(btnSpacerColor.BackColor);
			SelectMaterial(null);
			Reload();
		}
		#endregion
	}
}
