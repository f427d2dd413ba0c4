/*
 * Holds touch time settings read from an XML element named touchtimeconfiguration, matched in any
 * letter case, and exposes them read-only. The constructor creates empty number lists and a
 * default display order of Survey, Install, Removal. The internal LoadConfiguration method then
 * overwrites fields from child elements whose names match case-insensitively and ignores unknown
 * elements. Parsing never throws on bad text, but a failed TryParse writes 0 or false into the
 * field. The number lists accumulate distinct values, while the display order is replaced by the
 * element's comma-separated list.
 */
using ZALDETIA.CommonLibrary;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml;

namespace ZALDETIA.ApplicationConfiguration
{
    public class TouchTimeConfiguration
    {
        #region private variables
        private bool m_bEnabled;
        private bool m_bHideFactor;
        private bool m_bHideCutoff;
        private string m_sSecurityForSetup;
        private string m_sSecurity;
        private int m_iDefaultInterval;
        private int m_iDefaultFactor;
        private int m_iDefaultCutoff;
        /// <summary>
        /// Filled only through LoadValuesIntoList, so each list holds distinct values in first-seen
        /// order.
        /// </summary>
        private List<int> m_lCrewSizes;
        private List<int> m_lSkillLevels;
        private List<int> m_lRateTypes;
        private bool m_bUseReasonCodes;
        /// <summary>
        /// Keeps its three-entry default unless a touchtimesdisplayorder element is present.
        /// </summary>
        private List<TouchTimesContext> m_lstTouchTimesDisplayOrder;
        private bool m_bFilterTouchTimes;
        #endregion
        #region Constructors
        public TouchTimeConfiguration()
        {
            m_lCrewSizes = new List<int>();
            m_lSkillLevels = new List<int>();
            m_lRateTypes = new List<int>();
            m_lstTouchTimesDisplayOrder = new List<TouchTimesContext>();
            m_lstTouchTimesDisplayOrder.Add(TouchTimesContext.Survey);
            m_lstTouchTimesDisplayOrder.Add(TouchTimesContext.Install);
            m_lstTouchTimesDisplayOrder.Add(TouchTimesContext.Removal);
        }
        #endregion
        #region public properties
        public bool Enabled { get { return m_bEnabled; } }
        public string SecurityForSetup { get { return m_sSecurityForSetup; } }
        public string Security { get { return m_sSecurity; } }
        public int DefaultInterval { get { return m_iDefaultInterval; } }
        public bool HideFactor { get { return m_bHideFactor; } }
        public int DefaultFactor { get { return m_iDefaultFactor; } }
        public int DefaultCutoff { get { return m_iDefaultCutoff; } }
        public bool HideCutoff { get { return m_bHideCutoff; } }
        /// <summary>
        /// Returns the field itself, so values loaded later show through an earlier reference.
        /// </summary>
        public IReadOnlyList<int> CrewSizes { get { return m_lCrewSizes; } }
        public IReadOnlyList<int> SkillLevels { get { return m_lSkillLevels; } }
        public IReadOnlyList<int> RateTypes { get { return m_lRateTypes; } }
        public bool UseReasonCodes { get { return m_bUseReasonCodes; } }
        public IReadOnlyList<TouchTimesContext> TouchTimesDisplayOrder { get { return m_lstTouchTimesDisplayOrder; } }
        public bool FilterTouchTimes { get { return m_bFilterTouchTimes; } }
        #endregion

        #region internal methods
        internal void LoadConfiguration(XmlNode ConfigurationNode)
        {
            // A null node or an element with another name returns silently, leaving every default
            // in place.
            if (ConfigurationNode == null)
                return;

            if (ConfigurationNode.Name.ToLower() != "touchtimeconfiguration")
                return;

            // Children are processed in document order, so if an element repeats, its last
            // occurrence decides scalar values.
            foreach (XmlNode node in ConfigurationNode.ChildNodes)
            {
                switch (node.Name.ToLower())
                {
                    case "enabled":
                        {
                            // TryParse sets the out value to false when parsing fails, so
                            // <Enabled>yes</Enabled> leaves Enabled false even if it was true
                            // before.
                            Boolean.TryParse(node.InnerText, out m_bEnabled);
                            break;
                        }
                    case "securityforsetup":
                        {
                            // continue moves to the next child node, so empty text keeps the
                            // previous value. Whitespace-only text is not empty, so "  " is stored
                            // as "" after Trim.
                            if (String.IsNullOrEmpty(node.InnerText))
                                continue;

                            m_sSecurityForSetup = node.InnerText.Trim();
                            break;
                        }
                    case "security":
                        {
                            if (String.IsNullOrEmpty(node.InnerText))
                                continue;

                            m_sSecurity = node.InnerText.Trim();
                            break;
                        }
                    case "defaultinterval":
                        {
                            // Non-numeric text sets the interval to 0, because TryParse writes 0
                            // on failure.
                            int.TryParse(node.InnerText, out m_iDefaultInterval);
                            break;
                        }
                    case "defaultfactor":
                        {
                            int.TryParse(node.InnerText, out m_iDefaultFactor);
                            break;
                        }
                    case "hidefactor":
                        {
                            Boolean.TryParse(node.InnerText, out m_bHideFactor);
                            break;
                        }
                    case "defaultcutoff":
                        {
                            int.TryParse(node.InnerText, out m_iDefaultCutoff);
                            break;
                        }
                    case "hidecutoff":
                        {
                            Boolean.TryParse(node.InnerText, out m_bHideCutoff);
                            break;
                        }
                    case "crewsizes":
                        {
                            // Appends to the existing list without clearing it, so a second load
                            // merges new distinct values into the old ones.
                            LoadValuesIntoList(m_lCrewSizes, node);
                            break;
                        }
                    case "skilllevels":
                        {
                            LoadValuesIntoList(m_lSkillLevels, node);
                            break;
                        }
                    case "ratetypes":
                        {
                            LoadValuesIntoList(m_lRateTypes, node);
                            break;
                        }
                    case "usereasoncodes":
                        {
                            Boolean.TryParse(node.InnerText, out m_bUseReasonCodes);
                            break;
                        }
                    case "touchtimesdisplayorder":
                        {
                            // Clearing first means a present element replaces the default order
                            // entirely, and an empty element leaves the order empty.
                            m_lstTouchTimesDisplayOrder.Clear();
                            foreach (string v in GetListFromDelimitedString(node.InnerText, ","))
                            {
                                int iEnum;
                                // For text "2,,x, 0", the empty piece is dropped by the split and
                                // "x" fails TryParse, leaving entries cast from 2 and 0.
                                // Surrounding spaces are allowed by int.TryParse, and the value is
                                // not checked against defined members.
                                if (int.TryParse(v, out iEnum))
                                    m_lstTouchTimesDisplayOrder.Add((TouchTimesContext)iEnum);
                            }
                            break;
                        }
                    case "filtertouchtimes":
                        {
                            Boolean.TryParse(node.InnerText, out m_bFilterTouchTimes);
                            break;
                        }
                }
            }

        }
        #endregion
        #region private methods
        /// <summary>
        /// Parses each child's inner text as an integer, skipping text that does not parse and
        /// values already present. For children 2, x, 2, 3 the list gains 2 and 3 in that order.
        /// </summary>
        private void LoadValuesIntoList(List<int> CurrentList, XmlNode ConfigurationNode)
        {
            int iTempValue;

            foreach (XmlNode vaNode in ConfigurationNode.ChildNodes)
            {
                if (int.TryParse(vaNode.InnerText, out iTempValue))
                {
                    if (!CurrentList.Contains(iTempValue))
                        CurrentList.Add(iTempValue);
                }
            }

        }
        /// <summary>
        /// Every character of delimiter is a separator, and empty pieces are dropped, so ",1,,2,"
        /// yields "1" and "2".
        /// </summary>
        private List<string> GetListFromDelimitedString(string Input, string delimiter)
        {
            List<string> lstValues = new List<string>();
            foreach (string vsString in Input.Split(delimiter.ToCharArray(), StringSplitOptions.RemoveEmptyEntries))
                lstValues.Add(vsString);
            return lstValues;
        }
        #endregion
    }
}
