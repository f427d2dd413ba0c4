/*
 * Builds quotation line items (line item masters) for window and door units. Most public methods
 * take XML strings: they deserialize them into objects, call an object overload, and serialize the
 * result back. The other methods build a window group from a windowset ID, EDI windowset XML,
 * parsed XML attributes or imported name/value data, then turn each mull window group into a
 * priced line item with drawing primes. Several paths store the finished group in the
 * `windowgroup` field and read or advance instance state such as `m_iNextMinorLineNumber`, the
 * current brand and flags on `m_ConfigAppObject`.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using System.Xml.Linq;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.ABTesting;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.BusinessLogic;
using WeltaRia.CommonQAManagement;
using WeltaRia.Data;
using WeltaRia.Log;
using WeltaRia.WarmStart;

namespace WeltaRia
{
    public partial class WindowAndDoorConfigurator : MarshalByRefObject, IABTestConsumer, IABTestConsumerInAppDomain, IConfigurator, IWindowAndDoorConfigurator, IConfiguratorNoDomain
    {
        #region Properties

        public string OperatingPath { get; set; }

        public ConfiguratorAppObject ConfigAppObject { get { return m_ConfigAppObject; } }

        public string PKPath { get; set; }

        /// <summary>
        /// The getter returns the field's own list, so changes a caller makes to it change this
        /// configurator's allowed brands.
        /// </summary>
        public List<int> BrandsAllowed { get { return m_lBrandIdsAllowed; } set { m_lBrandIdsAllowed = value; } }

        public int CurrentBrandID
        {
            get
            {
                return m_iCurrentBrandID;
            }
            set
            {
                m_iCurrentBrandID = value;
            }
        }

        /// <summary>
        /// Serializes the e-mail messages on every read, so each read reflects their state at that
        /// moment.
        /// </summary>
        public string EmailMessages
        {
            get
            {
                return this.EmailMessagesNoDomain.GetSerialization();
            }
        }

        /// <summary>
        /// Write-only, and the value is inverted: setting true calls ModfifyPkErrorXML(false), and
        /// setting false calls it with true.
        /// </summary>
        public bool ShowPKErrorDialog
        {
            set
            {
                this.ModfifyPkErrorXML(!value);
            }
        }

        /// <summary>
        /// Write-only: the value is only stored in its field.
        /// </summary>
        public DateTime EffectiveDate
        {
            set
            {
                this.dtEffectiveDate = value;
            }
        }

        public bool IsDealerQuoteLine
        {
            set
            {
                this.m_bIsDealerQuoteLine = value;
            }
        }

        public DateTime MarkupDate
        {
            set
            {
                this.m_dtMarkupDate = value;
            }
        }

        /// <summary>
        /// Write-only. NewLineItemMasterEDI reads this: a value of 1 keeps each mull group's own
        /// line number, and any other value numbers the lines one after another starting from it.
        /// </summary>
        public int NextMinorLineNumber
        {
            set
            {
                this.m_iNextMinorLineNumber = value;
            }
        }

        /// <summary>
        /// Each assignment replaces the list with a new empty one. A null or empty string leaves it
        /// empty instead of loading anything.
        /// </summary>
        public string PKVersionXML
        {
            set
            {
                this.m_alPKDLLList = new ZALDETIA.CommonLibrary.PKDLLInfoByVersionList();
                if ((value != null) && (value.Length > 0))
                {
                    this.m_alPKDLLList.LoadSerialization(value, true);
                }
            }
        }

        public Dictionary<int, Guid> BrandConfiguratorVersions { get => m_brandConfiguratorVersions; set => m_brandConfiguratorVersions = value; }
        /// <summary>
        /// Read-only: the dictionary comes from the field and cannot be replaced through this
        /// property.
        /// </summary>
        public Dictionary<int, int> BrandPKVersions { get => m_brandPKversions; }

        #endregion

        #region Methods

        /// <summary>
        /// A null or empty preferences string gives an empty preferences list, not an error. The
        /// list and the override path are then packed into InitializeNoDomainParams and passed to
        /// InitializeNoDomain.
        /// </summary>
        public void Initialize(string preferences, string configFileOverridePath)
        {
            ZALDETIA.CommonLibrary.Preferences.clsPreferencesList convertedPreferences = new ZALDETIA.CommonLibrary.Preferences.clsPreferencesList(true);

            if (preferences != null &&
                preferences.Length > 0)
            {
                convertedPreferences.LoadSerialization(preferences);
            }

            InitializeNoDomainParams param = new InitializeNoDomainParams();
            param.PreferencesList = convertedPreferences;
            param.ParadigmPlusConfigFileOverridePath = configFileOverridePath;
            this.InitializeNoDomain(param);
        }

        /// <summary>
        /// Creates the application configuration only once. Later calls do nothing, even if
        /// m_sAppConfigCP has changed since. A null serialization leaves a default-constructed
        /// configuration.
        /// </summary>
        private void PrepareAppConfigCP()
        {
            if (m_oAppConfigCP == null)
            {
                m_oAppConfigCP = new ZALDETIA.ApplicationConfiguration.clsApplicationConfiguration((string)null, true);
                if (m_sAppConfigCP != null)
                {
                    m_oAppConfigCP.LoadSerialization(m_sAppConfigCP);
                }
            }
        }

        public virtual WindowAndDoorConfiguratorTypes WindowAndDoorConfiguratorType { get { return WindowAndDoorConfiguratorTypes.Standard; } }

        /// <summary>
        /// String wrapper: deserializes the line item master, runs the object overload by ref, and
        /// writes it back only on success with a non-null result. On failure the caller's string is
        /// left as it was.
        /// </summary>
        public virtual bool GenerateBOMForUnitConfig(ref string olom)
        {
            ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster objLIM = new ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster();
            objLIM.LoadSerialization(olom);
            bool result = this.GenerateBOMForUnitConfig(ref objLIM);
            if (result && objLIM != null)
            {
                olom = objLIM.GetSerialization();
            }
            return result;
        }

        /// <summary>
        /// Same round trip as GenerateBOMForUnitConfig: the string is replaced only when the object
        /// overload succeeds.
        /// </summary>
        public virtual bool GenerateBOM(ref string olom)
        {
            ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster objLIM = new ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster();
            objLIM.LoadSerialization(olom);
            bool result = this.GenerateBOM(ref objLIM);

            if (result && objLIM != null)
            {
                olom = objLIM.GetSerialization();
            }
            return result;
        }
       

        /// <summary>
        /// Turns the line item master back into a window group (assessment type None), then lets
        /// the convertor build the bill-of-materials XML from that group.
        /// </summary>
        public virtual string GetBOMXml(ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster lom)
        {
            Convertor converter = this.GetConvertor();
            
            AWindowGroup wg = this.ConvertExistingLIMToWG(lom, false, TQWinAssessmentTypes.None, true);
            return converter.GenerateBOMXml(wg);
        }
       

        public string GetBOMXml(string lom)
        {
            ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster lineItems = new ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster();
            lineItems.LoadSerialization(lom);
            return GetBOMXml(lineItems);
        }

        /// <summary>
        /// The object overload starts from null and fills it. The string is serialized only when
        /// that call reports success, so on failure lom keeps its input value.
        /// </summary>
        public bool GetLineItemMaster(ref string lom)
        {
            clsLineItemMaster objLIM = null;
            bool result = this.GetLineItemMaster(ref objLIM);
            if (result)
            {
                lom = objLIM.GetSerialization();
            }
            return result;
        }

        public bool LoadLineItemMaster(string olom)
        {
            ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster objLIM = new ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster();
            objLIM.LoadSerialization(olom);
            return LoadLineItemMaster(objLIM);
        }


        /// <summary>
        /// Builds a complete serialized line item master from windowset XML in the EDI context. It
        /// loads the group, computes limitations, draws it, then makes one priced line item per
        /// mull window group.
        /// </summary>
        public string NewLineItemMasterEDI(string WindowSetXML)
        {
            ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster Lim = null;
            AWindowGroup wg = (AWindowGroup)this.GetWindowGroup();
            // The EDI context and base number 100 are set before the XML is loaded into the group.
            wg.Context = WindowGroupContexts.EDI;
            wg.BaseNumber = 100;
            wg.LoadSerialization(WindowSetXML, false);
            //set the grille steps
            wg.GrilleEngine.SetupSteps();
            // The master takes the same base number, 100.
            ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster oLim = new ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster(wg.BaseNumber);

            // fMiscNonTax is reset from each mull group's base price. fMiscTax adds those amounts
            // up across all groups.
            float fMiscNonTax = 0;
            float fMiscTax = 0;

            //Calculate Mull Window Groups
            wg.CalcAllLimitations(true, true);
            //Selection 2 Q Work
            Interrogator2Q.UpdateLegacyCommonStructures(wg, false, true);


            // The unit configuration is serialized with the data access PK version before any
            // drawing happens.
            oLim.UnitConfiguration = wg.GetSerialization(true, true, wg.DataAccess.PKVersion);


            // The whole group must be drawn before its prime containers are converted into the
            // serialized drawing stream.
            wg.DrawMe();

            oLim.SerializedDrawingPrimes = new DorroTo.RenderControl.Primes.PrimeConverter().ConvertPrimeToStream(wg.GetPrimeContainers());
            oLim.Description = "";
            oLim.LeadTime = 0;
            oLim.Quantity = 1;
            oLim.Price = 0;
            // Header defaults: no description, zero lead time and price, quantity 1, and no room
            // assigned.
            oLim.Room = "None Assigned";


            // One line item per mull window group. Each is drawn, described and priced before its
            // fields are copied.
            foreach (AMullWindowGroup curMWG in wg.GetMullWindowGroups(true))
            {


                ArrayList alPrimes = new ArrayList();
                // The wrapping and common parts are drawn first, so the primes collected on the
                // next lines include both.
                curMWG.WrappingDLL.DrawMe();
                curMWG.CommonDLL.DrawMe();
                alPrimes = curMWG.GetPrimeContainers();


                curMWG.CommonDLL.GenerateDescriptions();
                // The start time is taken just before Pricing, so the performance record times
                // pricing alone.
                DateTime timedOperationStartForEDI = DateTime.Now;
                curMWG.CommonDLL.Pricing();
                // A record is written only when the app object exists, performance recording is
                // on, and a static performance sink is registered. Otherwise pricing runs untimed.
                if (m_ConfigAppObject != null && m_ConfigAppObject.RecordPerformanceData)
                {
                    ZALDETIA.CommonLibrary.PerformanceData.IAddPerformanceData aydee = ZALDETIA.CommonLibrary.PerformanceData.AddPerformanceDataStatic.AddPerformanceDataObject;
                    if (aydee != null)
                    {
                        aydee.InsertConfiguratorPerformanceRecordTimed(
                            timedOperationStartForEDI, DateTime.Now,
                            ZALDETIA.CommonLibrary.PerformanceData.TimedInfoOperation.CalculatePriceEDI, true,
                            CommonLibrary.ConfiguratorTypes.WindowAndDoor,
                            Windowset.GetIdentifierForWindowSetList(wg.WindowSets),
                            m_ConfigAppObject.ConfiguratorSessionID,
                            this.UseUXConfigurator(),
                            wg.DataAccess.CurrentBrandID);
                    }
                }

                ZALDETIA.CommonLibrary.Quotation.clsLineItem oLi = new ZALDETIA.CommonLibrary.Quotation.clsLineItem();

                oLi.SerializedDrawingPrimes = new DorroTo.RenderControl.Primes.PrimeConverter().ConvertPrimeToStream(alPrimes);

                if (curMWG.CommonDLL.ShortDescription != null)
                {
                    oLi.Description = curMWG.CommonDLL.ShortDescription;
                }

                // Limitations are recalculated per mull group and stored serialized on its own
                // line item.
                oLi.Limitations = Limitations.GetSerialization(curMWG.CalcAllLimitations(true));
                oLi.LeadTime = curMWG.LeadTime;
                oLi.PurchasingLeadTime = curMWG.PurchasingLeadTime;
                oLi.Quantity = 1;
                oLi.ProductCode = curMWG.CommonDLL.ProductCode;
                oLi.CategoryCode = curMWG.CommonDLL.CategoryCode;
                oLi.LineColors = CopyToStringList(curMWG.CommonDLL.LineColors);
                oLi.PackingCharge = curMWG.CommonDLL.PackingCharge;
                oLi.SpecialOrderUnit = curMWG.CommonDLL.CustomProcess;
                oLi.SpecialOrderStatusID = curMWG.CommonDLL.SpecialOrderStatusID;
                oLi.PKNotes = curMWG.CommonDLL.PKNotes;
                oLi.Installable = curMWG.CommonDLL.Installable;
                oLi.OSMCount = curMWG.CommonDLL.OSMCount;
                oLi.InstallationCharge = curMWG.CommonDLL.InstallationCharge;
                oLi.IsScreen = curMWG.CommonDLL.IsScreen;
                oLi.IsDoor = curMWG.CommonDLL.IsDoor;
                oLi.IsRemake = curMWG.CommonDLL.IsRemake;
                oLi.OriginalOrderNumber = curMWG.CommonDLL.OriginalOrderNumber;
                oLi.Canceled = curMWG.CommonDLL.Cancelled;
                oLi.HasPKCustomSetupCharge = curMWG.CommonDLL.HasPKCustomSetupCharge;
                oLi.CanHaveServiceCharge = curMWG.CommonDLL.CanHaveServiceCharge;
                oLi.ServiceCharge = curMWG.CommonDLL.ServiceCharge;
                // Extra fields are addressed by the enum value cast to an index and stored as
                // strings.
                oLi.ExtraFields[((int)clsLineItem.ExtraFieldNames.GlassCount)] = curMWG.CommonDLL.GlassCount.ToString();
                oLi.ExtraFields[((int)clsLineItem.ExtraFieldNames.WindowCount)] = curMWG.CommonDLL.Windows.Count.ToString();
                float floatNonTaxablePrice = 0;
                float floatTaxablePrice = 0;
                // fMiscNonTax starts from the base price. CalculatePrice receives it by ref with
                // the two price outputs and may change all three.
                fMiscNonTax = Convert.ToSingle(curMWG.CommonDLL.BasePrice);
                CalculatePrice(ref fMiscNonTax, ref floatNonTaxablePrice, ref floatTaxablePrice, curMWG.CommonDLL);

                // Each modifier is copied into a new name/value object, so the line item does not
                // share instances with the common part.
                foreach (ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible value in curMWG.CommonDLL.PricingModifiers)
                {
                    ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible pricingModifier = new ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible(value.Name, value.Value, value.Visible);
                    oLi.PricingModifiers.Add(pricingModifier);
                }

                // Customer discounts
                foreach (ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible value in curMWG.CommonDLL.CustomerPricingModifiers)
                {
                    ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible pricingModifier = new ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible(value.Name, value.Value, value.Visible);
                    oLi.PricingModifiersCustomer.Add(pricingModifier);
                }

                // The discountable amount is the sum of the modifier values, for example values 10
                // and 5.5 give 15.5. A value Convert.ToSingle cannot read throws and ends the
                // whole call.
                oLi.CustomerDiscountableAmount = 0;
                foreach (ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible value in curMWG.CommonDLL.CustomerDiscountableAmountMods)
                {
                    ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible pricingModifier = new ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible(value.Name, value.Value, value.Visible);
                    oLi.CustomerDiscountableAmount += Convert.ToSingle(value.Value);
                }
                
                foreach (ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible value in curMWG.CommonDLL.Discounts)
                {
                    ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible discount = new ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible(value.Name, value.Value, value.Visible);
                    oLi.Discounts.Add(discount);
                }
                oLi.Room = "None Assigned";
                oLi.LineItemOrder = curMWG.LineNumber;
                // Example: with m_iNextMinorLineNumber at 5 and three mull groups, the lines get
                // numbers 5, 6 and 7, and the field is left at 8. At 1, each line keeps its
                // group's line number and the field does not change.
                if (m_iNextMinorLineNumber == 1)
                {
                    oLi.Number = curMWG.LineNumber;
                }
                else
                {
                    oLi.Number = m_iNextMinorLineNumber;
                    m_iNextMinorLineNumber++;
                }
                oLi.LineItemID = curMWG.ID;
                oLi.ConfiguratorID = this.ConfiguratorID;
                oLi.ConfiguratorType = CommonLibrary.ConfiguratorTypes.WindowAndDoor;
                fMiscTax = fMiscTax + fMiscNonTax;
                oLi.ManufacturerFreight = curMWG.CommonDLL.ManufacturerFreight;
                // The line item is added only after every field above is set.
                oLim.AddLineItem(oLi);
            }

            Lim = oLim;
            // The brand, the brand's PK and configurator versions, and the product filter rule
            // version are stamped on the master before it is serialized.
            Lim.BrandID = this.m_iCurrentBrandID;
            SetBrandPKAndConfiguratorVersion(Lim);

            Lim.CentralizedProductFilterRuleVersion = ((IAppDataAccess)wg.DataAccess).GetCentralizedProductFilterRuleVersion();
            return Lim.GetSerialization();
        }

        /// <summary>
        /// String wrapper: deserializes the EDI data and the line item master, then writes the
        /// master back only when the object overload succeeds.
        /// </summary>
        public bool NewEDILineItemMaster(ref string olom, string EdiData, ref string ErrorMessage)
        {
            ZALDETIA.CommonLibrary.Quotation.EDIConfiguratorData ediData = new ZALDETIA.CommonLibrary.Quotation.EDIConfiguratorData();
            ediData.LoadSerialization(EdiData);

            ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster objLIM = new ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster();
            objLIM.LoadSerialization(olom);
            bool result = this.NewEDILineItemMaster(ref objLIM, ediData, ref ErrorMessage);
            if (result && objLIM != null)
            {
                olom = objLIM.GetSerialization();
            }
            return result;
        }


        /// <summary>
        /// Builds a test line from a windowset ID. It chooses the NumWide answer, selects test
        /// dimensions and fills any empty dimensions. Mull groups, grilles, limitations, drawing
        /// and validation then run in that order before the group becomes the line item master.
        /// </summary>
        public bool NewLineItemMasterFromWSID(ref string sXML, int WSID, int NumberWide, ref string UnitXML,
            SelectUnitTestDimensionsParameters oParams)
        {
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;

            clsLineItemMaster Lim = new clsLineItemMaster();
            Lim.LoadSerialization(sXML);

            AWindowGroup wg = (AWindowGroup)this.GetWindowGroup();
            wg.Context = WindowGroupContexts.EDI;
            try
            {

                // Only the number of the incoming master is kept, as the group's base number. The
                // master itself is discarded and a new one is built at the end.
                wg.BaseNumber = Lim.Number;
                Lim = null;

                AWindowset oWindowset = (AWindowset) this.oDA.GetWindowSet(WSID, false);

                // For each NumWide layout question, the first answer whose FloatValue equals
                // NumberWide becomes current and keeps the question's existing AnsweredBy. The
                // break leaves only the answer loop. If no answer matches, the question stays as
                // it was.
                foreach (Question oQuestion in oWindowset.LayoutQuestions)
                {
                    if (oQuestion.LayoutQuestionType == LayoutQuestionTypes.NumWide)
                    {
                        foreach (Answer oAnswer in oQuestion.Answers)
                        {
                            if (oAnswer.FloatValue == NumberWide)
                            {
                                oQuestion.SetCurrentAnswerAndAnsweredBy(oAnswer, oQuestion.AnsweredBy);
                                break;
                            }
                        }                        
                    }
                }

                // The windowset joins the group before its layout changes are applied and its
                // windows filled.
                wg.WindowSets.Add(oWindowset);
                oWindowset.ApplyLayoutChangesWrap();
                oWindowset.FillWindowsWrap();

                oWindowset.SelectUnitTestDimensions(oParams);
                oWindowset.SetTestData();
                oWindowset.FillWindowsWrap();

                bool bFilledWindows = false;
                // Only visible, unlocked decimal dimensions with a value of zero or less get a
                // test value. Example: with two units wide, a draw of 3 gives 22 − 3×2 = 16.
                foreach (Dimension oDimension in oWindowset.Dimensions)
                {
                    if (oDimension.QuestionType == QuestionTypes.DecimalQuestion && oDimension.Value <= 0 && oDimension.Visible && !oDimension.Locked)
                    {
                        oWindowset.TrackDimensionChange(oDimension, 22f - ((float)(this.GetRandomNumber(1, 5) * oWindowset.NumberWide)), AnsweredBy.Test);
                        bFilledWindows = true;
                    }
                }

                // Windows are refilled only when at least one dimension was changed above.
                if (bFilledWindows)
                {
                    oWindowset.FillWindowsWrap();
                }

                // Mull groups are computed before grilles are applied, and limitations are
                // calculated after the last fill.
                wg.CalcMullWindowGroups(false);

                foreach (AWindow oWindow in oWindowset.Windows)
                {
                    oWindow.GrilleEngine.SetupSteps();
                    oWindow.GrilleEngine.ApplyGrilles();
                }

                oWindowset.FillWindowsWrap();

                wg.CalcAllLimitations(true, false);
                wg.DrawMe();

                // Question and wrapping validation run on every mull group after drawing.
                foreach (AMullWindowGroup aMWG in wg.mullWindowGroups)
                {
                    aMWG.CommonDLL.ValidateQuestionDimensions();
                    aMWG.WrappingDLL.ValidateWrappingQuestions();
                }

                // The finished group is kept in the field, so later calls on this configurator
                // work with it.
                windowgroup = wg;


                Lim = this.ConvertWGToLIMForNewLine(Lim, wg, ConfigurationStatus.CompletedNormally, false, true);
                sXML = Lim.GetSerialization();
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
            }
            catch (Exception)
            {
                // As a best effort, the group's state is written to UnitXML. A failure while
                // serializing is swallowed, so the bare throw below rethrows the original
                // exception with its stack trace.
                if (wg != null)
                {
                    try
                    {
                        UnitXML = wg.GetSerialization(false, true, wg.DataAccess.PKVersion);
                    }
                    catch
                    {
                    }
                }
                
                 throw;
                
            }
            // Success means the conversion produced a master.
            return (Lim != null);
        }

        private readonly Random RandomNumber = new Random();

        /// <summary>
        /// Random.Next excludes Max, so GetRandomNumber(1, 5) returns 1 to 4.
        /// </summary>
        private int GetRandomNumber(int Min, int Max)
        {
            // One Random serves every call, so calls made in quick succession draw on.
            return RandomNumber.Next(Min, Max);
        }


        /// <summary>
        /// Anyone can set this, but only this class and derived classes can read it.
        /// </summary>
        public string ProdNodeImageOverlayRepositorySerialized 
        { 
            protected get; 
            set; 
        }
        public ZALDETIA.CommonLibrary.ProdNodeImageOverlayRepository ProdNodeImageOverlayRepository
        {
            protected get;
            set;
        }

        /// <summary>
        /// Parses the line element, builds a new window group from its windowset ID, maps the
        /// parsed attributes onto the group, then converts the group into a line item master. Every
        /// mapping that did not succeed is returned as a warning. Two failures with the same
        /// message make Dictionary.Add throw ArgumentException.
        /// </summary>
        public clsLineItemMaster GetLineItemMasterFromXML(XElement lineElem, out Dictionary<string, PKConversionErrorLevels> errors)
        {
            errors = new Dictionary<string, PKConversionErrorLevels>();
            XMLLineParser.XMLLineItem lineItem = XMLLineParser.ParseXMLForLine(lineElem);
            this.NewWindowGroupFromWSID(lineItem.WindowsetID);
            // NewWindowGroupFromWSID leaves Windowgroup as it was when creation fails, so this
            // check guards the null case.
            if (this.Windowgroup == null)
            {
                throw new Exception("Window group creation failed.");
            }
            // The group is always created for a quantity of one.
            this.Windowgroup.Quantity = 1.0f;

            List<AttributeMappingResult> attributeMapResults = ConfigurationAttributeMapper.MapAttributes(lineItem.Attributes,
                this.Windowgroup);
            // Attributes the mapper did not handle are added to the results, so they are also
            // reported as warnings below.
            attributeMapResults.AddRange(ConfigurationAttributeMapper.GetAttributesNotMapped(attributeMapResults, this.Windowgroup));

            // ConvertWGToLIMForNewLine appears to be converting the WG structure into Question/Answers, and into UnitConfiguration
            clsLineItemMaster lim = new clsLineItemMaster();
            lim = this.ConvertWGToLIMForNewLine(lim, this.Windowgroup, ConfigurationStatus.CompletedNormally, false, true);
            lim.EnsureUnitConfigurationFixed();

            foreach (AttributeMappingResult attributeMapping in attributeMapResults)
            {
                if (attributeMapping.MappingResult != MappingResults.Success)
                {
                    errors.Add(attributeMapping.GetErrorMessage(), PKConversionErrorLevels.Warning);
                }
            }


            
            return lim;
        }

        /// <summary>
        /// Returns false, and leaves parameters.LineItemMaster untouched, when no window group can
        /// be built for the windowset ID.
        /// </summary>
        public bool NewLineItemMasterFromWindowSetID(ConfiguratorLineItemMasterParams parameters)
        {
            bool bResult = true;
            bResult &= this.NewWindowGroupFromWSID(parameters.WindowSetID);
            if (bResult)
            {
                clsLineItemMaster lim;
                bResult &= this.GenerateLineItemMaster(this.Windowgroup, out lim);
                parameters.LineItemMaster = lim;
            }

            return bResult;
        }

        /// <summary>
        /// Returns false and keeps the current Windowgroup when the warm-start helper returns no
        /// group.
        /// </summary>
        public bool NewWindowGroupFromWSID(int WSID)
        {
            AWindowGroup wg = WarmStartPKWindowset.NewWindowGroupFromWSID(this.m_ConfigAppObject,
                WSID, this.oDA, this.bScreensRequired, this.ParentConfiguratorType);
            if (wg == null)
            {
                return false;
            }

            this.Windowgroup = wg;
            return true;
        }

        /// <summary>
        /// Applies the custom options XML to a fresh group in the EDI context. The line is
        /// converted only when no error text comes back. Unless RethrowErrors is set, an exception
        /// becomes error text. The params, with the master and error message, are serialized back
        /// in every case that does not throw.
        /// </summary>
        public bool NewLineItemMasterFromXML(ref string sParams)
        {
            ConfiguratorLineItemMasterParams param = new ConfiguratorLineItemMasterParams();
            param.LoadSerialization(sParams);

            bool bRetVal = false;
            clsLineItemMaster oLim = param.LineItemMaster;
            string errorMessage = string.Empty;

            try
            {
                AWindowGroup wg = (AWindowGroup)this.GetWindowGroup();
                wg.CallConfiguratorOnQtyChange = oLim.CallConfiguratorOnQtyChange;
                // A quantity of zero or less becomes 1.
                wg.Quantity = oLim.Quantity > 0 ? oLim.Quantity : 1;
                wg.BaseNumber = oLim.Number;

                wg.ScreensRequired = bScreensRequired;
                wg.Context = WindowGroupContexts.EDI;

                wg.ApplyCustomOptions(param.CustomOptionsXml, ref errorMessage);
                // An error message that is null, empty or only whitespace counts as success.
                if (errorMessage == null || errorMessage.Trim().Length == 0)
                {
                    oLim = this.ConvertWGToLIMForNewLine(oLim, wg, ConfigurationStatus.CompletedNormally, false, true);
                    this.windowgroup = wg;
                    bRetVal = true;
                }

                param.ErrorMessage = errorMessage;
            }
            catch (Exception e)
            {
                if (param.RethrowErrors)
                {
                    throw;
                }

                errorMessage = "Error creating WindowGroup." + Environment.NewLine +
                               e.ToString();
                bRetVal = false;
            }

            param.LineItemMaster = oLim;
            param.ErrorMessage = errorMessage;
            sParams = param.GetSerialization();
            return bRetVal;
        }

        /// <summary>
        /// Each call starts a new configurator session ID and gives the same ID to the session
        /// performance data. The update-preferences flag is taken from the params for this call
        /// only and cleared afterwards.
        /// </summary>
        public bool NewLineItemMasterFromWindowSetID(ref string sParams)
        {
            ConfiguratorLineItemMasterParams param = new ConfiguratorLineItemMasterParams();
            param.LoadSerialization(sParams);
            this.m_ConfigAppObject.UpdatePreferencesAvailableOnDEC = param.UpdatePreferences;
            this.m_ConfigAppObject.ConfiguratorSessionID = System.Guid.NewGuid();
            this.ConfigurationSessionPerformanceData.ConfigurationSessionID = this.m_ConfigAppObject.ConfiguratorSessionID;
            bool success = this.NewLineItemMasterFromWindowSetID(param);
            this.m_ConfigAppObject.UpdatePreferencesAvailableOnDEC = false;
            sParams = param.GetSerialization();
            return success;
        }

        /// <summary>
        /// Same session setup and flag handling as NewLineItemMasterFromWindowSetID, but the line
        /// is built from a quick code.
        /// </summary>
        public bool NewLineItemMasterFromQuickCode(ref string sParams)
        {
            ConfiguratorLineItemMasterParams param = new ConfiguratorLineItemMasterParams();
            param.LoadSerialization(sParams);
            this.m_ConfigAppObject.UpdatePreferencesAvailableOnDEC = param.UpdatePreferences;
            this.m_ConfigAppObject.ConfiguratorSessionID = System.Guid.NewGuid();
            this.ConfigurationSessionPerformanceData.ConfigurationSessionID = this.m_ConfigAppObject.ConfiguratorSessionID;
            bool success = this.NewLineItemMasterFromQuickCode(param);
            this.m_ConfigAppObject.UpdatePreferencesAvailableOnDEC = false;
            sParams = param.GetSerialization();
            return success;
        }

        public bool NewLineItemMasterFromNameValuePairs(ref string param)
        {
            ConfiguratorLineItemMasterFromNameValuesParams nameValueParams = new ConfiguratorLineItemMasterFromNameValuesParams();
            nameValueParams.LoadSerialization(param);
            bool success = this.NewLineItemMasterFromNameValuePairs(nameValueParams);
            param = nameValueParams.GetSerialization();
            return success;
        }

        /// <summary>
        /// Tries the input against every brand's data access and needs exactly one brand that
        /// yields windowsets. Two or more matches throw NotImplementedException, and none returns
        /// false with the log attached. The group is then built with or without the configurator
        /// UI, and preferences, lines and log messages are written back into oParams.
        /// </summary>
        public bool NewLineItemMasterFromNameValuePairs(ConfiguratorLineItemMasterFromNameValuesParams oParams)
        {
            //First pick a brand
            Dictionary<int, FENMEROImport> possibleTargets = new Dictionary<int, FENMEROImport>();

            BusinessLogicLineImport oLineImport = new BusinessLogicLineImport();

            //Set up logging
            FENMEROUnitImportLog log = new FENMEROUnitImportLog(oParams.LineData.EnableLogging);
            // Messages are passed as lambdas, so the text is built only if the log uses it.
            log.AddMessage(() => "Start");
            log.AddMessage(() => "===Input Data===");
            log.AddMessage(() => oParams.LineData.GetDisplay());
            log.AddMessage(() => "===End Input Data===");

            //go through each brand to see which one has (or can get) the appropriate scripted windowsets needed
            foreach (KeyValuePair<int, IAppDataAccess> brand in m_dctDataAccess.All)
            {
                // A brand counts as a target only when it produces an import script with at least
                // one windowset.
                FENMEROImport oInput = oLineImport.GenerateImportScriptFromInput(oParams.LineData, brand.Value, log);

                if (oInput != null && oInput.Windowsets.Count > 0)
                {
                    possibleTargets.Add(brand.Key, oInput);
                }
            }
            log.AddMessage(() => $"Input data mapped to {possibleTargets.Count} brand(s)");

            if (possibleTargets.Count > 1)
            {
                throw new NotImplementedException($"Multiple possible brands ({possibleTargets.Count}) that support the input data where found. Not supported");
            }
            else if (possibleTargets.Count == 0)
            {
                oParams.LineData.LogMessages = log.GetAllMessages();
                return false;
            }

            //we got our brands now we must do stuff
            SwitchCurrentBrand(m_dctDataAccess.All[possibleTargets.Keys.First()]);

            FENMEROImport oImport = possibleTargets.Values.First();

            // More than one windowset needs side-by-side mulling. Without AddSideBySide enabled,
            // the import stops here.
            if (!oDA.ParadigmPlusAppConfig.AddSideBySide && oImport.Windowsets.Count > 1)
            {
                throw new Exception(@"There are multiple windowsets, which means that mulling is required. However, 'AddSideBySide' is set to false in configurator.config.enc. This is the only mulling workflow we support");
            }

            // The list of brands used is reset to the current brand. It decides which preferences
            // are returned below.
            this.m_lsBrandIDsUsed = new List<int>();
            this.m_lsBrandIDsUsed.Add(this.m_iCurrentBrandID);

            this.m_ConfigAppObject.DisableConfiguratorQty = oParams.ConfiguratorCalledFromPurchaseView;

            clsLineItemMaster initialInputLine = oParams.LineItemMaster;
            initialInputLine.IsUnitConfigurationLoaded = true;

            LineItemMasterList returnedLines;

            // The UI path is taken only when the caller asks for UI and the UX or step
            // configurator is enabled. Otherwise the group is converted directly.
            if (oParams.ShowConfiguratorUI && (this.UseUXConfigurator() || this.UseStepConfigurator()))
            {
                AWindowGroup wg = CreateWindowGroupFromImportData(oImport, initialInputLine, oDA, log);

                RunCombinedProductSelectionAndDECForEdit(wg, initialInputLine, AllowMultiSelect, initialInputLine, out returnedLines);
            }
            else
            {
                //Looks like we do not display configurator UI
                returnedLines = new LineItemMasterList();

                AWindowGroup wg = CreateWindowGroupFromImportData(oImport, initialInputLine, oDA, log);

                if (wg != null)
                {
                    clsLineItemMaster oResultLim = this.ConvertWGToLIMForNewLine(oParams.LineItemMaster, wg, ConfigurationStatus.CompletedNormally, false, true);
                    returnedLines.Add(oResultLim);
                    // In the direct path the return code is set here: Complete when a group was
                    // built, Error when none was.
                    m_iReturnCode = WeltaRia.ConfiguratorReturnCode.Complete;
                }
                else
                {
                    m_iReturnCode = WeltaRia.ConfiguratorReturnCode.Error;
                }
            }

            //need to return updated preferences back to DEC, let's check which needs to be updated
            oParams.UpdatePreferences = this.m_ConfigAppObject.UpdateConfigurationPreferences;
            oParams.UpdatedPreferences = oDA.GetPreferences(this.m_lsBrandIDsUsed);

            oParams.LineItemMasterList = returnedLines;

            oParams.LineData.LogMessages = log.GetAllMessages();
            // The result comes from ReturnCode, so on the UI path it depends on what that flow
            // set.
            return this.ReturnCode == ConfiguratorReturnCode.Complete;
        }

        /// <summary>
        /// Virtual string wrapper. The update-preferences flag is on only while the object overload
        /// runs.
        /// </summary>
        public virtual bool NewLineItemMasterSingle(ref string sParams)
        {
            ConfiguratorLineItemMasterParams param = new ConfiguratorLineItemMasterParams();
            param.LoadSerialization(sParams);
            this.m_ConfigAppObject.UpdatePreferencesAvailableOnDEC = param.UpdatePreferences;
            bool success = this.NewLineItemMasterSingle(param);
            this.m_ConfigAppObject.UpdatePreferencesAvailableOnDEC = false;
            sParams = param.GetSerialization();
            return success;
        }

        public bool NewLineItemMasterMulti(ref string sParams)
        {
            ConfiguratorLineItemMasterParams param = new ConfiguratorLineItemMasterParams();
            param.LoadSerialization(sParams);
            bool success = this.NewLineItemMasterMulti(param);
            sParams = param.GetSerialization();
            return success;
        }

        /// <summary>
        /// Takes the folder of this assembly by cutting at the last backslash, then removes every
        /// occurrence of the configurator subfolder path. Example:
        /// C:\App\Configurators\PP\PP1\x.dll becomes C:\App\. A location with no backslash makes
        /// Substring throw.
        /// </summary>
        private string GetApplicationPath()
        {
            string strLocation = string.Empty;
            strLocation = typeof(WindowAndDoorConfigurator).Assembly.Location;
            strLocation = strLocation.Substring(0, strLocation.LastIndexOf(@"\"));
            strLocation = strLocation.Replace(@"Configurators\PP\PP1", string.Empty);
            return strLocation;
        }

        /// <summary>
        /// Does nothing when the caller gave no verbose debug log.
        /// </summary>
        private void WriteVerboseDebugMessage(string message)
        {
            if (this.m_oCallerVerboseDebugLog != null)
            {
                this.m_oCallerVerboseDebugLog.PostMessage(message);
            }
        }

        /// <summary>
        /// Virtual string wrapper. The params string is replaced only when the copy update
        /// succeeds.
        /// </summary>
        public virtual bool UpdateLineItemMasterForCopy(ref string paramsSerialization)
        {
            CallConfiguratorCopyParams param = new CallConfiguratorCopyParams();
            param.LoadSerialization(paramsSerialization);
            bool success = this.UpdateLineItemMasterForCopy(param);
            if (success)
            {
                paramsSerialization = param.GetSerialization();
            }
            return success;
        }
       

        /// <summary>
        /// An explicit UseGraphicDec value overrides the configuration setting, and null falls back
        /// to it. False gives the standard DEC form and true gives the graphic wrapper. The title
        /// comes from the configuration and client info, and the icon is set only when one is
        /// given. The result is cast to IDecInterface, so the form must implement it.
        /// </summary>
        private WeltaRia.DEC.IDecInterface CreateDec(bool? UseGraphicDec, AWindowGroup oWG, bool AddingStandard, bool AddingWindowsetStandard, ZALDETIA.CommonLibrary.Quotation.SpecialOrderStatus status, bool Edit, bool DisableAddDelete, bool preLoading, Icon FormIcon)
        {
            Form oDECForm;
            if (!(UseGraphicDec.HasValue ? UseGraphicDec.Value : oWG.ParadigmPlusAppConfig.UseGraphicDec))
            {
                oDECForm = new WeltaRia.DEC.DECForm(oWG, AddingStandard, NumericDisplayParameters, iconAppIcon, bDebug, AddingWindowsetStandard, m_oUser, status, pkversionnum, bReadOnly, m_iToken, Edit, DisableAddDelete, m_ConfigAppObject, preLoading, ConfigurationSessionPerformanceData, null);
            }
            else
            {
                oDECForm = CreateGraphicDecFormWrapper(oWG, AddingStandard, AddingWindowsetStandard, status, Edit, DisableAddDelete, preLoading);
            }

            oDECForm.Text = BusinessLogicDEC.GetDECFormTitle(oWG.ParadigmPlusAppConfig, oClientInfo);
            if (FormIcon != null)
            {
                oDECForm.Icon = (Icon)FormIcon;
            }
            return (WeltaRia.DEC.IDecInterface)oDECForm;
        }

        #endregion
    }
}
