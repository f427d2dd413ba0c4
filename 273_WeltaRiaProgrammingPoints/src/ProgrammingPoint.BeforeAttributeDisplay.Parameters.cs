using System;
using System.Collections.Generic;

using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Class that is used as a proxy for wrapping parameter getter/setter methods of the <see cref="IAttributeDisplay"/> form in order to minimize the number of changes
    /// required for fixing ticket# 96074.
    /// </summary>
    public class BeforeAttributeDisplayParams
    {
        /// <summary>
        /// This is the backing field for AllowEditLineItem. The constructor does not set it, so it
        /// starts false.
        /// </summary>
        private bool m_bAllowEditLineItem;

        /// <summary>
        /// Gets/sets the icon of the <see cref="IAttributeDisplay"/> form
        /// </summary>
        public System.Drawing.Icon Icon { get; set; }

        /// <summary>
        /// Gets/sets the <see cref="clsQuotation"/> object
        /// </summary>
        public clsQuotation Quote { get; set; }

        /// <summary>
        /// Gets/sets the <see cref="ApplicationObject.clsApplicationObject"/> object
        /// </summary>
        public clsApplicationObject AppObject { get; set; }

        /// <summary>
        /// Gets/sets a flag indicating whether to display the attributes or the captions
        /// </summary>
        public bool GetAll { get; set; }

        /// <summary>
        /// Gets/sets a flag indicating whether to display the non-visible Attributes
        /// </summary>
        public bool ShowNonVisible { get; set; }
        
        /// <summary>
        /// Gets/sets the <see cref="AttributeDisplayData"/> object
        /// </summary>
        public AttributeDisplayData Attribute { get; set; }

        /// <summary>
        /// Gets/sets the <see cref="AttributeDisplayConfig"/> object
        /// </summary>
        public AttributeDisplayConfig Config { get; set; }

        /// <summary>
        /// Gets/sets the flag indicating if the LineItem need to be allowed to be edited
        /// </summary>
        public bool AllowEditLineItem
        {
            // This accessor only reads the field. Validation added here would apply to every hook
            // that reads the flag.
            get { return m_bAllowEditLineItem; }
            // The setter has no side effect; it only stores the value.
            set { m_bAllowEditLineItem = value; }
        }

        /// <summary>
        /// Gets/sets the List of inconsitency columns
        /// </summary>
        public List<string> AlInconsistencCols { get; set; }

        /// <summary>
        /// Gets/sets the flag indicating whether this is a terminal server solution where application folder is shared
        /// </summary>
        public bool SharedAppFolderForTerminalServices { get; set; }

        /// <summary>
        /// Gets/sets the flag indicating whether need to process preferences
        /// </summary>
        public bool ProcessPreferences { get; set; }

        /// <summary>
        /// Gets/sets the flag indicating sign off mode
        /// </summary>
        public bool SignOffMode { get; set; }

        /// <summary>
        /// Gets/sets the flag to indicating whether the Attributes display of Package01 should be shown
        /// </summary>
        public bool ShowAttributeDisplay { get; set; }

        /// <summary>
        /// Constructor for the <see cref="BeforeAttributeDisplayParams"/> class
        /// </summary>
        /// <param name="icon"></param>
        /// <param name="quote"></param>
        /// <param name="appObject"></param>
        /// <param name="getAll"></param>
        /// <param name="showNonVisible"></param>
        /// <param name="attribute"></param>
        /// <param name="config"></param>
        /// <param name="alInconsistencCols"></param>
        /// <param name="sharedAppFolderForTerminalServices"></param>
        /// <param name="processPreferences"></param>
        /// <param name="signOffMode"></param>
        public BeforeAttributeDisplayParams
            (System.Drawing.Icon icon, clsQuotation quote, clsApplicationObject appObject, bool getAll, bool showNonVisible, AttributeDisplayData attribute,
            AttributeDisplayConfig config, List<string> alInconsistencCols,
            bool sharedAppFolderForTerminalServices, bool processPreferences, bool signOffMode)
        {
            // Every argument is stored as passed. Reference arguments are shared, not copied, so a
            // hook that changes them changes the caller's objects.
            this.Icon = icon;
            this.Quote = quote;
            this.AppObject = appObject;
            this.GetAll = getAll;
            this.ShowNonVisible = showNonVisible;
            this.Attribute = attribute;
            this.Config = config;
            // The list is shared with the caller, so inconsistency columns a hook adds are visible
            // to the caller.
            this.AlInconsistencCols = alInconsistencCols;
            this.SharedAppFolderForTerminalServices = sharedAppFolderForTerminalServices;
            this.ProcessPreferences = processPreferences;
            // AllowEditLineItem and ShowAttributeDisplay are not constructor parameters, so both
            // start false until set.
            this.SignOffMode = signOffMode;
        }
    }

    /// <summary>
    /// Class that is used as a proxy for wrapping the <see cref="IAttributeDisplay"/> object in order to minimize the number of changes
    /// required for fixing ticket# 96074.
    /// </summary>
    public class BeforeAttributeDisplayFormInfo
    {
        /// <summary>
        /// This is the backing field for the IAttributeDisplay property. The property's getter and
        /// setter do nothing else.
        /// </summary>
        private IAttributeDisplay m_oIAtrributeDisplay;

        /// <summary>
        /// Gets/sets the IAttributeDisplay object.
        /// </summary>
        public IAttributeDisplay IAttributeDisplay
        {
            get { return m_oIAtrributeDisplay; }
            set { m_oIAtrributeDisplay = value; }
        }

        /// <summary>
        /// Constructor for the <see cref="BeforeAttributeDisplayFormInfo"/> class
        /// </summary>
        /// <param name="IAttributeDisplay"></param>
        public BeforeAttributeDisplayFormInfo(IAttributeDisplay IAttributeDisplay)
        {
            // The constructor assigns the field directly, not the property, so any logic later
            // added to the setter does not run here.
            m_oIAtrributeDisplay = IAttributeDisplay;
        }
    }
}
