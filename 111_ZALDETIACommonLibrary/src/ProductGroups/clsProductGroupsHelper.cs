/*
 * Reads product groups from the database into lookup tables, writes them to XML and reads them
 * back, and decides from them whether an object is visible or filtered for a client on a compare
 * date. GetAllProductGroups builds a Hashtable whose values are lists of groups, keyed by
 * ProductGroupKey from the link table or by the group ID text. GetObjectFilterType then looks up
 * an object's list and combines AmIVisible with GetReturnCodeFromProductGroupList, both measured
 * against the compare date fixed in the constructor. The per-database cache of whether
 * ProductGroups has a Deleted column lives on the instance, so reusing one helper avoids repeating
 * that check on remote connections.
 */
using System;
using ZALDETIA.LocalDataAccess;
using System.Data;
using System.Data.SqlClient;
using WeltaRia;
using System.Collections;
using System.Collections.Generic;
using System.Xml;
using System.Globalization;
using ZALDETIA.CommonLibrary.Quotation;
using System.Text;

namespace ZALDETIA.CommonLibrary.ProductGroups
{
    public class clsProductGroupsHelper
    {
        /// <summary>
        /// Filled only for remote connections. It maps a database name to whether ProductGroups has
        /// a Deleted column, so the schema query runs once per database for this instance.
        /// </summary>
        Dictionary<string, bool> m_oDeletedColumnExists = null;
        /// <summary>
        /// The day that the instance methods' date checks use; it never has a time part.
        /// </summary>
        private DateTime m_dtCompareDate;

        public clsProductGroupsHelper(DateTime CompareDate)
        {
            // MinValue stands for "no date given" and becomes today. Any other value loses its
            // time, so a group whose quote stop is that day still counts as open.
            m_dtCompareDate = (CompareDate == DateTime.MinValue) ? DateTime.Today.Date : CompareDate.Date;
        }

        public DateTime CompareDate
        {
            get { return m_dtCompareDate; }
        }

        /// <summary>
        /// Builds the XML by string joining, with the Name escaped for markup characters.
        /// Business segments are not written, and the date format uses the
        /// current culture, unlike WriteProductGroupXML.
        /// </summary>
        public string SerializeProductGroup(clsProductGroup oPG)
        {
            StringBuilder oXML = new StringBuilder();
            oXML.Append("<ProductGroup>");
            oXML.Append("\n");
            oXML.Append("<ID>" + oPG.ID.ToString() + "</ID>");
            oXML.Append("\n");
            // Only &, < and > are escaped. The exact text matters because the copies stored in the
            // configurators, which UpdatePrefGlobalChangesXML finds with CHARINDEX, are this
            // output. Changing spacing, element order or escaping here stops older copies from
            // being found.
            oXML.Append("<Name>" + (oPG.Name ?? String.Empty).Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;") + "</Name>");
            oXML.Append("\n");
            // An unset date is MinValue and prints as the first day of year 1.
            oXML.Append("<StartQuoteDate>" + oPG.StartQuoteDate.ToString("yyyy-MM-dd") + "</StartQuoteDate>");
            oXML.Append("\n");
            oXML.Append("<StartOrderDate>" + oPG.StartOrderDate.ToString("yyyy-MM-dd") + "</StartOrderDate>");
            oXML.Append("\n");
            oXML.Append("<StartShipDate>" + oPG.StartShipDate.ToString("yyyy-MM-dd") + "</StartShipDate>");
            oXML.Append("\n");
            oXML.Append("<StopQuoteDate>" + oPG.StopQuoteDate.ToString("yyyy-MM-dd") + "</StopQuoteDate>");
            oXML.Append("\n");
            oXML.Append("<StopOrderDate>" + oPG.StopOrderDate.ToString("yyyy-MM-dd") + "</StopOrderDate>");
            oXML.Append("\n");
            oXML.Append("<StopShipDate>" + oPG.StopShipDate.ToString("yyyy-MM-dd") + "</StopShipDate>");
            oXML.Append("\n");
            oXML.Append("<IsInclude>" + oPG.IsInclude.ToString() + "</IsInclude>");
            oXML.Append("\n");
            // The enum is written as its number, which ReadProductGroupXML casts back.
            oXML.Append("<ProductGroupType>" + Convert.ToInt32(oPG.ProductGroupType).ToString() + "</ProductGroupType>");
            oXML.Append("\n");
            oXML.Append("<Clients>");
            oXML.Append("\n");
            // Each client GUID is written in its default hyphenated form, one element per line.
            foreach (Guid g in oPG.ClientList)
            {
                oXML.Append("<Client>" + g.ToString() + "</Client>");
                oXML.Append("\n");
            }
            oXML.Append("</Clients>");
            oXML.Append("\n");
            oXML.Append("</ProductGroup>");
            oXML.Append("\n");
            return oXML.ToString();
        }

        /// <summary>
        /// The configurators' preferences, global changes and series global changes keep the product
        /// groups they use as SerializeProductGroup writes them. Each copy of OldXML there is replaced
        /// by NewXML, or removed when the group is Deleted, and the column's last-updated time is
        /// set, so the clients take the new XML at their next synchronisation.
        /// </summary>
        public void UpdatePrefGlobalChangesXML(clsProductGroup ProductGroup, SqlConnection CenterPointConnection, SqlConnection ParadigmPlusConnection, string OldXML, string NewXML, bool Deleted)
        {
            // Each row pairs a Configurators text column with the column that records when it last
            // changed. The names are joined into the SQL text because column names cannot be
            // passed as parameters.
            string[,] sColumns = { { "Preferences", "PrefLastUpdated" }, { "GlobalChanges", "GCLastUpdated" }, { "GlobalChangesSeries", "GCSLastUpdated" } };
            for (int i = 0; i < sColumns.GetLength(0); i++)
            {
                // The cast gives REPLACE and CHARINDEX an nvarchar(max) value. The WHERE clause
                // limits the update to rows that contain OldXML, so rows without it keep their
                // timestamp, and REPLACE changes every copy within a matching row.
                string sColumn = "CAST(" + sColumns[i, 0] + " AS nvarchar(max))";
                using (SqlCommand oCmd = new SqlCommand("UPDATE Configurators SET " + sColumns[i, 0] + " = REPLACE(" + sColumn + ", @OldXML, @NewXML), " + sColumns[i, 1] + " = GETDATE() WHERE CHARINDEX(@OldXML, " + sColumn + ") > 0", CenterPointConnection))
                {
                    oCmd.Parameters.AddWithValue("@OldXML", OldXML);
                    // An empty replacement cuts the group's XML out of the text.
                    oCmd.Parameters.AddWithValue("@NewXML", Deleted ? String.Empty : NewXML);
                    oCmd.ExecuteNonQuery();
                }
            }
        }

        /// <summary>
        /// Writes one ProductGroups element with a ProductGroup child per list item, in the layout
        /// ReadProductGroupXML reads. Dates use the invariant culture, so the reader's
        /// TryParseExact with the same pattern accepts them. Business segments are not written, so
        /// a group read back has no codes and applies to every segment.
        /// </summary>
        public void WriteProductGroupXML(XmlWriter oWriter, List<clsProductGroup> oList)
        {
            CultureInfo ci = CultureInfo.InvariantCulture;

            oWriter.WriteStartElement("ProductGroups");
            foreach (clsProductGroup a in oList)
            {

                oWriter.WriteStartElement("ProductGroup");
                oWriter.WriteElementString("ID", a.ID.ToString());
                // XmlWriter escapes the name here, unlike the hand-built text in
                // SerializeProductGroup.
                oWriter.WriteElementString("Name", a.Name);
                oWriter.WriteElementString("StartQuoteDate", a.StartQuoteDate.ToString("yyyy-MM-dd", ci));
                oWriter.WriteElementString("StartOrderDate", a.StartOrderDate.ToString("yyyy-MM-dd", ci));
                oWriter.WriteElementString("StartShipDate", a.StartShipDate.ToString("yyyy-MM-dd", ci));
                oWriter.WriteElementString("StopQuoteDate", a.StopQuoteDate.ToString("yyyy-MM-dd", ci));
                oWriter.WriteElementString("StopOrderDate", a.StopOrderDate.ToString("yyyy-MM-dd", ci));
                oWriter.WriteElementString("StopShipDate", a.StopShipDate.ToString("yyyy-MM-dd", ci));
                // bool.ToString gives True or False, which bool.TryParse reads back.
                oWriter.WriteElementString("IsInclude", a.IsInclude.ToString());
                oWriter.WriteElementString("ProductGroupType", Convert.ToInt32(a.ProductGroupType).ToString());
                oWriter.WriteStartElement("Clients");
                foreach (Guid g in a.ClientList)
                {
                    oWriter.WriteElementString("Client", g.ToString());
                }
                oWriter.WriteEndElement();
                oWriter.WriteEndElement();
            }
            oWriter.WriteEndElement();
        }

        /// <summary>
        /// This method reads Product Group XML from the AcctgLink class
        /// </summary>
        /// <param name="Node">XmlNode pointing to the root of the Product Group (contains one or more Product Groups)</param>
        /// <param name="ClientID">Optional GUID for the client - if Guid.Empty isn't passed group will only be read if IsInclude and Client IDs inside match the Client Ids passed in, If we pass Guid.Empty to the method we don't check if the client ID is inside or outside</param>
        /// <returns>List of clsProductGroups read from the XML node. If nothing is found the count of the List = 0</returns>
        public static List<clsProductGroup> ReadProductGroupXML(XmlNode Node, Guid ClientID)
        {
            CultureInfo ci = CultureInfo.InvariantCulture;

            List<clsProductGroup> alPG = new List<clsProductGroup>();
            DateTime dt2;
            int i2;
            bool b2;

            // A null node gives an empty list rather than an exception.
            if (Node != null)
            {
                // Only direct ProductGroup children of Node are taken, and each becomes one group
                // even when none of its elements parse.
                XmlNodeList oNodeList = Node.SelectNodes("ProductGroup");
                clsProductGroup oPG;
                foreach (XmlNode oPGNode in oNodeList)
                {
                    oPG = new clsProductGroup();
                    oPG.ClientList = new List<Guid>();

                    // Elements are matched by name in any order; unknown names, comments and text
                    // nodes are ignored. A value that fails to parse leaves the parameterless
                    // constructor's default: ID -1, MinValue dates, exclude mode and Normal type.
                    foreach (XmlNode oNode in oPGNode.ChildNodes)
                    {
                        if (oNode.NodeType == XmlNodeType.Element)
                        {
                            switch (oNode.Name)
                            {
                                case "ID":
                                    if (int.TryParse(oNode.InnerText, out i2))
                                    {
                                        oPG.ID = i2;
                                    }
                                    break;
                                case "Name":
                                    oPG.Name = oNode.InnerText;
                                    break;
                                case "StartQuoteDate":
                                    // A year-1 date reads back as MinValue, so an unset date
                                    // written by WriteProductGroupXML stays unset.
                                    if (DateTime.TryParseExact(oNode.InnerText, "yyyy-MM-dd", ci, DateTimeStyles.None, out dt2))
                                    {
                                        oPG.StartQuoteDate = dt2;
                                    }
                                    break;
                                case "StartOrderDate":
                                    if (DateTime.TryParseExact(oNode.InnerText, "yyyy-MM-dd", ci, DateTimeStyles.None, out dt2))
                                    {
                                        oPG.StartOrderDate = dt2;
                                    }
                                    break;
                                case "StartShipDate":
                                    if (DateTime.TryParseExact(oNode.InnerText, "yyyy-MM-dd", ci, DateTimeStyles.None, out dt2))
                                    {
                                        oPG.StartShipDate = dt2;
                                    }
                                    break;
                                case "StopQuoteDate":
                                    if (DateTime.TryParseExact(oNode.InnerText, "yyyy-MM-dd", ci, DateTimeStyles.None, out dt2))
                                    {
                                        oPG.StopQuoteDate = dt2;
                                    }
                                    break;
                                case "StopOrderDate":
                                    if (DateTime.TryParseExact(oNode.InnerText, "yyyy-MM-dd", ci, DateTimeStyles.None, out dt2))
                                    {
                                        oPG.StopOrderDate = dt2;
                                    }
                                    break;
                                case "StopShipDate":
                                    if (DateTime.TryParseExact(oNode.InnerText, "yyyy-MM-dd", ci, DateTimeStyles.None, out dt2))
                                    {
                                        oPG.StopShipDate = dt2;
                                    }
                                    break;
                                case "IsInclude":
                                    if (bool.TryParse(oNode.InnerText, out b2))
                                    {
                                        oPG.IsInclude = b2;
                                    }
                                    break;
                                case "ProductGroupType":
                                    if (int.TryParse(oNode.InnerText, out i2))
                                    {
                                        // Any integer is cast, including one that names no
                                        // ProductGroupTypes member.
                                        oPG.ProductGroupType = (ProductGroupTypes)i2;
                                    }
                                    break;
                                case "Clients":
                                    foreach (XmlNode oChild in oNode.SelectNodes("Client"))
                                    {
                                        Guid g2;
                                        if (XmlUtilities.TryParseGuid(oChild.InnerText, out g2))
                                        {
                                            // With a specific ClientID, only that GUID is kept.
                                            // AffectsClient and AmIVisible only ask whether this
                                            // client is in the list, so their answer for that
                                            // client is the same as with the full list.
                                            if (ClientID.Equals(Guid.Empty) || ClientID.Equals(g2))
                                            {
                                                oPG.ClientList.Add(g2);
                                            }
                                        }
                                    }
                                    break;
                            }
                        }
                    }

                    alPG.Add(oPG);
                }
            }
            return alPG;
        }

        /// <summary>
        /// This static method determines if an object is visible or not based on the product groups
        /// </summary>
        /// <param name="UseProductGroups">If False, this method immediately returns TRUE because this client doesn't care about product group settings</param>
        /// <param name="ProductGroups">The list of clsProductGroup objects to base it upon</param>
        /// <param name="refDate">The date with which to base things upon</param>
        /// <param name="ClientID">GUID of the client in use</param>
        /// <returns></returns>
        public static Boolean AmIVisible(Boolean UseProductGroups, List<clsProductGroup> ProductGroups, DateTime refDate, Guid ClientID, string bizSegmentCode)
        {
            // Starts false, so when groups are present the object is visible only if at least one
            // group passes every check below.
            Boolean bVisible = false;

            // Returns true when product groups are off or the list is empty; ProductGroups is not
            // touched when UseProductGroups is false.
            if (UseProductGroups && ProductGroups.Count > 0)
            {
                foreach (clsProductGroup oPG in ProductGroups)
                {
                    // Segment test: the group covers every segment, no segment code was given, or
                    // the code is listed. The next if is its only body, so both tests must pass,
                    // and a group of any type other than Normal never makes the object visible.
                    if( oPG.AppliesToAllBusinessSegments() || String.IsNullOrEmpty(bizSegmentCode) || oPG.BusinessSegmentsThisAppliesTo.Contains(bizSegmentCode))
                    if (oPG.IsInclude == oPG.ClientList.Contains(ClientID)  &&  oPG.ProductGroupType == ProductGroupTypes.Normal)
                    {
                        // Any matching Normal group that is open for the date makes the object
                        // visible, whatever the order of ProductGroups.
                        bVisible = bVisible || oPG.IsAvailableForQuote(refDate);
                    }
                }
            }
            else
            {
                bVisible = true;
            }
            return bVisible;
        }

        public bool IsObjectAvailable(DateTime SearchDate, Guid ClientID, List<clsProductGroup> PGList, ProductGroupStages PGStage)
        {
            // Returns on the first group that concerns the client and is open on SearchDate for
            // the chosen stage; an empty list, or no such group, gives false. Unlike AmIVisible,
            // type and business segment are not checked here.
            foreach (clsProductGroup oPG in PGList)
            {
                switch (PGStage)
                {
                    case ProductGroupStages.Quote:
                        if (oPG.AffectsClient(ClientID) && oPG.IsAvailableForQuote(SearchDate))
                        {
                            return true;
                        }
                        break;
                    case ProductGroupStages.Order:
                        if (oPG.AffectsClient(ClientID) && oPG.IsAvailableForOrder(SearchDate))
                        {
                            return true;
                        }
                        break;
                    case ProductGroupStages.Ship:
                        if (oPG.AffectsClient(ClientID) && oPG.IsAvailableForShip(SearchDate))
                        {
                            return true;
                        }
                        break;
                    // A stage value outside the three cases returns false at the first group, and
                    // never reaches later groups.
                    default:
                        return false;
                }
            }
            return false;
        }

        public FilteringTypes GetObjectFilterType(Hashtable oHashTable, ProductGroupKey Key, Guid ClientID, string bizSegmentCode, ProductGroupInterface FilterObject)
        {
            // Without a list under Key, the object is NotFiltered and no active group is found.
            FilteringTypes eRetval = FilteringTypes.NotFiltered;
            clsProductGroup activePG = null;
            clsProductGroup oTempPG = null;

            // A value is expected to be a List of groups, as GetAllProductGroups stores them, or
            // absent.
            List<clsProductGroup> alTemp = (List<clsProductGroup>)oHashTable[Key];
            if (alTemp != null)
            {
                // Visibility is checked with product groups forced on. When it fails, the result
                // becomes FilteredBecauseOfProductGroupDates even if
                // GetReturnCodeFromProductGroupList found an open group, for example one that is
                // open but not Normal or that is limited to another segment.
                Boolean visible = clsProductGroupsHelper.AmIVisible(true, alTemp, m_dtCompareDate, ClientID, bizSegmentCode);
                eRetval = GetReturnCodeFromProductGroupList(alTemp, ref oTempPG, ClientID);
                if (!visible)
                {
                    eRetval = FilteringTypes.FilteredBecauseOfProductGroupDates;
                }
                activePG = oTempPG;
            }

            if (FilterObject != null)
            {
                // The object's active group is replaced when one was found, or set to null when it
                // had none; a null result never clears a group it already holds.
                if (activePG != null || FilterObject.ActiveProductGroup == null)
                {
                    FilterObject.ActiveProductGroup = activePG;
                }
            }
            return eRetval;
        }

        /// <summary>
        /// This method takes a List that is passed in, loops through it, and returns the Enum value that tells the return code
        /// </summary>
        /// <param name="oList">List of clsProductGroups to check for return code</param>
        /// <param name="oTempPG">Reference to whichever object CAUSED it to be filtered - it is set to null if NOT filtered</param>
        /// <returns>ENUM FilteringTypes that indicates the type of filtering when evaluating Product Group masterfile</returns>
        public FilteringTypes GetReturnCodeFromProductGroupList(List<clsProductGroup> oList, ref clsProductGroup oTempPG, Guid ClientID)
        {
            FilteringTypes eRetval = FilteringTypes.NotFiltered;
            clsProductGroup oInactiveTempCandidate = null;
            clsProductGroup oActiveTempCandidate = null;
            int ApplicableRows = 0;

            // A null or empty list gives NotFiltered and no group.
            if (oList == null || oList.Count == 0)
            {
                oTempPG = null;
                return eRetval;
            }

            foreach (clsProductGroup oPG in oList)
            {
                // Guid.Empty makes every group applicable. Otherwise a group applies when
                // IsInclude agrees with the client's presence in its list, as in AffectsClient.
                if (ClientID == Guid.Empty || oPG.IsInclude == oPG.ClientList.Contains(ClientID))
                {
                    ApplicableRows += 1;
                    // Applicable groups are sorted into the first one open for quoting on
                    // m_dtCompareDate and one closed candidate. Open groups after the first change
                    // nothing.
                    if (!oPG.IsAvailableForQuote(m_dtCompareDate) && oInactiveTempCandidate == null)
                    {
                        //We haven't hit an inactive one yet, and this is our first one
                        oInactiveTempCandidate = oPG;
                    }
                    else if (!oPG.IsAvailableForQuote(m_dtCompareDate) && oInactiveTempCandidate != null)
                    {
                        // A later closed group takes over when its quote start is on or after the
                        // candidate's or its stop is on or before it. For example, with a
                        // candidate from day 10 to day 20 and a group from day 5 to day 15, 15 <=
                        // 20, so the new group becomes the candidate. A group with a MinValue stop
                        // always passes the second test.
                        if (oPG.StartQuoteDate >= oInactiveTempCandidate.StartQuoteDate || oPG.StopQuoteDate <= oInactiveTempCandidate.StopQuoteDate)
                        {
                            //We've hit an inactive one already, but this one is more restrictive
                            oInactiveTempCandidate = oPG;
                        }
                    }
                    else if (oPG.IsAvailableForQuote(m_dtCompareDate) && oActiveTempCandidate == null)
                    {
                        oActiveTempCandidate = oPG;
                    }
                } //end if oPG.IsInclude...
            }

            // No applicable group gives NotFiltered and null. Any open one gives NotFiltered with
            // the first open group. Otherwise the closed candidate is returned with
            // FilteredBecauseOfProductGroupDates.
            if (ApplicableRows == 0)
            {
                oTempPG = null;
                eRetval = FilteringTypes.NotFiltered;
            }
            else if (oActiveTempCandidate != null)
            {
                oTempPG = oActiveTempCandidate;
            }
            else
            {
                oTempPG = oInactiveTempCandidate;
                eRetval = FilteringTypes.FilteredBecauseOfProductGroupDates;
            }
            return eRetval;
        }

        /// <summary>
        /// This method reads all of the product groups together with their business segments, their assignment to the
        /// given client and, if requested, the objects linked to them.
        /// </summary>
        /// <returns></returns>
        public Hashtable GetAllProductGroups(IDbConnection PPlusConnection, Guid ClientID, Boolean UseLinkTable, out IDictionary<string, clsProductGroup> ProductGroupsByName, out LinkedObjectsForProductGroupsFlags UsedProductGroupObjectFilterTypes, Boolean IsRemote, DBSchemaVersions? DBSchemaVersion)
        {
            Hashtable oPGHashtable = new Hashtable();
            Dictionary<int, clsProductGroup> dicPGsByID = new Dictionary<int, clsProductGroup>();
            ProductGroupsByName = new Dictionary<string, clsProductGroup>();
            UsedProductGroupObjectFilterTypes = LinkedObjectsForProductGroupsFlags.None;
            object oTemp;
            int i1;

            // The provider type is only looked up for local connections; for remote ones it stays
            // null when the ClientID parameter is added.
            DataProviderType? eDataProviderType = null;
            if (!IsRemote)
            {
                eDataProviderType = ZALDETIA.LocalDataAccess.DBFactory.GetDataProviderTypeFromConnection(PPlusConnection);
            }
            using (IDbCommand oDBCmd = PPlusConnection.CreateCommand())
            {
                oDBCmd.Connection = PPlusConnection;
                Boolean DeletedColumnExists = false;
                // Only remote connections check for a Deleted column. Locally, DeletedColumnExists
                // stays false, so no Deleted filter is added to the ProductGroups or client
                // queries.
                if (IsRemote)
                {
                    if (m_oDeletedColumnExists == null)
                    {
                        m_oDeletedColumnExists = new Dictionary<string, bool>();
                    }
                    string strDatabase = PPlusConnection.Database;
                    if (m_oDeletedColumnExists.ContainsKey(strDatabase))
                    {
                        DeletedColumnExists = m_oDeletedColumnExists[strDatabase];
                    }
                    else
                    {
                        oDBCmd.CommandText = "SELECT " + SQLHelper.GetDoesColumnExistAsBitQueryText("dbo", "ProductGroups", "Deleted");
                        oTemp = oDBCmd.ExecuteScalar();
                        // A result that is null, DBNull or not 1 counts as no column, and the
                        // answer is cached under the database name.
                        DeletedColumnExists = (oTemp != null && oTemp != DBNull.Value && (int)oTemp == 1);
                        m_oDeletedColumnExists.Add(strDatabase, DeletedColumnExists);
                    }
                }
                string strSQL = "SELECT * FROM ProductGroups";
                if (DeletedColumnExists)
                {
                    strSQL += " WHERE Deleted IS NULL OR Deleted = 0";
                }
                oDBCmd.CommandText = strSQL;

                using (IDataReader oDR = oDBCmd.ExecuteReader())
                {
                    while (oDR.Read())
                    {
                        i1 = Convert.ToInt32(oDR["ID"]);
                        string strName = oDR["Name"].ToString();
                        ProductGroupTypes eProductGroupType = ProductGroupTypes.Normal;
                        bool bIsInclude = Convert.ToBoolean(oDR["IsInclude"]);
                        // Reading Type is wrapped in try/catch, so a missing Type column or an
                        // unconvertible value leaves the group Normal.
                        try
                        {
                            oTemp = oDR["Type"];
                            if (oTemp != DBNull.Value)
                            {
                                eProductGroupType = (ProductGroupTypes)Convert.ToInt32(oTemp);
                            }
                        }
                        catch
                        {
                        }
                        DateTime Start1, Start2, Start3, Stop1, Stop2, Stop3;
                        // Only Normal groups take their dates from the row. Other types get
                        // MinValue for all six dates, so their date checks always pass. A NULL
                        // date column becomes MinValue, meaning no start or no end.
                        if (eProductGroupType == ProductGroupTypes.Normal)
                        {
                            oTemp = oDR["StartQuoteDate"];
                            if (oTemp == null || oTemp == DBNull.Value)
                            {
                                Start1 = DateTime.MinValue;
                            }
                            else
                            {
                                Start1 = (DateTime)oTemp;
                            }

                            oTemp = oDR["StopQuoteDate"];
                            if (oTemp == null || oTemp == DBNull.Value)
                            {
                                Stop1 = DateTime.MinValue;
                            }
                            else
                            {
                                Stop1 = (DateTime)oTemp;
                            }

                            oTemp = oDR["StartOrderDate"];
                            if (oTemp == null || oTemp == DBNull.Value)
                            {
                                Start2 = DateTime.MinValue;
                            }
                            else
                            {
                                Start2 = (DateTime)oTemp;
                            }

                            oTemp = oDR["StopOrderDate"];
                            if (oTemp == null || oTemp == DBNull.Value)
                            {
                                Stop2 = DateTime.MinValue;
                            }
                            else
                            {
                                Stop2 = (DateTime)oTemp;
                            }

                            oTemp = oDR["StartShipDate"];
                            if (oTemp == null || oTemp == DBNull.Value)
                            {
                                Start3 = DateTime.MinValue;
                            }
                            else
                            {
                                Start3 = (DateTime)oTemp;
                            }

                            oTemp = oDR["StopShipDate"];
                            if (oTemp == null || oTemp == DBNull.Value)
                            {
                                Stop3 = DateTime.MinValue;
                            }
                            else
                            {
                                Stop3 = (DateTime)oTemp;
                            }
                        }
                        else
                        {
                            Start1 = DateTime.MinValue;
                            Start2 = DateTime.MinValue;
                            Start3 = DateTime.MinValue;
                            Stop1 = DateTime.MinValue;
                            Stop2 = DateTime.MinValue;
                            Stop3 = DateTime.MinValue;
                        }

                        // The constructor passes the dates through DateOnly, so times stored in
                        // the database are dropped. The client and segment lists start empty and
                        // are filled by the queries below.
                        clsProductGroup oPG = new clsProductGroup(i1, strName, Start1, Start2, Start3, Stop1, Stop2, Stop3, bIsInclude, eProductGroupType, new List<Guid>(), new List<string>());
                        // When two rows share a name, the later one is kept in
                        // ProductGroupsByName; the ID map keeps both.
                        ProductGroupsByName[strName] = oPG;
                        dicPGsByID[i1] = oPG;
                    } //oDR.Read()
                } //using (IDataReader oDR

                // A null schema version is treated as new enough. On remote connections, the
                // segment rows are filtered on Deleted without the column check used for
                // ProductGroups.
                if (!DBSchemaVersion.HasValue || DBSchemaVersion >= DBSchemaVersions.PGandBSPricing)
                {
                    strSQL = "SELECT ProductGroupID, BusinessSegment FROM ProductGroupsToBusinessSegments";
                    if (IsRemote)
                    {
                        strSQL += " WHERE Deleted IS NULL OR Deleted = 0";
                    }
                    oDBCmd.CommandText = strSQL;

                    IDataReader dr = null;
                    // A failing segment query is swallowed; the groups then have no codes and
                    // apply to every business segment.
                    try
                    {
                        dr = oDBCmd.ExecuteReader();
                    }
                    catch
                    {
                    }
                    if (dr != null)
                    {
                        using (dr)
                        {
                            while (dr.Read())
                            {
                                oTemp = dr["ProductGroupID"];
                                if (oTemp != null && oTemp != DBNull.Value)
                                {
                                    i1 = Convert.ToInt32(oTemp);
                                    // Rows for a group not loaded above, such as one filtered out
                                    // as deleted, are skipped.
                                    if (dicPGsByID.ContainsKey(i1))
                                    {
                                        oTemp = dr["BusinessSegment"];
                                        if (oTemp != null && oTemp != DBNull.Value)
                                        {
                                            dicPGsByID[i1].BusinessSegmentsThisAppliesTo.Add(oTemp.ToString());
                                        }
                                    }
                                }
                            }
                        } //oDR.Read()
                    }
                }

                // Only the given client's assignments are read, so each ClientList holds nothing
                // but ClientID entries. That is all the IsInclude == Contains(ClientID) checks
                // need.
                strSQL = "SELECT ProductGroupID FROM ProductGroupsToClients WHERE ClientID = @ClientID";
                if (DeletedColumnExists)
                {
                    strSQL += " AND (Deleted IS NULL OR Deleted = 0)";
                }
                DBFactory.AddParameterGuid(oDBCmd, "@ClientID", ClientID, eDataProviderType);

                oDBCmd.CommandText = strSQL;

                using (IDataReader oDR = oDBCmd.ExecuteReader())
                {
                    while (oDR.Read())
                    {
                        oTemp = oDR["ProductGroupID"];
                        if (oTemp != null && oTemp != DBNull.Value)
                        {
                            i1 = Convert.ToInt32(oTemp);
                            if (dicPGsByID.ContainsKey(i1))
                            {
                                dicPGsByID[i1].ClientList.Add(ClientID);
                            }
                        }
                    } //oDR.Read()
                } //using (IDataReader oDR

                // The command is reused, so @ClientID is cleared before the link queries.
                oDBCmd.Parameters.Clear();

                if (UseLinkTable)
                {
                    Boolean bUsePGSubObjects = true;
                    IDataReader oLinkDR;
                    // The first query asks for the extra object-ID pairs. If it throws, the
                    // four-column query runs and only the first pair is read; an error in that
                    // fallback is not caught here.
                    try
                    {
                        oDBCmd.CommandText = "SELECT ProductGroupID,ObjectIDGuid,ObjectIDInt,LinkType,ObjectID2Guid,ObjectID2Int,ObjectID3Guid,ObjectID3Int,ObjectID4Guid,ObjectID4Int,ObjectID5Guid,ObjectID5Int FROM ProductGroupLinks";
                        oLinkDR = oDBCmd.ExecuteReader();
                    }
                    catch
                    {
                        oDBCmd.CommandText = "SELECT ProductGroupID,ObjectIDGuid,ObjectIDInt,LinkType FROM ProductGroupLinks";
                        oLinkDR = oDBCmd.ExecuteReader();
                        bUsePGSubObjects = false;
                    }

                    using (IDataReader oDR = oLinkDR)
                    {
                        while (oDR.Read())
                        {
                            // Column positions follow the SELECT lists: 0 is the group ID, 1 and 2
                            // are the first GUID/int pair, 3 is LinkType, and the further pairs
                            // are at 4-5, 6-7, 8-9 and 10-11.
                            oTemp = oDR[0];
                            if (oTemp != null && oTemp != DBNull.Value)
                            {
                                i1 = Convert.ToInt32(oTemp);
                                if (dicPGsByID.ContainsKey(i1))
                                {
                                    LinkedObjectsForProductGroups OT = (LinkedObjectsForProductGroups)Convert.ToInt32(oDR[3]);
                                    int? iObjectID = null;
                                    int? iObjectID2 = null;
                                    int? iObjectID3 = null;
                                    Guid? gObjectID = null;
                                    Guid? gObjectID2 = null;

                                    GetProductGroupGuidIntValue(oDR, 1, 2, ref iObjectID, ref iObjectID2, ref iObjectID3, ref gObjectID, ref gObjectID2);
                                    if (bUsePGSubObjects)
                                    {

                                        GetProductGroupGuidIntValue(oDR, 4, 5, ref iObjectID, ref iObjectID2, ref iObjectID3, ref gObjectID, ref gObjectID2);
                                        GetProductGroupGuidIntValue(oDR, 6, 7, ref iObjectID, ref iObjectID2, ref iObjectID3, ref gObjectID, ref gObjectID2);
                                        GetProductGroupGuidIntValue(oDR, 8, 9, ref iObjectID, ref iObjectID2, ref iObjectID3, ref gObjectID, ref gObjectID2);
                                        GetProductGroupGuidIntValue(oDR, 10, 11, ref iObjectID, ref iObjectID2, ref iObjectID3, ref gObjectID, ref gObjectID2);
                                    }

                                    ProductGroupKey oKey = new ProductGroupKey();
                                    // A false result from SetData skips the row.
                                    Boolean AddKey = oKey.SetData(OT, iObjectID, iObjectID2, iObjectID3, gObjectID, gObjectID2, false);

                                    if (AddKey)
                                    {
                                        // Rows whose keys ProductGroupKey treats as the same share
                                        // one list. A group is added once per list, compared by
                                        // reference, since clsProductGroup does not override
                                        // Equals.
                                        List<clsProductGroup> oTempPGList = (List<clsProductGroup>)oPGHashtable[oKey];
                                        if (oTempPGList == null)
                                        {
                                            oTempPGList = new List<clsProductGroup>();
                                            oPGHashtable[oKey] = oTempPGList;
                                        }

                                        clsProductGroup oPG = dicPGsByID[i1];

                                        if (!oTempPGList.Contains(oPG))
                                            oTempPGList.Add(oPG);

                                        // OR-combines the flag for each link type that produced a
                                        // key.
                                        UsedProductGroupObjectFilterTypes = UsedProductGroupObjectFilterTypes | LinkedObjectsForProductGroupStatic.ConvertToFlags(OT);
                                    }
                                }
                            }
                        } //oDR.Read()
                    } //using (IDataReader oDR
                }
                else
                {
                    //This means we have to rely on the IsInclude bool and the presence or absence of ClientIDs in the assocaited arraylist - 
                    //ie. either we clearly must limit with false and an empty arraylist or true with something present, or the PG is being
                    //used for every client by design, and we don't look for a similar key for objects
                    foreach (int iKey in dicPGsByID.Keys)
                    {
                        clsProductGroup oPG = dicPGsByID[iKey];
                        if (oPG.IsInclude == (oPG.ClientList.Count > 0))
                        {
                            List<clsProductGroup> oTempPGList = new List<clsProductGroup>();
                            oTempPGList.Add(oPG);
                            // Here the keys are the group ID as text rather than ProductGroupKey
                            // objects, and each list holds one group.
                            oPGHashtable[oPG.ID.ToString()] = oTempPGList;
                        }
                    }
                }
            } //oDBCmd
            return oPGHashtable;
        }

        private void GetProductGroupGuidIntValue(IDataReader DataReader, int GuidColumnIndex, int IntColumnIndex,
            ref int? IntValue1, ref int? IntValue2, ref int? IntValue3, ref Guid? GuidValue1, ref Guid? GuidValue2)
        {
            // The GUID column takes precedence: when it holds a value, the int column of that pair
            // is not read.
            object oTemp = DataReader[GuidColumnIndex];
            if (oTemp != DBNull.Value)
            {
                // Filled slots are never overwritten. Each value goes to the first empty slot, and
                // values beyond two GUIDs or three ints are dropped. For example, pairs (g, NULL),
                // (NULL, 5), (NULL, 7) give GuidValue1 = g, IntValue1 = 5, IntValue2 = 7.
                Guid g = new Guid(oTemp.ToString());
                if (!GuidValue1.HasValue)
                {
                    GuidValue1 = g;
                }
                else if (!GuidValue2.HasValue)
                {
                    GuidValue2 = g;
                }
            }
            else
            {
                oTemp = DataReader[IntColumnIndex];
                if (oTemp != DBNull.Value)
                {
                    int i = Convert.ToInt32(oTemp);
                    if (!IntValue1.HasValue)
                    {
                        IntValue1 = i;
                    }
                    else if (!IntValue2.HasValue)
                    {
                        IntValue2 = i;
                    }
                    else if (!IntValue3.HasValue)
                    {
                        IntValue3 = i;
                    }
                }
            }
        }

        /// <summary>
        /// True when any list item passes oProductGroup.Matches, which checks that the item's codes
        /// and clients are within oProductGroup's. It stops at the first hit, and an empty list
        /// gives false.
        /// </summary>
        private Boolean DuplicatePG(clsProductGroup oProductGroup, List<clsProductGroup> alList)
        {
            bool match = false;
            foreach (clsProductGroup pgItem in alList)
            {
                if (oProductGroup.Matches(pgItem))
                {
                    match = true;
                    break;
                }
            }
            return match;
        }
    }
}
