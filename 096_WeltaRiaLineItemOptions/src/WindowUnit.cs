/*
 * Holds one window's quote details: its number, window set number and ID, the numbers of the
 * windows on each side, product type, series, description, location, window type and facing, start
 * X, width, height, owning line item, sub-unit number, count, type and name, and window set
 * display and backend names. WindowUnitList is a plain list of these records. Every member is an
 * unchecked get/set property, so any ordering, grouping or numbering of units is done by whoever
 * fills and reads the list.
 */
using System;

namespace WeltaRia.LineItemOptions
{
    /**************************************************/
    /* Data class for storing quote details needed
    /* by ProcessSubUnitNumber
    /**************************************************/
    public class WindowUnit
    {
        #region Private Data
        private int m_iWindowNumber = 0;
        private int m_iWindowSetNumber = 0;
        private int m_iWindowSetID = 0;
        /// <summary>
        /// String fields start as empty strings rather than null, so they can be compared or
        /// concatenated without a null check; the auto-properties VisualIndicator,
        /// WindowsetDisplayName and WindowsetBackendName have no initializer and start as null.
        /// </summary>
        private string m_sProductType = "";
        private string m_sSeriesID = "";
        private string m_sShortDescription = "";
        private string m_sWindowLocation = "";
        private string m_sWindowType = "";
        private string m_sFacing = "";
        /// <summary>
        /// Neighbour window numbers default to zero, the same default MullData uses for its top,
        /// bottom, left and right window numbers, so an unassigned side reads 0.
        /// </summary>
        private int m_iLeftWindow = 0;
        private int m_iRightWindow = 0;
        private int m_iTopWindow = 0;
        private int m_iBottomWindow = 0;
        /// <summary>
        /// Only a horizontal start is stored; there is no start Y here, unlike GlassData, which
        /// keeps start and end on both axes.
        /// </summary>
        private double m_dStartX = 0;
        private double m_dWidth = 0.0;
        /// <summary>
        /// Starts as Guid.Empty until assigned; it has the same Guid type as LineItemID on
        /// WindowLineItem and WindowSetLineItem.
        /// </summary>
        private Guid m_gLineItemID = System.Guid.Empty;
        private double m_dHeight = 0.0;
        /// <summary>
        /// SubUnitNumber alone starts at -1 rather than 0, so a unit never given a sub-unit number
        /// can be told apart from one numbered 0.
        /// </summary>
        private int m_iSubUnitNumber = -1;
        /// <summary>
        /// NumberOfUnits, SubUnitType and SubUnitName start at zero and empty, so only
        /// SubUnitNumber carries a distinct not-set value.
        /// </summary>
        private int m_iNumberOfUnits = 0;
        private string m_sSubUnitType = "";
        private string m_sSubUnitName = "";
        #endregion

        #region Public Instance Properties
        public int WindowNumber
        {
            get
            {
                return m_iWindowNumber;
            }
            set
            {
                m_iWindowNumber = value;
            }
        }

        // Visual Indicator
        public string VisualIndicator { get; set; }

        public int WindowSetNumber
        {
            get
            {
                return m_iWindowSetNumber;
            }
            set
            {
                m_iWindowSetNumber = value;
            }
        }

        /// <summary>
        /// WindowSetID here is an int, while WindowSetLineItem keys window sets by Guid.
        /// </summary>
        public int WindowSetID
        {
            get
            {
                return m_iWindowSetID;
            }
            set
            {
                m_iWindowSetID = value;
            }
        }

        /// <summary>
        /// Left, right, top and bottom hold window numbers rather than object references, so
        /// resolving a neighbour needs a lookup by WindowNumber.
        /// </summary>
        public int LeftWindow
        {
            get
            {
                return m_iLeftWindow;
            }
            set
            {
                m_iLeftWindow = value;
            }
        }

        public int RightWindow
        {
            get
            {
                return m_iRightWindow;
            }
            set
            {
                m_iRightWindow = value;
            }
        }

        public int TopWindow
        {
            get
            {
                return m_iTopWindow;
            }
            set
            {
                m_iTopWindow = value;
            }
        }

        public int BottomWindow
        {
            get
            {
                return m_iBottomWindow;
            }
            set
            {
                m_iBottomWindow = value;
            }
        }

        public double StartX
        {
            get
            {
                return m_dStartX;
            }
            set
            {
                m_dStartX = value;
            }
        }

        public double Width
        {
            get
            {
                return m_dWidth;
            }
            set
            {
                m_dWidth = value;
            }
        }

        public Guid LineItemID
        {
            get
            {
                return m_gLineItemID;
            }
            set
            {
                m_gLineItemID = value;
            }
        }

        public string ProductType
        {
            get
            {
                return m_sProductType;
            }
            set
            {
                m_sProductType = value;
            }
        }

        public string SeriesID
        {
            get
            {
                return m_sSeriesID;
            }
            set
            {
                m_sSeriesID = value;
            }
        }

        public string ShortDescription
        {
            get
            {
                return m_sShortDescription;
            }
            set
            {
                m_sShortDescription = value;
            }
        }

        public string WindowLocation
        {
            get
            {
                return m_sWindowLocation;
            }
            set
            {
                m_sWindowLocation = value;
            }
        }

        public string WindowType
        {
            get
            {
                return m_sWindowType;
            }
            set
            {
                m_sWindowType = value;
            }
        }

        public string Facing
        {
            get
            {
                return m_sFacing;
            }
            set
            {
                m_sFacing = value;
            }
        }

        public double Height
        {
            get
            {
                return m_dHeight;
            }
            set
            {
                m_dHeight = value;
            }
        }

        public int SubUnitNumber
        {
            get
            {
                return m_iSubUnitNumber;
            }
            set
            {
                m_iSubUnitNumber = value;
            }
        }

        public int NumberOfUnits
        {
            get
            {
                return m_iNumberOfUnits;
            }
            set
            {
                m_iNumberOfUnits = value;
            }
        }

        public string SubUnitType
        {
            get
            {
                return m_sSubUnitType;
            }
            set
            {
                m_sSubUnitType = value;
            }
        }

        public string SubUnitName
        {
            get
            {
                return m_sSubUnitName;
            }
            set
            {
                m_sSubUnitName = value;
            }
        }

        // Windowset Display Name and Windowset Backend Name needed fields
        public string WindowsetDisplayName { get; set; }
        /// <summary>
        /// Both window set names are unchecked auto-properties; nothing in this class ties them to
        /// WindowSetNumber or WindowSetID.
        /// </summary>
        public string WindowsetBackendName { get; set; }

        #endregion
    }

    /**************************************************/
    /* Collection class for storing quote details needed
    /* by ProcessSubUnitNumber
    /**************************************************/
    public class WindowUnitList : System.Collections.Generic.List<WindowUnit>
    {
    }
}
