using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Xml;
using System.Collections.Generic;
using ZALDETIA.CallOldParadigm;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.GeneralUI;
using ZALDETIA.ApplicationObject;
using ZALDETIA.PKTesting.PKTestingResources;
using System.Text;
using Exception = System.Exception;

namespace ZALDETIA.PKTesting
{
    /// <summary>
    /// Static helpers for the testing forms: brand and version selection, quote setup, price
    /// extraction and tolerance checks.
    /// </summary>
    public class CommonFunctions
    {

        // gets the Collection of junk needed for the Configurators to do UI things to return a BrandList of Available Brands
        internal static BrandList GetAvailableBrands(Form parentForm, clsApplicationObject appObject, Guid clientID, ConfiguratorStruct versionInfo)
        {
            ZALDETIA.CallOldParadigm.CallConfigurator oConfigurator = CommonFunctions.GetCallConfigurator(versionInfo, appObject, CommonFunctions.GetQuote(appObject, clientID, null,null,false), parentForm.Handle);
            BrandList oAvailableBrands = new BrandList();
            // get the Brands
            return oConfigurator.GetBrands(oAvailableBrands, false, true);
        }


        // gets the User to Select a brand that is known to be available. Avoids showing
        // the Brand Selection Dialog when there are No brands available - this shouldn't happen unless
        // there is an error somewhere else, but the previous implementation was clunky
        // and just wouldn't match the Brand Selected to the Pk Version for a Selected Brand Like HR and HN
        internal static Brand SelectBrand(Form parentForm, clsApplicationObject appObject, Guid clientID, ConfiguratorStruct versionInfo, bool EnableBrandFiltering)
        {
            // A pinned version with no local brands stops here; a negative version means newest
            // and is exempt from this check.
            if ( (versionInfo.BrandIDs.Count==0) && (versionInfo.PKVersion>= 0) )
            {            
                    MessageBox.Show(parentForm, Strings.ThereAreNoBrandsAvailableLocallyForPK + versionInfo.PKVersion.ToString() + ".", Strings.DataNotAvailable);
                    return null; // cancel
            }

            // Update Security so that we can filter the Available Brands based on the User
            appObject.User.ConfiguratorSecurityXML = appObject.DataAccess.GetUserClientSecurity(clientID);

            BrandList oAvailableBrands = CommonFunctions.GetAvailableBrands(parentForm, appObject, clientID, versionInfo);
            if (EnableBrandFiltering)
            {
                oAvailableBrands.FilterBrands(appObject.User.BrandIDs);
            }
            // Shows the dialog even if there are NO Brands... there may be later.
            BrandSelection oSelection = new BrandSelection(oAvailableBrands);
            oSelection.Icon = parentForm.Icon;
            DialogResult result = oSelection.ShowDialog(parentForm);
            // user clicked OK
            if (result == DialogResult.OK)
            {
                Brand oSelectedBrand = oSelection.SelectedBrand;
                if (oSelectedBrand != null)
                {
                    // For a pinned version the chosen brand must also be available locally for
                    // that version; a negative version accepts any listed brand. A rejected brand
                    // shows the message and falls through to return null.
                    if (versionInfo.PKVersion >= 0 && !versionInfo.BrandIDs.Contains(oSelectedBrand.BrandID))
                    {
                        MessageBox.Show(parentForm, Strings.Brand + oSelectedBrand.DisplayName + Strings.ForPK + versionInfo.PKVersion.ToString() + Strings.IsNotAvailableOnTheLocalMachine, Strings.MissingPK);
                    }
                    else
                    {
                        return oSelectedBrand;
                    }
                }
            }
            return null;
        }

        internal static ConfiguratorStruct GetVersionInfo(Form parentForm, clsApplicationObject appObject, int pkversion, ConfiguratorTypes configType)
        {
            ConfiguratorStruct oVersionInfo;
            // Latest Version on Configurator - Support Feature to Mimic Advocates and Enable Stub Objects in the Configurator (Parent,ChildLineStub, DrawingOnly and Allowing processing of idea Links to the Root Level)
            if( pkversion < 0 )
            {
                Guid guidConfiguratorID = appObject.LocalDataAccess.GetConfiguratorID(configType);
                oVersionInfo = appObject.LocalDataAccess.GetNewestVersion(guidConfiguratorID);
                // The negative version is kept on the struct so that SelectBrand skips its local
                // brand checks, which only run for versions of zero or more.
                oVersionInfo.PKVersion = pkversion; // it will be the highest available version
            }
            else
            {
                oVersionInfo = appObject.LocalDataAccess.GetVersionInfo(appObject.LocalDataAccess.GetVersionID(pkversion, configType));
            }

            // An empty Version guid is treated as the version not being available locally; the
            // caller gets null after the message.
            if( oVersionInfo.Version == Guid.Empty )
            {
                MessageBox.Show(parentForm, Strings.PK + pkversion.ToString() + Strings.IsNotAvailableOnTheLocalMachine, Strings.MissingPK);
                return null;// cancel
            }
            return oVersionInfo;
        }

        public static ZALDETIA.CallOldParadigm.CallConfigurator GetCallConfigurator(ConfiguratorStruct versionInfo, clsApplicationObject appObject, clsQuotation quote, IntPtr ParentWindowHandle)
        {
            // Pins the configurator to the version in versionInfo rather than the latest one and
            // turns off brand version filtering and user brand access checks; SelectBrand applies
            // its own optional filter afterwards.
            return new CallConfigurator(versionInfo, appObject, null, quote, null) { UseLatestPK = false, RespectBrandVersionFilteringRule=false, SkipUserBrandAccessChecks = true, ParentWindowHandle = ParentWindowHandle };
        }

        /// <summary>
        /// A null businessSegment or empty marketSegmentID leaves those header elements present but
        /// empty rather than omitted. The price adjustment is looked up per client and is 0 for an
        /// empty client ID.
        /// </summary>
        public static clsQuotation GetQuote(clsApplicationObject appObject, Guid clientID, ZALDETIA.CommonLibrary.BusinessSegment businessSegment, string marketSegmentID, bool attributePricing)
        {
            return new clsQuotation()
            {
                QuoteHeader =
                {
                    QuoteHeaderXML = GenerateQuoteHeaderXML(businessSegment, marketSegmentID, attributePricing)
                },
                PriceAdjustmentFactor = GetPriceAdjFactor(appObject, clientID),              
                ClientID = clientID      
            };
        }

       


        // [BSC - Add Support for the Business Segment for Advocate Row Pricing Mods - like Preferred Pricing, Consulting]
        // [NBS - Add Support for the Market Segment and Business Segment for Advocate Row.]
        private static string GenerateQuoteHeaderXML(ZALDETIA.CommonLibrary.BusinessSegment businessSegment, string marketSegmentID, bool attributePricing)
        {
            string strQuoteHeaderXMLNew;
            StringBuilder sbQuoteHeaderXMLNew = new StringBuilder();
            // The nesting built below matches the path
            // QuoteHeaderData/QuoteHeader/customcontrol/CustomQuoteHeader that
            // SetValueInQuoteHeader searches, so both must change together.
            XmlWriter xmlWriterNew = XmlWriter.Create(sbQuoteHeaderXMLNew, XmlSettingHelper.GetSettings());

            //Write starting tags 
            xmlWriterNew.WriteStartElement("QuoteHeaderXML");
            xmlWriterNew.WriteStartElement("QuoteHeaderData");
            xmlWriterNew.WriteStartElement("QuoteHeader");
            xmlWriterNew.WriteStartElement("customcontrol");
            xmlWriterNew.WriteStartElement("CustomQuoteHeader");

            // Write in the Business Segment
            xmlWriterNew.WriteStartElement("BusinessSegment");
            if (businessSegment != null)
            {
                // the code is written to the XML because its no longer a FK.
                xmlWriterNew.WriteString(businessSegment.Code);
            }
            xmlWriterNew.WriteEndElement();

            xmlWriterNew.WriteStartElement("BusinessSegmentID");
            if (businessSegment != null)
            {
                xmlWriterNew.WriteString(businessSegment.ID.ToString());
            }
            xmlWriterNew.WriteEndElement();

            // Write in the Market Segment
            xmlWriterNew.WriteStartElement("MarketSegment");
            if (!String.IsNullOrEmpty(marketSegmentID))
            {
                xmlWriterNew.WriteString(marketSegmentID);
            }
            xmlWriterNew.WriteEndElement();

            // Write in Attribute Pricing
            xmlWriterNew.WriteStartElement("AttributePricing");
            // Written as True or False by bool.ToString, the same form
            // ApplyLinePKAttributesToQuote later writes.
            xmlWriterNew.WriteString(attributePricing.ToString());
            xmlWriterNew.WriteEndElement();

            // Write ending tags 
            xmlWriterNew.WriteEndElement();
            xmlWriterNew.WriteEndElement();
            xmlWriterNew.WriteEndElement();
            xmlWriterNew.WriteEndElement();
            xmlWriterNew.WriteEndElement();
            // Flush and close before reading the builder, or the buffered tail of the document
            // would be missing from the string.
            xmlWriterNew.Flush();
            xmlWriterNew.Close();

            strQuoteHeaderXMLNew = sbQuoteHeaderXMLNew.ToString();

            return strQuoteHeaderXMLNew;
        }

        /// <summary>
        /// Returns 0 when the client ID is empty, no shipping default row exists, or
        /// PriceAdjustmentPct is null or blank. The stored text is parsed with the current culture
        /// and throws if it is not a number.
        /// </summary>
        private static float GetPriceAdjFactor(clsApplicationObject appObject, Guid clientID)
        {
            var priceAdjFactor = 0.0f;

            if (clientID != System.Guid.Empty)
            {
                var vdata = appObject.DataAccess.GetClientShippingDefault(clientID);
                if (vdata.Tables.Count > 0 && vdata.Tables[0].Rows.Count > 0)
                {
                    if (vdata.Tables[0].Rows[0]["PriceAdjustmentPct"] != DBNull.Value)
                    {
                        var strPriceAdjustmentPct = vdata.Tables[0].Rows[0]["PriceAdjustmentPct"].ToString();
                        if (strPriceAdjustmentPct.Length > 0)
                        {
                            priceAdjFactor = float.Parse(strPriceAdjustmentPct);
                        }
                    }
                }
            }
            return priceAdjFactor;
        }


        /// <summary>
        /// Replaces whatever the caller's linePKAttributes held; it is cleared before filling, and
        /// an item master with no lines leaves it empty.
        /// </summary>
        internal static void SetupLinePKAttributes(clsLineItemMaster itemMaster, clsNameValueList linePKAttributes, int simQty)
        {
            Stack<clsLineItem> pendingLineItems = new Stack<clsLineItem>();

            // use Distinct List of all LinePKAttributes set in the configurator
            Dictionary<string, string> lineAttributes = new Dictionary<string, string>();

            // Clear out initial set and setup handling of Line Attributes to enable support for Phase 2 Sim Qty's for each Line
            linePKAttributes.Clear();

            // Populate LinePKAttributes from the LineItems Set in the Configurator.
            // Call Configurator will populate LinePKAttributes as needed on start, but after this point (done upstream of here) they need to be setup at this time
            // this is because once a Quote is inside of Advocate, it Generates its Item Master from Advocate directly, and does not 
            // run the SetUpDefaultLinePKAttributes functionality of the Configurator. 
            foreach (clsLineItem li in itemMaster) { pendingLineItems.Push(li); }
            // Depth-first walk over every line at any depth, using an explicit stack instead of
            // recursion. Every attribute name gets simQty as its value, not its own value, and a
            // name seen on several lines is kept once: with simQty 3, lines carrying Width and
            // then Width and Height yield Width=3 and Height=3.
            while (pendingLineItems.Count > 0)
            {
                clsLineItem li = pendingLineItems.Pop();
                //Load into Dictionary while enforcing SimQty 
                foreach (clsNameValue oAttribute in li.ExtraDataClass.ExtraFields)
                {
                    if (!lineAttributes.ContainsKey(oAttribute.Name))
                    {
                        lineAttributes.Add(oAttribute.Name, simQty.ToString());
                    }
                }

                foreach (clsLineItem child in li.LineItems) { pendingLineItems.Push(child); }
            }

            // Transfer into Name Value Pair Collection
            foreach (KeyValuePair<string, string> kvp in lineAttributes)
            {
                linePKAttributes.Add(new clsNameValue(kvp.Key, kvp.Value));
            }

        }


        // Clones the Quote and applies the testcase changes.
        // Primarily called when we Do Pricing Mods - as this means that a CPQTEST table exists with Records, and we are operating with our local quote instance only and 
        // don't need to touch the entire quote stack etc...
        // baseQuote should be null when SmartCloning a New Quote (TestingCommonIdeaLink)
        internal static clsQuotation SetupQuoteCloneForTestCase(clsQuotation baseQuote, PKTest testCase, Guid? clientID)
        {
            // if null base, then this is a saved idea link, so start fresh
            clsQuotation newQuote = (baseQuote == null ? new clsQuotation() : baseQuote.SmartClone(false, false));
            // A null clientID keeps the client of the cloned quote, or the default of a fresh one.
            if (clientID.HasValue)
            {
                newQuote.ClientID = (Guid)clientID;
            }
            ApplyLinePKAttributesToQuote(newQuote, testCase);
            return newQuote;
        }

        // Sets the LinePKAttributes and AttributePricing Bool in the Quote - used when we have dacs that are setup for Configurators that Look at LinePKAttributes (ex: CSP New at this time)
        internal static void ApplyLinePKAttributesToQuote (clsQuotation quote, ZALDETIA.CommonLibrary.PKTest testCase)
        {
            // A missing test case, or one with no line attributes, leaves the quote untouched,
            // including its AttributePricing flag.
            if( (testCase!=null) && (testCase.LinePKAttributes.Count>0) )
            {
                SetValueInQuoteHeader(quote, "AttributePricing", true.ToString());
                quote.LinePKAttributes = testCase.LinePKAttributes; // from SetupLineQuantity....
            }
        }

        // To be applied prior to opening the quote in Advocate - these settings are only needed to test our logic
        private static void SetValueInQuoteHeader(clsQuotation quote, string field, string value)
        {
            string quoteHeaderXML = "";

            XmlDocument xmlDoc = new System.Xml.XmlDocument();

            // Only an existing element is updated: an empty header, a root without children or a
            // missing field element leaves the quote unchanged, and no node is created.
            if (!string.IsNullOrEmpty(quote.QuoteHeader.QuoteHeaderXML))
            {
                quoteHeaderXML = quote.QuoteHeader.QuoteHeaderXML;

                xmlDoc.LoadXml(quoteHeaderXML);

                System.Xml.XmlElement xmlElement = xmlDoc.DocumentElement;
                if (xmlElement != null && xmlElement.ChildNodes.Count > 0)
                {
                    // Get to where we need to append
                    System.Xml.XmlNode node = xmlElement.SelectSingleNode("QuoteHeaderData/QuoteHeader/customcontrol/CustomQuoteHeader/" + field);

                    if (node != null)
                    {
                        node.InnerText = value;
                        // Only the root element's markup is stored back, so any XML declaration in
                        // the original text is dropped.
                        quote.QuoteHeader.QuoteHeaderXML = xmlElement.OuterXml;
                    }
                }
            }
        }

        #region GetPricesForAllVersion handling (Really Testing Value add Pricing Functionality in Advanced Pricing, Warranty Pricing Configurators)

        // Gets the Final Price for A Value Add Package
        internal static double GetPriceForValueAdd(clsLineItem oLI)
        {
            // Reads the first child line only, so a value-add line must have at least one child.
            return 0.0 + oLI.LineItems[0].ListPrice;
        }
        /// <summary>
        /// Customer-price counterpart of GetPriceForValueAdd, with the same need for a first child
        /// line.
        /// </summary>
        internal static double GetPriceForValueAddCustomer(clsLineItem oLI)
        {
            return 0.0 + oLI.LineItems[0].CustomerListPrice;
        }


        /// <summary>
        /// Customer-price counterpart of GetPrice, with the same top-level sum and to-even
        /// rounding.
        /// </summary>
        internal static double GetPriceCustomer(clsLineItemMaster oLIM)
        {
            double dblPrice = 0;
            foreach (clsLineItem oLineItem in oLIM.LineItems)
            {
                dblPrice += oLineItem.CustomerListPrice;
            }
            return Math.Round(dblPrice,2);
        }
        /// <summary>
        /// Sums only the top-level lines, not their children, and rounds to cents with the default
        /// to-even rule, so 2.125 becomes 2.12. A master with no lines gives 0.
        /// </summary>
        internal static double GetPrice(clsLineItemMaster oLIM)
        {
            double dblPrice = 0;
            foreach (clsLineItem oLineItem in oLIM.LineItems)
            {
                dblPrice += oLineItem.ListPrice;
            }
            return Math.Round(dblPrice,2);
        }
        
        /// <summary>
        /// Always returns an empty list, whatever the line item master holds.
        /// </summary>
        internal static PKTestPriceModList GetPriceModsForValueAdd(clsLineItemMaster oLIM)
        {
            return new PKTestPriceModList();
        }

        /// <summary>
        /// Same numbering as GetPriceMods, built from PricingModifiersCustomer instead.
        /// </summary>
        internal static PKTestPriceModList GetPriceModsCustomer(clsLineItemMaster oLIM)
        {
            PKTestPriceModList priceMods = new PKTestPriceModList();
            int modCounter = 0;
            int lineCounter = 1;

            foreach (clsLineItem oLineItem in oLIM.LineItems)
            {
                foreach (clsNameValueVisible pm in oLineItem.PricingModifiersCustomer)
                {
                    PKTestPriceMod priceMod = new PKTestPriceMod();
                    priceMod.ModName = string.Copy(pm.Name);
                    priceMod.ModOrder = modCounter;
                    priceMod.ModValue = double.Parse(pm.Value);
                    priceMod.ModVisible = pm.Visible;
                    priceMod.LineItemNumber = lineCounter;
                    priceMods.Add(priceMod);
                    modCounter++;
                }
                lineCounter++;
            }
            return priceMods;

        }

        public static PKTestPriceModList GetPriceMods(clsLineItemMaster oLIM)
        {
            PKTestPriceModList priceMods = new PKTestPriceModList();
            int modCounter = 0;
            int lineCounter = 1;

            foreach (clsLineItem oLineItem in oLIM.LineItems)
            {
                foreach (clsNameValueVisible pm in oLineItem.PricingModifiers)
                {
                    PKTestPriceMod priceMod = new PKTestPriceMod();
                    priceMod.ModName = string.Copy(pm.Name);
                    priceMod.ModOrder = modCounter;
                    priceMod.ModValue = double.Parse(pm.Value);
                    priceMod.ModVisible = pm.Visible;
                    priceMod.LineItemNumber = lineCounter;
                    priceMods.Add(priceMod);
                    modCounter++;
                }
                lineCounter++;
            }
            return priceMods;

        }

        /// <summary>
        /// Matches names case-insensitively by upper-casing both sides; an empty list comes back
        /// when nothing matches.
        /// </summary>
        public static clsNameValueVisibleList GetPriceMods(clsNameValueVisibleList priceMods, string priceModName)
        {
            clsNameValueVisibleList clsReturnList = new clsNameValueVisibleList();

            foreach (clsNameValueVisible oVisible in priceMods)
            {
                if (oVisible.Name.ToUpper() == priceModName.ToUpper())
                {
                    clsReturnList.Add(oVisible);
                }
            }

            return clsReturnList;
        }

        #endregion

        #region Assorted Object <-> Object Trants conversion Utility Methods

        /// <summary>
        /// Each wrapper must hold at least one line item, since the product code and price sync
        /// flag come from the first. Fields whose update flag is false keep the PKTest defaults.
        /// </summary>
        public static PKTestList CreatePKTestsFromLineItemMaster(List<LineItemMasterWrapper> alList, int PKTestGroupID, bool updatePKVersion, bool updateDrawing, bool updatePricing)
        {
            PKTestList PKTestList = new PKTestList();
            foreach (LineItemMasterWrapper LIMWrapper in alList)
            {
                
                PKTest clsNewTest = new PKTest();
                clsLineItemMaster lim = LIMWrapper.LineItemMaster;

                clsNewTest.ConfiguratorClass = lim.ConfiguratorClass;
                clsNewTest.Name = "Quote: " + LIMWrapper.QuoteNumber + " LineItem: " + lim.NumberForDisplay.ToString();
                clsNewTest.PKTestGroupID = PKTestGroupID;
                clsNewTest.PKTestID = -1; // because its new - causes tos avoid updateing instead of doing an insert
                clsNewTest.ProductCode = ((clsLineItem)lim.LineItems[0]).ProductCode; // we need this for a few things
                // Price syncing is on only for Sales configurators.
                if (((clsLineItem)lim.LineItems[0]).ConfiguratorType == ConfiguratorTypes.Sales)
                {
                    clsNewTest.SyncPrice = true;
                }
                else
                {
                    clsNewTest.SyncPrice = false;
                }
                clsNewTest.UnitConfigurationNative = lim.UnitConfigurationNative;
                clsNewTest.BrandID = lim.BrandID;

                if (updatePKVersion)
                {
                    clsNewTest.PKVersion = lim.ProductKnowledgeVer;//this could be -1 since thats allowed by selecting  none              
                }

                if (updateDrawing)
                {
                    clsNewTest.Drawing = GetUnitDrawing(lim.SerializedDrawingPrimes); // this could be blank
                }

                if (updatePricing)
                {
                    UpdatePricing(clsNewTest, lim);                  
                }

                PKTestList.Add(clsNewTest);
            }

            return PKTestList;
        }
        #endregion
        #region String XML Utilities for Dealing with Missing Advocate API's

        // Attempt to Keep this function in sync with the Advocate Quote Packaging function so that the XML looks 100% EXACTLY the same as
        // when a user takes their large Quote to PK Testing etc... will be good for handling annomalies.
        /// <summary>
        /// Retrieves the Name or Value of an NameValue Attribute for a PriceMod, Drawing, Quote Attribute, or any other Name Value Pair based node setup as an Attribute
        /// </summary>
        /// <param name="xml">draw xml to find correct Node</param>
        /// <param name="Count">Name or Value that is needed</param>
        /// <returns></returns>
        public static string GetAttrValue(string xml, int Count)
        {
            // Count is the zero-based position of the attribute on the root element, in document
            // order.
            XmlDocument doc2 = new XmlDocument();
            doc2.LoadXml(xml);
            return doc2.DocumentElement.Attributes.Item(Count).Value;
        }

        /// <summary>
        /// Same positional lookup on a node that is already parsed.
        /// </summary>
        public static string GetAttrValue(System.Xml.XmlNode node, int Count)
        {
            return node.Attributes.Item(Count).Value;
        }


        // need to add a node if user.ConfiguratorSecuritySetting is empty or doesn't contain a security node.
        public static void UpdateUserSecurity(string Name, string Value, ZALDETIA.User.clsUser user)
        {
            bool bNewblnFound = false;
            XmlDocument doc = new XmlDocument();
            // Only a user with non-empty security XML is changed; a null user or empty XML writes
            // nothing. The XML must already have a root element.
            if (user != null && user.ConfiguratorSecurityXML != null && user.ConfiguratorSecurityXML.Length > 0)
            {
                doc.LoadXml(user.ConfiguratorSecurityXML);

                System.Xml.XmlNode node2;
                System.Xml.XmlNode n2 = doc.DocumentElement.SelectSingleNode("ConfiguratorNameValues");
                if (n2 != null)
                {
                    foreach (System.Xml.XmlNode NVPair in n2)  // enumerate it like this
                    {
                        node2 = NVPair.SelectSingleNode("Name");
                        // The first pair whose Name matches is updated and the search stops; a
                        // pair lacking a Value element gets one appended.
                        if (node2.InnerText == Name)
                        {
                            bNewblnFound = true;
                            //Now Set the Value:
                            node2 = NVPair.SelectSingleNode("Value");
                            if (node2 == null) // handle case where BooleanValue, etc is not there
                            {
                                System.Xml.XmlNode n3 = doc.CreateElement("Value");
                                n3.InnerText = Value;
                                NVPair.AppendChild(n3);
                            }
                            else // just update Value in XML Node
                            {
                                node2.InnerText = Value;
                            }
                            break;
                        }
                    }

                    // An unknown name is appended as a new pair after the existing ones.
                    if (!bNewblnFound)
                    {
                        System.Xml.XmlNode n2ConfiguratorNameValue = doc.CreateElement("ConfiguratorNameValue");
                        n2.AppendChild(n2ConfiguratorNameValue);

                        System.Xml.XmlNode n3Name = doc.CreateElement("Name");
                        n3Name.InnerText = Name;
                        n2ConfiguratorNameValue.AppendChild(n3Name);

                        System.Xml.XmlNode n3blnValue = doc.CreateElement("Value");
                        n3blnValue.InnerText = Value;
                        n2ConfiguratorNameValue.AppendChild(n3blnValue);
                    }
                }
                else
                {
                    // With no ConfiguratorNameValues node, one is created under the root holding
                    // just this pair.
                    System.Xml.XmlNode n2ConfiguratorNameValues = doc.CreateElement("ConfiguratorNameValues");
                    doc.DocumentElement.AppendChild(n2ConfiguratorNameValues);

                    System.Xml.XmlNode n2ConfiguratorNameValue = doc.CreateElement("ConfiguratorNameValue");
                    n2ConfiguratorNameValues.AppendChild(n2ConfiguratorNameValue);

                    System.Xml.XmlNode n3Name = doc.CreateElement("Name");
                    n3Name.InnerText = Name;
                    n2ConfiguratorNameValue.AppendChild(n3Name);

                    System.Xml.XmlNode n3Value = doc.CreateElement("Value");
                    n3Value.InnerText = Value;
                    n2ConfiguratorNameValue.AppendChild(n3Value);

                }

                //Push the value back into security setting.
                user.ConfiguratorSecurityXML = doc.OuterXml;
            }
        }

        #endregion
        #region Test Harness Helper Code Validate Harness Settings
        internal static bool TestHarnessExists()
        {
            return File.Exists(GetTestHarnessPath());
        }


        internal static string GetTestHarnessPath()
        {
            // The harness is expected in the same folder as the running executable.
            return Application.StartupPath + "\\PKTestHarness.exe";
        }

        /// <summary>
        /// Null is treated as empty. Every argument is preceded by a space, so adding a b to null
        /// yields a leading space followed by the quoted "a b".
        /// </summary>
        public static void AddArgument(ref string currentArguments, string argumentToAdd)
        {
            if (null == currentArguments)
            {
                currentArguments = string.Empty;
            }
            currentArguments += " " + MakeArgumentStringValid(argumentToAdd);
        }

        /// <summary>
        /// A null or empty argument becomes two quote characters so its position on the command
        /// line is kept; only spaces trigger quoting.
        /// </summary>
        public static string MakeArgumentStringValid(string Argument)
        {
            if (string.IsNullOrEmpty(Argument))
            {
                return "\"\"";
            }
            if (Argument.Contains(" "))
            {
                return "\"" + Argument + "\"";
            }
            return Argument;
        }
        #endregion


        /// <summary>
        /// Fills list and customer prices and modifiers from the same master, replacing what the
        /// test held.
        /// </summary>
        public static void UpdatePricing(PKTest test, clsLineItemMaster lim)
        {
            test.PriceMods = GetPriceMods(lim);
            test.Price = GetPrice(lim);
            test.PriceCustomer = GetPriceCustomer(lim);
            test.PriceModsCustomer = GetPriceModsCustomer(lim);
        }

        /// <summary>
        /// Returns an empty string for a null or empty stream. The position is reset to 0 so the
        /// whole stream is read whatever was read before, and the bytes are decoded as UTF-8.
        /// </summary>
        public static string GetUnitDrawing(Stream Primes)
        {
            string strNewUnitDrawing = "";

            //Update drawing
            if (Primes != null && Primes.Length > 0)
            {
                byte[] byteArray = null;
                byteArray = new byte[Primes.Length];
                Primes.Position = 0;
                Primes.Read(byteArray, 0, (int)Primes.Length); // to byte

                strNewUnitDrawing = System.Text.Encoding.UTF8.GetString(byteArray);
            }

            return strNewUnitDrawing;
        }


        /// <summary>
        /// Only the BoltOn, ReplacementParts and StandardProducts types get a line item; for other
        /// types the master has no lines. Security is refreshed for the client that owns the test's
        /// group.
        /// </summary>
        public static clsLineItemMaster GetLineItemMasterFromPKTestForConfigurator(PKTest test, ConfiguratorStruct configurator, clsApplicationObject appObject)
        {   
            // create new Line Item Master
            clsLineItemMaster lim = new clsLineItemMaster();

            // the unit configuration currently has its data in XML - this used to be UnitConfiguration's Scheme
            lim.UnitConfiguration = test.UnitConfiguration;
            lim.BrandID = test.BrandID;
            lim.ConfiguratorClass = configurator.ClassToLoad;

            Guid clientID = appObject.PKTestDataAccess.GetClientIDFromPKGroup(test.PKTestGroupID);

            // Update Security so that we can filter the Available Brands based on the User
            appObject.User.ConfiguratorSecurityXML = appObject.DataAccess.GetUserClientSecurity(clientID);

            // Hack for Bolt On PK Stub
            if (configurator.ConfiguratorType == (int)ConfiguratorTypes.BoltOn || configurator.ConfiguratorType == (int)ConfiguratorTypes.ReplacementParts || configurator.ConfiguratorType == (int)ConfiguratorTypes.StandardProducts)
            {
                clsLineItem oLineitem = new clsLineItem();
                oLineitem.ProductCode = test.ProductCode;
                oLineitem.PartNumber = test.PartNumber;
                oLineitem.Description = "";
                // The stub is one unit with an empty description, carrying the test's product code
                // and part number.
                oLineitem.Quantity = 1;
                lim.AddLineItem(oLineitem);
            }

            return lim;
        }

        // Logic that determines that the comparison tolerance is met.
        // target Low                                                            target High
        //  b----------------compareValue-------baseValue-------------------------a--
        //  a------------------------------------baseValue--compareValue---------b--
        public static void CompareAndFindExactMatch(ref bool matchFound, ref bool exactMatchFound, ref System.Collections.ArrayList matchedPriceModList, clsNameValueVisible priceModToCompare, double priceForComparison, PkTestingClass oTesting)
        {
            // Either percentage flag switches to percentage comparison, and range mode wins when
            // both are set. The stored modifier is rounded to cents with midpoints away from zero,
            // so 2.125 becomes 2.13, unlike the to-even rounding in GetPrice. The flags are only
            // ever set to true here, so resetting them between comparisons is up to the caller.
            var priceModToCompareValue = Math.Round(double.Parse(priceModToCompare.Value), 2, MidpointRounding.AwayFromZero);

            if (oTesting.UsePercentages || oTesting.UsePercentagesRange)
            {
                var percentageDifference = 0.0;

                if (oTesting.UsePercentagesRange)
                {                
                    // Signed difference relative to the base: 105 against a base of 100 gives +5
                    // and 95 gives -5, so PricingTolTgtModLo must be negative to accept values
                    // below the base. A zero base gives an infinite or NaN result, which fails
                    // both bounds and never matches.
                    percentageDifference = ((priceModToCompareValue - priceForComparison) / priceForComparison) * 100;

                    if (percentageDifference <= oTesting.PricingTolTgtModHi && percentageDifference >= oTesting.PricingTolTgtModLo)
                    {
                        matchFound = true;
                        exactMatchFound = true;
                        matchedPriceModList.Add(priceModToCompare);
                        return;
                    }
                }
                else
                {
                    // Unsigned difference: 95 and 105 against a base of 100 both give 5. A zero
                    // base again yields infinity or NaN and never matches.
                    percentageDifference = Math.Abs(((priceModToCompareValue / priceForComparison) * 100) - 100);

                    if (percentageDifference <= oTesting.PricingTolerancePriceMod)
                    {
                        matchFound = true;
                        exactMatchFound = true;
                        matchedPriceModList.Add(priceModToCompare);
                        return;
                    }
                }
            }
            else if (WithinTolerance(priceForComparison, priceModToCompareValue, oTesting.PricingTolerancePriceMod))
            {
                matchFound = true;
                exactMatchFound = true;
                matchedPriceModList.Add(priceModToCompare);
            }

        }


        // Logic that determines that the comparison tolerance is met between the values.
        private static bool WithinTolerance(double firstPrice, double secondPrice, double tolerance)
        {
            // The bound is inclusive, so a difference equal to the tolerance still passes. 10.00
            // and 10.25 pass at a tolerance of 0.5, while 10.00 and 11.00 fail.
            bool withinTolerance = true;
            if (Math.Abs(firstPrice - secondPrice) > tolerance)
            {
                withinTolerance = false;
            }
            return withinTolerance;
        }

        // This method has been refactored to support the Use Percentages and Use % Range settings that are Version Dependent - for 5.1 296 customers will still use the
        // abs setting + tolerance in the next release it will be changed to always use percentage tolerance since we have 3 versions of the PK to write data back from
        // to cover user permutations
        public static void BuildModFailMsg(double firstPrice, double secondPrice, string firstPriceDescriptor, string secondPriceDescriptor, string priceModName, ref StringBuilder stringBuilder, int lineCount, ref int priceFailureCount, PkTestingClass oTesting)
        {
            // firstPrice is the base in both percentage modes: 200 then 190 gives -5 in range
            // mode, checked against PricingTolTgtModLo and PricingTolTgtModHi, and 5 in plain
            // percentage mode. A message is appended and priceFailureCount raised only on failure;
            // values within bounds append nothing.
            if (oTesting.UsePercentages || oTesting.UsePercentagesRange)
            {
                double diffPerc = 0.0;
                if (oTesting.UsePercentagesRange)
                {
                    diffPerc = ((secondPrice - firstPrice) / firstPrice) * 100;
                    if (diffPerc < oTesting.PricingTolTgtModLo || diffPerc > oTesting.PricingTolTgtModHi)
                    {
                        stringBuilder.Append("Price mod " + priceModName + "(Line " + lineCount + ") does not fall within the targeted range");
                        stringBuilder.Append(System.Environment.NewLine);
                        stringBuilder.Append(System.Environment.NewLine);
                        stringBuilder.Append("Price mod value " + firstPriceDescriptor + " : " + firstPrice);
                        stringBuilder.Append(System.Environment.NewLine);
                        stringBuilder.Append("Price mod value " + secondPriceDescriptor + ": " + secondPrice);
                        stringBuilder.Append(System.Environment.NewLine);
                        stringBuilder.Append(System.Environment.NewLine);
                        priceFailureCount++;
                        return;
                    }
                }
                else
                {
                    diffPerc = Math.Abs(((secondPrice / firstPrice) * 100) - 100);
                    if (diffPerc > oTesting.PricingTolerancePriceMod)
                    {
                        stringBuilder.Append("Price mod " + priceModName + "(Line " + lineCount + ") does not match the value from " + firstPriceDescriptor);
                        stringBuilder.Append(System.Environment.NewLine);
                        stringBuilder.Append(System.Environment.NewLine);
                        stringBuilder.Append("Price mod value " + firstPriceDescriptor + " : " + firstPrice);
                        stringBuilder.Append(System.Environment.NewLine);
                        stringBuilder.Append("Price mod value " + secondPriceDescriptor + " : " + secondPrice);
                        stringBuilder.Append(System.Environment.NewLine);
                        stringBuilder.Append(System.Environment.NewLine);
                        priceFailureCount++;
                        return;
                    }
                }
            }
            else if (!WithinTolerance(firstPrice, secondPrice, oTesting.PricingTolerancePriceMod))
            {
                stringBuilder.Append("Price mod " + priceModName + "(Line " + lineCount + ") does not match the value from " + firstPriceDescriptor);
                stringBuilder.Append(System.Environment.NewLine);
                stringBuilder.Append(System.Environment.NewLine);
                stringBuilder.Append("Price mod value " + firstPriceDescriptor + " : " + firstPrice);
                stringBuilder.Append(System.Environment.NewLine);
                stringBuilder.Append("Price mod value " + secondPriceDescriptor + " : " + secondPrice);
                stringBuilder.Append(System.Environment.NewLine);
                stringBuilder.Append(System.Environment.NewLine);
                priceFailureCount++;
            }

        }

        /// <summary>
        /// Use this one when the price mod is already empty and therefore it means the pm does not exist!
        /// </summary>
        /// <param name="firstPrice"></param>
        /// <param name="secondPrice"></param>
        /// <param name="priceModName"></param>
        /// <param name="stringBuilder"></param>
        /// <param name="lineCount"></param>
        /// <param name="priceFailureCount"></param>
        public static void BuildModFailMsg(double firstPrice, double secondPrice, string priceModName, ref StringBuilder stringBuilder, int lineCount, ref int priceFailureCount, PkTestingClass oTesting)
        {
            // Labels the two values with the PK1 and PK2 version names from resources.
            BuildModFailMsg(firstPrice, secondPrice, PKTestingResources.Strings.VersionNamePK1, PKTestingResources.Strings.VersionNamePK2, priceModName, ref stringBuilder, lineCount, ref priceFailureCount, oTesting);
        }

        public static void BuildPriceFailMsg(double firstPrice, double secondPrice, string firstPriceDescriptor, string secondPriceDescriptor, ref StringBuilder stringBuilder, PkTestingClass oTesting)
        {
            // Same three checks as BuildModFailMsg, but against the total-price settings
            // PricingTolTgtPriceLo, PricingTolTgtPriceHi and PricingToleranceTotalPrice, and no
            // failure counter is changed here.
            if (oTesting.UsePercentages || oTesting.UsePercentagesRange)
            {
                double diffPerc = 0.0;
                if (oTesting.UsePercentagesRange)
                {
                    diffPerc = ((secondPrice - firstPrice) / firstPrice) * 100;
                    if (diffPerc < oTesting.PricingTolTgtPriceLo || diffPerc > oTesting.PricingTolTgtPriceHi)
                    {
                        stringBuilder.Append("Price not within range");
                        stringBuilder.Append(System.Environment.NewLine);
                        stringBuilder.Append(System.Environment.NewLine);
                        stringBuilder.Append(firstPriceDescriptor + " Generated Price : " + firstPrice);
                        stringBuilder.Append(System.Environment.NewLine);
                        stringBuilder.Append(secondPriceDescriptor + " Generated Price : " + secondPrice);
                        stringBuilder.Append(System.Environment.NewLine);
                        stringBuilder.Append(System.Environment.NewLine);
                        return;
                    }
                }
                else
                {
                    diffPerc = Math.Abs(((secondPrice / firstPrice) * 100) - 100);
                    if (diffPerc > oTesting.PricingToleranceTotalPrice)
                    {
                        stringBuilder.Append("Prices do not match");
                        stringBuilder.Append(System.Environment.NewLine);
                        stringBuilder.Append(System.Environment.NewLine);
                        stringBuilder.Append(firstPriceDescriptor + "  Generated Price : " + firstPrice);
                        stringBuilder.Append(System.Environment.NewLine);
                        stringBuilder.Append(secondPriceDescriptor + " Generated Price : " + secondPrice);
                        stringBuilder.Append(System.Environment.NewLine);
                        stringBuilder.Append(System.Environment.NewLine);
                        return;
                    }
                }
            }
            else if (!WithinTolerance(firstPrice, secondPrice, oTesting.PricingToleranceTotalPrice))
            {
                stringBuilder.Append("Prices do not match");
                stringBuilder.Append(System.Environment.NewLine);
                stringBuilder.Append(System.Environment.NewLine);
                stringBuilder.Append(firstPriceDescriptor + " Generated Price : " + firstPrice);
                stringBuilder.Append(System.Environment.NewLine);
                stringBuilder.Append(secondPriceDescriptor + " Generated Price : " + secondPrice);
                stringBuilder.Append(System.Environment.NewLine);
                stringBuilder.Append(System.Environment.NewLine);
            }

        }
        public static void BuildPriceFailMsg(double firstPrice, double secondPrice, ref StringBuilder stringBuilder, PkTestingClass oTesting)
        {
            // Labels the two prices with the PK1 and PK2 version names from resources.
            BuildPriceFailMsg(firstPrice, secondPrice, PKTestingResources.Strings.VersionNamePK1, PKTestingResources.Strings.VersionNamePK2, ref stringBuilder, oTesting);
        }
    }
}
