/*
 * Builds a grouped report from XML rows of test results and writes it out again as XML with totals
 * for each group. AddRowXMLDataToList parses one row into a ReportXMLPKTestResult, reading each
 * child element only if it is present, and files the result under the group whose ID and name both
 * match, creating that group on first sight. GetSerialization then walks the groups in the order
 * they were created, writes each result's fields, counts the results that fail each check, and
 * appends those counts after the group's results. ReportXMLPKTestGroup and ReportXMLPKTestResult
 * only hold this data.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using ZALDETIA.PKTesting;
using ZALDETIA.CommonLibrary.PKConformanceRules;





namespace ZALDETIA.PKTesting
{
    /// <summary>
    /// The list order is the order in which groups first appeared in the rows added.
    /// </summary>
    public class ReportXMLPKTestGroupList : List<ReportXMLPKTestGroup>
    {
        /// <summary>
        /// RowXML must be a well-formed document, otherwise LoadXml throws. Lookups are by element
        /// name relative to the root, so only its direct children are read.
        /// </summary>
        public void AddRowXMLDataToList(string RowXML)
        {

            XmlDocument doc = new XmlDocument();
            doc.LoadXml(RowXML);

            XmlElement oNode = doc.DocumentElement;

            // Fields whose element is missing keep their defaults. Because BomMatches,
            // DrawingMatches and NomenclatureMatches default to false, a row missing those
            // elements is counted as failing them in GetSerialization.
            ReportXMLPKTestResult PKTestResult = new ReportXMLPKTestResult();

            //load all data from the ROW Element XML
            XmlNode oNodeCheck = oNode.SelectSingleNode("ID");
            if (oNodeCheck != null)
            {
                // Convert.ToInt32 throws a FormatException for text that is not an integer,
                // including empty text.
                PKTestResult.ID = Convert.ToInt32(oNodeCheck.InnerText);
            }
            oNodeCheck = oNode.SelectSingleNode("DisplayName");
            if (oNodeCheck != null)
            {
                PKTestResult.DisplayName = oNodeCheck.InnerText.ToString();
            }
            oNodeCheck = oNode.SelectSingleNode("Comment");
            if (oNodeCheck != null)
            {
                PKTestResult.Comment = oNodeCheck.InnerText.ToString();
            }
            oNodeCheck = oNode.SelectSingleNode("ErrorMessage");
            if (oNodeCheck != null)
            {
                PKTestResult.ErrorMessage = oNodeCheck.InnerText.ToString();
            }
            oNodeCheck = oNode.SelectSingleNode("PricingErrorsCount");
            if (oNodeCheck != null)
            {
                PKTestResult.PricingErrorsCount = Convert.ToInt32(oNodeCheck.InnerText);
            }
            oNodeCheck = oNode.SelectSingleNode("PKConversionErrorsCount");
            if (oNodeCheck != null)
            {
                PKTestResult.PKConversionErrorsCount = Convert.ToInt32(oNodeCheck.InnerText);
            }
            oNodeCheck = oNode.SelectSingleNode("PricingErrorMessage");
            if (oNodeCheck != null)
            {
                PKTestResult.PricingErrorMessage = oNodeCheck.InnerText.ToString();
            }
            oNodeCheck = oNode.SelectSingleNode("PKConversionErrorMessage");
            if (oNodeCheck != null)
            {
                PKTestResult.PKConversionErrorMessage = oNodeCheck.InnerText.ToString();
            }
            oNodeCheck = oNode.SelectSingleNode("ConformanceRuleResultsPK1");
            if (oNodeCheck != null)
            {
                // The whole element, its own tag included, is passed to LoadSerialization.
                PKTestResult.FailedConformanceRulesPK1.LoadSerialization(oNodeCheck.OuterXml);
            }
            oNodeCheck = oNode.SelectSingleNode("ConformanceRuleResultsPK2");
            if (oNodeCheck != null)
            {
                PKTestResult.FailedConformanceRulesPK2.LoadSerialization(oNodeCheck.OuterXml);
            }
            oNodeCheck = oNode.SelectSingleNode("BomMatches");
            if (oNodeCheck != null)
            {
                // Convert.ToBoolean accepts "True" or "False" in any letter case, which matches
                // the bool.ToString output that GetSerialization writes.
                PKTestResult.BomMatches = Convert.ToBoolean(oNodeCheck.InnerText.ToString());
            }
            oNodeCheck = oNode.SelectSingleNode("DrawingMatches");
            if (oNodeCheck != null)
            {
                PKTestResult.DrawingMatches =Convert.ToBoolean( oNodeCheck.InnerText.ToString());
            }
            // Rows without group elements fall back to ID 0 and an empty name, so all such rows
            // share one group.
            int GroupID = 0;
            string GroupName = string.Empty;
            oNodeCheck = oNode.SelectSingleNode("GroupID");
            if (oNodeCheck != null)
            {
                GroupID = Convert.ToInt32(oNodeCheck.InnerText);
            }
            oNodeCheck = oNode.SelectSingleNode("GroupName");
            if (oNodeCheck != null)
            {
                GroupName = oNodeCheck.InnerText.ToString();
            }
            oNodeCheck = oNode.SelectSingleNode("ProductSearchErrorMessage");
            if (oNodeCheck != null)
            {
                // Copying the element through an XmlNodeReader into a new document keeps it as a
                // standalone XML string, which GetSerialization can reload later.
                using (XmlNodeReader nodeReader = new XmlNodeReader(oNodeCheck))
                {
                    XmlDocument tempDoc = new XmlDocument();
                    tempDoc.Load(nodeReader);
                    PKTestResult.NomenclatureErrorsXml = tempDoc.InnerXml.ToString();
                }

                // NomenclatureMatches ends up true only if every TotalOptions and ExactMatches
                // child of every ProductSearchResult reads exactly "No Errors". The first other
                // text stops the scan, and an element with no ProductSearchResult children counts
                // as matching.
                bool errors = false;
                for (int i = 0; i < oNodeCheck.SelectNodes("ProductSearchResult").Count && !errors; i++)
                {
                    XmlNode searchResultNode = oNodeCheck.SelectNodes("ProductSearchResult")[i];
                    foreach (XmlNode tmpCheck in searchResultNode.SelectNodes("TotalOptions"))
                    {
                        if (tmpCheck.InnerText != "No Errors")
                        {
                            errors = true;
                            break;
                        }
                    }
                    if (!errors)
                    {
                        foreach (XmlNode tmpCheck in searchResultNode.SelectNodes("ExactMatches"))
                        {
                            if (tmpCheck.InnerText != "No Errors")
                            {
                                errors = true;
                                break;
                            }
                        }
                    }
                }
                
                PKTestResult.NomenclatureMatches = !errors;
            }
            // Results are grouped by ID and name together, in arrival order.
            AddTestResult(GroupID, GroupName, PKTestResult);
           
             
           



        }
        /// <summary>
        /// The caller owns oWriter: this writes one PKTestGroups element and neither flushes nor
        /// closes the writer.
        /// </summary>
        public void GetSerialization(XmlWriter oWriter)
        {
            oWriter.WriteStartElement("PKTestGroups");
            foreach (ReportXMLPKTestGroup oGroup in this)
            {
                oWriter.WriteStartElement("PKTestGroup");
                oWriter.WriteStartElement("GroupID");
                oWriter.WriteString(oGroup.ID.ToString());
                oWriter.WriteEndElement();
                oWriter.WriteStartElement("GroupName");
                oWriter.WriteString(oGroup.Name);
                oWriter.WriteEndElement();
                // Totals count results, not errors: a result with both pricing and PK errors adds
                // one to each of those counters.
                int testcaseCount = 0;
                int testcasewithFatalErrorsCount = 0;
                int testcasewithPricingErrorsCount = 0;
                int testcasewithPKErrorsCount = 0;
                int testcasewithConformanceErrorsCount = 0;
                int testcasewithBomComparisonErrorsCount = 0;
                int testcasewithDrawingComparisonErrorsCount = 0;
                int testcasewithNomenclatureErrorsCount = 0;
                oWriter.WriteStartElement("PKTestResults");
                foreach (ReportXMLPKTestResult oPKTestResult in oGroup.PKTestResults)
                {
                    oWriter.WriteStartElement("PKTestResult");
                    testcaseCount++;
                    if (!string.IsNullOrEmpty(oPKTestResult.ErrorMessage))
                    {
                        testcasewithFatalErrorsCount++;
                    }
                    if (oPKTestResult.PricingErrorsCount > 0)
                    {
                        testcasewithPricingErrorsCount++;
                    }
                    if (oPKTestResult.PKConversionErrorsCount > 0)
                    {
                        testcasewithPKErrorsCount++;
                    }
                    // A failure in either rule list counts the result once.
                    if (oPKTestResult.FailedConformanceRulesPK1.HasFailedRule() || oPKTestResult.FailedConformanceRulesPK2.HasFailedRule())
                    {
                        testcasewithConformanceErrorsCount++;
                    }
                    if (!oPKTestResult.BomMatches)
                    {
                        testcasewithBomComparisonErrorsCount++;
                    }
                    if (!oPKTestResult.DrawingMatches)
                    {
                        testcasewithDrawingComparisonErrorsCount++;
                    }
                    if (!oPKTestResult.NomenclatureMatches)
                    {
                        testcasewithNomenclatureErrorsCount++;
                    }

                    oWriter.WriteStartElement("ID");
                    oWriter.WriteString(oPKTestResult.ID.ToString());
                    oWriter.WriteEndElement();
                    oWriter.WriteStartElement("DisplayName");
                    oWriter.WriteString(oPKTestResult.DisplayName);
                    oWriter.WriteEndElement();
                    oWriter.WriteStartElement("Comment");
                    oWriter.WriteString(oPKTestResult.Comment);
                    oWriter.WriteEndElement();
                    oWriter.WriteStartElement("ErrorMessage");
                    oWriter.WriteString(oPKTestResult.ErrorMessage);
                    oWriter.WriteEndElement();
                    oWriter.WriteStartElement("PricingErrorsCount");
                    oWriter.WriteString(oPKTestResult.PricingErrorsCount.ToString());
                    oWriter.WriteEndElement();
                    oWriter.WriteStartElement("PricingErrorMessage");
                    oWriter.WriteString(oPKTestResult.PricingErrorMessage);
                    oWriter.WriteEndElement();
                    oWriter.WriteStartElement("PKConversionErrorsCount");
                    oWriter.WriteString(oPKTestResult.PKConversionErrorsCount.ToString());
                    oWriter.WriteEndElement();
                    oWriter.WriteStartElement("PKConversionErrorMessage");
                    oWriter.WriteString(oPKTestResult.PKConversionErrorMessage);
                    oWriter.WriteEndElement();
                    oWriter.WriteStartElement("FailedConformanceRulesPK1");
                    // WriteRaw inserts the serialized rule list without escaping, so
                    // GetSerialization must return well-formed XML for the report to stay valid.
                    oWriter.WriteRaw(oPKTestResult.FailedConformanceRulesPK1.GetSerialization());
                    oWriter.WriteEndElement();
                    oWriter.WriteStartElement("FailedConformanceRulesPK2");
                    oWriter.WriteRaw(oPKTestResult.FailedConformanceRulesPK2.GetSerialization());
                    oWriter.WriteEndElement();
                    oWriter.WriteStartElement("BomMatches");
                    oWriter.WriteString(oPKTestResult.BomMatches.ToString());
                    oWriter.WriteEndElement();
                    oWriter.WriteStartElement("DrawingMatches");
                    oWriter.WriteString(oPKTestResult.DrawingMatches.ToString());
                    oWriter.WriteEndElement();
                    // The element is written as ProductSearchMatches, although the input read it
                    // from ProductSearchErrorMessage. The stored search XML follows only for a
                    // result that does not match.
                    oWriter.WriteElementString("ProductSearchMatches", oPKTestResult.NomenclatureMatches.ToString());
                    if(!oPKTestResult.NomenclatureMatches && !string.IsNullOrEmpty(oPKTestResult.NomenclatureErrorsXml))
                    {
                        XmlDocument tempDoc = new XmlDocument();
                        tempDoc.LoadXml(oPKTestResult.NomenclatureErrorsXml);
                        using (XmlNodeReader nodeReader = new XmlNodeReader(tempDoc.DocumentElement))
                        {
                            // WriteNode with defattr false copies the stored element and all its
                            // children into the output as they are.
                            oWriter.WriteNode(nodeReader, false);
                        }
                    }
                    oWriter.WriteEndElement();

                }
                oWriter.WriteEndElement();//testresults
                oWriter.WriteStartElement("GroupTotalTestCasesRunCount");
                oWriter.WriteString(testcaseCount.ToString());
                oWriter.WriteEndElement();
                oWriter.WriteStartElement("GroupTotalTestCasesWithFatalErrorsCount");
                oWriter.WriteString(testcasewithFatalErrorsCount.ToString());
                oWriter.WriteEndElement();
                oWriter.WriteStartElement("GroupTotalTestCasesWithPricingErrorsCount");
                oWriter.WriteString(testcasewithPricingErrorsCount.ToString());
                oWriter.WriteEndElement();
                oWriter.WriteStartElement("GroupTotalTestCasesWithPKErrorsCount");
                oWriter.WriteString(testcasewithPKErrorsCount.ToString());
                oWriter.WriteEndElement();
                oWriter.WriteStartElement("GroupTotalTestCasesWithConformanceErrorsCount");
                oWriter.WriteString(testcasewithConformanceErrorsCount.ToString());
                oWriter.WriteEndElement();
                oWriter.WriteStartElement("GroupTotalTestCasesWithBomComparisonErrorsCount");
                oWriter.WriteString(testcasewithBomComparisonErrorsCount.ToString());
                oWriter.WriteEndElement();
                oWriter.WriteStartElement("GroupTotalTestCasesWithDrawingComparisonErrorsCount");
                oWriter.WriteString(testcasewithDrawingComparisonErrorsCount.ToString());
                oWriter.WriteEndElement();
                oWriter.WriteElementString("GroupTotalTestCasesWithProductSearchErrors", testcasewithNomenclatureErrorsCount.ToString());
                oWriter.WriteEndElement();//testgroup
            }
            oWriter.WriteEndElement();//testgroups
        }

        /// <summary>
        /// Group identity is the pair of ID and name: the same ID with a different name starts a
        /// separate group. The search is linear over the list.
        /// </summary>
        private void AddTestResult(int ID, string Name, ReportXMLPKTestResult Result)
        {
            bool foundGroup = false;
            foreach (ReportXMLPKTestGroup oGroup in this)
            {
                if (oGroup.ID == ID && oGroup.Name == Name)
                {
                    oGroup.PKTestResults.Add(Result);
                    foundGroup = true;
                    break;
                }
            }
            if (!foundGroup)
            {
                ReportXMLPKTestGroup oGroup = new ReportXMLPKTestGroup(ID, Name, Result);
                this.Add(oGroup);
            }

        }
    }
    /// <summary>
    /// Holds one report group and its results in the order they were added.
    /// </summary>
    public class ReportXMLPKTestGroup
    {
        public int ID
        {
            get;
            set;
        }
        public string Name
        {
            get;
            set;
        }
        public List<ReportXMLPKTestResult> PKTestResults
        {
            get;
            set;
        }
        /// <summary>
        /// Starts the group with its first result, so a group created through AddTestResult is
        /// never empty.
        /// </summary>
        public ReportXMLPKTestGroup(int ID, string Name, ReportXMLPKTestResult Result)
        {
            this.ID = ID;

            this.Name = Name;

            this.PKTestResults = new List<ReportXMLPKTestResult>();
            PKTestResults.Add(Result);
        }
    
    }
    /// <summary>
    /// Holds the data of one result row.
    /// </summary>
    public class ReportXMLPKTestResult
    {
        public int ID
        {
            get;
            set;
        }
        public string DisplayName
        {
            get;
            set;
        }
        public string Comment
        {
            get;
            set;
        }
        public string ErrorMessage
        {
            get;
            set;
        }
        public int PricingErrorsCount
        {
            get;
            set;
        }
        public int PKConversionErrorsCount
        {
            get;
            set;
        }
        public string PricingErrorMessage
        {
            get;
            set;
        }
        public string PKConversionErrorMessage
        {
            get;
            set;
        }
        public PKConformanceRuleList FailedConformanceRulesPK1
        {
            get;
            set;
        }
        public PKConformanceRuleList FailedConformanceRulesPK2
        {
            get;
            set;
        }
        public bool BomMatches
        {
            get;
            set;
        }
        public bool DrawingMatches
        {
            get;
            set;
        }
        public bool NomenclatureMatches
        {
            get;
            set;
        }
        public string NomenclatureErrorsXml
        {
            get;
            set;
        }
        /// <summary>
        /// Both rule lists are created here, so the serialization calls and HasFailedRule calls in
        /// GetSerialization have an instance even when a row lacks the conformance elements.
        /// </summary>
        public ReportXMLPKTestResult()
        {
            FailedConformanceRulesPK1 = new PKConformanceRuleList();
            FailedConformanceRulesPK2 = new PKConformanceRuleList();
        }
    }

}
