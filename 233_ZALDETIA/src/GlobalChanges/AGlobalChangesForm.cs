using System;
using System.Collections.Generic;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using System.Diagnostics;
using System.Resources;


namespace ZALDETIA.GlobalChanges
{
    public class AGlobalChangesForm : Form
    {
        private HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Global_Changes/Global_Changes_Form.htm";

        protected clsApplicationObject AppObj { get; set; }

        //Derived forms originally only had access to the properties on the configurator for the current configurator,
        //but not other configurators. We pass in the current configurator to the derived forms, but make it available to other forms.
        //All but the PostWork form currently only us the current configurator. PostWork uses ALL configurators on Accept.
        //My suspicion is that this code should use the current Promula if on the Product tab -- but not necessarily
        //BECAUSE -- there might be field mappings on other tabs that should be checked, too.
        //What is the correct FIX in the long term? In my opinion:
        // 1.) The derived forms should have access to the current configurator (rather than all configurators).
        // 2.) The child forms should check the configurator only where there are configurator dependencies -== i.e. not all lines need to map to a field on the configurator.
        //     --> We need to better understand this. See September 2011 FogBugz #33561
        protected ConfiguratorStruct CS { get; set; }

        protected clsQuotation Quote { get; set; }
        /// <summary>
        /// True if the user may edit dealer prices or custom price mods, or if the configuration
        /// always keeps override prices. It is passed to the override-price prompt.
        /// </summary>
        protected bool OverRide { get; set; }
        protected PreferenceGroupList Groups { get; set; }

        //this is all the brands that are specified in the Global Changes section of the prefs.
        protected SortedList<int, object> BrandsInGlobalChangesConfiguration { get; set; }

        //this is the list of brands where there is at least one line item that can be globally changed with the global change configurator that has been passed in and the conditions that have been passed in.
        protected SortedList<int, object> BrandsWithLinesAllowingGlobalChanges { get; set; }

        protected bool IsProductChange{ get; set; }

        protected Dictionary<int, GlobalChangeList> Changes { get; set; }
        protected List<LineItemsForMaster> LIMCollection{ get; set; }
        protected bool DoSideEffects { get; set; }
        protected int NomenclatureBrandID { get; set; }
        protected int NomenclatureID { get; set; }
        protected int BrandIDSearchOption { get; set; }

        /// <summary>
        /// Once set, a stored answer stops the override-pricing prompt on later accepts of this
        /// form.
        /// </summary>
        public ApplicationPrefs.KeepOverridePricesQuoteAnswer KeepOverridePricesQuoteAnswer { get; set; }

        public AGlobalChangesForm()
        {
        }

        /// <summary>
        /// Handler function to add line items masters to the lines items treeview
        /// Derived class will have to find appropriate CL to use
        /// </summary>
        /// <param name="LI">Line Item struct</param>
        public virtual void AddLineToList(LineItem LI)
        {
        }

        /// <summary>
        /// List of chosen lines
        /// Dervied class will have to find appropriate CL to use
        /// </summary>
        protected virtual List<LineItem> GetChosenLines()
        {
            // The base class returns null, which makes FillLinesAndPricingOnAccept report no
            // selection.
            return null;
        }


        //if this function is a bit messy, that's because it is largely code we force-"crammed" from other forms. It is ugly, but it works.

        protected bool FillLinesAndPricingOnAccept()
        {
            // Cleared first so that a declined prompt or an empty selection leaves no lines from
            // earlier accepts.
            LIMCollection.Clear();
            List<LineItem> checkedLineItems = GetChosenLines();

            if (checkedLineItems == null || checkedLineItems.Count == 0)
            {
                return false;
            }
            List<LineItemsForMaster> checkedLineItemMasters = new List<LineItemsForMaster>();

            bool quoteHasOverRiddenPrice = false;
            bool quoteHasOverRiddenDealerPrice = false;    // Added for System Prefs
            bool quoteHasDiscountOrMods = false;           // Added for System Prefs
            bool quoteHasOverRiddenCoPrice = false;        // Added for System Prefs

            //First Create a list of all picked LI along with theirs LIM
            foreach (clsLineItemMaster LIM in Quote)
            {
                LineItemsForMaster limGroup = new LineItemsForMaster();
                limGroup.LineItemMasterID = LIM.LineItemMasterID;
                limGroup.LineItemIDs = new List<Guid>();
                foreach (LineItem LI in checkedLineItems)
                {
                    // Each pass scans every chosen line for each master, which is O(masters ×
                    // lines).
                    if (LIM.LineItemMasterID == LI.limID)
                    {
                        limGroup.LineItemIDs.Add(LI.liID);

                        //determine if the quote has overridden pricing for ANY of the items checked off, in which case we may well care about that
                        if (LIM.HasOverRiddenPrice(true))
                        {
                            quoteHasOverRiddenPrice = true;
                            if (LIM.HasDealerPriceOverride())
                                quoteHasOverRiddenDealerPrice = true;
                            if (LIM.HasCustomDiscountsOrMods())
                                quoteHasDiscountOrMods = true;
                            if (LIM.HasCustomerPriceOverride())
                                quoteHasOverRiddenCoPrice = true;
                        }
                    }
                }
                //Check for user input
                if (limGroup.LineItemIDs.Count != 0)
                {
                    // Only masters with at least one chosen line are kept; those with none are
                    // skipped.
                    checkedLineItemMasters.Add(limGroup);
                }
            }

            //if no lines were chosen, don't bother the user
            if (checkedLineItemMasters.Count == 0)
            {
                return false;
            }

            DialogResult dialogResult = DialogResult.OK;
            bool keepDealerPricing = false;
            bool keepCustomerPricing = false;
            // The stored answer is reused only when both dealer and customer choices have values;
            // otherwise the user is prompted again.
            if (KeepOverridePricesQuoteAnswer != null && KeepOverridePricesQuoteAnswer.KeepCustomerPricingHasValue && KeepOverridePricesQuoteAnswer.KeepDealerPricingHasValue)
            {
                dialogResult = DialogResult.OK;
                keepDealerPricing = KeepOverridePricesQuoteAnswer.KeepDealerPricing;
                keepCustomerPricing = KeepOverridePricesQuoteAnswer.KeepCustomerPricing;
            }
            else
            {
                //This code was copied directly from the PostGC form. Only the variable "limGroup" is different because we are using a different data structure here.
                //If we continue to use the variable DoSideEffects in GlobalChanges, then we are kind of hosed. Whatever, runtime optimization not critical. -Even if we shouldn't just copy the code!
                dialogResult =
                    ApplicationPrefs.FormPriceOverRide.DetermineIfKeepOverridePricesQuote(quoteHasOverRiddenPrice, AppObj.User.ApplicationPreferences, AppObj.AppConfig, OverRide, this, false, quoteHasOverRiddenDealerPrice, quoteHasDiscountOrMods, quoteHasOverRiddenCoPrice, out keepDealerPricing, out keepCustomerPricing);
            }


            if (dialogResult == DialogResult.OK)
            {
                // Stores the answer so that later accepts skip the prompt.
                KeepOverridePricesQuoteAnswer = new ApplicationPrefs.KeepOverridePricesQuoteAnswer
                {
                    KeepDealerPricing = keepDealerPricing, 
                    KeepCustomerPricing = keepCustomerPricing
                };

                LIMCollection.AddRange(checkedLineItemMasters);
                return true;
            }
            else
            {
                return false;
            }
        }


        /// <summary>
        /// Initializing function
        /// Called from derived class to setup some internal vars
        /// </summary>
        /// <param name="appObj">Application object - Used for modifying brand questions in preferences</param>
        /// <param name="Quote">Quote object - Used to also found out different brand/products there and building model list accordingly</param>
        /// <param name="CS">Configurator struct - Used for traversing the XML</param>
        /// <param name="programmingPoints"></param>
        protected void Initialize(clsApplicationObject appObj, clsQuotation Quote, ConfiguratorStruct CS, WeltaRia.ProgrammingPoints.AProgrammingPoints programmingPoints)
        {
            AppObj = appObj;
            this.CS = CS;
            this.Quote = Quote;
            // These must exist before InitializeLineNumbers, which calls the derived
            // AddLineToList.
            LIMCollection = new List<LineItemsForMaster>();
            Changes = new Dictionary<int, GlobalChangeList>();
            
            OverRide = appObj.User.ValidateSecurity("EditDlrPrice")
                    || appObj.User.ValidateSecurity("EditCustomPriceMods")
                    || appObj.AppConfig.AllwaysKeepOverridePrices;

            // This must run before InitializeLineNumbers, which reads
            // BrandsInGlobalChangesConfiguration.
            InitializePreferenceGroups();

            // IsProductChange is read here and below, so a derived form must set it before calling
            // Initialize.
            InitializeLineNumbers(out SortedList<int, object> existingBrands, programmingPoints);

            //this is the list of brands where there is at least one line item that can be globally changed with the global change configurator that has been passed in. To be used later in this function.
            BrandsWithLinesAllowingGlobalChanges = existingBrands;

            // Remove any brands that don't apply
            PreferenceGroupList groupsToRemove = new PreferenceGroupList();
            foreach (PreferenceGroup group in Groups)
            {
                // A product group, meaning NomenclatureID > 0, is kept only for a product change,
                // and any other group is dropped for one. So the brand check only matters for
                // system groups outside product changes.
                bool bRemove = !BrandsWithLinesAllowingGlobalChanges.ContainsKey(group.BrandID);
                if (group.NomenclatureID > 0)
                {
                    bRemove = !IsProductChange;
                }
                else if (IsProductChange)
                {
                    // System options.
                    bRemove = true;
                }

                //no group name, no headers, so just remove it.
                if (!bRemove && string.IsNullOrEmpty(group.GroupName) && group.Headers.Count == 0)
                {
                    bRemove = true;
                }

                if (bRemove)
                {
                    groupsToRemove.Add(group);
                }

            }

            // Remove groups after iteration, once compiled into groupsToRemove
            foreach (PreferenceGroup group in groupsToRemove)
            {
                Groups.Remove(group);
            }

            //remove any product questions that are unnecessary (because the product is not in the quote)
            if (IsProductChange && Quote != null)
            {
                if (Quote.BrandsAllowed != null)
                {
                    foreach (PreferenceGroup group in Groups)
                    {
                        foreach (clsPrefHeader header in group.Headers)
                        {
                            foreach (clsPrefQuestion question in header.Questions)
                            {
                                if (question.IsNomenclatureBrandQuestion)
                                {
                                    // The loop runs backwards so that RemoveAt does not skip the
                                    // next answer.
                                    for (int a = question.Answers.Count - 1; a >= 0; a--)
                                    {
                                        string answerValue = question.Answers[a].Value;
                                        int brandID;
                                        if (int.TryParse(answerValue, out brandID))
                                        {
                                            // Negative IDs stand for "Any" and are always kept;
                                            // other brands are kept only if the quote allows them.
                                            if (brandID < 0 || Quote.BrandsAllowed.Contains(brandID))
                                            {
                                                //this is for "Any", which is always okay
                                                //this is the brand, and all's well, because this brand is in the quote
                                            }
                                            else
                                            {
                                                question.Answers.RemoveAt(a);
                                            }
                                        }
                                        else
                                        {
                                            Debug.Assert(false, "Nomenclature Brand Question has non-integer."); 
                                            // Non-integer answers are dropped in release builds as
                                            // well; the assert only flags them in debug builds.
                                            question.Answers.RemoveAt(a);
                                        }
                                    }

                                }

                            }
                        }
                    }
                }

            }

        }
        

		/// <summary>
		/// Returns the global change options built on the dialog
		/// </summary>
		/// <returns>Global Change Options Struct</returns>
        public virtual GlobalChangeOptions GetChosenOptions()
        {
            GlobalChangeOptions options = new GlobalChangeOptions();
            options.BrandIDSearchOption = BrandIDSearchOption;
            options.Changes = Changes;
            options.ConfiguratorType = (ConfiguratorTypes)CS.ConfiguratorType;
            options.FindOnly = !DoSideEffects;
            options.IsProductChange = IsProductChange;
            // This copies the current selection, so a later FillLinesAndPricingOnAccept does not
            // change options already returned.
            options.LineItemMastersToChange = LIMCollection.ToArray();
            options.NomenclatureBrandID = NomenclatureBrandID;
            options.NomenclatureID = NomenclatureID;
            options.SeparateChangesPerLIM = false;
            return options;
        }


        /// <summary>
        /// Iterate thru the lines and add it along with lim to the treeview
        /// </summary>
        private void InitializeLineNumbers(out SortedList<int, object> oExistingBrands, WeltaRia.ProgrammingPoints.AProgrammingPoints programmingPoints)
        {
            //Number of existing brands in the quote
            oExistingBrands = new SortedList<int, object>();
            GCNewWorkFlow flow = new GCNewWorkFlow();
            flow.Initialize(Quote, programmingPoints, AppObj);
            foreach (clsLineItemMaster LIM in Quote)
            {
                // A product change considers every brand; otherwise only brands in the
                // configuration's groups are used.
                if (IsProductChange || BrandsInGlobalChangesConfiguration.ContainsKey(LIM.BrandID))
                {
                    //List of lines whose LineItemRepository matches the LineItemRepository for the global change.
                    List<clsLineItem> candidateLines =
                        flow.GetCandidateLinesForGlobalChanges(LIM,
                                                                CS.ConfiguratorID,
                                                                (ConfiguratorTypes) CS.ConfiguratorType,
                                                                false);
                    if (candidateLines != null && candidateLines.Count > 0)
                    {
                        foreach (clsLineItem LI in candidateLines)
                        {
                            LineItem canidateLI = default(LineItem);
                            canidateLI.limID = LIM.LineItemMasterID;
                            canidateLI.limNumber = LIM.NumberForDisplay;
                            canidateLI.liID = LI.LineItemID;
                            // -1 shows only the first line item of each master, per the
                            // configuration setting.
                            if (AppObj.AppConfig.ShowFirstLIOnlyOnLIControl)
                                canidateLI.liNumber = -1;
                            else
                                canidateLI.liNumber = LI.Number;
                            // Newlines and tabs are stripped so the description fits on one row in
                            // the list.
                            canidateLI.liDescription = LI.Description.Replace("\n", "").Replace("\r", "").Replace("\t", "");
                            AddLineToList(canidateLI);
                            // A brand is recorded only when it has at least one candidate line.
                            oExistingBrands[LIM.BrandID] = null;
                        }
                    }
                }
            }
        }


        private void InitializePreferenceGroups()
        {
            List<int> BrandsInQuote = null;
            if (Quote != null)
                BrandsInQuote = Quote.BrandsAllowed;

            // EROP 60712, 60695: We need to check the Client & Group Level questions for Global Changes' settings.
            string clientSecurity = null;
            // Client security XML is loaded only when filtering is not limited to user security;
            // otherwise it stays null.
            if (Quote != null && AppObj != null && !AppObj.AppConfig.OnlyFilterPreferenceGroupsByUserSecurity)
                clientSecurity = AppObj.DataAccess.GetClientSecurityXML(Quote.ParentClientID, Quote.ClientID);

            Guid clientID = Guid.Empty;
            if (Quote != null)
                clientID = Quote.ClientID;

            // With no configurator, an empty XML string is passed.
            Groups = ApplicationObject.PreferenceGroupHelper.LoadAllDataFromXml( (CS != null ) ? CS.GlobalChanges : string.Empty
                                                                                , Guid.Empty
                                                                                , AppObj.User
                                                                                , clientSecurity
                                                                                , BrandsInQuote
                                                                                , clientID
                                                                                , AppObj.AppConfig.UseProductGroupDates);

            BrandsInGlobalChangesConfiguration = new SortedList<int, object>();
            
            foreach (PreferenceGroup group in Groups)
            {
                BrandsInGlobalChangesConfiguration[group.BrandID] = null;
            }

            
        }

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(AGlobalChangesForm));
            this.SuspendLayout();
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = AutoScaleMode.Font;
            this.Name = "AGlobalChangesForm";
            this.ResumeLayout(false);
        }

    }
}
