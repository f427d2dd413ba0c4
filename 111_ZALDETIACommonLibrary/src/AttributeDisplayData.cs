/*
 * Builds a table of attribute display rows for the line items of a quote, or of one line item
 * master, and answers questions about that table. The constructors walk line item masters
 * recursively, add one row per numbered line item, and parse each master's unit configuration XML.
 * The parsed dimensions, questions, grille settings, glass data and subunit data become display
 * records on those rows, and the records can be flagged against brand preferences. The row list is
 * the state every method shares. GetUnquieColumnNames fills the consistency column lists as a side
 * effect, so it has to run before GetInconsistentCols can report anything. GetSerialization and
 * LoadSerialization move the rows to and from XML.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Xml;
using System.Text;
using ZALDETIA.CommonLibrary.Quotation;
using System.Linq;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Holds the flattened row list for a schedule view. Rows are appended in traversal order: a
    /// master's parent or summary row comes first, then its line item rows, then extra rows for
    /// additional windows, then the rows of any sub-masters.
    /// </summary>
    public class AttributeDisplayData
    {
        /// <summary>
        /// Appended to by both AddRecord overloads, and trimmed by the composite de-duplication and
        /// by the accessory filter in the main constructor. The order of the rows is the display
        /// order.
        /// </summary>
        private AttributeDisplayRowList m_alAttributeDisplayRows;
        /// <summary>
        /// Column names whose records have ConsistencyCheck set. Only GetUnquieColumnNames fills
        /// this list, and GetInconsistentCols reads it to decide which records to compare.
        /// </summary>
        private List<string> m_alConsistencyColumns;
        /// <summary>
        /// The subset of the consistency columns whose records also have LockedForExternal set. It
        /// is filled in the same pass as the consistency list.
        /// </summary>
        private List<string> m_alLockedConsistencyColumns;

        /// <summary>
        /// Creates the row list and nothing else. Rows can then be supplied through the
        /// AttributeDisplayRows setter, the internal AddRecord or LoadSerialization.
        /// </summary>
        public AttributeDisplayData()
        {
            m_alAttributeDisplayRows = new AttributeDisplayRowList();
        }

        /// <summary>
        /// Shortcut for the common case. Non-matching configurators are not included, GetAll is
        /// false, non-visible items are shown, and no preference matching or hiding is done.
        /// </summary>
        public AttributeDisplayData(clsQuotation oQuote, Guid WindowAndDoorID)
            : this(oQuote, WindowAndDoorID, false, true)
        {
        }

        /// <summary>
        /// Same as the five-argument overload with IncludeAllConfigurators fixed to false. Every
        /// hide and preference flag is off.
        /// </summary>
        public AttributeDisplayData(clsQuotation oQuote, Guid WindowAndDoorID, bool GetAll, bool ShowNonVisible)
            : this(oQuote, WindowAndDoorID, GetAll, false, ShowNonVisible, false, false, false, false, false)
        {
        }

        /// <summary>
        /// Passes its three content flags through and turns off brand filtering, preference
        /// processing and every hide option.
        /// </summary>
        public AttributeDisplayData(clsQuotation oQuote, Guid WindowAndDoorID, bool GetAll, bool IncludeAllConfigurators, bool ShowNonVisible)
            : this(oQuote, WindowAndDoorID, GetAll, IncludeAllConfigurators, ShowNonVisible, false, false, false, false, false)
        {
        }

        /// <summary>
        /// Main builder. It walks the quote's top-level masters in order, and
        /// ProcessAttributeDisplayData recurses into their sub-masters. The hide flags trim
        /// PK-generated lines, parent rows and empty sub-level rows. ProcessPreferences turns on
        /// MatchesPreference flagging when the quote carries configurator preferences.
        /// </summary>
        public AttributeDisplayData(clsQuotation oQuote, Guid WindowAndDoorID, bool GetAll, bool IncludeAllConfigurators, bool ShowNonVisible, bool HideLinesForInaccessibleBrands, bool ProcessPreferences, bool hideAdditionalLines, bool hideParentAttributes, bool hideAccessoryAttributes) 
        {
            m_alAttributeDisplayRows = new AttributeDisplayRowList();
            m_alConsistencyColumns = new List<string>();
            m_alLockedConsistencyColumns = new List<string>();

            // A per-brand cache of preference lookups that is shared by every master in the quote,
            // so the lookups for a brand are built once. It stays null unless preferences are
            // processed, and it is only touched when allPreferences is also non-null, because the
            // two are set together.
            Dictionary<int, PreferenceDictionaries> cachedBrandPreferenceDictionaries = null;
            Preferences.clsPreferencesList allPreferences = null;
            if (ProcessPreferences)
            {
                // A null or empty preference list leaves both variables null. No record then gets
                // a MatchesPreference value, even when ProcessPreferences is true.
                if (oQuote.ConfiguratorPreferences != null && oQuote.ConfiguratorPreferences.Count > 0)
                {
                    allPreferences = oQuote.ConfiguratorPreferences;
                    cachedBrandPreferenceDictionaries = new Dictionary<int, PreferenceDictionaries>();
                }
            }

            foreach (clsLineItemMaster oLIM in oQuote.LineItemMasters)
            {
                // A line is skipped only when brand hiding is requested and the quote reports a
                // disallowed brand for it. Without the flag, LineHasDisallowedBrand is never
                // called.
                if (!HideLinesForInaccessibleBrands || !oQuote.LineHasDisallowedBrand(oLIM))
                {
                    ProcessAttributeDisplayData(oLIM, WindowAndDoorID, GetAll, IncludeAllConfigurators, ShowNonVisible, allPreferences, cachedBrandPreferenceDictionaries, hideAdditionalLines,
                        hideParentAttributes, hideAccessoryAttributes);
                }
            }

            // Runs after all masters are processed, so it sees the final list. It drops every row
            // below level 0 that ended up with no display records, such as line item rows whose
            // configuration produced no attributes. Level 0 rows stay even when they are empty.
            if (hideAccessoryAttributes)
            {
                // The rows are gathered first and removed afterwards so that the list is not
                // changed while it is being enumerated.
                AttributeDisplayRowList tempRemoveList = new AttributeDisplayRowList();
                foreach (AttributeDisplayRow row in m_alAttributeDisplayRows)
                {
                    if ((row.Level != 0) && (row.AttributeDisplay.Count == 0))
                    {
                        tempRemoveList.Add(row);
                    }
                }
                foreach (AttributeDisplayRow row in tempRemoveList)
                {
                    m_alAttributeDisplayRows.Remove(row);
                }
            }
        }

        //Required to display the related schedule
        public AttributeDisplayData(clsLineItemMaster oLIM, Guid WindowAndDoorID, bool GetAll, bool ShowNonVisible)
        {
            m_alAttributeDisplayRows = new AttributeDisplayRowList();
            m_alConsistencyColumns = new List<string>();
            m_alLockedConsistencyColumns = new List<string>();
            ProcessAttributeDisplayData(oLIM, WindowAndDoorID, GetAll, false, ShowNonVisible, null, null, false, false, false);
        }

        /// <summary>
        /// The setter replaces the whole list. The consistency lists are left as they are, so they
        /// can describe the rows that were there before.
        /// </summary>
        public AttributeDisplayRowList AttributeDisplayRows
        {
            get { return m_alAttributeDisplayRows; }
            set { m_alAttributeDisplayRows = value; }
        }

        /// <summary>
        /// Empty after construction. It is populated only by GetUnquieColumnNames.
        /// </summary>
        public List<string> ConsistencyColumns
        {
            get { return m_alConsistencyColumns; }
        }

        public List<string> LockedConsistencyColumns
        {
            get { return m_alLockedConsistencyColumns; }
        }

        /// <summary>
        /// Returns each distinct column name once, in the order it is first met across rows and
        /// records. A record's ColumnHeaderName is used when set, and its DisplayName otherwise.
        /// The same pass adds names to the consistency lists without duplicating them, so calling
        /// the method again is harmless.
        /// </summary>
        public List<string> GetUnquieColumnNames()
        {
            List<string> columns = new List<string>();
            List<AttributeDisplayRecord> lstADR = new List<AttributeDisplayRecord>();
            foreach (AttributeDisplayRow row in m_alAttributeDisplayRows)
            {
                foreach (AttributeDisplayRecord adr in row.AttributeDisplay)
                {
                    // Glass, grille and windowset-name records carry a header name. For example, a
                    // glass record shown as "Glass Unit 1: Tint" contributes its formatted header
                    // rather than that display name.
                    string name = string.IsNullOrEmpty(adr.ColumnHeaderName) ? adr.DisplayName : adr.ColumnHeaderName;
                    if (!columns.Contains(name))
                    {
                        lstADR.Add(adr);
                        columns.Add(name);
                    }
                    // These lists only grow. Names added by an earlier call stay even if the rows
                    // have since changed.
                    if (adr.ConsistencyCheck)
                    {
                        if (!m_alConsistencyColumns.Contains(name))
                        {
                            m_alConsistencyColumns.Add(name);
                        }
                        if (adr.LockedForExternal && !m_alLockedConsistencyColumns.Contains(name))
                        {
                            m_alLockedConsistencyColumns.Add(name);
                        }
                    }
                }
            }
            return columns;
        }

        /// <summary>
        /// Checks every row, because a null ID filter means no row is excluded.
        /// </summary>
        public List<string> GetInconsistentCols(AttributeConfigSettingList oUserSettings)
        {
            return GetInconsistentCols(oUserSettings, null);
        }

        /// <summary>
        /// Detects and lists inconsistent column names.
        /// </summary>
        /// <param name="oUserSettings">User attribute consistency settings.</param>
        /// <param name="IncludeIDs">Indicates which IDs to check consistency against -- others will be ignored.</param>
        /// <returns>The list of inconsistent column names.</returns>
        public List<string> GetInconsistentCols(AttributeConfigSettingList oUserSettings, List<Guid> IncludeIDs)
        {
            // Remembers the first real answer seen for each display name. A later different answer
            // marks the column as inconsistent. Each column is reported at most once, in the order
            // it was first found inconsistent.
            List<string> lstColumns = new List<string>();
            Dictionary<string, List<string>> htQuestionDimValues = new Dictionary<string, List<string>>();

            foreach (AttributeDisplayRow row in m_alAttributeDisplayRows)
            {
                // Row IDs are master IDs, because AddRecord sets ID from the master. Including an
                // ID therefore takes in every row built from that master.
                if (IncludeIDs == null || IncludeIDs.Contains(row.ID))
                {
                    foreach (AttributeDisplayRecord adr in row.AttributeDisplay)
                    {
                        // Records are matched on DisplayName, while the consistency list holds
                        // header-or-display names. A record is checked only when its DisplayName
                        // appears in that list. Answers of "N/A", "-1" and the empty string are
                        // left out of the comparison.
                        if (m_alConsistencyColumns.Contains(adr.DisplayName) && !adr.AnswerName.Equals("N/A") && !adr.AnswerName.Equals("-1") && !adr.AnswerName.Equals(""))
                        {
                            List<string> lstValues;
                            // The stored list only ever holds the first answer, so later answers
                            // are always compared with that first value. For example, answers
                            // White, White, Black report the column once, when Black is met.
                            if (htQuestionDimValues.TryGetValue(adr.DisplayName, out lstValues))
                            {
                                if (!lstValues.Contains(adr.AnswerName) && lstValues.Count > 0)
                                {
                                    if (!lstColumns.Contains(adr.DisplayName))
                                    {
                                        lstColumns.Add(adr.DisplayName);
                                    }
                                }
                            }
                            else
                            {
                                lstValues = new List<string>();
                                lstValues.Add(adr.AnswerName);
                                htQuestionDimValues.Add(adr.DisplayName, lstValues);
                            }
                        }
                    }
                }
            }

            // User settings can only remove columns. A setting with CheckConsistency off takes out
            // a reported column whose name matches exactly.
            if (oUserSettings != null)
            {
                foreach (AttributeConfigSetting setting in oUserSettings)
                {
                    if (!setting.CheckConsistency && lstColumns.Contains(setting.Name))
                    {
                        lstColumns.Remove(setting.Name);
                    }
                }
            }
            return lstColumns;
        }

        /// <summary>
        /// Gets a value which specifies whether the specified column is inconsistent.
        /// </summary>
        /// <param name="sColName">Column name to check.</param>
        /// <returns>True if column is inconsistent; otherwise, false.</returns>
        public bool CheckColumnInconsistent(string sColName)
        {
            bool inconsistent = false;
            AttributeDisplayRecord prevAdr = null;
            AttributeDisplayRecord curAdr;
            foreach (AttributeDisplayRow row in m_alAttributeDisplayRows)
            {
                // Reset for each row, so a row without the column leaves the previous record as it
                // was.
                curAdr = null;
                foreach (AttributeDisplayRecord adr in row.AttributeDisplay)
                {
                    if (adr.DisplayName.Equals(sColName))
                    {
                        curAdr = adr;
                        break;
                    }
                }
                if (curAdr != null)
                {
                    // Both answers must be real values, meaning not "N/A", "-1" or empty. For rows
                    // answering White, N/A and Black, the middle row becomes the previous record
                    // and blocks the comparison, so the result is false.
                    if (prevAdr != null && curAdr.ConsistencyCheck && !curAdr.AnswerName.Equals(prevAdr.AnswerName) && !prevAdr.AnswerName.Equals("N/A") &&
                      !prevAdr.AnswerName.Equals("-1") && !prevAdr.AnswerName.Equals("") && !curAdr.AnswerName.Equals("N/A") && !curAdr.AnswerName.Equals("-1") && !curAdr.AnswerName.Equals(""))
                    {
                        inconsistent = true;
                        break;
                    }
                    else
                    {
                        // The previous record moves forward whenever no inconsistency is found,
                        // including when the answer is a placeholder.
                        prevAdr = curAdr;
                    }
                }
            }
            return inconsistent;
        }

        /// <summary>
        /// Handles one master and then recurses into its sub-masters. Each master gets its own
        /// level, window counter and cached configuration XML, and these are shared by all of that
        /// master's line items through the ref parameters.
        /// </summary>
        private void ProcessAttributeDisplayData(clsLineItemMaster oLIM, Guid WindowAndDoorID, bool GetAll, bool IncludeAllConfigurators, bool ShowNonVisible, Preferences.clsPreferencesList AllPreferences,
            Dictionary<int, PreferenceDictionaries> BrandPreferences,
            bool hideAdditionalLines, bool hideParentAttributes, bool hideAccessoryAttributes) 
        {
            int iLevel = 0;
            // The unit number counter starts at 1 for each master. ProcessWindowsets and
            // ProcessWindow advance it across all of the master's line items.
            int iWindowCount = 1;
            string sLIMUnitConfiguration = null;
            XmlDocument UnitConfigurationXMLDoc = null;

            // Only masters whose configurator matches get window attributes through a dummy line.
            // With IncludeAllConfigurators, other masters are also listed: they get a summary row,
            // and ProcessLineItem decides their window status from the configurator type.
            bool bProcessLine = (oLIM.ConfiguratorID == WindowAndDoorID);
            if (bProcessLine | IncludeAllConfigurators)
            {
                // A dummy line is only considered for matching masters. Other masters always use
                // level 1 for their line items, under a level 0 summary row.
                bool bHasDummyLine = bProcessLine && (HasDummyLine(oLIM));
                iLevel = bHasDummyLine ? 0 : 1;
                // A parent row is added for a dummy-line master unless parent attributes are
                // hidden. A summary row is always added for a non-matching master. Both read
                // LineItems[0], so the master must have at least one line item.
                if ((bHasDummyLine && !hideParentAttributes) || !bProcessLine)
                {
                    AddRecord(oLIM, (clsLineItem)oLIM.LineItems[0], 0, bHasDummyLine, bHasDummyLine);
                }
                foreach (clsLineItem oLI in oLIM.LineItems)
                {
                    int iSubLevel = iLevel;
                    // iSubLevel is copied for each sibling so that every top-level line item
                    // starts at the same level.
                    if (!hideAdditionalLines || !oLI.IsPKGenerated)
                    {
                        ProcessLineItem(oLI, oLIM, ref iSubLevel, bHasDummyLine, GetAll, ShowNonVisible, ref iWindowCount, ref sLIMUnitConfiguration, ref UnitConfigurationXMLDoc, AllPreferences, BrandPreferences, hideAdditionalLines);
                    }
                }

                //Remove any extra rows that have been added for Breakdown Reports where the DLLLIM was the same as the WDID
                if (bHasDummyLine)
                {
                    // Maps each composite line number to the index of its first row. Later rows
                    // with the same number are queued for removal. For example, composite rows at
                    // indices 2 and 5 that both have "001" lose index 5. The scan covers the whole
                    // list, including rows from earlier masters.
                    Dictionary<string, int> htRows = new Dictionary<string, int>();
                    List<int> arrRemoveRows = new List<int>();
                    for (int i = 0; i < m_alAttributeDisplayRows.Count; i++)
                    {
                        if (m_alAttributeDisplayRows[i].UnitType.Equals("Composite", StringComparison.InvariantCultureIgnoreCase))
                        {
                            if (!htRows.ContainsKey(m_alAttributeDisplayRows[i].LineNumber))
                            {
                                htRows.Add(m_alAttributeDisplayRows[i].LineNumber, i);
                            }
                            else
                            {
                                arrRemoveRows.Add(i);
                            }
                        }
                    }
                    // The indices are removed from highest to lowest so that every removal leaves
                    // the lower indices still pointing at their rows.
                    arrRemoveRows.Sort();
                    for (int i = arrRemoveRows.Count - 1; i >= 0; i--)
                    {
                        m_alAttributeDisplayRows.RemoveAt(arrRemoveRows[i]);
                    }
                }
            }

            // Sub-masters are visited whether or not this master was processed, so matching
            // configurators are found at any depth.
            foreach (clsLineItemMaster SubLIM in oLIM.LineItemMasters)
            {
                ProcessAttributeDisplayData(SubLIM, WindowAndDoorID, GetAll, IncludeAllConfigurators, ShowNonVisible, AllPreferences, BrandPreferences, hideAdditionalLines, hideParentAttributes, hideAccessoryAttributes);
            }
        }

        /// <summary>
        /// Adds a row for a numbered line item and attaches window attributes to it when the line
        /// counts as a window. It then recurses into the child line items one level deeper. The
        /// configuration string and its parsed XML are loaded at most once per master, through the
        /// ref parameters.
        /// </summary>
        private void ProcessLineItem(clsLineItem oLI, clsLineItemMaster oLIM, ref int Level, bool HasDummyLine, bool GetAll, bool ShowNonVisible, 
            ref int inclusiveWindowCount, ref string LIMUnitConfiguration, ref XmlDocument LIMUnitConfigurationXMLDoc, 
            Preferences.clsPreferencesList AllPreferences, Dictionary<int, PreferenceDictionaries> BrandPreferences, bool hideAdditionalLines)
        {
            // Returning here also skips every child line item of a charge line.
            if (oLI.ConfiguratorType == ConfiguratorTypes.ChargeLine)
            {
                return;
            }
            // A line numbered 0, the dummy line, gets no row of its own unless it is a value-add
            // line, but its children are still walked.
            if (oLI.Number > 0)
            {
                bool bIsWindow = false;
                // With a dummy line, a line counts as a window when the master's configuration XML
                // has a grouping with this line's ID that lists at least one window. The XML is
                // parsed here once and handed on to ProcessXML.
                if (HasDummyLine)
                {
                    if (LIMUnitConfiguration == null)
                    {
                        LIMUnitConfiguration = oLIM.UnitConfiguration;
                    }
                    // An empty configuration leaves the document null, so WindowCount returns 0
                    // and the line is not treated as a window.
                    if (LIMUnitConfigurationXMLDoc == null && !String.IsNullOrEmpty(LIMUnitConfiguration))
                    {
                        LIMUnitConfigurationXMLDoc = new XmlDocument();
                        LIMUnitConfigurationXMLDoc.LoadXml(LIMUnitConfiguration);
                    }
                    if (WindowCount(oLI.LineItemID, LIMUnitConfigurationXMLDoc) >= 1)
                    {
                        bIsWindow = true;
                    }
                }
                else if (oLI.ConfiguratorType == ConfiguratorTypes.WindowAndDoor)
                {
                    bIsWindow = true;
                }

                // The row is added before its attributes. Extra rows that ProcessWindowsets adds
                // for additional windows therefore come after it.
                AttributeDisplayRow Row = AddRecord(oLIM, oLI, Level, false, HasDummyLine);            

                if (bIsWindow)
                {
                    // Lookups are built once per brand and stored in the shared cache. Later
                    // masters of the same brand reuse them. BrandPreferences is non-null whenever
                    // AllPreferences is, because the constructor creates both together.
                    PreferenceDictionaries prefDictionaries = null;
                    if (AllPreferences != null)
                    {
                        int brandId = oLIM.BrandID;
                        if (!BrandPreferences.TryGetValue(brandId, out prefDictionaries))
                        {
                            IDictionary<string, Preferences.clsPreferences> dimPrefs;
                            IDictionary<string, Preferences.clsPreferences> nonDimPrefs;
                            GetPreferenceLookupDictionary(AllPreferences, out dimPrefs, out nonDimPrefs, brandId);

                            prefDictionaries = new PreferenceDictionaries();
                            prefDictionaries.DimensionPreferences = dimPrefs;
                            prefDictionaries.NonDimensionPreferences = nonDimPrefs;
                            BrandPreferences[brandId] = prefDictionaries;
                        }
                    }

                    // Needed on the non-dummy path, where the configuration string has not been
                    // read yet.
                    if (LIMUnitConfiguration == null)
                    {
                        LIMUnitConfiguration = oLIM.UnitConfiguration;
                    }
                    ProcessXML(Row, oLI.LineItemID, LIMUnitConfiguration, ref LIMUnitConfigurationXMLDoc, HasDummyLine, GetAll, ShowNonVisible, ref inclusiveWindowCount, prefDictionaries);
                }
            }
            else if (oLI.ConfiguratorType == ConfiguratorTypes.ValueAdd)
            {
                // A value-add line numbered 0 or below gets a bare level 0 row with no attributes.
                AddRecord(oLIM, oLI, 0, false, false);
            }
            // Children sit one level below their parent. For example, a level 1 line puts its
            // children at level 2 and its grandchildren at level 3.
            int iSubLevel = Level + 1;
            foreach (clsLineItem SubLI in oLI.LineItems)
            {
                if (!hideAdditionalLines || !SubLI.IsPKGenerated)
                {
                    ProcessLineItem(SubLI, oLIM, ref iSubLevel, HasDummyLine, GetAll, ShowNonVisible, ref inclusiveWindowCount, ref LIMUnitConfiguration, ref LIMUnitConfigurationXMLDoc, 
                        AllPreferences, BrandPreferences, hideAdditionalLines);
                }
            }
        }


        /// <summary>
        /// Splits preferences into two lookups. Dimension preferences are keyed by trimmed
        /// upper-case name. All other preferences are keyed by name plus '|' plus upper-case group.
        /// A null BrandID takes every brand, and a later preference with the same key overwrites an
        /// earlier one. A null preference list gives two empty dictionaries.
        /// </summary>
        public static void GetPreferenceLookupDictionary(Preferences.clsPreferencesList preferences, out IDictionary<string, Preferences.clsPreferences> DimensionPreferences, out IDictionary<string, Preferences.clsPreferences> NonDimensionPreferences, int? BrandID)
        {
            DimensionPreferences = new Dictionary<string, Preferences.clsPreferences>();
            NonDimensionPreferences = new Dictionary<string, Preferences.clsPreferences>();

            if (preferences != null)
            {
                foreach (Preferences.clsPreferences pref in preferences)
                {
                    if (!BrandID.HasValue || pref.BrandID == BrandID.Value)
                    {
                        // Only this exact header text, in this case, marks a dimension preference.
                        bool isDimension = pref.HeaderName == "WindowSet Dimension";
                        IDictionary<string, Preferences.clsPreferences> dict;
                        string key = pref.Name.Trim().ToUpper();
                        if (isDimension)
                        {
                            dict = DimensionPreferences;
                        }
                        else
                        {
                            //if attributedata type is WindowsetLayoutQuestion, the backendgroupname may be stored in the group name
                            string groupName = pref.BackendGroupName;
                            // The backend group name wins over the group name. The "##NONE##"
                            // marker gives an empty group.
                            if (string.IsNullOrEmpty(groupName))
                            {
                                groupName = pref.GroupName;
                            }
                            else if (groupName.Equals("##NONE##"))
                            {
                                groupName = String.Empty;
                            }
                            if (groupName != null)
                            {
                                groupName = groupName.ToUpper();
                            }
                            dict = NonDimensionPreferences;
                            // For example, Name " Color " with backend group "Exterior" gives
                            // "COLOR|EXTERIOR". A null group adds nothing after the bar, giving
                            // "COLOR|", which is the same key as the "##NONE##" case.
                            key = key + '|' + groupName;
                        }
                        dict[key] = pref;
                    }
                }
            }
        }

        /// <summary>
        /// True only when the master has line items and the first one is numbered 0. An empty
        /// master gives false.
        /// </summary>
        private bool HasDummyLine(clsLineItemMaster oLIM)
        {
            bool bRV = false;
            //NOTE: We are assuming that the first child of the LIM for a Window/Composite Unit is a dummy line item, and that subsequent child
            //      line items are legitimate line items.  Also, clsLIM.UnitConfiguration has the attribute values for the first child, and no other child line items.
            if (oLIM.LineItems.Count > 0 && ((clsLineItem)oLIM.LineItems[0]).Number == 0)
            {
                bRV = true;
            }
            return bRV;
        }

        /// <summary>
        /// Builds a row from a master and a line item and appends it to the list. Line numbers take
        /// three forms: a parent row shows the master number, for example "7". A dummy-line master
        /// shows the item number padded to three digits, for example 5 becomes "005". Any other row
        /// shows both, for example "7-5".
        /// </summary>
        private AttributeDisplayRow AddRecord(clsLineItemMaster oLIM, clsLineItem oLI, int Level, bool IsParent, bool HaveDummyLine)
        {
            AttributeDisplayRow NewRow = new AttributeDisplayRow();
            NewRow.Description = oLI.Description;
            NewRow.Level = Level;
            NewRow.RoomLocation = oLI.Room;
            // Every row from a master carries the master's ID. That is what the IncludeIDs filter
            // in GetInconsistentCols selects on.
            NewRow.ID = oLIM.LineItemMasterID;
            NewRow.Quantity = oLI.Quantity;
            if (IsParent)
            {
                NewRow.LineNumber = oLIM.NumberForDisplay.ToString();
                NewRow.UnitType = "Parent";
            }
            else
            {
                NewRow.UnitType = oLI.UnitType;
                if (HaveDummyLine)
                {
                    NewRow.LineNumber = oLI.Number.ToString().PadLeft(3, '0');
                }
                else
                {
                    NewRow.LineNumber = oLIM.NumberForDisplay.ToString() + "-" + oLI.Number.ToString();
                }
            }
            AttributeDisplayRows.Add(NewRow);
            return NewRow;
        }

        /// <summary>
        /// Appends an already-built row. ProcessWindowsets uses it for the extra rows of additional
        /// windows.
        /// </summary>
        internal void AddRecord(AttributeDisplayRow Row)
        {
            AttributeDisplayRows.Add(Row);
        }

        /// <summary>
        /// Searches the top-level groupings in order and returns the first positive window count
        /// for the line item. A null document gives 0. The root element must have a windowgroupings
        /// child, or the lookup fails on a null node.
        /// </summary>
        private int WindowCount(Guid LineItemID, XmlDocument xml)
        {
            int iWindowCount = 0;
            if (xml != null)
            {
                foreach (XmlNode node in xml.DocumentElement.SelectSingleNode("windowgroupings").ChildNodes)
                {
                    iWindowCount = GetWindowCount(node, LineItemID);
                    if (iWindowCount > 0)
                    {
                        break;
                    }
                }
            }
            return iWindowCount;
        }

        /// <summary>
        /// Depth-first search through nested Children groupings. A grouping whose id matches
        /// returns the number of child nodes under its windows element. If that number is 0, the
        /// search goes on through the remaining siblings.
        /// </summary>
        private int GetWindowCount(XmlNode WindowGrouping, Guid LineItemID)
        {
            int iWindowCount = 0;
            // Each grouping must have an id node whose Value attribute parses as a Guid. A
            // malformed value stops the search with an exception.
            if (new Guid(WindowGrouping.SelectSingleNode("id").Attributes["Value"].Value) == LineItemID)
            {
                iWindowCount = WindowGrouping.SelectSingleNode("windows").ChildNodes.Count;
            }
            else
            {
                XmlNode children = WindowGrouping.SelectSingleNode("Children");
                if (children != null)
                {
                    foreach (XmlNode node in children.ChildNodes)
                    {
                        iWindowCount = GetWindowCount(node, LineItemID);
                        if (iWindowCount > 0)
                        {
                            break;
                        }
                    }
                }
            }
            return iWindowCount;
        }

        /// <summary>
        /// Returns the windowset IDs of the first top-level grouping, searched depth-first, that
        /// belongs to the line item. The result is empty when none is found.
        /// </summary>
        private List<Guid> GetWindowSetIDS(Guid LineItemID, XmlNode RootNode, bool GetAll)
        {
            List<Guid> arrWindows = new List<Guid>();
            foreach (XmlNode node in RootNode.SelectSingleNode("windowgroupings").ChildNodes)
            {
                arrWindows = GetWindowSetIDS(node, LineItemID, GetAll);
                if (arrWindows.Count > 0)
                {
                    break;
                }
            }
            return arrWindows;
        }

        /// <summary>
        /// When this grouping's id matches, every windowsets child contributes its id Guid.
        /// Otherwise the Children groupings are searched in order until one yields any IDs.
        /// </summary>
        public static List<Guid> GetWindowSetIDS(XmlNode WindowGrouping, Guid LineItemID, bool GetAll)
        {
            List<Guid> arrWindows = new List<Guid>();
            if (new Guid(WindowGrouping.SelectSingleNode("id").Attributes["Value"].Value) == LineItemID)
            {
                foreach (XmlNode node in WindowGrouping.SelectSingleNode("windowsets").ChildNodes)
                {
                    arrWindows.Add(new Guid(node.SelectSingleNode("id").Attributes["Value"].Value));
                }
            }
            else
            {
                XmlNode children = WindowGrouping.SelectSingleNode("Children");
                if (children != null)
                {
                    foreach (XmlNode node in children.ChildNodes)
                    {
                        arrWindows = GetWindowSetIDS(node, LineItemID, GetAll);
                        if (arrWindows.Count > 0)
                        {
                            break;
                        }
                    }
                }
            }
            return arrWindows;
        }

        /// <summary>
        /// Returns the window IDs of the first grouping, found depth-first from the top-level
        /// groupings, that belongs to the line item.
        /// </summary>
        private List<Guid> GetWindowIDS(Guid LineItemID, XmlNode RootNode, bool GetAll)
        {
            List<Guid> arrWindows = new List<Guid>();
            foreach (XmlNode node in RootNode.SelectSingleNode("windowgroupings").ChildNodes)
            {
                arrWindows = GetWindowIDS(node, LineItemID);
                if (arrWindows.Count > 0)
                {
                    break;
                }
            }
            return arrWindows;
        }

        /// <summary>
        /// Same search as GetWindowSetIDS, but it reads the windows element. The results decide
        /// which windows of a windowset belong to the line item.
        /// </summary>
        public static List<Guid> GetWindowIDS(XmlNode WindowGrouping, Guid LineItemID)
        {
            List<Guid> arrWindows = new List<Guid>();
            if (new Guid(WindowGrouping.SelectSingleNode("id").Attributes["Value"].Value) == LineItemID)
            {
                foreach (XmlNode node in WindowGrouping.SelectSingleNode("windows").ChildNodes)
                {
                    arrWindows.Add(new Guid(node.SelectSingleNode("id").Attributes["Value"].Value));
                }
            }
            else
            {
                XmlNode children = WindowGrouping.SelectSingleNode("Children");
                if (children != null)
                {
                    foreach (XmlNode node in children.ChildNodes)
                    {
                        arrWindows = GetWindowIDS(node, LineItemID);
                        if (arrWindows.Count > 0)
                        {
                            break;
                        }
                    }
                }
            }
            return arrWindows;
        }

        /// <summary>
        /// Loads the configuration XML if it is not cached yet and splits a room into its window
        /// groups. Each group goes through ProcessWindowsets. The question groups of the first
        /// top-level grouping that holds one of the line's windows are then applied to every row
        /// built for that group. When a room has several groups, the same starting row is passed to
        /// each of them.
        /// </summary>
        private void ProcessXML(AttributeDisplayRow row, Guid LineItemID, string UnitConfiguration, ref XmlDocument UnitConfigurationXMLDoc, bool HasDummyLine, bool GetAll, bool ShowNonVisible, ref int inclusiveWindowCount, PreferenceDictionaries PreferenceDictionaries)
        {
            if (UnitConfiguration != null && UnitConfiguration.Length > 0)
            {
                // A configuration containing this text adds nothing to the row, and the document
                // is not parsed.
                if (UnitConfiguration.Contains("edivalue"))
                    return;
                IDictionary<string, Preferences.clsPreferences> NonDimensionPreferences = (PreferenceDictionaries == null ? null : PreferenceDictionaries.NonDimensionPreferences);
                if (UnitConfigurationXMLDoc == null)
                {
                    UnitConfigurationXMLDoc = new XmlDocument();
                    UnitConfigurationXMLDoc.LoadXml(UnitConfiguration);
                }
                XmlNode RootNode = UnitConfigurationXMLDoc.DocumentElement;
                //If it starts with "Room", it is a room and needs to be broken down into the smaller pieces
                List<XmlNode> groupings = new List<XmlNode>();
                // The root name check is case-sensitive and expects the lowercase "room" prefix.
                // Each windowgroups/windowgroup element then acts as its own configuration, with
                // its own windowsets and groupings.
                if (RootNode.Name.StartsWith("room"))
                {
                    foreach (XmlNode node in RootNode.SelectNodes("windowgroups/windowgroup"))
                    {
                        groupings.Add(node);
                    }
                }
                else
                {
                    groupings.Add(RootNode);
                }
                foreach (var windowGroupConfiguration in groupings)
                {
                    // Window IDs are looked up within this group configuration only, so windows
                    // from other room groups are not matched.
                    List<Guid> WindowIDS = GetWindowIDS(LineItemID, windowGroupConfiguration, GetAll);
                    AttributeDisplayRowList ARDL;
                    ProcessWindowsets(windowGroupConfiguration, row, out ARDL, LineItemID, WindowIDS, GetAll, ShowNonVisible, ref inclusiveWindowCount, PreferenceDictionaries);
                    // Only top-level groupings are scanned here, and the loop stops at the first
                    // one that holds a window of this line item.
                    foreach (XmlNode curWindowGroup in windowGroupConfiguration.SelectSingleNode("windowgroupings").ChildNodes)
                    {
                        bool IsInWindowSet = false;
                        foreach (XmlNode node in curWindowGroup.SelectSingleNode("windows").ChildNodes)
                        {
                            if (WindowIDS.Contains(new Guid(node.SelectSingleNode("id").Attributes["Value"].Value)))
                            {
                                IsInWindowSet = true;
                                break;
                            }
                        }
                        if (IsInWindowSet)
                        {
                            XmlNode groupNameNode = curWindowGroup.SelectSingleNode("groupname");
                            string groupName = string.Empty;
                            if (groupNameNode != null)
                            {
                                // The group name is taken from the node's first attribute and
                                // upper-cased. It forms the group half of the preference keys, for
                                // example "COLOR|EXTERIOR".
                                groupName = groupNameNode.Attributes[0].Value.ToUpper();
                            }
                            ProcessQuestionGroups(curWindowGroup.SelectSingleNode("questiongroups"), GetAll, ShowNonVisible, AttributeDataType.WrapQuestion, ARDL, null, null, NonDimensionPreferences, groupName);
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Turns each child question into a display record. A question is kept when GetAll is set
        /// or IncludeInAttributeDisplay parses as true; bool.Parse throws on any other text. The
        /// record goes to every row in oRowList when a list is given, and to oRow otherwise.
        /// </summary>
        private void ProcessQuestions(XmlNode oQuestions, bool GetAll, bool ShowNonVisible, AttributeDataType DataType, AttributeDisplayRowList oRowList, AttributeDisplayRow oRow, string sPrefix, IDictionary<string, Preferences.clsPreferences> NonDimensionPreferences, string GroupName)
        {
            foreach (XmlNode node in oQuestions.ChildNodes)
            {
                XmlNode IncludeInAttributeDisplayNode = node.SelectSingleNode("IncludeInAttributeDisplay");
                if (GetAll || (IncludeInAttributeDisplayNode != null && bool.Parse(IncludeInAttributeDisplayNode.Attributes["Value"].Value)))
                {
                    string sDisplayName = null;
                    string sValue = null;
                    // Visibility defaults to false, so a question without a visible element is
                    // never added.
                    bool bVisible = false;

                    XmlNode DisplayNameNode = node.SelectSingleNode("displayname");
                    if (DisplayNameNode != null)
                    {
                        sDisplayName = DisplayNameNode.Attributes["Value"].Value;
                        if (!String.IsNullOrEmpty(sPrefix) && !String.IsNullOrEmpty(sDisplayName))
                        {
                            sDisplayName = sPrefix + sDisplayName;
                        }
                    }

                    XmlNode VisibleNode = node.SelectSingleNode("visible");
                    if (VisibleNode != null)
                    {
                        bool.TryParse(VisibleNode.Attributes["Value"].Value, out bVisible);
                    }


                    // An answer name takes priority. Otherwise the float value is used, unless it
                    // is empty or not greater than -1, in which case a string value is used when
                    // one exists. For example, "2.5" is kept, while "-1" is replaced by
                    // currentstringvalue when that node is present. The float is parsed with the
                    // invariant culture, so a decimal comma fails.
                    XmlNode CurrentAnswerNameNode = node.SelectSingleNode("answername");
                    if (CurrentAnswerNameNode != null)
                    {
                        sValue = CurrentAnswerNameNode.Attributes["Value"].Value;
                    }
                    else
                    {
                        XmlNode CurrentFloatValueNode = node.SelectSingleNode("currentfloatvalue");
                        if (CurrentFloatValueNode != null)
                        {
                            sValue = CurrentFloatValueNode.Attributes["Value"].Value;
                            if (sValue.Length <= 0 || !(float.Parse(sValue, CultureInfo.InvariantCulture) > -1))
                            {
                                XmlNode CurrentStringValueNode = node.SelectSingleNode("currentstringvalue");
                                if (CurrentStringValueNode != null)
                                    sValue = CurrentStringValueNode.Attributes["Value"].Value;
                            }
                        }
                    }

                    var adr = new AttributeDisplayRecord();
                    // The consistency and lock flags are read before the visibility check, but
                    // they only matter for records that are actually added.
                    XmlNode ConsistencyCheckNode = node.SelectSingleNode("CheckConsistency");
                    bool bConsistencyCheck;
                    if (ConsistencyCheckNode != null && bool.TryParse(ConsistencyCheckNode.Attributes["Value"].Value, out bConsistencyCheck))
                    {
                        adr.ConsistencyCheck = bConsistencyCheck;
                    }
                    ConsistencyCheckNode = node.SelectSingleNode("InconsistencyCheckLocked");
                    bool bLockedForExternal;
                    if (ConsistencyCheckNode != null && bool.TryParse(ConsistencyCheckNode.Attributes["Value"].Value, out bLockedForExternal))
                    {
                        adr.LockedForExternal = bLockedForExternal;
                    }

                    if (sValue != null && sDisplayName != null && bVisible)
                    {
                        if (!bVisible && !ShowNonVisible)
                        {
                            sValue = "N/A";
                        }
                        adr.AnswerName = sValue;
                        adr.DisplayName = sDisplayName;
                        adr.AttributeDataType = DataType;

                        //figure out if setting matches preference
                        Preferences.clsPreferences pref;
                        // The key is the upper-cased display name, including any subunit prefix,
                        // plus '|' and the group. For example, a subunit "Left: " question "Color"
                        // in group "EXTERIOR" looks up "LEFT: COLOR|EXTERIOR". A match counts when
                        // the answer equals the preference's answer name or value, ignoring case.
                        if (NonDimensionPreferences != null && NonDimensionPreferences.TryGetValue(sDisplayName.ToUpper() + '|' + GroupName, out pref))
                        {
                            adr.MatchesPreference = sValue.Equals(pref.AnswerName, StringComparison.InvariantCultureIgnoreCase) || sValue.Equals(pref.AnswerValue, StringComparison.InvariantCultureIgnoreCase);
                        }

                        if (oRowList != null)
                        {
                            oRowList.AddDisplayRecordToAllRows(adr);
                        }
                        else
                        {
                            oRow.AddDisplayRecord(adr);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Turns each dimension child into a display record on a single row. A null dimensions node
        /// adds nothing. Preference lookups use only the upper-cased display name. The window and
        /// subunit callers pass null lookups, so only group and windowset dimensions can get
        /// MatchesPreference.
        /// </summary>
        private void ProcessDimensions(XmlNode oDimensions, bool GetAll, bool ShowNonVisible, AttributeDataType DataType, AttributeDisplayRow oRow, string sPrefix, IDictionary<string, Preferences.clsPreferences> DimensionPreferences)
        {
            if (oDimensions != null)
            {
                foreach (XmlNode node in oDimensions.ChildNodes)
                {
                    XmlNode IncludeInAttributeDisplayNode = node.SelectSingleNode("IncludeInAttributeDisplay");
                    if (GetAll || (IncludeInAttributeDisplayNode != null && bool.Parse(IncludeInAttributeDisplayNode.Attributes["Value"].Value)))
                    {
                        string sDisplayName = null;
                        string sValue = null;
                        bool bVisible = false;

                        XmlNode DisplayNameNode = node.SelectSingleNode("displayname");
                        if (DisplayNameNode != null)
                        {
                            sDisplayName = DisplayNameNode.Attributes["Value"].Value;
                            if (!String.IsNullOrEmpty(sPrefix) && !String.IsNullOrEmpty(sDisplayName))
                            {
                                sDisplayName = sPrefix + sDisplayName;
                            }
                        }
                        // The display answer is preferred over the raw value element when both
                        // exist.
                        XmlNode ValueNode = node.SelectSingleNode("CurrentAnswerDisplayName") ?? node.SelectSingleNode("value");
                        if (ValueNode != null)
                        {
                            sValue = ValueNode.Attributes["Value"].Value;
                        }
                        XmlNode VisibleNode = node.SelectSingleNode("visible");
                        if (VisibleNode != null)
                        {
                            bool.TryParse(VisibleNode.Attributes["Value"].Value, out bVisible);
                        }

                        var adr = new AttributeDisplayRecord();
                        XmlNode ConsistencyCheckNode = node.SelectSingleNode("CheckConsistency");
                        bool bConsistencyCheck;
                        if (ConsistencyCheckNode != null && bool.TryParse(ConsistencyCheckNode.Attributes["Value"].Value, out bConsistencyCheck))
                        {
                            adr.ConsistencyCheck = bConsistencyCheck;
                        }
                        ConsistencyCheckNode = node.SelectSingleNode("InconsistencyCheckLocked");
                        bool bLockedForExternal;
                        if (ConsistencyCheckNode != null && bool.TryParse(ConsistencyCheckNode.Attributes["Value"].Value, out bLockedForExternal))
                        {
                            adr.LockedForExternal = bLockedForExternal;
                        }

                        if (sValue != null && sDisplayName != null && bVisible)
                        {
                            if (!bVisible && !ShowNonVisible)
                            {
                                sValue = "N/A";
                            }
                            adr.AnswerName = sValue;
                            adr.DisplayName = sDisplayName;
                            adr.AttributeDataType = DataType;

                            //figure out if setting matches preference
                            Preferences.clsPreferences pref;
                            if (DimensionPreferences != null && DimensionPreferences.TryGetValue(sDisplayName.ToUpper(), out pref))
                            {
                                adr.MatchesPreference = sValue.Equals(pref.AnswerName, StringComparison.InvariantCultureIgnoreCase) || sValue.Equals(pref.AnswerValue, StringComparison.InvariantCultureIgnoreCase);
                            }

                            oRow.AddDisplayRecord(adr);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Passes each group's questions node to ProcessQuestions. The groups node must not be
        /// null, because its children are enumerated directly.
        /// </summary>
        private void ProcessQuestionGroups(XmlNode oQuestionGroups, bool GetAll, bool ShowNonVisible, AttributeDataType DataType, AttributeDisplayRowList oRowList, AttributeDisplayRow oRow, string sPrefix, IDictionary<string, Preferences.clsPreferences> NonDimensionPreferences, string GroupName)
        {
            foreach (XmlNode node in oQuestionGroups.ChildNodes)
            {
                ProcessQuestions(node.SelectSingleNode("questions"), GetAll, ShowNonVisible, DataType, oRowList, oRow, sPrefix, NonDimensionPreferences, GroupName);
            }
        }

        /// <summary>
        /// Reads the grid data of one glass unit, whose element names are single letters. i is the
        /// include flag, n the name, f the answer, s the fallback answer and V the visibility.
        /// Values come from inner text, not from Value attributes. Glass records never take part in
        /// consistency checks.
        /// </summary>
        private void ProcessGlass(XmlNode oGlass, AttributeDisplayRow row, int iWindowCount, int iGlassCount, bool GetAll, IDictionary<string, Preferences.clsPreferences> NonDimensionPreferences, string GroupName)
        {
            XmlNode GrilleDataNode = oGlass.SelectSingleNode("GrilleData");
            if (GrilleDataNode != null)
            {
                XmlNode GridDataNode = GrilleDataNode.SelectSingleNode("gds");
                if (GridDataNode != null)
                {
                    foreach (XmlNode node in GridDataNode.ChildNodes)
                    {
                        XmlNode IncludeInAttributeDisplayNode = node.SelectSingleNode("i");
                        // This include flag is read from inner text with bool.Parse, so anything
                        // other than true or false throws.
                        if (GetAll || (IncludeInAttributeDisplayNode != null && bool.Parse(IncludeInAttributeDisplayNode.InnerText)))
                        {
                            string sDisplayName = null;
                            string sValue = null;
                            string sGlassColumnName = null;

                            XmlNode DisplayNameNode = node.SelectSingleNode("n");
                            if (DisplayNameNode != null)
                            {
                                //We've got to accommodate multiple glasses ("Glass Unit X:")
                                sDisplayName = DisplayNameNode.InnerText;
                                if (sDisplayName != null && sDisplayName.Length > 0)
                                {
                                    sGlassColumnName = String.Format(CommonLibraryResources.Strings.GlassUnitColumnHeader, iGlassCount.ToString(), sDisplayName);
                                    // For example, the second glass with name "Tint" gets display
                                    // name "Glass Unit 2: Tint", while its column header comes
                                    // from the localized format string.
                                    sDisplayName = "Glass Unit " + iGlassCount.ToString() + ": " + sDisplayName;
                                }
                            }
                            XmlNode CurrentAnswerNameNode = node.SelectSingleNode("f");
                            if (CurrentAnswerNameNode != null)
                            {
                                sValue = CurrentAnswerNameNode.InnerText;
                            }
                            else
                            {
                                //Thiss is for BreakdownReports where a single glass unit's data element is single rather than structured
                                XmlNode DataElementNode = node.SelectSingleNode("s");
                                if (DataElementNode != null)
                                {
                                    sValue = DataElementNode.InnerText;
                                }
                            }

                            // Glass visibility defaults to true, unlike questions, so a missing V
                            // node still shows the value.
                            bool bVisible = true;
                            XmlNode VisibleNode = node.SelectSingleNode("V");
                            if (VisibleNode != null)
                            {
                                bool.TryParse(VisibleNode.InnerText, out bVisible);
                            }

                            if (sValue != null && sDisplayName != null && bVisible)
                            {
                                AttributeDisplayRecord adr = new AttributeDisplayRecord();
                                adr.AnswerName = sValue;
                                adr.DisplayName = sDisplayName;
                                adr.ColumnHeaderName = sGlassColumnName;
                                adr.AttributeDataType = AttributeDataType.GlassQuestion;
                                adr.ConsistencyCheck = false;
                                adr.LockedForExternal = false;
                                //figure out if setting matches preference
                                Preferences.clsPreferences pref;
                                // The key uses the prefixed display name. For example, "Tint" on
                                // the second glass looks up "GLASS UNIT 2: TINT|" followed by the
                                // group.
                                if (NonDimensionPreferences != null && NonDimensionPreferences.TryGetValue(sDisplayName.ToUpper() + '|' + GroupName, out pref))
                                {
                                    adr.MatchesPreference = sValue.Equals(pref.AnswerName, StringComparison.InvariantCultureIgnoreCase) || sValue.Equals(pref.AnswerValue, StringComparison.InvariantCultureIgnoreCase);
                                }

                                row.AddDisplayRecord(adr);
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Adds one window's records to a row in a fixed order: dimensions, questions, grille type
        /// and pattern, glass units numbered from 1, and then subunits. Each direct subunit
        /// advances the shared unit counter by one, which shifts the UnitNumber of this window and
        /// of later windows.
        /// </summary>
        private void ProcessWindow(XmlNode oWindow, AttributeDisplayRow row, int iWindowCount, bool GetAll, bool ShowNonVisible, ref int inclusiveWindowCount, IDictionary<string, Preferences.clsPreferences> NonDimensionPreferences, string GroupName)
        {
            // Window dimensions get no preference lookup, because null is passed.
            ProcessDimensions(oWindow.SelectSingleNode("dimensions"), GetAll, ShowNonVisible, AttributeDataType.WindowDimension, row, null, null);
            ProcessQuestionGroups(oWindow.SelectSingleNode("questiongroups"), GetAll, ShowNonVisible, AttributeDataType.WindowQuestion, null, row, null, NonDimensionPreferences, GroupName);
            bool bIsGrilleQuestionGroupVisible = true;
            XmlNode GrilleQuestionGroupVisibleNode = oWindow.SelectSingleNode("GrilleQuestionGroup");
            if (GrilleQuestionGroupVisibleNode != null)
            {
                // When the GrilleQuestionGroup node is present, it must carry a Visible attribute.
                // A value that does not parse leaves the grille section hidden, because TryParse
                // writes false.
                bool.TryParse(GrilleQuestionGroupVisibleNode.Attributes["Visible"].Value, out bIsGrilleQuestionGroupVisible);
            }
            if (bIsGrilleQuestionGroupVisible)
            {
                XmlNode GrilleAppNode = oWindow.SelectSingleNode("grilleapp");
                if (GrilleAppNode != null)
                {
                    // Grille application questions are added only when the grille type record
                    // itself is visible.
                    if (ProcessGrilleTypeOrGrillePattern(GrilleAppNode, true, NonDimensionPreferences, GroupName, row))
                    {
                        ProcessQuestions(GrilleAppNode.SelectSingleNode("questions"), GetAll, ShowNonVisible, AttributeDataType.WindowGrilleApp, null, row, null, NonDimensionPreferences, GroupName);
                    }
                }
                XmlNode GrillePatternNode = oWindow.SelectSingleNode("grillepattern");
                if (GrillePatternNode != null)
                {
                    ProcessGrilleTypeOrGrillePattern(GrillePatternNode, false, NonDimensionPreferences, GroupName, row);
                }
            }
            XmlNode GlassesNode = oWindow.SelectSingleNode("glasses");
            if (GlassesNode != null)
            {
                int iGlassCount = 1;
                foreach (XmlNode node in GlassesNode.ChildNodes)
                {
                    ProcessGlass(node, row, iWindowCount, iGlassCount, GetAll, NonDimensionPreferences, GroupName);
                    iGlassCount++;
                }
            }
            XmlNode SubUnitsNode = oWindow.SelectSingleNode("subunits");
            if (SubUnitsNode != null)
            {
                foreach (XmlNode node in SubUnitsNode.ChildNodes)
                {
                    ProcessSubunit(node, row, GetAll, ShowNonVisible, NonDimensionPreferences, GroupName);
                    // Only direct subunits count here. Nested subunits handled inside
                    // ProcessSubunit do not advance the counter.
                    inclusiveWindowCount = inclusiveWindowCount + 1;
                }
            }
        }

        /// <summary>
        /// Adds one record for the grille type or the grille pattern and returns whether it was
        /// visible. A missing visible node, or a visible node that parses as true, counts as
        /// visible. The display name defaults to a fixed text, and a questiondisplayname node
        /// replaces both that text and the localized header.
        /// </summary>
        private bool ProcessGrilleTypeOrGrillePattern(XmlNode GrilleTypeOrGrillePatternNode, bool IsGrilleType, IDictionary<string, Preferences.clsPreferences> NonDimensionPreferences, string GroupName, AttributeDisplayRow row)
        {
            bool GrilleTypeVisible = true;
            XmlNode GrilleTypeVisibleNode = GrilleTypeOrGrillePatternNode.SelectSingleNode("visible");
            if (GrilleTypeVisibleNode != null)
            {
                bool.TryParse(GrilleTypeVisibleNode.Attributes["Value"].Value, out GrilleTypeVisible);
            }
            if (GrilleTypeVisible)
            {
                var adr = new AttributeDisplayRecord();
                
                // Default the column name based on whether the node is GrilleTypeNode or GrillePattern
                string graphNameColumn = IsGrilleType ? "Grille Application" : "Grille Pattern";
                string localizedGraphNameColumn = IsGrilleType ? CommonLibraryResources.Strings.GrilleApplication : CommonLibraryResources.Strings.GrillePattern;
                // Get the columnHeaders from XML if available
                XmlNode GraphDisplayName = GrilleTypeOrGrillePatternNode.SelectSingleNode("questiondisplayname");
                if (GraphDisplayName != null)
                {
                    graphNameColumn = GraphDisplayName.Attributes["Value"].Value;
                    localizedGraphNameColumn = GraphDisplayName.Attributes["Value"].Value;
                }

                //Guaranteed single column, due to requirements. Set header before adding display record
                adr.ColumnHeaderName = localizedGraphNameColumn; 

                adr.DisplayName = graphNameColumn;
                // Grille records always take part in consistency checks, unlike glass records.
                adr.ConsistencyCheck = true;
                adr.LockedForExternal = false;

                // The displayname node with a Value attribute must exist, because it is
                // dereferenced directly.
                string sAnswerName = GrilleTypeOrGrillePatternNode.SelectSingleNode("displayname").Attributes["Value"].Value ?? String.Empty;
                adr.AnswerName = sAnswerName;
                adr.AttributeDataType = (IsGrilleType ? AttributeDataType.WindowGrille : AttributeDataType.WindowGrillePattern);
                
                if (NonDimensionPreferences != null)
                {
                    Preferences.clsPreferences pref;
                    // The key is fixed and does not follow the display name: "GRILLE TYPE|" or
                    // "GRILLE PATTERN|" followed by the group.
                    if (NonDimensionPreferences.TryGetValue((IsGrilleType ? "GRILLE TYPE" : "GRILLE PATTERN") + '|' + GroupName, out pref))
                    {
                        adr.MatchesPreference = sAnswerName.Equals(pref.AnswerName, StringComparison.InvariantCultureIgnoreCase) || sAnswerName.Equals(pref.AnswerValue, StringComparison.InvariantCultureIgnoreCase);
                    }
                }
                
                row.AddDisplayRecord(adr);
            }
            return GrilleTypeVisible;
        }

        /// <summary>
        /// Adds a subunit's dimensions, questions and glass units to the window's row, with display
        /// names prefixed by the subunit's name. It then recurses into nested subunits. Each nested
        /// subunit uses its own name as the prefix, not a chain of names.
        /// </summary>
        private void ProcessSubunit(XmlNode oSubunit, AttributeDisplayRow row, bool GetAll, bool ShowNonVisible, IDictionary<string, Preferences.clsPreferences> NonDimensionPreferences, string GroupName)
        {
            string sTemp = String.Empty;
            // The display name element is preferred over the plain name. For example, a Value of
            // "Left" turns "Width" into "Left: Width". With no name, the prefix stays empty.
            XmlNode SubUnitNameNode = oSubunit["subunitdisplayname"] ?? oSubunit["subunitname"];
            if (SubUnitNameNode != null && SubUnitNameNode.Attributes["Value"] != null)
            {
                sTemp = SubUnitNameNode.Attributes["Value"].Value + ": ";
            }
            // Subunit dimensions get no preference lookup, because null is passed.
            ProcessDimensions(oSubunit.SelectSingleNode("dimensions"), GetAll, ShowNonVisible, AttributeDataType.SubunitDimension, row, sTemp, null);
            ProcessQuestionGroups(oSubunit.SelectSingleNode("questiongroups"), GetAll, ShowNonVisible, AttributeDataType.SubunitQuestion, null, row, sTemp, NonDimensionPreferences, GroupName);
            XmlNode GlassesNode = oSubunit.SelectSingleNode("glasses");
            if (GlassesNode != null)
            {
                // Glass numbering restarts for each subunit, and the glass names carry no subunit
                // prefix. Two subunits can therefore both add "Glass Unit 1: ..." records to the
                // same row.
                int iGlassCount = 1;
                foreach (XmlNode node in GlassesNode.ChildNodes)
                {
                    ProcessGlass(node, row, 0, iGlassCount, GetAll, NonDimensionPreferences, GroupName);
                    iGlassCount++;
                }
            }

            XmlNode SubunitsNode = oSubunit.SelectSingleNode("subunits");
            if (SubunitsNode != null)
            {
                foreach (XmlNode node in SubunitsNode.ChildNodes)
                {
                    ProcessSubunit(node, row, GetAll, ShowNonVisible, NonDimensionPreferences, GroupName);
                }
            }
        }

        /// <summary>
        /// For each windowset that belongs to the line item, adds its name, dimensions and layout
        /// questions to the starting row. Each of its windows is then processed: the first window
        /// fills the starting row, and each later window gets a new row that copies the header
        /// fields. WSRowList collects these rows so that ProcessXML can spread the grouping
        /// questions over all of them.
        /// </summary>
        private void ProcessWindowsets(XmlNode oWindowGroupConfiguration, AttributeDisplayRow FirstRow, out AttributeDisplayRowList WSRowList, Guid LineItemID, List<Guid> alWindowIDs, bool GetAll, bool ShowNonVisible, ref int inclusiveWindowCount, PreferenceDictionaries PreferenceDictionaries)
        {
            WSRowList = new AttributeDisplayRowList();
            List<Guid> arrWindowSets = GetWindowSetIDS(LineItemID, oWindowGroupConfiguration, GetAll);
            // The configuration must have a windowsets element, because its children are
            // enumerated without a null check.
            XmlNode xn = oWindowGroupConfiguration.SelectSingleNode("windowsets");
            // The windowset counter advances for every windowset in the XML, matching or not. For
            // example, the second window of the third windowset is labelled "3-2".
            int iWindowsetCount = 1;
            int iWindowCount = 1;
            // LastRow is never reassigned, so every matching windowset writes its name, dimensions
            // and layout questions into FirstRow and adds FirstRow to WSRowList again.
            AttributeDisplayRow LastRow = FirstRow;
            string sWindowSetName = String.Empty;
            IDictionary<string, Preferences.clsPreferences> DimensionPreferences = (PreferenceDictionaries == null ? null : PreferenceDictionaries.DimensionPreferences);
            IDictionary<string, Preferences.clsPreferences> NonDimensionPreferences = (PreferenceDictionaries == null ? null : PreferenceDictionaries.NonDimensionPreferences);

            foreach (XmlNode ws in xn.ChildNodes)
            {
                if (arrWindowSets.Contains(new Guid(ws.SelectSingleNode("id").Attributes["Value"].Value)))
                {
                    string wsGroupName = String.Empty;
                    XmlNode wsGroupNameNode = ws.SelectSingleNode("wsgroupname");
                    if (wsGroupNameNode != null)
                    {
                        wsGroupName = wsGroupNameNode.Attributes["Value"].Value.ToUpper();
                    }
                    WSRowList.Add(LastRow);
                    XmlNode WindowsetNameNode = ws.SelectSingleNode("wsname");
                    if (WindowsetNameNode != null)
                    {
                        sWindowSetName = WindowsetNameNode.Attributes["Value"].Value;
                        LastRow.AddDisplayRecord("Windowset Name", sWindowSetName, AttributeDataType.WindowsetName, CommonLibraryResources.Strings.WindowsetName);
                    }
                    // The group-level dimensions are added again for each matching windowset, next
                    // to that windowset's own dimensions.
                    ProcessDimensions(oWindowGroupConfiguration.SelectSingleNode("dimensions"), GetAll, ShowNonVisible, AttributeDataType.WindowGroupDimension, LastRow, null, DimensionPreferences);
                    ProcessDimensions(ws.SelectSingleNode("dimensions"), GetAll, ShowNonVisible, AttributeDataType.WindowsetDimension, LastRow, null, DimensionPreferences);
                    XmlNode QuestionsNode = ws.SelectSingleNode("layoutquestions");
                    // Layout questions read only currentfloatvalue, with the same fallback to
                    // currentstringvalue. Visibility defaults to true. There is no preference
                    // matching and no ShowNonVisible handling.
                    if (QuestionsNode != null)
                    {
                        //This does NOT go through normal ProcessQuestions() path
                        foreach (XmlNode node in QuestionsNode.ChildNodes)
                        {
                            XmlNode IncludeInAttributeDisplayNode = node.SelectSingleNode("IncludeInAttributeDisplay");
                            if (GetAll || (IncludeInAttributeDisplayNode != null && bool.Parse(IncludeInAttributeDisplayNode.Attributes["Value"].Value)))
                            {
                                string sDisplayName = null;
                                string sValue = null;

                                XmlNode DisplayNameNode = node.SelectSingleNode("displayname");
                                if (DisplayNameNode != null)
                                {
                                    sDisplayName = DisplayNameNode.Attributes["Value"].Value;
                                }

                                XmlNode CurrentFloatValueNode = node.SelectSingleNode("currentfloatvalue");
                                if (CurrentFloatValueNode != null)
                                {
                                    sValue = CurrentFloatValueNode.Attributes["Value"].Value;
                                    if (sValue.Length <= 0 || !(float.Parse(sValue, CultureInfo.InvariantCulture) > -1))
                                    {
                                        XmlNode CurrentStringValueNode = node.SelectSingleNode("currentstringvalue");
                                        if (CurrentStringValueNode != null)
                                            sValue = CurrentStringValueNode.Attributes["Value"].Value;
                                    }
                                }
                                var adr = new AttributeDisplayRecord();
                                XmlNode ConsistencyCheckNode = node.SelectSingleNode("CheckConsistency");
                                bool bConsistencyCheck;
                                if (ConsistencyCheckNode != null && bool.TryParse(ConsistencyCheckNode.Attributes["Value"].Value, out bConsistencyCheck))
                                {
                                    adr.ConsistencyCheck = bConsistencyCheck;
                                }
                                ConsistencyCheckNode = node.SelectSingleNode("InconsistencyCheckLocked");
                                bool bLockedForExternal;
                                if (ConsistencyCheckNode != null && bool.TryParse(ConsistencyCheckNode.Attributes["Value"].Value, out bLockedForExternal))
                                {
                                    adr.LockedForExternal = bLockedForExternal;
                                }

                                bool bVisible = true;
                                XmlNode VisibleNode = node.SelectSingleNode("visible");
                                if (VisibleNode != null)
                                {
                                    bool.TryParse(VisibleNode.Attributes["Value"].Value, out bVisible);
                                }

                                if (sValue != null && sDisplayName != null && bVisible)
                                {
                                    adr.AnswerName = sValue;
                                    adr.DisplayName = sDisplayName;
                                    adr.AttributeDataType = AttributeDataType.WindowsetLayoutQuestion;

                                    LastRow.AddDisplayRecord(adr);
                                }
                            }
                        }//foreach lay out question
                    }

                    AttributeDisplayRow Row = LastRow;
                    iWindowCount = 1;
                    // The window counter restarts at 1 for each windowset. Windows that do not
                    // belong to the line item are skipped and do not advance it.
                    foreach (XmlNode node in ws.SelectSingleNode("windows").ChildNodes)
                    {
                        if (alWindowIDs.Contains(new Guid(node.SelectSingleNode("id").Attributes["Value"].Value)))
                        {
                            // Extra rows repeat the header fields and the windowset name, but not
                            // the windowset dimensions or layout questions, which stay on the
                            // first row only.
                            if (iWindowCount > 1)
                            {
                                Row = new AttributeDisplayRow();
                                Row.Description = LastRow.Description;
                                Row.Level = LastRow.Level;
                                Row.RoomLocation = LastRow.RoomLocation;
                                Row.Quantity = LastRow.Quantity;
                                Row.ID = LastRow.ID;
                                Row.LineNumber = LastRow.LineNumber;
                                Row.UnitType = LastRow.UnitType;

                                Row.AddDisplayRecord("Windowset Name", sWindowSetName, AttributeDataType.WindowsetName, CommonLibraryResources.Strings.WindowsetName);
                                // Appended to the main list as well as to WSRowList, so the extra
                                // row follows everything added so far.
                                AddRecord(Row);
                                WSRowList.Add(Row);
                            }
                            ProcessWindow(node, Row, iWindowCount, GetAll, ShowNonVisible, ref inclusiveWindowCount, NonDimensionPreferences, wsGroupName);
                            Row.AddDisplayRecord("Unit #", String.Format("{0}-{1}", iWindowsetCount, iWindowCount), AttributeDataType.WindowsetID, CommonLibraryResources.Strings.UnitNo);
                            // Uses the counter shared across the master's line items. Starting at
                            // 1, a window with two subunits is raised to 3 by ProcessWindow and
                            // gets "1-3". The counter then becomes 4, so the next window without
                            // subunits gets "1-4".
                            Row.UnitNumber = String.Format("{0}-{1}", iWindowsetCount, inclusiveWindowCount);
                            iWindowCount++;
                            inclusiveWindowCount = inclusiveWindowCount + 1;
                        }
                    }
                }
                iWindowsetCount++;
            }
        }

        /// <summary>
        /// Writes the rows as AttributeDisplayData, then AttributeDisplayRows, then the content
        /// produced by the row list, with the flag passed through. The writer is flushed and closed
        /// before the builder is read, so the returned string is complete.
        /// </summary>
        public string GetSerialization(bool forUnitConfigurationHistory)
        {
            StringBuilder sbXML = new StringBuilder();
            XmlWriter srlz = XmlWriter.Create(sbXML, XmlSettingHelper.GetSettings());

            //start the filter
            srlz.WriteStartElement("AttributeDisplayData");
            srlz.WriteStartElement("AttributeDisplayRows");
            AttributeDisplayRows.GetSerialization(srlz, forUnitConfigurationHistory);
            srlz.WriteEndElement();//AttributeDisplayRows
            srlz.WriteEndElement();//AttributeDisplayData

            srlz.Flush();
            srlz.Close();
            return sbXML.ToString();
        }

        /// <summary>
        /// Adds rows from each element child of AttributeDisplayRows and skips other node types
        /// such as whitespace or comments. Existing rows are not cleared, and the consistency lists
        /// are not touched.
        /// </summary>
        public void LoadSerialization(string sXML)
        {
            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(sXML);
            foreach (XmlNode xn in xmlDoc.DocumentElement.SelectSingleNode("AttributeDisplayRows").ChildNodes)
            {
                if (xn.NodeType == XmlNodeType.Element)
                {
                    AttributeDisplayRows.LoadSerialization(xn);
                }
            }
        }


        /// <summary>
        /// The two preference lookups built for one brand. Dimension entries are keyed by
        /// upper-case name, and the others by name plus '|' plus upper-case group.
        /// </summary>
        private class PreferenceDictionaries
        {
            public IDictionary<string, Preferences.clsPreferences> DimensionPreferences;
            public IDictionary<string, Preferences.clsPreferences> NonDimensionPreferences;
        }
    }
}
