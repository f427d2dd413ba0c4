using System;
using System.Collections;
using ZALDETIA.CommonLibrary;
using ZALDETIA.User;
using DorroTo.RenderControl;
using DorroTo.RenderControl.Primes;
using WeltaRia.Data;

namespace WeltaRia
{
    /// <summary>
    /// Contract for a mulled window group. As a MarshalByRefObject it is passed to other AppDomains
    /// by reference through .NET Remoting, so member calls may cross domains.
    /// </summary>
    public abstract class AMullWindowGroup : MarshalByRefObject, IDisposable
    {
        //Quote Order Ship Dates
        public abstract DateTime StartQuoteDate
        {
            get;
        }
        public abstract DateTime StartOrderDate
        {
            get;
        }
        public abstract DateTime StartShipDate
        {
            get;
        }
        public abstract DateTime StopQuoteDate
        {
            get;
        }
        public abstract DateTime StopOrderDate
        {
            get;
        }
        public abstract DateTime StopShipDate
        {
            get;
        }
        public abstract ArrayList GetPrimeContainers();
        public abstract ArrayList GetPrimeContainers(DrawingSection ds);
        public abstract bool UnableToDrawMe();

        //Mullion Window Group Specific
        #region ARULES FUNCTIONS
        public abstract MullWindowGroupList Children
        {
            get;
            set;
        }
        #endregion

        //Paradigm Performance Counter List
        #region Paradigm Performance List
        public abstract ParadigmPerformanceList paradigmPerformanceList
        {
            get;
            set;
        }
        #endregion

        public abstract bool PricingRan
        {
            get;
            set;
        }
        //Other Methods
        public abstract void CalcAllLimitationsRunPK(bool Recursive, bool CalculateWindowSetLimitations);

        public abstract ArrayList CalcAllLimitations(bool AddWindowLimitations, bool RunPKCalculations);

        public abstract ArrayList CalcAllLimitations(bool AddWindowLimitations);

        public abstract void GenerateBOM();

        public abstract String UserSecurityXML
        {
            get;
            set;
        }

        public abstract System.Collections.ArrayList CalculateRoutings();

        //Public Variables

        public abstract MIREVELLibrary LibraryObject
        {
            get;
            set;
        }
        public abstract AWindowGroup ParentWindowGroup
        {
            get;
            set;
        }

        public abstract MullList Mulls
        {
            get;
            set;
        }

        public abstract MIREVELCommon CommonDLL
        {
            get;
            set;
        }

        public abstract MIREVELWrapping WrappingDLL
        {
            get;
            set;
        }

        public abstract ConfigNameValue ConfigNameValues
        {
            get;
            set;
        }

        public abstract ZALDETIA.User.clsUser UserObject
        {
            get;
            set;
        }

        public abstract void CalculateLeadTime();

        public abstract int LeadTime
        {
            get;
            set;
        }

        /// <summary>
        /// This is the property for getting LeadTime for Purchasing team 
        /// Please see the FogBCS-458 for details
        /// </summary>
        public abstract int PurchasingLeadTime
        {
            get;
        }

        public abstract IDataAccess DataAccess
        {
            get;
            set;
        }

        /// <summary>
        /// A null lease means the remoting infrastructure never expires this object; it lives until
        /// it is disconnected or its AppDomain unloads.
        /// </summary>
        public override object InitializeLifetimeService()
        {
            return null; // Keep this object alive forever
        }

        /// <summary>
        /// Empty: a using block or a Dispose call releases nothing and leaves the group usable.
        /// </summary>
        public void Dispose()
        {
            // This will never get called and exists solely to 
            // kill the compiler warning that Dispose should be implemented
            // by a class with IDisposable, when this class is merely an
            // interface definition.
        }

        #region Interface specific members
        public abstract Guid ID
        {
            get;
            set;
        }

        //Public properties
        //These are the WindowGroup specific properties that should used until window set conversionis complete
        //These are the reason we should not have a IWindowgroup interface, since the windowgroup and windowset are different and have different requirements
        public abstract int LineNumber
        {
            get;
            set;
        }
        public abstract WindowList Windows
        {
            get;
            set;
        }
        public abstract double StartX
        {
            get;
            set;
        }
        public abstract double StartY
        {
            get;
            set;
        }
        public abstract double EndX
        {
            get;
            set;
        }
        public abstract double EndY
        {
            get;
            set;
        }
        public abstract WindowTypes Shape
        {
            get;
            set;
        }

        //These are the properties that were moved from Common
        public abstract int WrapID
        {
            get;
            set;
        }
        #endregion

        #region Managed Accessory Properties

        public abstract bool IsManagedAccessory
        {
            get;
            set;
        }

        public abstract String ManagedAccessoryCode
        {
            get;
            set;
        }


        public abstract bool NeedsCustomColor
        {
            get;
            set;
        }

        public abstract String CustomColorType
        {
            get;
            set;
        }

        #endregion

        public abstract ThroughMullOrientation ThroughMulls
        {
            get;
            set;
        }

        /// <summary>
        /// Indicates if an Engineering Special Order has been approved.
        /// When true it will prevent repricing of special order engineering.
        /// Currently only CurtainWall sets this value in ValidateNativeSpecialOrders rule.
        /// </summary>
        public abstract Boolean OnceSpecialOrderApproved { get; set; }

    }
}
