/*
 * Describes one window template by its identity fields and carries data loaded for it later. The
 * identity fields are series ID, product type, base product type, shape, product configuration,
 * sub unit type and an order-free list of split sub unit types. The loaded data is window IDs,
 * window set IDs, windows to remove, a sub unit window ID, backend names and display names. Every
 * constructor ends in the seven-argument one; the copy constructors take the identity fields from
 * an existing combo, replace one or two of them and start the loaded data over. Getters for loaded
 * data throw until Loaded is set to true, so callers fill the values through the setters and then
 * set Loaded. Equality and hashing use only the identity fields and the split list, while
 * SameWindows compares the loaded window data.
 */
using System;
using System.Collections.Generic;

namespace WeltaRia
{
    public class WindowTemplateCombo
    {
        public const int SERIESID_NOTSPECIFIED = 0;

        /// <summary>
        /// Starting value of the sub unit window ID until one is set.
        /// </summary>
        public const int SUBUNITWID_NOTSPECIFIED = -1;

        private int m_iSeriesID = 0;
        private ProductTypes m_iBasePType;
        private ProductTypes m_iPType;
        private WindowTypes m_iShape;
        private ProductConfigurations m_iPConf;
        private SubUnitTypes m_iSubUnitType;
        private bool m_IsSubUnit;
        /// <summary>
        /// Null means the short description has not been built yet; the ShortDescription getter
        /// builds it on first read.
        /// </summary>
        private string m_sShortDesc = null;
        private string m_sSeriesBackendName = null;

        private List<int> m_lWIDs = null;   // list of window IDs
        private List<int> m_lWSIDs = null;   // list of window set IDs
        /// <summary>
        /// Gate for the loaded-data getters. It is false after every constructor, and only the
        /// Loaded setter changes it.
        /// </summary>
        private bool m_Loaded;

        private List<SubUnitTypes> m_lSplitList;   // list of sub unit types in counter-clockwise direction
        private List<int> m_lRemoveWIDs; // list of windows to remove from the project


        /// <summary>
        /// Window ID that SameWindows compares; it starts at SUBUNITWID_NOTSPECIFIED.
        /// </summary>
        private int m_iSubUnitWID;

        private string m_sProfileSeriesBackendName = string.Empty;
        private string m_sSeriesImagePath = string.Empty;

        private string seriesDisplayName;
        private string productTypeDisplayName;
        private string productConfigurationDisplayName;
        private string shapeDisplayName;
        private string baseProductTypeDisplayName;
        
        public WindowTemplateCombo( int SeriesID, ProductTypes PType, 
                                    WindowTypes Shape, ProductTypes BasePType,
                                    ProductConfigurations PConfig) : this(SeriesID, PType, Shape, BasePType, PConfig, SubUnitTypes.NotSpecified, null)
        {
            // Do nothing
        }

        public WindowTemplateCombo(int seriesID, ProductTypes pType, 
                                    WindowTypes shape, ProductTypes basePType,
                                    ProductConfigurations pConfig, List<SubUnitTypes> splitList) : this(seriesID, pType, shape, basePType, pConfig, SubUnitTypes.NotSpecified, splitList)
        {
            // Do nothing
        }

        public WindowTemplateCombo( int seriesId, ProductTypes pType,
                                    WindowTypes shape, ProductTypes basePType,
                                    ProductConfigurations pConfig, SubUnitTypes suType) : this(seriesId, pType, shape, basePType, pConfig, suType, null)
        {
            // Do nothing
        }

        public WindowTemplateCombo(int seriesId, ProductTypes pType,
                                    WindowTypes shape, ProductTypes basePType,
                                    ProductConfigurations pConfig,  SubUnitTypes suType, List<SubUnitTypes> splitList) 
        {
            m_iSeriesID = seriesId;
            m_iPType = pType;
            m_iShape = shape;
            m_iBasePType = basePType;
            m_iPConf = pConfig;
            m_iSubUnitType = suType;
            // The window ID lists start empty, so once Loaded is set they can be read even if
            // nothing was assigned.
            m_lWIDs = new List<int>(6);   // list of window IDs
            m_lWSIDs = new List<int>(6); // list of window set IDs
            m_lRemoveWIDs = new List<int>();
            m_iSubUnitWID = WindowTemplateCombo.SUBUNITWID_NOTSPECIFIED;
            m_Loaded = false;
            // IsSubUnit is derived once here from the sub unit type; ShortDescription appends the
            // sub unit type only when it is true.
            m_IsSubUnit = (suType != SubUnitTypes.NotSpecified);
            m_sSeriesBackendName = null;
            m_sShortDesc = null;

            // The given list is stored as is, not copied, so later changes to it by the caller
            // show up in SplitList, Equals and GetHashCode. A null list becomes an empty one, so
            // m_lSplitList is never null after construction.
            m_lSplitList = splitList;

            if (splitList == null)
                m_lSplitList = new List<SubUnitTypes>(0);

            m_sProfileSeriesBackendName = string.Empty;
            m_sSeriesImagePath = string.Empty;
            seriesDisplayName=productTypeDisplayName=baseProductTypeDisplayName=productConfigurationDisplayName=shapeDisplayName= string.Empty;
        }

        /// <summary>
        /// This copy constructor and the ones below share the source's split list object unless a
        /// new list is passed. None of them copy the loaded data, so the result starts with Loaded
        /// false and empty window lists.
        /// </summary>
        public WindowTemplateCombo(WindowTemplateCombo from, ProductTypes basePType, ProductTypes pType)
            : this(from.SeriesID, pType, from.Shape, basePType, from.ProductConfiguration, from.SubUnitType, from.m_lSplitList)
        {
            // Do nothing
        }

        public WindowTemplateCombo(WindowTemplateCombo from, WindowTypes shape)
            : this(from.SeriesID, from.ProductType, shape, from.BaseProductType, from.ProductConfiguration, from.SubUnitType, from.m_lSplitList)
        {
            // Do nothing
        }

        public WindowTemplateCombo(WindowTemplateCombo from, int seriesID)
            : this(seriesID, from.ProductType, from.Shape, from.BaseProductType, from.ProductConfiguration, from.SubUnitType, from.m_lSplitList)
        {
            // Do nothing
        }

        public WindowTemplateCombo(WindowTemplateCombo from, ProductConfigurations pConf)
            : this(from.SeriesID, from.ProductType, from.Shape, from.BaseProductType, pConf, from.SubUnitType, from.m_lSplitList)
        {
            // Do nothing
        }

        /// <summary>
        /// Keeps the source's sub unit type and replaces only the split list.
        /// </summary>
        public WindowTemplateCombo(WindowTemplateCombo from, List<SubUnitTypes> splitList)
            : this(from, from.SubUnitType, splitList)
        {
            // Do nothing
        }


        /// <summary>
        /// Keeps the source's split list and replaces only the sub unit type, which also decides
        /// IsSubUnit.
        /// </summary>
        public WindowTemplateCombo(WindowTemplateCombo from, SubUnitTypes suType)
            : this(from, suType, from.m_lSplitList)
        {
            // Do nothing
        }
        public WindowTemplateCombo(WindowTemplateCombo from, SubUnitTypes suType, List<SubUnitTypes> splitList)
            : this(from.SeriesID, from.ProductType, from.Shape, from.BaseProductType, from.ProductConfiguration, suType, splitList)
        {
            // Do nothing
        }




        public bool Loaded
        {
            get { return m_Loaded; }
            set { m_Loaded = value; }
        }

        public string SeriesBackendName
        {
            // Reads throw InvalidOperationException until Loaded is true, while the setter works
            // at any time, so values can be filled in before the flag is raised.
            get 
            {
                if (!m_Loaded)
                    throw (new InvalidOperationException("The SeriesBackendName property is not available until the template information has been loaded from the database."));
                else
                    return m_sSeriesBackendName; 
            }
            set 
            {
                m_sSeriesBackendName = value; 
            }
        }

        /// <summary>
        /// The display name getters follow the same rule: they can be set at any time but read only
        /// after Loaded is true.
        /// </summary>
        public string SeriesDisplayName { get { if (!m_Loaded)
                    throw (new InvalidOperationException("The SeriesDisplayName property is not available until the template information has been loaded from the database."));
                return seriesDisplayName; } set { seriesDisplayName = value; } }
        public string ProductTypeDisplayName { get { if (!m_Loaded)
                    throw (new InvalidOperationException("The ProductTypeDisplayName property is not available until the template information has been loaded from the database.")); return productTypeDisplayName; } set { productTypeDisplayName = value; } }
        public string BaseProductTypeDisplayName { get { if (!m_Loaded)
                    throw (new InvalidOperationException("The BaseProductTypeDisplayName property is not available until the template information has been loaded from the database."));
                return baseProductTypeDisplayName; } set { baseProductTypeDisplayName = value; } }
        public string ShapeDisplayName { get { if (!m_Loaded)
                    throw (new InvalidOperationException("The ShapeDisplayName property is not available until the template information has been loaded from the database.")); return shapeDisplayName; } set { shapeDisplayName = value; } }
        public string ProductConfigurationDisplayName { get { if (!m_Loaded)
                    throw (new InvalidOperationException("The ProductConfigurationDisplayName property is not available until the template information has been loaded from the database."));
                return productConfigurationDisplayName; } set { productConfigurationDisplayName = value; } }

        public List<int> WindowIDs
        {
            get
            {
                if (!m_Loaded)
                    throw (new InvalidOperationException("The WindowIDs property is not available until the template information has been loaded from the database."));
                else
                    return m_lWIDs;
            }
            set
            {
                m_lWIDs = value;
            }
        }

        public List<int> RemoveWindowIDs
        {
            get
            {
                if (!m_Loaded)
                    throw (new InvalidOperationException("The RemoveWindowIDs property is not available until the template information has been loaded from the database."));
                else
                    return m_lRemoveWIDs;
            }
            set
            {
                m_lRemoveWIDs = value;
            }
        }

        public int SubUnitTypeWindowID
        {
            get
            {
                if (!m_Loaded)
                    throw (new InvalidOperationException("The SubUnitWindowID property is not available until the template information has been loaded from the database."));
                else
                    return m_iSubUnitWID;
            }
            set
            {
                m_iSubUnitWID = value;
            }
        }

        public List<int> WindowSetIDs
        {
            get
            {
                if (!m_Loaded)
                    throw (new InvalidOperationException("The WindowSetIDs property is not available until the template information has been loaded from the database."));
                else
                    return m_lWSIDs;
            }
            set
            {
                m_lWSIDs = value;
            }
        }

        /// <summary>
        /// Returns a new array on each call, so sorting or changing it leaves the stored list
        /// alone. Equals relies on this when it sorts the other combo's copy.
        /// </summary>
        public SubUnitTypes[] SplitList
        {
            get
            {
                if (m_lSplitList == null)
                    return null;
                else
                    return m_lSplitList.ToArray();
            }
        }
        
        public int SeriesID
        {
            get { return m_iSeriesID; }
        }

        public SubUnitTypes SubUnitType
        {
            get { return m_iSubUnitType; }
        }

        public WindowTypes Shape
        {
            get { return m_iShape; }
        }

        public ProductTypes ProductType
        {
            get { return m_iPType; }
        }

        public ProductTypes BaseProductType
        {
            get { return m_iBasePType; }
        }

        public ProductConfigurations ProductConfiguration
        {
            get { return m_iPConf; }
        }

        public bool IsSubUnit
        {
            get { return m_IsSubUnit; }
        }

        private void CreateShortDescription()
        {
            // SeriesBackendName throws until Loaded is true, so building the description before
            // loading fails. The enum fields contribute their ToString text.
            this.m_sShortDesc = this.SeriesBackendName + " " + m_iPType;
            // The base type is added only when it differs from the product type. For example, with
            // backend name S, product type P equal to the base type, shape W, configuration
            // NotSpecified and no sub unit, the text is S P W. With a different base type B it
            // becomes S P B W.
            if (m_iBasePType != m_iPType)
            {
                this.m_sShortDesc += " " + m_iBasePType.ToString();
            }
            this.m_sShortDesc += " " + m_iShape;
            if (m_iPConf != ProductConfigurations.NotSpecified)
            {
                this.m_sShortDesc += " " + m_iPConf;
            }
            if (m_IsSubUnit)
            {
                this.m_sShortDesc += " " + m_iSubUnitType;
            }
        }


        public string ShortDescription
        {
            get
            {
                // The text is built once and cached; setting ShortDescription to null makes the
                // next read rebuild it from the current values.
                if (m_sShortDesc == null)
                {
                    CreateShortDescription();
                }
                return m_sShortDesc;
            }
            set { m_sShortDesc = value; }
        }


        public string ProfileSeriesBackendName
        {
            get
            {
                if (!m_Loaded)
                    throw (new ApplicationException("The ProfileSeriesBackendName property is not available until the template information has been loaded from the database."));
                else
                    return m_sProfileSeriesBackendName;
            }
            set
            {
                m_sProfileSeriesBackendName = value;
            }
        }

        public string SeriesImagePath
        {
            get
            {
                if (!m_Loaded)
                    throw (new ApplicationException("The SeriesImagePath property is not available until the template information has been loaded from the database."));
                else
                    return m_sSeriesImagePath;
            }
            set
            {
                m_sSeriesImagePath = value;
            }
        }

        public override string ToString()
        {
            // Returns the cached field without building it, so the result is null until
            // ShortDescription has been read or set.
            return m_sShortDesc;
        }

        public bool SameWindows(WindowTemplateCombo wtc)
        {
            // The other combo's window getters throw unless it is loaded, while this combo's own
            // fields are read directly.
            if (wtc == null) return false;

            // Two lists match when their counts agree and each ID of the other list occurs in this
            // one, so order is ignored; with repeats, 1,1,2 and 1,2,2 also match. Window set IDs
            // are not compared.
            if (wtc.WindowIDs.Count != m_lWIDs.Count) return false;
            foreach (int wid in wtc.WindowIDs)
            {
                if (!m_lWIDs.Contains(wid)) return false;
            }

            if (wtc.SubUnitTypeWindowID != m_iSubUnitWID)
                return false;

            if (wtc.RemoveWindowIDs.Count != m_lRemoveWIDs.Count) return false;
            foreach (int wid in wtc.RemoveWindowIDs)
            {
                if (!m_lRemoveWIDs.Contains(wid)) return false;
            }

            return true;
        }

        //------------------------------ Virtual Methods ------------------

        public override bool Equals(object obj)
        {
            if (obj == null) return false;
            // An object of any other type makes the cast throw InvalidCastException rather than
            // returning false.
            WindowTemplateCombo o = (WindowTemplateCombo)obj;
            // Only the identity fields and the split list take part; window IDs and other loaded
            // data do not.
            bool ret = (m_iSubUnitType == o.SubUnitType) &&
                        (m_iPType == o.ProductType);
            ret = ret && (m_iSeriesID == o.SeriesID) &&
                         (m_iShape == o.Shape);
            ret = ret && (m_iBasePType == o.BaseProductType) &&
                         (m_iPConf == o.ProductConfiguration);
            // The split lists are compared as sorted copies, entry by entry. Order never matters.
            ret = ret && (m_lSplitList.Count == o.SplitList.Length);

            if (ret)
            {
                SubUnitTypes[] mine = m_lSplitList.ToArray();
                SubUnitTypes[] theirs = o.SplitList;
                // theirs is the fresh array from SplitList, so sorting reorders neither stored
                // list. Because sorted copies are compared entry by entry, repeats count: A,A,B
                // differs from A,B,B.
                Array.Sort(mine);
                Array.Sort(theirs);
                for (int i = 0; i < mine.Length; i++)
                {
                    // The loop runs to the end after a mismatch, and ret stays false.
                    if (mine[i] != theirs[i])
                        ret = false;
                }
            }

            return ret;
        }

        public override int GetHashCode()
        {
            // The split entries are hashed in sorted order, matching Equals, which ignores order.
            string hashBase = this.m_iSeriesID + "|" + this.m_iPType + "|" + this.m_iShape + "|" + this.m_iSubUnitType + "|" + this.m_iBasePType + "|" + this.m_iPConf + "|";
            // Sorting a copy leaves the stored split list in its original order.
            List<SubUnitTypes> sortedSplits = new List<SubUnitTypes>(this.m_lSplitList);
            sortedSplits.Sort();
            foreach (SubUnitTypes split in sortedSplits)
            {
                // The six fields are joined with | using their enum names, then each split is
                // added by its numeric value followed by a comma.
                hashBase += (int)split + ",";
            }
            return hashBase.GetHashCode();
        }
    }
}
