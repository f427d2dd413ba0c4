/*
 * Edits the dimensions of one wall group in a property grid and applies what the user enters back
 * to that wall. Setting ActiveWindowGroup rebuilds the grid from the wall's visible dimensions,
 * tagging each item with its Dimension. When a value changes, propControl1_PropertyChanged first
 * offers panel-count and row-count changes to subscribers who can reject them, then parses the
 * text according to the display measurement type, converts it to backend units and applies it
 * through an Applicator. It then recalculates the mull groups, raises CalculateLimitations,
 * rebuilds the grid and raises RefreshLimitations. Initialize must supply the display parameters
 * and room before a wall is set, because building and editing both read them.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using DorroTo.PropControl;
using WeltaRia.RoomConfigurator.RoomConfiguratorResources;
using WeltaRia.CommonQAManagement;
using WeltaRia.BusinessLogic;
using ZALDETIA.CommonLibrary;


namespace WeltaRia.RoomConfigurator
{
    public class WallPropertyControl : UserControl
    {

        #region "Delegates"

        public delegate bool PanelCountChangedHandler(int iNewCount);
        public delegate void DimensionChangedHandler();
        public delegate void CalculateLimitationsHandler(ARoom Room, AWindowGroup oWG, bool RunPKLogic);
        public delegate void RefreshLimitationsHandler();

        private enum WallCommonEnum
        {
            Question = 1,
            Dimension = 2
        }

        /// <summary>
        /// Stored in each grid item's Tag so the change handler can get back to the Dimension
        /// behind the edited item.
        /// </summary>
        private class WallCommonQuestionTag
        {
            public WallCommonEnum oType;
            public Dimension oD;
        }

        #endregion

        #region "Instance Variables"

        private AWindowGroup m_oAWG;
        private ARoom m_oARoom;
        private bool m_bDisposing;
        /// <summary>
        /// Controls how stored values are formatted for display and how typed text is converted
        /// back, covering the display and backend measurement types and whether conversion happens
        /// at all.
        /// </summary>
        private NumericDisplayParameters m_oNumericDisplayParameters;
        private System.ComponentModel.IContainer components;
        private DorroTo.PropControl.PropControl propControl1;

        #endregion

        #region "Events"

        [Description("Fires when one of the wall question values associated with the group's panel count is changed by the user.")]
        public event PanelCountChangedHandler PanelCountChanged;
        [Description("Fires whenever a wall group's dimension is changed by the user input. Typically causes dimension recalculation and then refresh.")]
        public event DimensionChangedHandler DimensionChanged;
        [Description("Fires when the wall group dimensions so that limitations for this wall group can be recalculated.")]
        public event CalculateLimitationsHandler CalculateLimitations;
        [Description("Fires when the wall group limitations need to be refreshed.")]
        public event RefreshLimitationsHandler RefreshLimitations;
        [Description("Fires when the Wall Question for Row Count has a new value selected.")]
        public event EventHandler<RowCountChangedEventArgs> RowCountChanged;
        #endregion

        #region "Public Methods and Properties"

        public WallPropertyControl()
        {
            m_bDisposing = false;
            InitializeComponent();

            propControl1.SetupStyle(false);
            propControl1.PropertyChanged += new PropControl.OnPropertyChangeHandler(propControl1_PropertyChanged);
        }

        public void Initialize(NumericDisplayParameters NumericDisplayParameters, ARoom Room)
        {
            m_oNumericDisplayParameters = NumericDisplayParameters;
            m_oARoom = Room;
        }

        public void SetSelectedDimension(Dimension d)
        {
            // Grid items take their ID from DimensionID in AddDimension, which is how the
            // dimension is found here; a null argument throws.
            propControl1.SelectControl(d.DimensionID);
        }

        private void propControl1_PropertyChanged(object o, PropChangeEventArgs e)
        {
            if (!m_bDisposing)
            {
                // Every item built by BuildPropertyLists carries this tag with type Dimension; the
                // Question case applies nothing but still leads to the recalculation at the end.
                WallCommonQuestionTag oT = (WallCommonQuestionTag)e.Attribute.Tag;
                float fValue;
                bool bApplyChange = true;
                Applicator oA = new Applicator(m_oAWG);

                switch (oT.oType)
                {
                    case WallCommonEnum.Question:
                        break;
                    case WallCommonEnum.Dimension:
                        Dimension oD = (Dimension)oT.oD.Clone();
                        // Starts as the stored value, so a failed parse below falls back to the
                        // current value and subscribers see an unchanged count.
                        fValue = oT.oD.Value;


                        // A panel-count change is only vetoed when someone subscribes to
                        // PanelCountChanged. A false return shows the message and keeps the old
                        // value.
                        if (oT.oD.MeasurementKind == MeasurementTypes.WallPanelCount &&
                            PanelCountChanged != null)
                        {

                            try
                            {
                                fValue = CommonFunctions.ParseFreeNumeric(e.StringAnswer, oT.oD.ConvertUOM,
                                    m_oNumericDisplayParameters.ConvertMeasurementValues, m_oNumericDisplayParameters.DisplayMeasurementType,
                                   m_oNumericDisplayParameters.BackendMeasurementType);
                            }
                            catch
                            {
                                fValue = oT.oD.Value;
                            }

                            // Convert.ToInt32 on a float rounds to the nearest integer, with
                            // halves going to the even neighbour, so 3.5 becomes 4 and 2.5 becomes
                            // 2.
                            if (!PanelCountChanged(Convert.ToInt32(fValue)))
                            {
                                MessageBox.Show(RoomConfiguratorResources.Strings.YouCannotChangeThe + oT.oD.DisplayName + RoomConfiguratorResources.Strings.ValueWithWindowsOnThisWallDeleteAllWindowsBeforeChangingThisValue);
                                bApplyChange = false;
                            }
                        }
                        else if (oT.oD.MeasurementKind == MeasurementTypes.WallRowCount)
                        {
                            try
                            {
                                fValue = CommonFunctions.ParseFreeNumeric(e.StringAnswer, oT.oD.ConvertUOM,
                                    m_oNumericDisplayParameters.ConvertMeasurementValues, m_oNumericDisplayParameters.DisplayMeasurementType,
                                   m_oNumericDisplayParameters.BackendMeasurementType);
                            }
                            catch
                            {
                                fValue = oT.oD.Value;
                            }

                            bool bCancel = false;
                            // The old count comes from the stored dimension and the new one from
                            // the parsed text, for example 2 and 3. With no subscriber, bCancel
                            // stays false and the change goes ahead.
                            OnRowCountChanged(Convert.ToInt32(oT.oD.Value), Convert.ToInt32(fValue), ref bCancel);
                            if (bCancel)
                            {
                                MessageBox.Show(RoomConfiguratorResources.Strings.YouCannotChangeThe + oT.oD.DisplayName + RoomConfiguratorResources.Strings.ValueWithWindowsOnThisWallDeleteAllWindowsBeforeChangingThisValue);
                                bApplyChange = false;
                            }

                        }

                        // A rejected change is never applied, but the rebuild at the end still
                        // redraws the grid from the stored dimensions.
                        if (bApplyChange)
                        {
                            if (oT.oD.QuestionType == QuestionTypes.FreeNumeric)
                            {
                                switch (m_oNumericDisplayParameters.DisplayMeasurementType)
                                {
                                    // Fraction input is parsed to inches and converted to
                                    // millimetres only when conversion is enabled, the dimension
                                    // allows it and the backend is metric. On any failure the
                                    // stored value is applied again.
                                    case ManufacturerMeasurementTypes.Fraction:
                                        try
                                        {
                                            fValue = new NumberParser().ParseToInches(((string)(e.Answer)));
                                            if (m_oNumericDisplayParameters.ConvertMeasurementValues)
                                            {
                                                if (oT.oD.ConvertUOM)
                                                {
                                                    if (m_oNumericDisplayParameters.BackendMeasurementType == ManufacturerMeasurementTypes.Metric)
                                                    {
                                                        fValue = GeneralMath.ConvertInchesToMillimeters(fValue);
                                                    }
                                                }
                                            }
                                            oA.ApplyDimensionToWindowGroup(oT.oD, fValue, m_oAWG, AnsweredBy.AccessAnswer);
                                        }
                                        catch
                                        {
                                            oA.ApplyDimensionToWindowGroup(oT.oD, oT.oD.Value, m_oAWG, AnsweredBy.AccessAnswer);
                                        }
                                        break;

                                    // In this branch the inch value is converted to millimetres
                                    // whenever the backend is metric, without checking
                                    // ConvertMeasurementValues or ConvertUOM.
                                    case ManufacturerMeasurementTypes.Decimal:
                                    case ManufacturerMeasurementTypes.Double:
                                        try
                                        {
                                            fValue = 0.0f;
                                            fValue = new NumberParser().ParseToInches(((string)(e.Answer)));
                                            if (m_oNumericDisplayParameters.BackendMeasurementType == ManufacturerMeasurementTypes.Metric)
                                            {
                                                fValue = GeneralMath.ConvertInchesToMillimeters(fValue);
                                            }
                                            oA.ApplyDimensionToWindowGroup(oT.oD, fValue, m_oAWG, AnsweredBy.AccessAnswer);
                                        }
                                        catch
                                        {
                                            oA.ApplyDimensionToWindowGroup(oT.oD, oT.oD.Value, m_oAWG, AnsweredBy.AccessAnswer);
                                        }
                                        break;

                                    // Metric input is read as a plain number with float.Parse,
                                    // which uses the current culture, and is converted to inches
                                    // only when conversion is enabled, the dimension allows it and
                                    // the backend is not metric.
                                    case ManufacturerMeasurementTypes.Metric:
                                        try
                                        {
                                            fValue = float.Parse((string)e.Answer);
                                            if (m_oNumericDisplayParameters.ConvertMeasurementValues)
                                            {
                                                if (oT.oD.ConvertUOM)
                                                {
                                                    if (m_oNumericDisplayParameters.BackendMeasurementType != ManufacturerMeasurementTypes.Metric)
                                                    {
                                                        fValue = GeneralMath.ConvertMillimetersToInches(fValue);
                                                    }
                                                }
                                            }
                                            oA.ApplyDimensionToWindowGroup(oT.oD, fValue, m_oAWG, AnsweredBy.AccessAnswer);
                                        }
                                        catch
                                        {
                                            oA.ApplyDimensionToWindowGroup(oT.oD, oT.oD.Value, m_oAWG, AnsweredBy.AccessAnswer);
                                        }
                                        break;
                                }
                            }
                            else if ((oT.oD.QuestionType == QuestionTypes.ListTrueFalse) ||
                                (oT.oD.QuestionType == QuestionTypes.ListExtended))
                            {
                                // A failed cast leaves this null, so nothing is applied. Otherwise
                                // the first visible answer with the same ID is applied, and if
                                // none matches the dimension stays as it is.
                                PropListAnswer oPLA = null;
                                try
                                {
                                    oPLA = (PropListAnswer)e.Answer;
                                }
                                catch { }
                                if (oPLA != null)
                                {
                                    foreach (Answer ans in oT.oD.Answers)
                                    {
                                        if (ans.ID == oPLA.ID && ans.Visible)
                                        {
                                            oA.ApplyDimensionToWindowGroup(oT.oD, ans, m_oAWG, AnsweredBy.AccessAnswer);
                                            break;
                                        }
                                    }
                                }
                            }

                            // Raised after every accepted edit, including one where parsing failed
                            // and the stored value was applied again. Like CalculateLimitations
                            // and RefreshLimitations below, it is raised without a null check, so
                            // a handler must be attached before the user edits.
                            this.DimensionChanged();
                        }
                        break;
                }
                // Runs after every property change, including rejected ones, so limitations and
                // the grid are recalculated from whatever is stored now.
                m_oAWG.CalcMullWindowGroups(false);
                CalculateLimitations(m_oARoom, m_oAWG, true);
                BuildPropertyLists();
                RefreshLimitations();
            }
        }

        /// <summary>
        /// Rebuilds the grid from scratch. SaveState and RestoreState bracket the clear, and the
        /// previously selected control is reselected afterwards, so a rebuild after an edit leaves
        /// the user where they were.
        /// </summary>
        private void BuildPropertyLists()
        {
            propControl1.SaveState();
            propControl1.ClearMe();
            propControl1.SuspendLayout();

            if (m_oAWG != null)
            {
                PropCategoryItem oCat = new PropCategoryItem("Dimensions");
                foreach (Dimension d in m_oAWG.Dimensions)
                {
                    // Every panel-count dimension, visible or hidden, is reported to
                    // PanelCountChanged with its current value, and the return value is ignored,
                    // so here the event only informs subscribers of the count.
                    if (d.MeasurementKind == MeasurementTypes.WallPanelCount && PanelCountChanged != null)
                    {
                        PanelCountChanged(Convert.ToInt32(d.Value));
                    }

                    if (d.Visible)
                    {
                        PropAttributeItem oPAI = AddDimension(d);
                        if (oPAI != null)
                        {
                            WallCommonQuestionTag oQT = new WallCommonQuestionTag();
                            oQT.oD = d;
                            oQT.oType = WallCommonEnum.Dimension;
                            oPAI.Tag = oQT;
                            oCat.AttributePropItems.Add(oPAI);
                        }
                    }
                }
                propControl1.AddCategory(oCat);

            }
            propControl1.ResumeLayout();
            propControl1.UpdateMe();
            propControl1.RestoreState();
            propControl1.ReselectSelectedControl();
        }

        /// <summary>
        /// Write-only; each assignment rebuilds the grid, and assigning null leaves it with no
        /// categories.
        /// </summary>
        public AWindowGroup ActiveWindowGroup { set { m_oAWG = value; BuildPropertyLists(); } }

        #endregion

        #region "Private Methods"

        /// <summary>
        /// Turns one dimension into a grid item. Free-numeric values go through the front-end unit
        /// conversion and are left blank when the value is -1. Text-box values show the raw float.
        /// Extended lists become drop-downs whose answer names are also converted. True/false lists
        /// show answer names unchanged. Any other question type gives an empty text item.
        /// </summary>
        private PropAttributeItem AddDimension(Dimension d)
        {
            string sValue = string.Empty;
            PropAttributeType PAT = PropAttributeType.EditText;
            ArrayList aAnswers = new ArrayList();
            switch ((d.QuestionType))
            {
                case QuestionTypes.FreeNumeric:
                    if (d.Value != -1.0f)
                    {
                        sValue = ZALDETIA.CommonLibrary.GeneralMath.DoFrontEndConversion(m_oNumericDisplayParameters.ConvertMeasurementValues,
                             m_oNumericDisplayParameters.BackendMeasurementType,
                             m_oNumericDisplayParameters.DisplayMeasurementType,
                             d.ConvertUOM, m_oNumericDisplayParameters.FractionTolerance, d.Value);
                    }
                    break;
                case QuestionTypes.TextBox:
                    float fTemp = d.Value;
                    sValue = fTemp.ToString();
                    break;
                case QuestionTypes.ListExtended:
                    PAT = PropAttributeType.DropList;
                    foreach (Answer ans in d.Answers)
                    {
                        if (ans.Visible)
                        {
                            PropListAnswer oPLA = new PropListAnswer();
                            oPLA.DisplayName = ZALDETIA.CommonLibrary.GeneralMath.DoFrontEndConversion(m_oNumericDisplayParameters.ConvertMeasurementValues,
                                       m_oNumericDisplayParameters.BackendMeasurementType,
                                       m_oNumericDisplayParameters.DisplayMeasurementType,
                                      d.ConvertUOM, m_oNumericDisplayParameters.FractionTolerance, ans.DisplayName);
                            oPLA.ID = ans.ID;
                            aAnswers.Add(oPLA);
                        }
                    }
                    // The current answer is converted the same way as the list entries so it
                    // matches one of them in the drop-down.
                    if (d.CurrentAnswer != null)
                    {
                        sValue = ZALDETIA.CommonLibrary.GeneralMath.DoFrontEndConversion(m_oNumericDisplayParameters.ConvertMeasurementValues,
                                       m_oNumericDisplayParameters.BackendMeasurementType,
                                       m_oNumericDisplayParameters.DisplayMeasurementType,
                                    d.ConvertUOM, m_oNumericDisplayParameters.FractionTolerance, d.CurrentAnswer.DisplayName);
                    }
                    break;
                case QuestionTypes.ListTrueFalse:
                    PAT = PropAttributeType.DropList;
                    if (d.CurrentAnswer != null)
                    {
                        sValue = d.CurrentAnswer.DisplayName;
                    }
                    foreach (Answer ans in d.Answers)
                    {
                        if (ans.Visible)
                        {
                            PropListAnswer oPLA = new PropListAnswer();
                            oPLA.DisplayName = ans.DisplayName;
                            oPLA.ID = ans.ID;
                            aAnswers.Add(oPLA);
                        }
                    }
                    break;
            }


            PropAttributeItem oPAI = new PropAttributeItem(d.DisplayName, sValue);
            oPAI.Type = PAT;
            oPAI.Locked = d.Locked;
            oPAI.Values = aAnswers;
            oPAI.ID = d.DimensionID;
            //Style the control a bit to show that it is a manufacturer locked or not....
            oPAI.BackGroundColor = CommonFunctions.GetBackgroundColorForStopType(d.StopType, m_oAWG.ParadigmPlusAppConfig.UseGrayBackgroundForLockedFields && oPAI.Locked);
            return oPAI;
        }

        public void RefreshWallDimensions()
        {
            BuildPropertyLists();
        }

        /// <summary>
        /// Copies Cancel back from the event args only when there is a subscriber; otherwise the
        /// caller's value stays unchanged.
        /// </summary>
        protected virtual void OnRowCountChanged(int OldRowCount, int NewRowCount, ref bool Cancel)
        {
            if (this.RowCountChanged != null)
            {
                RowCountChangedEventArgs eventArgs = new RowCountChangedEventArgs(OldRowCount, NewRowCount);
                this.RowCountChanged(this, eventArgs);
                Cancel = eventArgs.Cancel;
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        #endregion

        #region "Component Designer generated code"

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(WallPropertyControl));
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
            // 
            // WallPropertyControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.propControl1);
            this.Name = "WallPropertyControl";
            this.ResumeLayout(false);
        }

        #endregion

    }
}
