using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.PerformanceData;
using DorroTo.PropControl;
using WeltaRia.Data;
using WeltaRia.BusinessLogic;
using WeltaRia.CommonQAManagement;
using System.Linq;
using PropControlResources = DorroTo.PropControl.PropControlResources;
using ParadigmPlus = WeltaRia;




namespace WeltaRia.DEC
{
    /// <summary>
    /// Summary description for WindowGroupControl.
    /// </summary>
    public class WindowGroupControlB : UserControl
    {
        #region PropertyChangeHandler

        public delegate void OnPropertyChangeHandler();

        public event OnPropertyChangeHandler PropertyChanged;
        #endregion
        private WeltaRia.Data.IDataAccess oIDA;
        private AWindowGroup oWG;
        private string m_sMixedAnswerLabel = PropControlResources.Strings.AnswersDiffer;
        private ArrayList m_lUsedDimensionIDs = new ArrayList();

        private ParadigmPlusAppConfig AppConfig;

        private DorroTo.PropControl.PropControl propControl1;
        Guid m_gKeepGrowID;
        Guid m_gTipToTipID;

        private Dictionary<int, Guid> TipToTipDimensionIDs;

        private ConfiguratorAppObject m_oConfigApp;
        private System.ComponentModel.Container components;
        private NumericDisplayParameters m_oNumericDisplayParameters;
        private IInterrogator2D m_oDimensionInterrogator;

        #region internal types

        /// <summary>
        /// A structure for tagging what returns when a question event occurs
        /// </summary>
        public struct WindowGroupQuestionTag
        {
            public ParadigmPlus.BusinessLogic.WindowGroupQuestionEnum eType;
            public Dimension oD;
        }
        #endregion

        #region Constructors

        public WindowGroupControlB()
        {
            InitializeComponent();
            m_gKeepGrowID = Guid.NewGuid();
            m_gTipToTipID = Guid.NewGuid();
            TipToTipDimensionIDs = new Dictionary<int, Guid>();
            propControl1.PropertyChanged += new DorroTo.PropControl.PropControl.OnPropertyChangeHandler(OnPropChanged);
        }
        #endregion

        #region Public

        public void Initialize(ref AWindowGroup oWG, IDataAccess oIDA, NumericDisplayParameters NumericDisplayParameters, ParadigmPlusAppConfig appConfig, ConfiguratorAppObject oConfigApp)
        {
            this.oIDA = oIDA;
            this.oWG = oWG;
            this.AppConfig = appConfig;
            m_oConfigApp = oConfigApp;

            DimensionInterrogator = new WeltaRia.CommonQAManagement.Interrogator2D(oWG);

            m_oNumericDisplayParameters = NumericDisplayParameters;

            Refresh();
        }

        /// <summary>
        /// This interrogator allows for clients to interpose rules about the dimensions and attributes before saving
        /// </summary>
        public IInterrogator2D DimensionInterrogator
        {
            get { return m_oDimensionInterrogator; }
            set { m_oDimensionInterrogator = value; }
        }

        /// <summary>
        /// This just keeps track of the dimension CIDs that are used in the property control, in case MFTAs have the same cids
        /// </summary>
        private ArrayList UsedDimensionIDs
        {
            get { return m_lUsedDimensionIDs; }
        }

        public void SetFocusToFirstItem()
        {
            this.propControl1.GoToFirstEditableControl();
        }

        public Guid GetSelectedPropertyID()
        {
            return this.propControl1.HiddenSelectedID;
        }
        public void SelectProperty(Guid ID)
        {
            this.propControl1.SelectControl(ID, false);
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

        public void Refresh()
        {
            Update();
        }
        public bool SelectQuestion(Question q)
        {
            return false;
        }
        public bool SelectDimension(ParadigmPlus.Dimension d)
        {
            bool bRet = false;
            if (this.oWG.Dimensions.Contains(d))
            {
                propControl1.SelectControl(d.DimensionID);
                bRet = true;
            }
            return bRet;
        }
        /// <summary>
        /// Rebuilds the whole panel from the window group. SaveState runs before ClearMe and
        /// RestoreState runs after UpdateMe, so the selection survives the rebuild.
        /// UsedDimensionIDs is cleared each time, so IDs handed out on an earlier pass do not stop
        /// an attribute from getting its ID on this pass.
        /// </summary>
        public void Update()
        {
            propControl1.SaveState();
            propControl1.ClearMe();
            propControl1.SuspendLayout();
            UsedDimensionIDs.Clear();
            // Rather than bubble this call back up, just do it here, brute force style.
            // Get or create core dimensions section
            System.Guid gDimensionsCatID = propControl1.AddCategory(ParadigmPlus.BusinessLogic.Resources.Strings.DimensionsSection);

            // Issue#382 Tip to tip dimension was pushing the order of dimensions
            if (AppConfig.MeasurementTypeMovedUp)
            {
                // Only the order differs between the two branches. With MeasurementTypeMovedUp
                // set, the Measurement Type list sits above the dimensions. Otherwise it follows
                // them.
                UpdateTipToTip(gDimensionsCatID);
                UpdateTipToTipDimensions(gDimensionsCatID);
            }
            else
            {
                // UpdateTipToTip can set TipToTipType to None. When it runs after the dimensions,
                // they have already been built under the old type.
                UpdateTipToTipDimensions(gDimensionsCatID);
                UpdateTipToTip(gDimensionsCatID);
            }
            

            // Do we need an additional section for left over properties?           
            if (this.oWG.KeepGrowVisible &&
                (oWG as WindowGroup) != null
                )
            {

                // get additional category
                gDimensionsCatID = propControl1.AddCategory(DECResources.Strings.Additional);

                // add grow property if is a Window Group
                WindowGroupQuestionTag oWGQT;
                string sAnswer = oWG.GrowSize ? ParadigmPlus.BusinessLogic.Resources.Strings.GrowAsNeeded :
                    ParadigmPlus.BusinessLogic.Resources.Strings.KeepSize;
                PropAttributeItem oAttr = new PropAttributeItem(ParadigmPlus.BusinessLogic.Resources.Strings.Sizing, sAnswer);
                oAttr.ID = this.m_gKeepGrowID;
                oAttr.Type = PropAttributeType.DropList;
                oAttr.Values.Add(ParadigmPlus.BusinessLogic.Resources.Strings.GrowAsNeeded);
                oAttr.Values.Add(ParadigmPlus.BusinessLogic.Resources.Strings.KeepSize);
                oWGQT = new WindowGroupQuestionTag();
                oWGQT.eType = ParadigmPlus.BusinessLogic.WindowGroupQuestionEnum.Sizing;
                oWGQT.oD = null; // null, because there isn't a dimension per se ...
                oAttr.Tag = oWGQT;
                propControl1.AddCategoryAttribute(gDimensionsCatID, ref oAttr);
            }
            this.propControl1.ResumeLayout();
            this.propControl1.UpdateMe();           
            propControl1.RestoreState();
        }

        /// <summary>
        /// Adds both core core dimensions and tip-to-tip dimensions and adds them to the PropControl
        /// </summary>
        /// <param name="gCategoryID">The category to add the dimensions to</param>
        private void UpdateTipToTipDimensions(System.Guid gCategoryID)
        {
            {
                // Update core dimensions
                foreach (ParadigmPlus.Dimension d in this.DimensionInterrogator.MakeDimensions(this.oWG))
                {
                    if (d.Visible)
                    {
                        WindowGroupQuestionTag oWGQT = new WindowGroupQuestionTag();
                        oWGQT.eType = ParadigmPlus.BusinessLogic.WindowGroupQuestionEnum.Dimension;
                        oWGQT.oD = d;
                        AddDimension(gCategoryID, oWGQT);
                    }
                }
            }

            // 639
            if (this.oWG.TipToTipType != TipToTipTypes.None &&
                this.oWG.TipToTipVisible &&
                !this.oWG.HasAlignedWithMulls(false))
            {
                // The active tip-to-tip set is added only if a type is chosen, it is visible, and
                // HasAlignedWithMulls(false) returns false.
                this.UpdateTipToTipDimensions(gCategoryID,
                    this.oWG.TipToTipType,
                    false);
            }

            // We should also place all Vinyl measurements on display as well.
            if (this.oWG.TipToTipType != TipToTipTypes.Vinyl)
            {
                // Best we can do is ONLY to display Vinyl
                if (AppConfig.AlwaysShowRODimensions)
                {
                    this.UpdateTipToTipDimensions(gCategoryID, TipToTipTypes.Vinyl, true);
                }              
            }
        }


        /// <summary>
        /// Create the Tip to Tip Dimensions - which usually result as RO dimensions - which are also
        /// oftentime to be hidden from the user.  We call this method in two forms -- one for the DisplayOnly mode -- as
        /// an RO dimension, if specified by the TipToTipType.  However, the Measurement Type answer of the TipToTip method
        /// will dictate which column per Grid Format is "Active".
        /// </summary>
        /// <param name="gCategoryID"></param>
        private void UpdateTipToTipDimensions(System.Guid gCategoryID, TipToTipTypes TipToTipType, bool DisplayOnly)
        {
            // Collect the visible numeric dimensions of the frame
            DimensionList dlFrameDimensionsVisible = new DimensionList();
            foreach (ParadigmPlus.Dimension d in oWG.Dimensions)
            {
                if (d.Visible && d.QuestionType == QuestionTypes.FreeNumeric) dlFrameDimensionsVisible.Add(d);
            }

            DimensionList GridFormatDimensions = new DimensionList();

            int count = 0;

            foreach (ParadigmPlus.Dimension dimension in dlFrameDimensionsVisible)
            {
                // The clone is renamed, cleared and re-keyed. This keeps the frame dimension from
                // being changed through the tip-to-tip copy.
                ParadigmPlus.Dimension TipToTipDim = (ParadigmPlus.Dimension)dimension.Clone();

                // The ID is looked up by position in TipToTipDimensionIDs. The nth visible frame
                // dimension therefore gets the same tip-to-tip ID on every rebuild, and the
                // control can reselect it after RestoreState.
                TipToTipDim.DimensionID = ParadigmPlus.BusinessLogic.BusinessLogicQandA.GetMyDimensionID(count, TipToTipDimensionIDs);
                TipToTipDim.QuestionType = QuestionTypes.FreeNumeric;              
                TipToTipDim.Answers.Clear();
                // Example: if GetName returns "Vinyl" and the display name is "Width", the result
                // is "Vinyl Width".
                TipToTipDim.DisplayName = AppConfig.TipToTipTypesWrapper.GetName(TipToTipType) + " " + TipToTipDim.DisplayName;
                if (DisplayOnly)
                {
                    // Display-only copies are locked and get an empty ID, so they never take the
                    // stable position IDs used by the active set.
                    TipToTipDim.DimensionID = Guid.Empty;
                    TipToTipDim.Locked = true;
                }
                GridFormatDimensions.Add(TipToTipDim);

                count++;
            }

            // OUT: Tip to Tip values calculated from the frame dimensions
            oWG.GetTipToTipFromFrame(dlFrameDimensionsVisible, GridFormatDimensions, TipToTipType);

            foreach (ParadigmPlus.Dimension dimension in GridFormatDimensions)
            {
                WindowGroupQuestionTag oWGQT = new WindowGroupQuestionTag();
                // The tag type marks the row. OnPropChanged gathers only the TipToTipDimension rows,
                // so read-only copies are never passed to the business rules.
                if (DisplayOnly)
                {
                    oWGQT.eType = ParadigmPlus.BusinessLogic.WindowGroupQuestionEnum.TipToTipDisplayOnly;
                }
                else
                {
                    oWGQT.eType = ParadigmPlus.BusinessLogic.WindowGroupQuestionEnum.TipToTipDimension;
                }                
                oWGQT.oD = dimension;
                AddTipToTipDimension(gCategoryID, oWGQT);
            }
        }

        /// <summary>
        /// Implements the TipToTip of the Dimensions for this Window - checking to see if the configuration has set a model for TipToTip and whether or not the
        /// Tip to Tip is _applicable_.
        /// </summary>
        /// <param name="gCategoryID">The category to add the TipToTip to</param>
        private void UpdateTipToTip(System.Guid gCategoryID)
        {
            // If tip-to-tip is off in the config or hidden for this group, this method changes the
            // model as well as the panel: it resets TipToTipType to None. Later steps that check
            // the type will then see None.
            if (AppConfig.TipToTip && 
                this.oWG.TipToTipVisible)
            {
                // The current answer is the display name of the type. The list choices come from
                // GetAvailableMeasurementEntryTypesDisplayNames, so the answer may not appear
                // among them.
                PropAttributeItem oAttr = new PropAttributeItem("Measurement Type", AppConfig.TipToTipTypesWrapper.GetName(oWG.TipToTipType));
                oAttr.ID = this.m_gTipToTipID;
                oAttr.Type = PropAttributeType.DropList;

                foreach (string s in ParadigmPlus.BusinessLogic.BusinessLogicQandA.GetAvailableMeasurementEntryTypesDisplayNames(oWG, null, AppConfig.TipToTipTypesWrapper))
                    oAttr.Values.Add(s);

                WindowGroupQuestionTag oWGQT;
                oWGQT = new WindowGroupQuestionTag();
                oWGQT.eType = ParadigmPlus.BusinessLogic.WindowGroupQuestionEnum.TipToTip;
                oWGQT.oD = null; // null, because there isn't a dimension per se ...
                oAttr.Tag = oWGQT;
               
                this.propControl1.AddCategoryAttribute(gCategoryID, ref oAttr);
                // The return skips the reset to None below, which applies only when the list is
                // not shown.
                return;
            }
            // if we reached here, something happened so that our TipToTip is not applicable, lets make it none
            oWG.TipToTipType = TipToTipTypes.None;
        }


        /// <summary>
        /// Add a dimension and its dimension values as property control elements to the 
        /// specified category using the specified window group question tag to set
        /// relevant properties.
        /// </summary>
        /// <param name="gCategoryID">The category to add the dimension to</param>
        /// <param name="oWGQT">Information about the window group type</param>
        private void AddDimension(System.Guid gCategoryID, WindowGroupQuestionTag oWGQT)
        {
            PropAttributeItem oAttr = null;
            string s;
            switch (oWGQT.oD.QuestionType)
            {
                case QuestionTypes.MultiChoiceNumeric:
                case QuestionTypes.MultiChoiceText:
                    // question name & current answer display name          
                    if (oWGQT.oD.CurrentAnswer == null)
                    {
                        s = String.Empty;
                    }
                    else
                    {
                        s = GeneralMath.DoFrontEndConversion(
                                m_oNumericDisplayParameters.ConvertMeasurementValues,
                                m_oNumericDisplayParameters.BackendMeasurementType,
                                m_oNumericDisplayParameters.DisplayMeasurementType,
                                oWGQT.oD.ConvertUOM,
                                m_oNumericDisplayParameters.FractionTolerance,
                                oWGQT.oD.CurrentAnswer.DisplayName);
                    }
                    oAttr = new PropAttributeItem(oWGQT.oD.DisplayName, s);
                    oAttr.Type = PropAttributeType.DropList;
                    oAttr.Tag = oWGQT;

                    if (oWGQT.oD.InfoLinkDefined() && oWGQT.oD.InfoLinkIconDefined())
                    {
                        oAttr.InfoLinkURL = oWGQT.oD.InfoLinkURL;
                        oAttr.InfoLinkIcon = oIDA.ConfiguratorImagesPath + "\\" + oWGQT.oD.InfoLinkIconURL;
                    }

                    // Alternate Values Support
                    if (oWG.ParadigmPlusAppConfig.AlternateValuesEnabled)
                    {
                        oAttr.AlternateAttributeValue = this.oWG.LibraryObject.GetWindowGroupDimensionAttributeValue(oAttr.Attribute, this.oWG, oWGQT.oD);
                    }

                    // Alternate Attributes Support
                    if (oWG.ParadigmPlusAppConfig.AlternateValuesEnabled)
                    {
                        List<PropAttributeItem> lAlternateAttributes = new List<PropAttributeItem>();
                        foreach (ParadigmPlus.AdditionalAttribute addAttr in this.oWG.LibraryObject.GetWindowGroupDimensionAdditionalAttributes(this.oWG, oWGQT.oD))
                        {
                            lAlternateAttributes.Add(new PropAttributeItem(addAttr.Name, addAttr.Value));
                        }
                        oAttr.AlternateAttributes = lAlternateAttributes.ToArray();
                    }
                    // If TipToTip is defined, force the underlying dimensions to be read-only
                    // Tip To Tip of Vinyl, SCR, and Warehouse should always force the underlying dimensions to be 
                    // READ-ONLY.
                    // #368 when sales mtype: options are setup as warehouse inchmark, which then are traslated at math as Dealer W. IWM.

                    if (oWG.TipToTipType == TipToTipTypes.Warehouse || oWG.TipToTipType == TipToTipTypes.Vinyl ||
                        oWG.TipToTipType == TipToTipTypes.SCR || oWG.TipToTipType == TipToTipTypes.IWM ||
                        oWG.TipToTipType == TipToTipTypes.PWM)
                    {
                        oAttr.Locked = true;
                    }
                    else
                    {
                        oAttr.Locked = oWGQT.oD.Locked;
                    }
                    
                    // Only the first attribute with a given DimensionID gets it as its ID. Later
                    // attributes that share the CID keep the ID they were created with, so the
                    // control does not hold two rows with one ID.
                    if (!m_lUsedDimensionIDs.Contains(oWGQT.oD.DimensionID))
                    {
                        oAttr.ID = oWGQT.oD.DimensionID;
                        m_lUsedDimensionIDs.Add(oWGQT.oD.DimensionID); // We add it the ID here so that MFTAs dont have the same ID
                    }
                    foreach (Answer answer in oWGQT.oD.Answers)
                    {
                        // #563 Answer visibility...only use visible answers.
                        if (answer.Visible)
                        {
                            PropListAnswer propAnswer = new PropListAnswer();
                            propAnswer.DisplayName = GeneralMath.DoFrontEndConversion(
                                m_oNumericDisplayParameters.ConvertMeasurementValues,
                                m_oNumericDisplayParameters.BackendMeasurementType,
                                m_oNumericDisplayParameters.DisplayMeasurementType,
                                oWGQT.oD.ConvertUOM,
                                m_oNumericDisplayParameters.FractionTolerance,
                                answer.DisplayName);
                            propAnswer.ID = answer.ID;
                            oAttr.Values.Add(propAnswer);
                        }
                    }

                    // Gray is asked for only when the config allows it and the row ended up
                    // locked, including rows locked by the tip-to-tip type.
                    oAttr.BackGroundColor = CommonFunctions.GetBackgroundColorForStopType(oWGQT.oD.StopType, oWG.ParadigmPlusAppConfig.UseGrayBackgroundForLockedFields && oAttr.Locked);

                    if (AppConfig.MeasurementsUseFixedPositions && oWGQT.oD.Attribute == ParadigmPlus.BusinessLogic.Attributes.Measurement)
                    {
                        // FixedPositionNumber is zero-based and the panel index is one-based. For
                        // example, position 0 becomes index 1.
                        oAttr.Index = oWGQT.oD.FixedPositionNumber + 1;                
                    }

                    propControl1.AddCategoryAttribute(gCategoryID, ref oAttr);
                    break;
                case QuestionTypes.FreeNumeric:
                    {
                        // This exact sentinel value shows the "answers differ" label in place of a
                        // number. The exact float comparison relies on the sentinel being stored
                        // unchanged.
                        if (oWGQT.oD.Value == -666.666f)
                        {
                            s = m_sMixedAnswerLabel;
                        }
                        else if (oWGQT.oD.Value == -1f)
                        {
                            s = String.Empty;
                        }
                        else
                        {
                            s = GeneralMath.DoFrontEndConversion(
                                    m_oNumericDisplayParameters.ConvertMeasurementValues,
                                    m_oNumericDisplayParameters.BackendMeasurementType,
                                    m_oNumericDisplayParameters.DisplayMeasurementType,
                                    oWGQT.oD.ConvertUOM,
                                    m_oNumericDisplayParameters.FractionTolerance,
                                    oWGQT.oD.Value);
                        }

                        oAttr = new PropAttributeItem(oWGQT.oD.DisplayName, s);

                        oAttr.Type = PropAttributeType.EditText;
                        oAttr.Tag = oWGQT;

                        if (oWGQT.oD.InfoLinkDefined() && oWGQT.oD.InfoLinkIconDefined())
                        {
                            oAttr.InfoLinkURL = oWGQT.oD.InfoLinkURL;
                            oAttr.InfoLinkIcon = oIDA.ConfiguratorImagesPath + "\\" + oWGQT.oD.InfoLinkIconURL;
                        }

                        // Alternate Values Support
                        if (oWG.ParadigmPlusAppConfig.AlternateValuesEnabled)
                        {
                            oAttr.AlternateAttributeValue = this.oWG.LibraryObject.GetWindowGroupDimensionAttributeValue(oAttr.Attribute, this.oWG, oWGQT.oD);
                        }

                        // Alternate Attributes Support
                        if (oWG.ParadigmPlusAppConfig.AlternateValuesEnabled)
                        {
                            List<PropAttributeItem> lAlternateAttributes = new List<PropAttributeItem>();
                            foreach (ParadigmPlus.AdditionalAttribute addAttr in this.oWG.LibraryObject.GetWindowGroupDimensionAdditionalAttributes(this.oWG, oWGQT.oD))
                            {
                                lAlternateAttributes.Add(new PropAttributeItem(addAttr.Name, addAttr.Value));
                            }
                            oAttr.AlternateAttributes = lAlternateAttributes.ToArray();
                        }

                        // We want tip to tips to always show whether we are locked or not
                        // to allow new dimensions to be added, we use the locked dim in oWG, and 
                        // determine the approriate method (#615,627)
                        if (oWG.TipToTipType == TipToTipTypes.Warehouse ||
                            oWG.TipToTipType == TipToTipTypes.Vinyl ||
                            oWG.TipToTipType == TipToTipTypes.SCR ||
                            oWG.TipToTipType == TipToTipTypes.IWM ||
                            oWG.TipToTipType == TipToTipTypes.PWM)
                        {
                            oAttr.Locked = true;
                        }
                        else
                        {
                            oAttr.Locked = oWGQT.oD.Locked;
                        }
                        // super hack to allow multiple MFTAs under the same question
                        // this will evenly space them, be carefull! should think about another way to do this!!!!
                        if (!m_lUsedDimensionIDs.Contains(oWGQT.oD.DimensionID))
                        {
                            oAttr.ID = oWGQT.oD.DimensionID;
                            m_lUsedDimensionIDs.Add(oWGQT.oD.DimensionID); // We add it the ID here so that MFTAs dont have the same ID
                        }

                        oAttr.BackGroundColor = CommonFunctions.GetBackgroundColorForStopType(oWGQT.oD.StopType, oWG.ParadigmPlusAppConfig.UseGrayBackgroundForLockedFields && oAttr.Locked);

                        if (AppConfig.MeasurementsUseFixedPositions && oWGQT.oD.Attribute == ParadigmPlus.BusinessLogic.Attributes.Measurement)
                        {
                            // Must be one-based because used with properties panel
                            oAttr.Index = oWGQT.oD.FixedPositionNumber + 1;
                        }

                        propControl1.AddCategoryAttribute(gCategoryID, ref oAttr);
                    }
                    break;
            }
        }

        /// <summary>
        /// Add a dimension and its dimension values as property control elements to the 
        /// specified category using the specified window group question tag to set
        /// relevant properties.  This overload of AddDimension handles Tip to Tip dimensions.
        /// </summary>
        /// <param name="gCategoryID">The category to add the dimension to</param>
        /// <param name="oWGQT">Information about the window group type</param>
        private void AddTipToTipDimension(System.Guid gCategoryID, WindowGroupQuestionTag oWGQT)
        {
            PropAttributeItem oAttr = null;
            string s;

            switch (oWGQT.oD.QuestionType)
            {
                case QuestionTypes.MultiChoiceNumeric:
                    // question name & current answer display name          
                    if (oWGQT.oD.CurrentAnswer == null)
                    {
                        s = String.Empty;
                    }
                    else
                    {
                        s = GeneralMath.DoFrontEndConversion(
                                m_oNumericDisplayParameters.ConvertMeasurementValues,
                                m_oNumericDisplayParameters.BackendMeasurementType,
                                m_oNumericDisplayParameters.DisplayMeasurementType,
                                oWGQT.oD.ConvertUOM,
                                m_oNumericDisplayParameters.FractionTolerance,
                                oWGQT.oD.CurrentAnswer.DisplayName);
                    }
                    oAttr = new PropAttributeItem(oWGQT.oD.DisplayName, s);
                    oAttr.Type = PropAttributeType.DropList;
                    oAttr.Tag = oWGQT;
                    // Tip-to-tip rows keep their own Locked flag and are not locked by the type.
                    // Their DimensionID is assigned directly, without the shared-ID check.
                    // Display-only rows therefore all carry Guid.Empty.
                    oAttr.Locked = oWGQT.oD.Locked;
                    oAttr.ID = oWGQT.oD.DimensionID;

                    if (oWGQT.oD.InfoLinkDefined() && oWGQT.oD.InfoLinkIconDefined())
                    {
                        oAttr.InfoLinkURL = oWGQT.oD.InfoLinkURL;
                        oAttr.InfoLinkIcon = oIDA.ConfiguratorImagesPath + "\\" + oWGQT.oD.InfoLinkIconURL;
                    }

                    // Alternate Values Support
                    if (oWG.ParadigmPlusAppConfig.AlternateValuesEnabled)
                    {
                        oAttr.AlternateAttributeValue = this.oWG.LibraryObject.GetWindowGroupDimensionAttributeValue(oAttr.Attribute, this.oWG, oWGQT.oD);
                    }

                    // Alternate Attributes Support
                    if (oWG.ParadigmPlusAppConfig.AlternateValuesEnabled)
                    {
                        List<PropAttributeItem> lAlternateAttributes = new List<PropAttributeItem>();
                        foreach (ParadigmPlus.AdditionalAttribute addAttr in this.oWG.LibraryObject.GetWindowGroupDimensionAdditionalAttributes(this.oWG, oWGQT.oD))
                        {
                            lAlternateAttributes.Add(new PropAttributeItem(addAttr.Name, addAttr.Value));
                        }
                        oAttr.AlternateAttributes = lAlternateAttributes.ToArray();
                    }

                    foreach (Answer answer in oWGQT.oD.Answers)
                    {
                        // #563 Answer visibility...only use visible answers.
                        if (answer.Visible)
                        {
                            PropListAnswer propAnswer = new PropListAnswer();
                            propAnswer.DisplayName = GeneralMath.DoFrontEndConversion(
                                m_oNumericDisplayParameters.ConvertMeasurementValues,
                                m_oNumericDisplayParameters.BackendMeasurementType,
                                m_oNumericDisplayParameters.DisplayMeasurementType,
                                oWGQT.oD.ConvertUOM,
                                m_oNumericDisplayParameters.FractionTolerance,
                                answer.DisplayName);
                            propAnswer.ID = answer.ID;
                            oAttr.Values.Add(propAnswer);
                        }
                    }

                    if (AppConfig.MeasurementsUseFixedPositions && oWGQT.oD.Attribute == ParadigmPlus.BusinessLogic.Attributes.Measurement)
                    {
                        oAttr.Index = oWGQT.oD.FixedPositionNumber + 1;
                    }

                    propControl1.AddCategoryAttribute(gCategoryID, ref oAttr);

                    break;
                case QuestionTypes.FreeNumeric:
                    {
                        // Only -1 is treated as blank here. The mixed-answer sentinel is not
                        // checked for tip-to-tip rows.
                        if (oWGQT.oD.Value == -1f)
                        {
                            s = String.Empty;
                        }
                        else
                        {
                            s = GeneralMath.DoFrontEndConversion(
                                    m_oNumericDisplayParameters.ConvertMeasurementValues,
                                    m_oNumericDisplayParameters.BackendMeasurementType,
                                    m_oNumericDisplayParameters.DisplayMeasurementType,
                                    oWGQT.oD.ConvertUOM,
                                    m_oNumericDisplayParameters.FractionTolerance,
                                    oWGQT.oD.Value);
                        }

                        oAttr = new PropAttributeItem(oWGQT.oD.DisplayName, s);

                        oAttr.Type = PropAttributeType.EditText;
                        oAttr.Tag = oWGQT;
                        oAttr.Locked = oWGQT.oD.Locked;
                        oAttr.ID = oWGQT.oD.DimensionID;

                        if (oWGQT.oD.InfoLinkDefined() && oWGQT.oD.InfoLinkIconDefined())
                        {
                            oAttr.InfoLinkURL = oWGQT.oD.InfoLinkURL;
                            oAttr.InfoLinkIcon = oIDA.ConfiguratorImagesPath + "\\" + oWGQT.oD.InfoLinkIconURL;
                        }

                        // Alternate Values Support
                        if (oWG.ParadigmPlusAppConfig.AlternateValuesEnabled)
                        {
                            oAttr.AlternateAttributeValue = this.oWG.LibraryObject.GetWindowGroupDimensionAttributeValue(oAttr.Attribute, this.oWG, oWGQT.oD);
                        }

                        // Alternate Attributes Support
                        if (oWG.ParadigmPlusAppConfig.AlternateValuesEnabled)
                        {
                            List<PropAttributeItem> lAlternateAttributes = new List<PropAttributeItem>();
                            foreach (ParadigmPlus.AdditionalAttribute addAttr in this.oWG.LibraryObject.GetWindowGroupDimensionAdditionalAttributes(this.oWG, oWGQT.oD))
                            {
                                lAlternateAttributes.Add(new PropAttributeItem(addAttr.Name, addAttr.Value));
                            }
                            oAttr.AlternateAttributes = lAlternateAttributes.ToArray();
                        }

                        if (AppConfig.MeasurementsUseFixedPositions && oWGQT.oD.Attribute == ParadigmPlus.BusinessLogic.Attributes.Measurement)
                        {
                            oAttr.Index = oWGQT.oD.FixedPositionNumber + 1;
                        }

                        propControl1.AddCategoryAttribute(gCategoryID, ref oAttr);
                    }
                    break;
            }
        }

        /// <summary>
        /// Collects, depth first, every subunit under the group whose SubUnitShownSeparate flag is
        /// set. The search goes through subunits that are not flagged. A null group gives an empty
        /// list.
        /// </summary>
        private WindowList GetSubunitsForCommon(AWindowGroup SourceWindowGroup)
        {
            WindowList wlRet = new WindowList();
            if (SourceWindowGroup != null)
            {
                foreach (AWindow aWindow in SourceWindowGroup.SubUnits)
                {
                    if (aWindow.SubUnitShownSeparate)
                    {
                        wlRet.Add(aWindow);
                    }
                    wlRet.AddRange(GetSubunitsForCommon(aWindow));
                }
            }
            return wlRet;
        }

        private WindowList GetSubunitsForCommon(AWindow window)
        {
            WindowList wlRet = new WindowList();
            if (window != null)
            {
                foreach (AWindow aWindow in window.SubUnits)
                {
                    if (aWindow.SubUnitShownSeparate)
                    {
                        wlRet.Add(aWindow);
                    }
                    wlRet.AddRange(GetSubunitsForCommon(aWindow));
                }
            }
            return wlRet;
        }
        #endregion

        #region Overrides

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #endregion

        #region Component Designer generated code


        /// <summary>
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(WindowGroupControlB));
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
            // WindowGroupControlB
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.propControl1);
            this.Name = "WindowGroupControlB";
            this.ResumeLayout(false);
        }

        #endregion

        private void OnPropChanged(object o, DorroTo.PropControl.PropChangeEventArgs e)
        {
            // Edits that arrive while the control is being disposed are ignored.
            if (!this.Disposing)
            {
                PropAttributeItem attr = e.Attribute;
                // An edit with no answer does nothing: no business rules run, no event is raised
                // and no timing is recorded.
                if (e.Answer == null)
                {
                    return;
                }
                // track the time -- not the performance of this method, but the entire time to
                // finish the question -- from the question's response to the prop ans...
                DateTime startDateTime;
                DateTime endDateTime;
                Cursor oCursor = Cursor.Current;
                Cursor.Current = Cursors.WaitCursor;
                startDateTime = DateTime.Now; //Your start time

                // Every attribute added by this control carries a WindowGroupQuestionTag, which
                // makes this unboxing cast valid.
                WindowGroupQuestionTag wgqt = (WindowGroupQuestionTag)attr.Tag;

                DimensionList ldTipToTipDimensions = new DimensionList();
                // All TipToTipDimension rows across all categories are passed along with the edit,
                // so the business rules see the whole active tip-to-tip set and not only the row
                // that changed.
                foreach (PropCategoryItem propCategory in this.propControl1.Categories)
                {
                    foreach (PropAttributeItem propAttribute in propCategory.AttributePropItems)
                    {
                        WindowGroupQuestionTag wgqtTip = (WindowGroupQuestionTag)propAttribute.Tag;
                        if (wgqtTip.eType == ParadigmPlus.BusinessLogic.WindowGroupQuestionEnum.TipToTipDimension)
                        {
                            ldTipToTipDimensions.Add(wgqtTip.oD);
                        }
                    }
                }

                WindowGroupPropChangedParams oWGPCParams = new WindowGroupPropChangedParams(wgqt.oD, ParadigmPlus.UI.PropControlHelper.GetPropChangedAnswer(e), wgqt.eType, this.oWG, ldTipToTipDimensions);

                // The wait cursor is restored even if the business rules throw. In that case the
                // exception still propagates, and no event or timing follows.
                try
                {
                    ParadigmPlus.BusinessLogic.BusinessLogicQandA.WindowGroupPropChanged(oWGPCParams, m_oNumericDisplayParameters, AnsweredBy.Auto);
                }
                finally
                {
                    Cursor.Current = oCursor;
                }

                // By default the timing ends right after the business rules. When
                // TimeBusinessLogicOnlyForPerformanceData is off, the end is taken again after
                // PropertyChanged handlers have run, so their work is included.
                endDateTime = DateTime.Now;
                // Subscribers are told only when the business rules set TriggerChange.
                if (oWGPCParams.TriggerChange && PropertyChanged != null)
                    PropertyChanged();

                // A record is written only for a triggered change with a defined operation, and
                // only when performance recording is on and a recorder object exists.
                if (oWGPCParams.TriggerChange && oWGPCParams.Operation != TimedInfoOperation.Undefined)
                {
                    if (this.m_oConfigApp != null &&
                        !this.m_oConfigApp.AppConfig.TimeBusinessLogicOnlyForPerformanceData)
                    {
                        endDateTime = DateTime.Now;
                    }

                    if (this.m_oConfigApp != null &&
                        m_oConfigApp.RecordPerformanceData &&
                        AddPerformanceDataStatic.AddPerformanceDataObject != null)
                        AddPerformanceDataStatic.AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed
                            (
                                startDateTime,
                                endDateTime,
                                oWGPCParams.Operation,
                                true /* because we're a window...and windows are responsible for height and width change etc...*/,
                                ConfiguratorTypes.WindowAndDoor /* ditto */,
                                string.Empty,
                                this.m_oConfigApp.ConfiguratorSessionID,
                                false /* not normally the cause of a change */,
                                this.oWG.DataAccess.CurrentBrandID
                            );
                }
            }
        }

        private float ParseFreeNumeric(string sAnswer, bool UOMConversion)
        {
            return CommonFunctions.ParseFreeNumeric(
                sAnswer,
                UOMConversion,
                m_oNumericDisplayParameters.ConvertMeasurementValues,
                m_oNumericDisplayParameters.DisplayMeasurementType,
                m_oNumericDisplayParameters.BackendMeasurementType);
        }

        #region Event Handlers
        private void propControl1_PropInfoLinkClicked(string InfoLinkURL)
        {
            ParadigmPlus.UI.InfoLinkViewerForm.LaunchInfoLinkViewerForm(
                InfoLinkURL,
                AppConfig,
                this.ParentForm,
                this.ParentForm.Icon,
                oIDA.ConfiguratorImagesPath, null);
        }
        #endregion
    }
}
