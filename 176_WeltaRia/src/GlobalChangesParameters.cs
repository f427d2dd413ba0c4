using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;
using System.ComponentModel;
using System.Windows.Threading;

namespace WeltaRia
{
    /// <summary>
    /// This class contains the parameters used during a call to global changes
    /// </summary>
    public class GlobalChangesParameters
    {

        /// <summary>
        /// Constant for brand ID when leaving it as is.
        /// </summary>
        public const int BRANDID_NOCHANGE = -2;

        /// <summary>
        /// Constant for brand ID when changing from unanswered to a brand
        /// </summary>
        public const int BRANDID_UNANSWERED = -1;

        /// <summary>
        /// Constructor that passes in a serialization
        /// </summary>
        /// <param name="Serialization"></param>
        public GlobalChangesParameters(String Serialization)
        {
            // The string must be XML whose root holds the elements written by GetSerialization;
            // malformed XML throws from XmlDocument.LoadXml.
            LoadSerialization(Serialization);
        }

        /// <summary>
        /// Basic constructor.
        /// </summary>
        /// <param name="LIM">line item master containing windowset to change</param>
        /// <param name="GlobalChanges">GlobalChange instances containing change requested</param>
        /// <param name="LineIDs">line IDs to update, empty if updating all</param>
        /// <param name="UnansweredStopType">stop type to use when changing attributes of an unanswered</param>
        /// <param name="DoSideEffects">indicates if we should perform side effects</param>
        /// <param name="DoUpdateLinesLogic">indicates if we should use UpdateLinesLogic for global changes attributes</param>
        /// <param name="productChange">indicates if the global change deals with a product change (i.e. change from damper to VAV BFD)</param>
        /// <param name="nomenclatureBrandID">the repid of the nomenclature brand which is combination of brand and nomenclature.</param>
        /// <param name="nomenclatureID">the new nomenclature ID</param>
        /// <param name="brandIDSearchOption">the new brand ID</param>
        /// <param name="ForAssessment">Determines whether global change processing should exclude apply data, mark as catalog sized checks, and deletion warnings</param>
        public GlobalChangesParameters(clsLineItemMaster LIM, GlobalChangeList GlobalChanges, List<Guid> LineIDs, StopTypeEnum UnansweredStopType, 
                                       bool DoSideEffects, bool DoUpdateLinesLogic, bool productChange, int nomenclatureBrandID, int nomenclatureID, 
                                       int brandIDSearchOption, bool ForAssessment)
        {
            this.LIM = LIM;
            this.GlobalChanges = GlobalChanges;
            this.LineIDs = LineIDs;
            this.UnansweredStopType = UnansweredStopType;
            this.DoSideEffects = DoSideEffects;
            this.DoUpdateLinesLogic = DoUpdateLinesLogic;
            this.IsProductChange = productChange;
            this.NomenclatureBrandID = nomenclatureBrandID;
            this.NomenclatureID = nomenclatureID;
            this.BrandIDSearchOption = brandIDSearchOption;
            this.ForAssessment = ForAssessment;

            // Results starts empty and PKUpdateMessages starts as an empty string, so callers can
            // add to them without a null check.
            this.Results = new GlobalChangesResultInfoList();

            this.PKUpdateMessages = String.Empty;

            // The call starts as successful with no changes; the processing code is expected to
            // clear WasSuccessful or set MadeAnyChanges as it goes.
            this.MadeAnyChanges = false;
            this.WasSuccessful = true;
        }

        /// <summary>
        /// Line item master containing windowset to alter
        /// </summary>
        public clsLineItemMaster LIM { get; set; }

        /// <summary>
        /// GlobalChange instances containing change requested
        /// </summary>
        public GlobalChangeList GlobalChanges { get; private set; }

        /// <summary>
        /// line IDs to update, empty if updating all
        /// </summary>
        public List<Guid> LineIDs { get; set; }

        /// <summary>
        /// stop type to use when changing attributes of an unanswered
        /// </summary>
        public StopTypeEnum UnansweredStopType { get; private set; }

        /// <summary>
        /// The results of trying to perform the global change, with one for each attempt
        /// </summary>
        public GlobalChangesResultInfoList Results { get; set; }

        /// <summary>
        /// The messages regarding any parts updated due to data updates
        /// </summary>
        public String PKUpdateMessages { get; set; }

        /// <summary>
        /// Indicates if we should perform side effects
        /// </summary>
        public bool DoSideEffects { get; set; }

        /// <summary>
        /// Indicates if any changes were made
        /// </summary>
        public bool MadeAnyChanges { get; set; }

        /// <summary>
        /// Indicates if the global change was successful
        /// </summary>
        public bool WasSuccessful { get; set; }

        /// <summary>
        /// Indicates if we should use UpdateLinesLogic for global changes attributes
        /// </summary>
        public bool DoUpdateLinesLogic { get; private set; }

        /// <summary>
        /// TRUE - this gloabl change is for product change. Used for part replacment.
        /// </summary>
        public bool IsProductChange { get; private set; }

        /// <summary>
        /// new nomenclature to use
        /// </summary>
        public int NomenclatureBrandID { get; private set; }

        /// <summary>
        /// new nomenclature to use
        /// </summary>
        public int NomenclatureID { get; private set; }

        /// <summary>
        /// new brand ID to use
        /// </summary>
        public int BrandIDSearchOption { get; private set; }

        /// <summary>
        /// Background Worker to use for global changes
        /// </summary>
        public System.ComponentModel.BackgroundWorker Worker { get; set; }

        /// <summary>
        /// Dispatcher of a UI context. Some methods of background threaded global changes need to be passed the Dispatcher 
        /// of the main thread to handle views.
        /// </summary>
        public Dispatcher UIDispatcher { get; set; }

        /// <summary>
        /// Determines whether global change processing should exclude apply data, mark as catalog sized checks, and deletion warnings
        /// </summary>
        public bool ForAssessment { get; set; }

        /// <summary>
        /// Adds a new result
        /// </summary>
        /// <param name="resultCode"></param>
        public void AddResult(GlobalChangeResult resultCode)
        {
            // Only the result code is kept; the other fields of the result entry stay null.
            Results.Add(new GlobalChangesResultInfo(null, null, 
                                                    resultCode, null, null));
        }

        /// <summary>
        /// Adds a new result
        /// </summary>
        /// <param name="resultCode"></param>
        /// <param name="message"></param>
        public void AddResult(GlobalChangeResult resultCode, string message)
        {
            Results.Add(new GlobalChangesResultInfo(null, null, 
                                                    resultCode, message, null));
        }

        /// <summary>
        /// Returns a serialization
        /// </summary>
        /// <returns></returns>
        public String GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriterSettings xmlSettings = new XmlWriterSettings();
            xmlSettings.Indent = true;
            xmlSettings.OmitXmlDeclaration = true;

            XmlWriter w = XmlWriter.Create(sb, xmlSettings);

            //root element
            w.WriteStartElement("GlobalChangesParameters");

            w.WriteStartElement("LIM");
            // LIM is always written, so LIM must not be null here or the call throws.
            LIM.GetSerialization(true, false, true, (LineItemMasterUnitDrawingComparison)null, (LineItemMasterUnitConifgurationComparison)null, w, true);
            w.WriteEndElement();

            // An empty or null change list writes nothing, and reading it back gives an empty list
            // rather than null.
            if (GlobalChanges != null && GlobalChanges.Count > 0)
            {
                w.WriteStartElement("GlobalChanges");
                GlobalChanges.GetSerialization(w);
                w.WriteEndElement();
            }

            if (LineIDs != null && LineIDs.Count > 0)
            {
                w.WriteStartElement("LineIDs");
                foreach (var ID in LineIDs)
                {
                    w.WriteStartElement("LineID");
                    w.WriteString(ID.ToString());
                    w.WriteEndElement();
                }
                w.WriteEndElement();
            }

            // StopTypeEnum.None is the default on load, so leaving it out loses nothing.
            if (UnansweredStopType != StopTypeEnum.None)
            {
                w.WriteStartElement("UnansweredStopType");
                // Written as the enum's integer value rather than its name, so the two ends must
                // agree on the numbering.
                w.WriteString(Convert.ToInt32(UnansweredStopType).ToString());
                w.WriteEndElement();
            }

            // Results writes its own wrapper element, which LoadSerialization reads under the name
            // "Results".
            if (Results != null && Results.Count > 0)
            {
                Results.GetSerialization(w);
            }

            if (!string.IsNullOrEmpty(this.PKUpdateMessages))
            {
                w.WriteStartElement("PKUpdateMessages");
                w.WriteString(this.PKUpdateMessages);
                w.WriteEndElement();
            }

            // DoSideEffects and WasSuccessful are always written, because LoadSerialization does
            // not reset them and a missing element would keep whatever value the object held
            // before.
            w.WriteStartElement("DoSideEffects");
            w.WriteString(DoSideEffects.ToString());
            w.WriteEndElement();

            w.WriteStartElement("WasSuccessful");
            w.WriteString(WasSuccessful.ToString());
            w.WriteEndElement();

            // False flags are left out; on load they default to false, so only true values need to
            // travel.
            if (MadeAnyChanges)
            {
                w.WriteStartElement("MadeAnyChanges");
                w.WriteString(MadeAnyChanges.ToString());
                w.WriteEndElement();
            }

            if (DoUpdateLinesLogic)
            {
                w.WriteStartElement("DoUpdateLinesLogic");
                w.WriteString(DoUpdateLinesLogic.ToString());
                w.WriteEndElement();
            }

            // NomenclatureID and BrandIDSearchOption travel only for a product change. Otherwise
            // the reader falls back to 0 and BRANDID_NOCHANGE, whatever the sender held.
            if (this.IsProductChange)
            {
                w.WriteElementString("IsProductChange", this.IsProductChange.ToString());
                w.WriteElementString("NomenclatureID", this.NomenclatureID.ToString());
                w.WriteElementString("BrandIDSearchOption", this.BrandIDSearchOption.ToString());
            }

            // NomenclatureBrandID is also needed for an assessment, so it is written in either
            // case.
            if (this.IsProductChange || ForAssessment)
            {
                w.WriteElementString("NomenclatureBrandID", this.NomenclatureBrandID.ToString());
            }    
            
            if(ForAssessment)
            {
                w.WriteElementString("ForAssessment", this.ForAssessment.ToString());
            }

            w.WriteEndElement();
            w.Flush();
            w.Close();
            return sb.ToString();
        }

        /// <summary>
        /// Uses a serialization to populate
        /// </summary>
        /// <param name="serialization"></param>
        public void LoadSerialization(String serialization)
        {
            XmlDocument d = new XmlDocument();
            d.LoadXml(serialization);
            LoadSerialization(d.DocumentElement);
        }

        /// <summary>
        /// Populates from XML node.
        /// </summary>
        /// <param name="Root">Xml node to populate from.</param>
        private void LoadSerialization(XmlNode Root)
        {
            // Every field with an optional element is reset first, so an omitted element reads as
            // its default. DoSideEffects, WasSuccessful and ForAssessment are not reset here.
            LIM = new clsLineItemMaster();
            GlobalChanges = new GlobalChangeList();
            LineIDs = new List<Guid>();
            UnansweredStopType = StopTypeEnum.None;
            Results = new GlobalChangesResultInfoList();
            PKUpdateMessages = string.Empty;
            MadeAnyChanges = false;
            DoUpdateLinesLogic = false;
            IsProductChange = false;
            NomenclatureBrandID = 0;
            NomenclatureID = 0;
            // A missing BrandIDSearchOption means "leave the brand as is" (-2), not 0.
            BrandIDSearchOption = GlobalChangesParameters.BRANDID_NOCHANGE;
            
            foreach (XmlNode node in Root.ChildNodes)
            {
                if (node.NodeType == XmlNodeType.Element)
                {
                    Int32 i;
                    switch (node.Name)
                    {
                        case "LIM":
                            {
                                foreach (XmlNode xLIM in node.ChildNodes)
                                {
                                    if (xLIM.NodeType == XmlNodeType.Element)
                                    {
                                        // Each element child is handed to the same LIM, so more
                                        // than one child would load into one object one after
                                        // another.
                                        LIM.LoadSerialization(xLIM);
                                        
                                    }
                                }
                                break;
                            }
                        case "GlobalChanges":
                            {
                                foreach (XmlNode xGC in node.ChildNodes)
                                {
                                    if (xGC.NodeType == XmlNodeType.Element)
                                    {
                                        GlobalChanges.LoadSerialization(xGC);
                                    }
                                }
                                break;
                            }
                        case "LineIDs":
                            {
                                foreach (XmlNode xID in node.ChildNodes)
                                {
                                    if (xID.Name == "LineID")
                                    {
                                        // A LineID that is not a valid GUID throws FormatException
                                        // and stops the whole load.
                                        LineIDs.Add(new Guid(xID.InnerText));
                                    }
                                }
                                break;
                            }
                        case "UnansweredStopType":
                            // TryParse means a bad value leaves None in place instead of throwing,
                            // unlike the boolean and integer fields below.
                            if (Int32.TryParse(node.InnerText, out i))
                            {
                                UnansweredStopType = (StopTypeEnum)i;
                            }
                            break;
                        case "Results":
                            Results.LoadSerialization(node);
                            break;
                        case "PKUpdateMessages":
                            this.PKUpdateMessages = node.InnerText;
                            break;
                        case "DoSideEffects":
                            // Boolean.Parse accepts "True"/"False" in any case, as written by
                            // bool.ToString; other text throws.
                            this.DoSideEffects = Boolean.Parse(node.InnerText);
                            break;
                        case "MadeAnyChanges":
                            this.MadeAnyChanges = Boolean.Parse(node.InnerText);
                            break;
                        case "WasSuccessful":
                            this.WasSuccessful = Boolean.Parse(node.InnerText);
                            break;
                        case "DoUpdateLinesLogic":
                            this.DoUpdateLinesLogic = Boolean.Parse(node.InnerText);
                            break;
                        case "IsProductChange":
                            this.IsProductChange = Boolean.Parse(node.InnerText);
                            break;
                        case "NomenclatureBrandID":
                            this.NomenclatureBrandID = int.Parse(node.InnerText);
                            break;
                        case "NomenclatureID":
                            this.NomenclatureID = int.Parse(node.InnerText);
                            break;
                        case "BrandIDSearchOption":
                            this.BrandIDSearchOption = int.Parse(node.InnerText);
                            break;
                        case "ForAssessment":
                            this.ForAssessment = Boolean.Parse(node.InnerText);
                            break; 
                    }
                }
            }
        }

    }
}
