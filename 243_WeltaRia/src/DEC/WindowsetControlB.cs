/*
 * Shows one window set of a window group as rows in a PropControl property grid, and sends the
 * user's edits to the business logic. Initialize stores the window set, data access, group,
 * display settings and configs, and it must run before UpdateMe. UpdateMe clears the grid and
 * rebuilds it in this order: applicable standards, dimensions with any measurement-type rows,
 * facing and sizing, then either drawing coordinates or the older StartX and StartY rows. Every
 * row carries a WindowSetQuestionTag that names what it asks and, for dimension rows, the
 * Dimension behind it. OnPropChanged reads that tag, gathers the editable measurement-type rows
 * and calls BusinessLogicQandA.WindowsetPropChanged, then raises MajorChanged when the result
 * calls for it.
 */
using System;
using System.Drawing;
using System.Collections;
using System.Windows.Forms;
using System.ComponentModel;
using System.Collections.Generic;

using WeltaRia;
using DorroTo.PropControl;
using WeltaRia.UI;
using WeltaRia.BusinessLogic;
using WeltaRia.BusinessLogic.Resources;
using WeltaRia.CommonQAManagement;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.PerformanceData;
using WeltaRia.Data;

namespace WeltaRia.DEC
{
	/// <summary>
	/// Summary description for WindowsetControlB.
	/// </summary>
	public class WindowsetControlB : System.Windows.Forms.UserControl
	{

		#region Member Variables

		/// <summary>
		/// Set only by Initialize. Every grid-building and edit path dereferences these, so they
		/// are null until Initialize has run.
		/// </summary>
		private AWindowset oWS;
		private IDataAccess oIDA;
		private AWindowGroup oWG;
		private ParadigmPlusAppConfig AppConfig;

		/// <summary>
		/// Fixed IDs for the rows that are not dimensions, so each of these rows carries the same
		/// ID every time UpdateMe rebuilds the grid. Dimension rows use their DimensionID instead.
		/// </summary>
		private static Guid STARTX_QUESTION_ID = new Guid("A0CBF075-1E06-485f-A81E-43535451A367");
		private static Guid STARTY_QUESTION_ID = new Guid("18D75F3A-C09E-4c9d-AA86-862E573EA7F8");
		private static Guid ENDX_QUESTION_ID = new Guid("B0B61FB2-B904-4ca4-9552-286E1093B6FE");
		private static Guid ENDY_QUESTION_ID = new Guid("E5C5B075-FAB9-46f9-83A7-3F017EA52183");
		private static Guid OVERRIDE_STARTX_QUESTION_ID = new Guid("E605BCC4-B928-43a7-8575-675B690EED56");
		private static Guid OVERRIDE_STARTY_QUESTION_ID = new Guid("D2301397-588F-4ae3-8AE5-8D546E4D22A9");
		private static Guid KEEPGROW_QUESTION_ID = new Guid("E72655DC-7B6D-4b4a-B18A-9A7DD9658CEC");
		private static Guid FACING_QUESTION_ID = new Guid("A4A36EEA-8EF2-48f9-A777-03B0CC0FA7B8");
		private static Guid TIPTOTIP_QUESTION_ID = new Guid("2AE1A22F-6E2D-47ff-BC92-A2BD6E99D94F");

		private DorroTo.PropControl.PropControl propControl1;
		/// <summary>
		/// Worked out in UpdateMe and passed to the business logic with every edit in
		/// OnPropChanged, so it reflects the group's settings as of the last rebuild.
		/// </summary>
		private bool m_ShowDrawingCoords;

		/// <summary>
		/// Maps a row position to a Guid created the first time that position is asked for, so the
		/// nth measurement-type row keeps one ID across rebuilds; see GetMyDimensionID.
		/// </summary>
		private Hashtable alTipToTipDimensionIDs;

		/// <summary>
		/// May be null; OnPropChanged checks it before recording performance data.
		/// </summary>
		private ConfiguratorAppObject m_oConfigApp;
		private BusinessLogic.NumericDisplayParameters m_oNumericDisplayParameters;
		#endregion

		#region Events
		public delegate void OnPropertyChangeHandler();
		/// <summary>
		/// Raised with the window set's ID after an edit that the business logic marks as major or
		/// as triggering a change.
		/// </summary>
		public delegate void OnMajorChangeHandler(Guid gID);

		public event OnPropertyChangeHandler PropertyChanged;
		public event OnMajorChangeHandler MajorChanged;
		#endregion

		#region Components
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;
		#endregion

		#region Constructors/Destructors
        public WindowsetControlB()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
			// Created here so GetMyDimensionID has its table on the first UpdateMe.
			alTipToTipDimensionIDs = new Hashtable();

			// propControl1 only exists once InitializeComponent has run, so the handlers are
			// attached after that call.
			this.propControl1.PropertyChanged += new DorroTo.PropControl.PropControl.OnPropertyChangeHandler(this.OnPropChanged);
			this.propControl1.ButtonClick += new DorroTo.PropControl.PropControl.OnPropControlButtonClick(this.OnButtonClick);
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// Only managed components are released on an explicit dispose; base.Dispose runs in
			// both cases.
			if( disposing )
			{
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}
		#endregion

		#region Component Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(WindowsetControlB));
			this.propControl1 = new DorroTo.PropControl.PropControl();
			this.SuspendLayout();
			// 
			// propControl1
			// 
			this.propControl1.AutoAdvanceToAnyProperty = false;
			this.propControl1.BackColor = System.Drawing.SystemColors.ControlLightLight;
			resources.ApplyResources(this.propControl1, "propControl1");
			this.propControl1.EnableAutoAdvance = false;
			this.propControl1.GoToNextControlOnEnter = true;
			this.propControl1.HelpDisabled = false;
			this.propControl1.HideSelection = true;
			this.propControl1.Name = "propControl1";
			this.propControl1.SelectedID = new System.Guid("00000000-0000-0000-0000-000000000000");
			this.propControl1.PropAttributeInfoLinkClicked += new DorroTo.PropControl.PropControl.OnPropControlClicked(this.propControl1_PropInfoLinkClicked);
			this.propControl1.PropCategoryInfoLinkClicked += new DorroTo.PropControl.PropControl.OnPropControlClicked(this.propControl1_PropInfoLinkClicked);
			// 
			// WindowsetControlB
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.propControl1);
			this.Name = "WindowsetControlB";
			this.ResumeLayout(false);
		}
		#endregion

		#region Public Methods

        /// <summary>
        /// Only stores the references; no rows are built until UpdateMe. The group's window set
        /// count, the config flags and the display parameters are read from these later, on each
        /// rebuild and each edit.
        /// </summary>
        public void Initialize(AWindowset oWS, IDataAccess oIDA, AWindowGroup WG, BusinessLogic.NumericDisplayParameters NumericDisplayParameters, ParadigmPlusAppConfig appConfig, ConfiguratorAppObject oConfigApp)
		{
			this.oWS = oWS;
			this.oIDA = oIDA;
			this.oWG = WG;
			this.AppConfig = appConfig;
			this.m_oConfigApp = oConfigApp;
			this.m_oNumericDisplayParameters = NumericDisplayParameters;
		}

		public void SetFocusToFirstItem()
		{
			propControl1.GoToFirstEditableControl();
		}
		public void GoToFirstUnansweredControl()
		{
			propControl1.GoToFirstUnansweredControl(true);
		}
        public void GotoFirstUnlockedControl()
        {
            propControl1.GotoFirstUnlockedControl();
        }
        public void SetFocusToLastItem()
		{
			propControl1.GotoLastControl();
		}
		public Guid GetSelectedPropertyID()
		{
			return propControl1.HiddenSelectedID;
		}
		public void SelectProperty(Guid ID)
		{
			propControl1.SelectControl(ID, false);
		}
		/// <summary>
		/// Selects the row and returns true only when the dimension is in the window set's own
		/// Dimensions list. Otherwise the selection is left alone and false is returned.
		/// </summary>
		public bool SelectDimension(Dimension d) 
		{
			bool b = false;
			if(oWS.Dimensions.Contains(d)) 
			{
				propControl1.SelectControl(d.DimensionID);
				b = true;
			}
			return b;
		}

        /// <summary>
        /// Adds the Standard category only when the window set has at least one visible standard
        /// and at least one standard with its NumberWide. The two counts are checked separately.
        /// The Apply Standard list is built apart from them and holds only standards that are both
        /// visible and of matching width, so it can end up empty.
        /// </summary>
        private void SetupWSStandardDisplay()
        {
            PropAttributeItem oPAI;

            // The window set's ID and its hidden standard groups go to the data access. The result
            // is cast to StandardList for its visible and width counts.
            StandardList oSL = (StandardList)oIDA.GetAllWindowSetStandards(oWS.WSID, oWS.HiddenWindowsetStandardGroups);

            if (oSL.VisibleCount > 0 && oSL.NumberWideCount(oWS.NumberWide) > 0)
            {
                Guid gCategoryID = propControl1.AddCategory("Standard");

                //Status
                oPAI = new PropAttributeItem("Status - " + oWS.WhatIsTheStandardStatus(), "");
                // A static text row with the status in its label; its tag marks it as the status
                // row.
                oPAI.Type = PropAttributeType.StaticText;
                oPAI.Values.Add("hey fix me");
                // WindowSetQuestionTag is a struct, so both fields must be set before the local is
                // read. Assigning it to Tag boxes a copy, which is why reusing the local for the
                // next row leaves this row's tag unchanged.
                WindowSetQuestionTag oWSQT;
                oWSQT.eType = WindowSetQuestionEnum.StatusStandard;
                oWSQT.oD = null;
                oPAI.Tag = oWSQT;
                propControl1.AddCategoryAttribute(gCategoryID, ref oPAI);


                //standard button
                oPAI = new PropAttributeItem("Apply Standard", "");
                // A CustomA row shows a button. Clicking it reaches OnButtonClick, which opens the
                // dialog over the standards added to Values below.
                oPAI.Type = PropAttributeType.CustomA;

                foreach (Standard oS in oSL)
                {
                    if (oS.Visible && (oS.NumberWide == oWS.NumberWide))
                    {
                        oPAI.Values.Add(oS);
                    }
                }
                oWSQT.eType = WindowSetQuestionEnum.ApplyStandard;
                oWSQT.oD = null;
                oPAI.Tag = oWSQT;
                propControl1.AddCategoryAttribute(gCategoryID, ref oPAI);
            }
        }
		/// <summary>
		/// Rebuilds the whole grid from the current window set. PropControl state is saved before
		/// the rows are cleared and restored after they are rebuilt, so it outlives the rebuild.
		/// Layout is suspended while rows are added and resumed before PropControl.UpdateMe.
		/// </summary>
		public void UpdateMe()
		{
			propControl1.SaveState();
			propControl1.ClearMe();

			this.propControl1.SuspendLayout();

			//first we need a category ID
			Guid gCategoryID;

            SetupWSStandardDisplay();

			//category dimensions
			gCategoryID = propControl1.AddCategory(BusinessLogic.Resources.Strings.DimensionsSection);

			// Decides whether the Measurement Type drop list sits above or below the dimension
			// rows. The order also affects state: UpdateTipToTip resets the stored type to Unknown
			// when its row is hidden, and the dimension passes read that type. For example, with
			// type RemoveOpeningReal and the drop list hidden, the always-shown RemoveOpeningReal
			// rows appear only when the reset runs first.
			if(AppConfig.MeasurementTypeMovedUp) 
			{
				UpdateTipToTip(gCategoryID);
				UpdateTipToTipDimensions(gCategoryID);
			}
			else 
			{
				UpdateTipToTipDimensions(gCategoryID);
				UpdateTipToTip(gCategoryID);
			}
			
			//category additional
			if(oWS.KeepGrowVisible || (oWS.Facing != FacingTypes.NotSupported)) 
			{
				gCategoryID = propControl1.AddCategory(DECResources.Strings.Additional);
				if( oWS.Facing != FacingTypes.NotSupported)
				{
					//FACING
					PropAttributeItem oPAI = new PropAttributeItem("Facing", oWS.Facing.ToString());
					oPAI.ID = FACING_QUESTION_ID;
					oPAI.Type = PropAttributeType.DropList;
					oPAI.Values.Add(FacingTypes.Left.ToString());
					oPAI.Values.Add(FacingTypes.Right.ToString());
					WindowSetQuestionTag oWSQT;
					oWSQT = new WindowSetQuestionTag();
					oWSQT.eType = WindowSetQuestionEnum.Facing;
					oWSQT.oD = null;
					oPAI.Tag = oWSQT;
					propControl1.AddCategoryAttribute(gCategoryID, ref oPAI);
				}
				if(oWS.KeepGrowVisible) 
				{
					//KeepGrow
					string sData =  oWS.GrowSize ? BusinessLogic.Resources.Strings.GrowAsNeeded : BusinessLogic.Resources.Strings.KeepSize;
					PropAttributeItem oPAI = new PropAttributeItem(BusinessLogic.Resources.Strings.Sizing, sData);
					oPAI.ID = KEEPGROW_QUESTION_ID;
					oPAI.Type = PropAttributeType.DropList;
					oPAI.Values.Add(BusinessLogic.Resources.Strings.GrowAsNeeded);
					oPAI.Values.Add(BusinessLogic.Resources.Strings.KeepSize);
					WindowSetQuestionTag oWSQT = new WindowSetQuestionTag();
					oWSQT.eType = WindowSetQuestionEnum.Sizing;
					oWSQT.oD = null;
					oPAI.Tag = oWSQT;
					propControl1.AddCategoryAttribute(gCategoryID, ref oPAI);
				}
			}

			// Drawing coordinates replace the older StartX and StartY rows only under the 2015
			// start-Y calculation combined with a group-specified or auto-calculated mulling
			// workflow.
			this.m_ShowDrawingCoords = ((oWG.CalculateStartYsVersion == CalculateStartYsVersions.Version2015)); 
			this.m_ShowDrawingCoords = this.m_ShowDrawingCoords && ((oWG.MullingWorkflow == MullingWorkflows.GroupSpecifies) || (oWG.MullingWorkflow == MullingWorkflows.AutoCalculate));

			if(this.m_ShowDrawingCoords)  
			{
				// With fewer than two window sets in the group, all four coordinate rows are
				// locked.
				bool CoordsLocked = ((ArrayList) (oWG.WindowSets)).Count < 2;
				//category drawing coordinates
				gCategoryID = propControl1.AddCategory("Drawing Coordinates");
				
				//Left
				PropAttributeItem oPAI = new PropAttributeItem("Left", GeneralMath.DoFrontEndConversion(m_oNumericDisplayParameters.ConvertMeasurementValues, m_oNumericDisplayParameters.BackendMeasurementType, m_oNumericDisplayParameters.DisplayMeasurementType, true, m_oNumericDisplayParameters.FractionTolerance, oWS.StartX, true));
				oPAI.ID = STARTX_QUESTION_ID;
				oPAI.Type = PropAttributeType.EditText;
				WindowSetQuestionTag oWSQT;
	
				oWSQT = new WindowSetQuestionTag();
				oWSQT.eType = WindowSetQuestionEnum.StartX;
				oWSQT.oD = null;
				oPAI.Tag = oWSQT;
				oPAI.Locked = CoordsLocked;
				propControl1.AddCategoryAttribute(gCategoryID, ref oPAI);

				//Right
				bool bWrongRightOrientation = false;
				// When the stored right edge lies left of the start, the Right row shows StartX
				// instead and is locked. For example, StartX 40 with EndX 10 shows Right as 40,
				// read-only.
				float fXValue = oWS.EndX;
				if(fXValue < oWS.StartX) 
				{
					bWrongRightOrientation = true;
					fXValue = oWS.StartX;
				}
				oPAI = new PropAttributeItem("Right", GeneralMath.DoFrontEndConversion(m_oNumericDisplayParameters.ConvertMeasurementValues, m_oNumericDisplayParameters.BackendMeasurementType, m_oNumericDisplayParameters.DisplayMeasurementType, true, m_oNumericDisplayParameters.FractionTolerance, fXValue, true));
				oPAI.ID = ENDX_QUESTION_ID;
				oPAI.Type = PropAttributeType.EditText;
				oWSQT = new WindowSetQuestionTag();
				oWSQT.eType = WindowSetQuestionEnum.EndX;
				oWSQT.oD = null;
				oPAI.Tag = oWSQT;
				oPAI.Locked = bWrongRightOrientation || CoordsLocked;
				propControl1.AddCategoryAttribute(gCategoryID, ref oPAI);

				//Bottom
				oPAI = new PropAttributeItem("Bottom", GeneralMath.DoFrontEndConversion(m_oNumericDisplayParameters.ConvertMeasurementValues, m_oNumericDisplayParameters.BackendMeasurementType, m_oNumericDisplayParameters.DisplayMeasurementType, true, m_oNumericDisplayParameters.FractionTolerance, oWS.StartY, true));
				oPAI.ID = STARTY_QUESTION_ID;
				oPAI.Type = PropAttributeType.EditText;
				oWSQT = new WindowSetQuestionTag();
				oWSQT.eType = WindowSetQuestionEnum.StartY;
				oWSQT.oD = null;
				oPAI.Tag = oWSQT;
				oPAI.Locked = CoordsLocked;
				propControl1.AddCategoryAttribute(gCategoryID, ref oPAI);

				//Top
				bool bWrongTopOrientation = false;
				// The same rule applies vertically: an EndY below StartY shows StartY as Top and
				// locks the row.
				fXValue = oWS.EndY;
				if(fXValue < oWS.StartY) 
				{
					bWrongTopOrientation = true;
					fXValue = oWS.StartY;
				}
				oPAI = new PropAttributeItem("Top", GeneralMath.DoFrontEndConversion(m_oNumericDisplayParameters.ConvertMeasurementValues, m_oNumericDisplayParameters.BackendMeasurementType, m_oNumericDisplayParameters.DisplayMeasurementType, true, m_oNumericDisplayParameters.FractionTolerance, fXValue, true));
				oPAI.ID = ENDY_QUESTION_ID;
				oPAI.Type = PropAttributeType.EditText;
				oWSQT = new WindowSetQuestionTag();
				oWSQT.eType = WindowSetQuestionEnum.EndY;
				oWSQT.oD = null;
				oPAI.Tag = oWSQT;
				oPAI.Locked = bWrongTopOrientation || CoordsLocked;
				propControl1.AddCategoryAttribute(gCategoryID, ref oPAI);

			}
			else 
			{
				#region show deprecated coordinates
				// Each older row gets its own category, and appears only if the window set asks
				// for it.
				if(oWS.ShowStartXInDec) 
				{
					//category startx
					gCategoryID = propControl1.AddCategory("StartX");
				
					//startx
					PropAttributeItem oPAI = new PropAttributeItem("StartX", oWS.StartX.ToString());
					oPAI.ID = STARTX_QUESTION_ID;
					oPAI.Type = PropAttributeType.EditText;
					WindowSetQuestionTag oWSQT;
	
					oWSQT = new WindowSetQuestionTag();
					oWSQT.eType = WindowSetQuestionEnum.StartX;
					oWSQT.oD = null;
					oPAI.Tag = oWSQT;
                    // The StartX value can be edited only while the override is on. The override
                    // drop list's strings match bool.ToString, so the current value shown is one
                    // of its two entries.
                    oPAI.Locked = !oWS.XOffSetOverRide;
					propControl1.AddCategoryAttribute(gCategoryID, ref oPAI);

					oPAI = new PropAttributeItem("StartX Override", oWS.XOffSetOverRide.ToString());
					oPAI.ID = OVERRIDE_STARTX_QUESTION_ID;
					oPAI.Type = PropAttributeType.DropList;
					oPAI.Values.Add("False");
					oPAI.Values.Add("True");
					oWSQT = new WindowSetQuestionTag();
					oWSQT.eType = WindowSetQuestionEnum.StartXOverRide;
					oWSQT.oD = null;
					oPAI.Tag = oWSQT;
					propControl1.AddCategoryAttribute(gCategoryID, ref oPAI);
				}

				if(oWS.ShowStartYInDec) 
				{
					//category startY
					gCategoryID = propControl1.AddCategory("StartY");
				
					//startY
					PropAttributeItem oPAI = new PropAttributeItem("StartY", oWS.StartY.ToString());
					oPAI.ID = STARTY_QUESTION_ID;
					oPAI.Type = PropAttributeType.EditText;
					WindowSetQuestionTag oWSQT;
	
					oWSQT = new WindowSetQuestionTag();
					oWSQT.eType = WindowSetQuestionEnum.StartY;
					oWSQT.oD = null;
					oPAI.Tag = oWSQT;
                    oPAI.Locked = !oWS.YOffSetOverRide;
					propControl1.AddCategoryAttribute(gCategoryID, ref oPAI);

					oPAI = new PropAttributeItem("StartY Override", oWS.YOffSetOverRide.ToString());
					oPAI.ID = OVERRIDE_STARTY_QUESTION_ID;
					oPAI.Type = PropAttributeType.DropList;
					oPAI.Values.Add("False");
					oPAI.Values.Add("True");
					oWSQT = new WindowSetQuestionTag();
					oWSQT.eType = WindowSetQuestionEnum.StartYOverRide;
					oWSQT.oD = null;
					oPAI.Tag = oWSQT;
					propControl1.AddCategoryAttribute(gCategoryID, ref oPAI);
				}

				#endregion
			}

            this.propControl1.ResumeLayout();

			propControl1.UpdateMe();
			propControl1.RestoreState();
		}

		/// <summary>
		/// Fills the dimensions category in three passes. First come the window set's visible
		/// dimensions, then editable rows for the chosen measurement type, then read-only
		/// RemoveOpeningReal rows.
		/// </summary>
		private void UpdateTipToTipDimensions(Guid gCategoryID)
		{
			#region Display Non-TT Dimensions
			foreach(Dimension oD in oWS.Dimensions)
			{
				if(oD.Visible)
				{
					WindowSetQuestionTag oWSQT;
					oWSQT.eType = WindowSetQuestionEnum.Dimension;
					oWSQT.oD = oD;
					AddDimension(gCategoryID, oD, oWSQT); 
				}
			}
			#endregion

			#region Display Custom Measurement Type Dimensions
            // These are the UpdateTipToTip conditions plus a known type, so editable derived rows
            // only appear together with the Measurement Type drop list.
            if ((oWS.TipToTipType != TipToTipTypes.Unknown) 
                     && AppConfig.TipToTip
                     && (oWG.WindowSets.Count == 1) 
                     && (oWS.TipToTipVisible) 
                     && !oWS.HasAlignedWithMulls())
			{
				UpdateTipToTipDimensions(gCategoryID, oWS.TipToTipType, false);
			}
			#endregion

			#region Display Always Show Dimensions

            // Shown whenever configured, unless the chosen type is already RemoveOpeningReal. For
            // example, with type Glass and the flag on, the category holds the Glass rows and then
            // a locked RemoveOpeningReal row for each visible free numeric dimension.
            if ((oWS.TipToTipType != TipToTipTypes.RemoveOpeningReal) 
                     && AppConfig.AlwaysShowRODimensions)
			{
				UpdateTipToTipDimensions(gCategoryID, TipToTipTypes.RemoveOpeningReal, true);
			}
			#endregion
		}

		/// <summary>
		/// Builds one derived row per visible free numeric dimension of the window set for the given
		/// measurement type. Read-only rows are tagged TipToTipDisplayOnly, so OnPropChanged
		/// leaves them out of the list it hands to the business logic.
		/// </summary>
		private void UpdateTipToTipDimensions(Guid gCategoryID, TipToTipTypes TipToTipType, bool DisplayOnly)
		{
			DimensionList alDimensionsFrame;
			DimensionList alDimensionsTipToTip;
			Dimension oDTipToTip;

			alDimensionsFrame = new DimensionList();	

			foreach(Dimension oD in oWS.Dimensions)
			{
				// Only visible free numeric dimensions are used; multi-choice and text dimensions
				// get no derived row.
				if(oD.Visible && (oD.QuestionType == QuestionTypes.FreeNumeric)) 
				{
					alDimensionsFrame.Add(oD);
				}
			}

			alDimensionsTipToTip = new DimensionList();
			// The position restarts at 0 on every call. The nth derived row therefore receives the
			// same Guid on every rebuild, and in both the editable and the read-only pass.
			int iIndexMyDim = 0;
			foreach(Dimension oD in alDimensionsFrame)
			{
				// Each derived row starts as a clone of a visible free numeric frame dimension with
				// its answers cleared. Its label is the measurement type name followed by the
				// frame name, for example a type name plus a space plus the original display name.
				oDTipToTip = (Dimension)oD.Clone();
				oDTipToTip.DimensionID = GetMyDimensionID(iIndexMyDim);
				oDTipToTip.QuestionType = QuestionTypes.FreeNumeric;
				// The clone starts with no answers, so none of the frame dimension's answers are
				// carried into the derived row.
				oDTipToTip.Answers.Clear();
				oDTipToTip.DisplayName=  AppConfig.TipToTipTypesWrapper.GetName(TipToTipType) + " " + oDTipToTip.DisplayName;
				if(DisplayOnly) 
				{
					//you may see the dimension twice if you don't do the following
					oDTipToTip.DimensionID = Guid.Empty;
					oDTipToTip.Locked = true;
				}
				alDimensionsTipToTip.Add(oDTipToTip);
				iIndexMyDim++;
			}			

			// The frame list and the derived list line up by position, so the nth derived row
			// belongs to the nth frame dimension. Both lists go to the first mull group's common
			// library together with the type and the window set.
			oWG.mullWindowGroups[0].CommonDLL.GetTipToTipFromFrame(alDimensionsFrame, alDimensionsTipToTip, TipToTipType, oWS);//0 by design

			foreach(Dimension oD in alDimensionsTipToTip)	
			{
				WindowSetQuestionTag oWSQT;
				if(DisplayOnly) 
				{
					oWSQT.eType = WindowSetQuestionEnum.TipToTipDisplayOnly;
				}
				else 
				{
					oWSQT.eType = WindowSetQuestionEnum.TipToTipDimension;
				}
				oWSQT.oD = oD;
				AddTipToTipDimension(gCategoryID, oD, oWSQT); 
			}
		}

		/// <summary>
		/// Adds the Measurement Type drop list when tip-to-tip is enabled, the group has exactly
		/// one window set, the window set shows it, and it has no mull alignment. Otherwise it
		/// changes the model by setting the window set's type back to Unknown.
		/// </summary>
		private void UpdateTipToTip(Guid gCategoryID)
		{
			//add tiptotip
            if (AppConfig.TipToTip 
                    && oWG.WindowSets.Count == 1 
                    && oWS.TipToTipVisible 
                    && !oWS.HasAlignedWithMulls())
			{
                // The current type is shown by its display name. The list holds the names that
                // BusinessLogicQandA reports as available for this window set.
                PropAttributeItem oPAI = new PropAttributeItem("Measurement Type", AppConfig.TipToTipTypesWrapper.GetName(oWS.TipToTipType));
				oPAI.ID = TIPTOTIP_QUESTION_ID;
				oPAI.Type = PropAttributeType.DropList;

                foreach( string pCurrentMeasurementType in BusinessLogicQandA.GetAvailableMeasurementEntryTypesDisplayNames(null, oWS, AppConfig.TipToTipTypesWrapper))
				{
					oPAI.Values.Add(pCurrentMeasurementType);
				}

				WindowSetQuestionTag oWSQT;
				oWSQT.eType = WindowSetQuestionEnum.TipToTip;
				oWSQT.oD = null;
				oPAI.Tag = oWSQT;
				propControl1.AddCategoryAttribute(gCategoryID, ref oPAI);
			}
			else 
			{
                // Hiding the drop list also resets the stored type, which AddDimension's locking
                // and the always-shown pass then read.
                oWS.TipToTipType = TipToTipTypes.Unknown;
			}
		}
        #endregion

		#region Private Methods

		/// <summary>
		/// Adds one row for a frame dimension; only the two numeric question types produce a row,
		/// and text types add nothing. A glass or remove-opening measurement type locks the row
		/// whatever the dimension says. Theoretical also locks free numeric rows, but not drop
		/// lists.
		/// </summary>
		private void AddDimension(Guid gCategoryID, Dimension oD, WindowSetQuestionTag oWSQT) 
		{
			PropAttributeItem oPAI = null;
			string sText;

			switch(oD.QuestionType) 
			{
				case QuestionTypes.MultiChoiceNumeric:
					// With no current answer the drop list starts blank. Otherwise the answer's
					// display name is converted to the display units.
					if(oD.CurrentAnswer == null)
					{
						sText = string.Empty;
					}
					else
					{
						sText = GeneralMath.DoFrontEndConversion(m_oNumericDisplayParameters.ConvertMeasurementValues, m_oNumericDisplayParameters.BackendMeasurementType, m_oNumericDisplayParameters.DisplayMeasurementType, oD.ConvertUOM, m_oNumericDisplayParameters.FractionTolerance, oD.CurrentAnswer.DisplayName);
					}
					oPAI = new PropAttributeItem(oD.DisplayName, sText);
					oPAI.Type = PropAttributeType.DropList;
					oPAI.Tag = oWSQT;
					
					if (oD.InfoLinkDefined() && oD.InfoLinkIconDefined())
					{
						oPAI.InfoLinkURL = oD.InfoLinkURL;
						// Needs both a link and an icon. The icon path is the configured images
						// folder joined with a backslash to the dimension's icon file.
						oPAI.InfoLinkIcon = String.Concat(oIDA.ConfiguratorImagesPath, "\\", oD.InfoLinkIconURL);					
					}
	              
					if (oWG.ParadigmPlusAppConfig.AlternateValuesEnabled)
					{
						oPAI.AlternateAttributeValue =
                            oWG.LibraryObject.GetWindowsetDimensionAttributeValue(oPAI.Attribute, oWS, oD);
					}
	                
					if (oWG.ParadigmPlusAppConfig.AlternateValuesEnabled)
					{
						List<PropAttributeItem> altAttributes =
                            new List<PropAttributeItem>();

                        foreach (AdditionalAttribute myAttribute in 
                                oWG.LibraryObject.GetWindowsetDimensionAdditionalAttributes(oWS, oD))
                        {
                            altAttributes.Add(
                                new PropAttributeItem(myAttribute.Name, myAttribute.Value));
                        }
                      
						oPAI.AlternateAttributes = altAttributes.ToArray();						
					}
	              
					// Any of these four types locks the drop list regardless of the dimension's
					// own Locked flag.
					if ((oWS.TipToTipType == TipToTipTypes.Glass) ||
						(oWS.TipToTipType == TipToTipTypes.RemoveOpeningReal) ||
						(oWS.TipToTipType == TipToTipTypes.ReflectiveGlass) ||
						(oWS.TipToTipType == TipToTipTypes.RemoveOpening))
					{
						oPAI.Locked = true;
					}
					else
					{
						oPAI.Locked = oD.Locked;
					}

					oPAI.ID = oD.DimensionID;

					// The colour is worked out from the stop type after Locked is set above. It is
					// grey only when the group's config uses grey for locked fields and the row is
					// locked.
					oPAI.BackGroundColor = 
						CommonFunctions.GetBackgroundColorForStopType(
							oD.StopType,
							oWG.ParadigmPlusAppConfig.UseGrayBackgroundForLockedFields && oPAI.Locked);

					// Hidden answers are skipped. Each listed entry carries the answer's ID next
					// to its name converted to display units.
					foreach(Answer oA in oD.Answers)
					{
						if(oA.Visible)
						{
							PropListAnswer oPLA = new PropListAnswer();
							oPLA.DisplayName = GeneralMath.DoFrontEndConversion(m_oNumericDisplayParameters.ConvertMeasurementValues, m_oNumericDisplayParameters.BackendMeasurementType, m_oNumericDisplayParameters.DisplayMeasurementType, oD.ConvertUOM, m_oNumericDisplayParameters.FractionTolerance, oA.DisplayName);
							oPLA.ID = oA.ID;
							oPAI.Values.Add(oPLA);
						}
					}
					
					propControl1.AddCategoryAttribute(gCategoryID, ref oPAI);

					break;
				case QuestionTypes.FreeNumeric:
					// A value of -1 marks an unanswered dimension and shows an empty box.
					if(oD.Value == -1)
					{
						sText = string.Empty;
					}
					else
					{
						sText = GeneralMath.DoFrontEndConversion(m_oNumericDisplayParameters.ConvertMeasurementValues, m_oNumericDisplayParameters.BackendMeasurementType, m_oNumericDisplayParameters.DisplayMeasurementType, oD.ConvertUOM, m_oNumericDisplayParameters.FractionTolerance, oD.Value);
					}

					oPAI = new PropAttributeItem(oD.DisplayName, sText);
					oPAI.Type = PropAttributeType.EditText;
					oPAI.Tag = oWSQT;

					if (oD.InfoLinkDefined() && oD.InfoLinkIconDefined())
					{
						oPAI.InfoLinkURL = oD.InfoLinkURL;
						oPAI.InfoLinkIcon = String.Concat(oIDA.ConfiguratorImagesPath, "\\", oD.InfoLinkIconURL);					
					}

					if (oWG.ParadigmPlusAppConfig.AlternateValuesEnabled)
					{
                            oPAI.AlternateAttributeValue =
							oWG.LibraryObject.GetWindowsetDimensionAttributeValue(oPAI.Attribute, oWS, oD);
					}

					if ((oWS.TipToTipType == TipToTipTypes.Glass) ||
						(oWS.TipToTipType == TipToTipTypes.RemoveOpeningReal) ||
						(oWS.TipToTipType == TipToTipTypes.Theoretical) ||
						(oWS.TipToTipType == TipToTipTypes.ReflectiveGlass) ||
						(oWS.TipToTipType == TipToTipTypes.RemoveOpening))
					{
						oPAI.Locked = true;
					}
					else
					{
						oPAI.Locked = oD.Locked;
					}

					oPAI.ID = oD.DimensionID;


					oPAI.BackGroundColor = 
						CommonFunctions.GetBackgroundColorForStopType(
							oD.StopType,
							oWG.ParadigmPlusAppConfig.UseGrayBackgroundForLockedFields && oPAI.Locked);

					if (oWG.ParadigmPlusAppConfig.AlternateValuesEnabled)
					{
						List<PropAttributeItem> altAttributes =
							new List<PropAttributeItem>();

                        foreach (AdditionalAttribute myAttribute in
                                 oWG.LibraryObject.GetWindowsetDimensionAdditionalAttributes(oWS, oD))
                        {
                            altAttributes.Add(
                                new PropAttributeItem(myAttribute.Name, myAttribute.Value));
                        }

						oPAI.AlternateAttributes = altAttributes.ToArray();
					}

					propControl1.AddCategoryAttribute(gCategoryID, ref oPAI);
					break;
				case QuestionTypes.FreeText:
					break;
				case QuestionTypes.MultiChoiceText:
					break;
			}

			// In a group of more than one window set, height dimensions and those of unknown kind
			// lock unless custom mulling is on, resizing of stacked units is allowed or the set is
			// center stacked. oPAI stays null for free text and text list dimensions, which are not
			// shown.
			if(oWG.WindowSets.Count > 1)
			{
				if(!oWS.CustomMulling) 
				{
					if(oD.MeasurementKind == MeasurementTypes.Height || oD.MeasurementKind == MeasurementTypes.Unknown)
					{
						if(!AppConfig.AllowResizingOfStackedUnits) 
						{
							if(!oWS.CenterStacked) 
							{
								if(oPAI != null) {oPAI.Locked = true;}
							}
						}
					}
				}
			}

		}

		/// <summary>
		/// Adds one measurement-type row. Unlike AddDimension, its lock comes only from the cloned
		/// dimension, which UpdateTipToTipDimensions locks for read-only rows. Neither the
		/// measurement type nor the group size locks it.
		/// </summary>
		private void AddTipToTipDimension(Guid gCategoryID, Dimension oD, WindowSetQuestionTag oWSQT) 
		{
			PropAttributeItem oPAI = null;
			string sText;

			switch(oD.QuestionType) 
			{
				case QuestionTypes.MultiChoiceNumeric:
					if(oD.CurrentAnswer == null)
					{
						sText = string.Empty;
					}
					else
					{
						sText = GeneralMath.DoFrontEndConversion(m_oNumericDisplayParameters.ConvertMeasurementValues, m_oNumericDisplayParameters.BackendMeasurementType, m_oNumericDisplayParameters.DisplayMeasurementType, oD.ConvertUOM, m_oNumericDisplayParameters.FractionTolerance, oD.CurrentAnswer.DisplayName);
					}
					oPAI = new PropAttributeItem(oD.DisplayName, sText);
					oPAI.Type = PropAttributeType.DropList;
					oPAI.Tag = oWSQT;
					oPAI.Locked = oD.Locked;

					oPAI.ID = oD.DimensionID;

					if (oD.InfoLinkDefined() && oD.InfoLinkIconDefined())
					{
						oPAI.InfoLinkURL = oD.InfoLinkURL;
						oPAI.InfoLinkIcon = String.Concat(oIDA.ConfiguratorImagesPath, "\\", oD.InfoLinkIconURL);					
					}

					if (oWG.ParadigmPlusAppConfig.AlternateValuesEnabled)
					{
						oPAI.AlternateAttributeValue =
                            oWG.LibraryObject.GetWindowsetDimensionAttributeValue(oPAI.Attribute, oWS, oD);

						List<PropAttributeItem> altAttributes =
							new List<PropAttributeItem>();


                        foreach (AdditionalAttribute myAttribute in
                                 oWG.LibraryObject.GetWindowsetDimensionAdditionalAttributes(oWS, oD))
                        {
                            altAttributes.Add(
                                new PropAttributeItem(myAttribute.Name, myAttribute.Value));
                        }
	                  
						oPAI.AlternateAttributes = altAttributes.ToArray();						
					}

					oPAI.BackGroundColor = CommonFunctions.GetBackgroundColorForStopType(
                        oD.StopType, 
                        oWG.ParadigmPlusAppConfig.UseGrayBackgroundForLockedFields && oPAI.Locked);
 
					foreach(Answer oA in oD.Answers)
					{
						if(oA.Visible)
						{
							PropListAnswer oPLA = new PropListAnswer();
							oPLA.DisplayName = GeneralMath.DoFrontEndConversion(m_oNumericDisplayParameters.ConvertMeasurementValues, m_oNumericDisplayParameters.BackendMeasurementType, m_oNumericDisplayParameters.DisplayMeasurementType, oD.ConvertUOM, m_oNumericDisplayParameters.FractionTolerance, oA.DisplayName);
							oPLA.ID = oA.ID;
							oPAI.Values.Add(oPLA);
						}
					}
					propControl1.AddCategoryAttribute(gCategoryID, ref oPAI);

					break;
				case QuestionTypes.FreeNumeric:
					// As in AddDimension, -1 shows an empty box instead of a converted value.
					if(oD.Value == -1)
					{
						sText = string.Empty;
					}
					else
					{
						sText = GeneralMath.DoFrontEndConversion(m_oNumericDisplayParameters.ConvertMeasurementValues, m_oNumericDisplayParameters.BackendMeasurementType, m_oNumericDisplayParameters.DisplayMeasurementType, oD.ConvertUOM, m_oNumericDisplayParameters.FractionTolerance, oD.Value);
					}

					oPAI = new PropAttributeItem(oD.DisplayName, sText);
					oPAI.Type = PropAttributeType.EditText;
					oPAI.Tag = oWSQT;
					oPAI.Locked = oD.Locked;
					oPAI.ID = oD.DimensionID;

					if (oD.InfoLinkDefined() && oD.InfoLinkIconDefined())
					{
						oPAI.InfoLinkURL = oD.InfoLinkURL;
						oPAI.InfoLinkIcon = String.Concat(oIDA.ConfiguratorImagesPath, "\\", oD.InfoLinkIconURL);					
					}

					oPAI.BackGroundColor = 
						CommonFunctions.GetBackgroundColorForStopType(
							oD.StopType,
							oWG.ParadigmPlusAppConfig.UseGrayBackgroundForLockedFields && oPAI.Locked);

					if (oWG.ParadigmPlusAppConfig.AlternateValuesEnabled)
					{
						oPAI.AlternateAttributeValue =
							oWG.LibraryObject.GetWindowsetDimensionAttributeValue(oPAI.Attribute, oWS, oD);

						List<PropAttributeItem> altAttributes =
							new List<PropAttributeItem>();


                        foreach (AdditionalAttribute myAttribute in
                                 oWG.LibraryObject.GetWindowsetDimensionAdditionalAttributes(oWS, oD))
                        {
                            altAttributes.Add(
                                new PropAttributeItem(myAttribute.Name, myAttribute.Value));
                        }

						oPAI.AlternateAttributes = altAttributes.ToArray();
					
					}


					propControl1.AddCategoryAttribute(gCategoryID, ref oPAI);
					break;
				case QuestionTypes.FreeText:
					break;
				case QuestionTypes.MultiChoiceText:
					break;
			}

		}

		#endregion

		#region PropEventHandlers
		/// <summary>
		/// Only the Apply Standard row acts on a button click. Its Values hold the standards
		/// collected in SetupWSStandardDisplay. On OK the chosen standard is sent through
		/// OnPropChanged as though the row had been answered; a cancelled dialog changes nothing.
		/// </summary>
		private void OnButtonClick(object o, PropChangeEventArgs e)
		{
			PropAttributeItem oP = e.Attribute;

			// Tag is unboxed here and in OnPropChanged; every row this control builds sets it.
			if(((WindowSetQuestionTag)oP.Tag).eType == WindowSetQuestionEnum.ApplyStandard)
			{	
				CustomA oCA = new CustomA(oP.Values);
				oCA.ShowDialog();
				if(oCA.DialogResult == DialogResult.OK)
				{
					PropChangeEventArgs oArgs = new PropChangeEventArgs();
					oArgs.Attribute = oP;
					oArgs.Answer = oCA.SelectedStandard;
					OnPropChanged(this, oArgs);
				}
			}
		}
		/// <summary>
		/// Handles every answered row and any standard applied by button. Nothing happens while the
		/// control is disposing, or when the event carries no answer.
		/// </summary>
		private void OnPropChanged(object o, PropChangeEventArgs e)
		{
			if(!this.Disposing)
			{
				PropAttributeItem oP = e.Attribute;

				if(e.Answer == null) 
				{
					return;
				}

				DateTime dtProcessStart, dtProcessStop;
				// The previous cursor is put back in the finally block below, so it is restored
				// even when the business logic throws or a major change returns early.
				Cursor oCC = Cursor.Current;
				Cursor.Current = Cursors.WaitCursor;
				dtProcessStart = DateTime.Now;

				WindowSetQuestionTag oWSQT = (WindowSetQuestionTag)oP.Tag;
			
				DimensionList alAllTipToTipDimensions = new DimensionList();
				// Gathers the editable measurement-type rows currently in the grid, across all
				// categories, so the business logic sees the whole derived set and not just the
				// edited row. Read-only rows and frame dimensions are left out.
				foreach(PropCategoryItem oPC in propControl1.Categories)
				{
					foreach(PropAttributeItem oPproducing in oPC.AttributePropItems)
					{
						WindowSetQuestionTag oWSQTTT = (WindowSetQuestionTag)oPproducing.Tag;
						if(oWSQTTT.eType == WindowSetQuestionEnum.TipToTipDimension)
						{
							alAllTipToTipDimensions.Add(oWSQTTT.oD);
						}
					}
				}

				PropChangedAnswer oA = UI.PropControlHelper.GetPropChangedAnswer(e);

				BusinessLogic.WindowsetPropChangedParams oWindowsetPropChangedParams;

				// Carries the edited row's dimension, which is null for rows that are not
				// dimensions, along with its question type, the window set, the group, and whether
				// drawing coordinates are shown.
				oWindowsetPropChangedParams = new BusinessLogic.WindowsetPropChangedParams(oWSQT.oD,
                    oA, oWSQT.eType, this.oWS, this.oWG, this.m_ShowDrawingCoords, alAllTipToTipDimensions);

				try
				{
					BusinessLogic.BusinessLogicQandA.WindowsetPropChanged(
						oWindowsetPropChangedParams, m_oNumericDisplayParameters, AnsweredBy.User);

					// A major change raises MajorChanged and stops here, so windows are not
					// refilled and no performance data is recorded for it.
					if (oWindowsetPropChangedParams.MajorChanged)
					{
						if(MajorChanged != null) 
						{
							MajorChanged(oWS.ID);
						}

						return;
					}
					// After a triggered change the window set's windows are refilled, and a
					// center-stacked set has its stacking applied again across the group.
					if (oWindowsetPropChangedParams.TriggerChange)
					{
						this.oWS.FillWindowsWrap();

						if (this.oWS.CenterStacked)
						{
							Applicator oA2 = new Applicator(this.oWG);

							oA2.ApplyCenterStack(this.oWS, true);
						}
					}
				}
				finally
				{
					Cursor.Current = oCC;
				}

				// Stop time taken after the business logic and the window refill.
				dtProcessStop = DateTime.Now;

                if (oWindowsetPropChangedParams.TriggerChange)
                {
                    // Raised for triggered changes that the business logic did not mark as major.
                    if (MajorChanged != null)
                    {
                        MajorChanged(oWS.ID);
                    }
                }
				
				if (oWindowsetPropChangedParams.TriggerChange && oWindowsetPropChangedParams.Operation != TimedInfoOperation.None) 
				{
					// Unless timing is limited to the business logic, the stop time is taken again
					// so it also covers the MajorChanged handlers that just ran. For example,
					// handlers that take 200 ms add 200 ms to the recorded span only when the flag
					// is off.
					if(!AppConfig.TimeBusinessLogicOnlyForPerformanceData)
					{
						dtProcessStop = DateTime.Now;
					}
					// A record is written only when the app object exists, has recording switched
					// on, and a static performance-data object has been set.
					if((m_oConfigApp != null) && (m_oConfigApp.RecordPerformanceData)) 
					{
						if(AddPerformanceDataStatic.AddPerformanceDataObject != null) 
						{
							AddPerformanceDataStatic.AddPerformanceDataObject .InsertConfiguratorPerformanceRecordTimed (dtProcessStart, 
								dtProcessStop,
								oWindowsetPropChangedParams.Operation, 
								true,
								ConfiguratorTypes.WindowAndDoor,
								string.Empty, 
								m_oConfigApp.ConfiguratorSessionID,
								false,
								oWG.DataAccess.CurrentBrandID);
						}
					}
				}
			}
		}

		/// <summary>
		/// Opens the info-link viewer for a row or category link. The control must sit on a form,
		/// since the parent form's icon is read here.
		/// </summary>
		private void propControl1_PropInfoLinkClicked(string InfoLinkURL)
		{
			UI.InfoLinkViewerForm.LaunchInfoLinkViewerForm(InfoLinkURL, AppConfig, this.ParentForm, this.ParentForm.Icon, oWG.DataAccess.ConfiguratorImagesPath, null);
		}
		#endregion

		#region Helpers

		/// <summary>
		/// Stored on each row's Tag. eType tells the business logic which question was answered. oD
		/// is the dimension behind dimension and measurement-type rows, and null for all other
		/// rows.
		/// </summary>
		public struct WindowSetQuestionTag
		{
			public WindowSetQuestionEnum eType;
			public Dimension oD;
		}

		/// <summary>
		/// Returns the Guid for a row position, creating and storing it on first use, so it lasts
		/// as long as the control. int.GetHashCode returns the int itself, so the key is simply the
		/// position. For example, position 0 gets a new Guid on the first rebuild and the same Guid
		/// on every later one.
		/// </summary>
		private Guid GetMyDimensionID(int index)
		{
			Guid g = Guid.Empty;

			if(alTipToTipDimensionIDs.ContainsKey(index.GetHashCode())) 
			{
				g = (Guid)alTipToTipDimensionIDs[index.GetHashCode()];
			}
			else 
			{
				g = Guid.NewGuid();
				alTipToTipDimensionIDs.Add(index.GetHashCode(), g);
			}
			return g;
		}
		#endregion
	}
}
