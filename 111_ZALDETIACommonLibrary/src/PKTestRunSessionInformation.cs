using System;
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// This class is used to group test results in a session for better email/reporting purpose.
    /// </summary>
    public class PKTestRunSessionInformation : WELLERIABinarySerialization
    {
        #region Variable Declarations
        /// <summary>
        /// 1 - initial
        /// </summary>
        private const Int16 m_iBinarySerializeVersion = 1;
        #endregion

        #region Constructor(s)

        /// <summary>
        /// Constructor
        /// </summary>
        public PKTestRunSessionInformation() : this(String.Empty, false, false, null, null, null, 0, null, String.Empty) { }

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="username"></param>
        /// <param name="compareTestCase"></param>
        /// <param name="pkVersion"></param>
        /// <param name="pricingDate"></param>
        /// <param name="testCaseCount"></param>
        /// <param name="label">The use defined label for this session</param>
        public PKTestRunSessionInformation(string username, bool compareTestCase, int? pkVersion, DateTime? pricingDate, int testCaseCount, PKConformanceRules.PKConformanceRuleList conformanceRules, string label)
            : this(username, compareTestCase, false, pkVersion, null, pricingDate, testCaseCount, conformanceRules, label)
        { }

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="username"></param>
        /// <param name="compareTestCase"></param>
        /// <param name="pkVersion"></param>
        /// <param name="pricingDate"></param>
        /// <param name="testCaseCount"></param>
        /// <param name="label">The use defined label for this session</param>
        public PKTestRunSessionInformation(string username, bool compareTestCase, bool comparePK2Version, int? pkVersion, int? pkVersion2, DateTime? pricingDate, int testCaseCount, PKConformanceRules.PKConformanceRuleList conformanceRules, string label)
        {
            // The results list starts empty, not null, so the Add methods can append straight
            // away.
            TempTestCaseResults = new PKTestCaseResultsList();
            RunDate = DateTime.Now;
            CompareToTestCase = compareTestCase;
            this.Compare2PKVersions = comparePK2Version;
            FirstPKVersion = pkVersion;
            SecondPKVersion = pkVersion2;
            TestCaseCount = testCaseCount;
            Username = username;
            // -1 marks a session not yet stored; results added before an ID is assigned carry
            // SessionID -1.
            ID = -1;
            ConformanceRules = conformanceRules;
            FirstPriceDate = pricingDate;
            SessionLabel = label;
        }

        #endregion

        #region Properties

        /// <summary>
        /// The ID for the Session
        /// </summary>
        public int ID { get; set; }

        /// <summary>
        /// The date/time the session was run
        /// </summary>
        public DateTime RunDate { get; set; }

        /// <summary>
        /// The user who ran the session
        /// </summary>
        public string Username { get; set; }

        /// <summary>
        /// List of test results that are associated this session.  This list will be emptied when the session is logged.
        /// </summary>
        public PKTestCaseResultsList TempTestCaseResults { get; set; }

        /// <summary>
        /// True if the test case numbers were provided, false if all test cases are to be pass in
        /// </summary>
        public bool CompareToTestCase { get; set; }

        /// <summary>
        /// True if the system should automatically download the 2nd PK File from DCT
        /// </summary>
        public bool Compare2PKVersions { get; set; }

        /// <summary>
        /// The PK Data Version of the first PK version used for the session.  If NULL LaTest data was used
        /// </summary>
        public int? FirstPKVersion { get; set; }

        /// <summary>
        /// The PK Data version of the second PK version. Used when the session compares 2 pk versions
        /// </summary>
        public int? SecondPKVersion { get; set; }

        /// <summary>
        /// The number of test cases included in the session
        /// </summary>
        public int TestCaseCount { get; set; }

        /// <summary>
        /// The rules that were specified for testing
        /// </summary>
        public PKConformanceRules.PKConformanceRuleList ConformanceRules { get; set; }

        /// <summary>
        /// The pricing date of the first pk package.
        /// </summary>
        public DateTime? FirstPriceDate { get; set; }

        /// <summary>
        /// The custom label the user has assigned to this session
        /// </summary>
        public string SessionLabel { get; set; }

        #endregion

        #region Methods

        #region PKTestResults Type Additions to the session

        /// <summary>
        /// Adds a result to the session for a fatal error
        /// </summary>
        /// <param name="message"></param>
        /// <param name="result"></param>
        /// <param name="test"></param>
        public void AddFatalResult(string message, bool result, PKTest test)
        {
            // -1 is passed as the rule ID for every result not tied to a conformance rule.
            this.AddResult(PKTestResultsTypeEnum.Fatal, message, result, test, -1);
        }

        /// <summary>
        /// Adds a result to the session for a drawing error
        /// </summary>
        /// <param name="message"></param>
        /// <param name="result"></param>
        /// <param name="test"></param>
        public void AddDrawingResult(string message, bool result, PKTest test)
        {
            this.AddResult(PKTestResultsTypeEnum.Drawing, message, result, test, -1);
        }

        /// <summary>
        /// Adds a result to the session for a nomeclature error
        /// </summary>
        /// <param name="message"></param>
        /// <param name="result"></param>
        /// <param name="test"></param>
        public void AddNomenclatureResult(string message, bool result, PKTest test)
        {
            this.AddResult(PKTestResultsTypeEnum.Nomenclature, message, result, test, -1);
        }

        /// <summary>
        /// Adds a result to the session for a conversion error
        /// </summary>
        /// <param name="message"></param>
        /// <param name="result"></param>
        /// <param name="test"></param>
        public void AddConversionResult(string message, bool result, PKTest test)
        {
            this.AddResult(PKTestResultsTypeEnum.PKConversion, message, result, test, -1);
        }

        /// <summary>
        /// Adds a result to the session for a conformance rule 1 error
        /// </summary>
        /// <param name="message"></param>
        /// <param name="result"></param>
        /// <param name="test"></param>
        public void AddPKConformanceRule1Result(string message, bool result, PKTest test, int id)
        {
            // Only the conformance-rule results carry a real rule ID.
            this.AddResult(PKTestResultsTypeEnum.PKConformanceRules1, message, result, test, id);
        }

        /// <summary>
        /// Adds a result to the session for a conformance rule 2 error
        /// </summary>
        /// <param name="message"></param>
        /// <param name="result"></param>
        /// <param name="test"></param>
        public void AddPKConformanceRule2Result(string message, bool result, PKTest test, int id)
        {
            this.AddResult(PKTestResultsTypeEnum.PKConformanceRules2, message, result, test, id);
        }

        /// <summary>
        /// Adds a result to the session for a BOM error
        /// </summary>
        /// <param name="result"></param>
        /// <param name="test"></param>
        public void AddBOMResult(bool result, PKTest test)
        {
            this.AddResult(PKTestResultsTypeEnum.BOM, string.Empty, result, test, -1);
        }

        /// <summary>
        /// Adds a result to the session for a customer pricing error.  This method only adds the message and does not detail out what line items
        /// on the price report were off
        /// </summary>
        /// <param name="message"></param>
        /// <param name="result"></param>
        /// <param name="test"></param>
        public void AddCustomerPricingResult(string message, bool result, PKTest test)
        {
            // Passing null leaves CustomerPriceModErrors null, which the binary writer of the
            // result must accept.
            AddCustomerPricingResult(message, result, test, null);
        }

        /// <summary>
        /// Adds a result to the session for a customer pricing error
        /// </summary>
        /// <param name="message"></param>
        /// <param name="result"></param>
        /// <param name="test"></param>
        /// <param name="customerPriceModErrors"></param>
        public void AddCustomerPricingResult(string message, bool result, PKTest test, List<PKTestCaseModError> customerPriceModErrors)
        {
            // SessionID is copied from the current ID now, so later changes to ID do not reach
            // results already added.
            PKTestCaseResults tempResults = new PKTestCaseResults(message, result, test, PKTestResultsTypeEnum.CustomerPricing, this.ID, -1);
            tempResults.CustomerPriceModErrors = customerPriceModErrors;
            this.TempTestCaseResults.Add(tempResults);
        }

        /// <summary>
        /// Adds a result to the session for a cost pricing error
        /// </summary>
        /// <param name="message"></param>
        /// <param name="result"></param>
        /// <param name="test"></param>
        /// <param name="dealerDiscountErrors"></param>
        public void AddDealerPricingResult(string message, bool result, PKTest test, List<PKTestCaseModError> dealerDiscountErrors)
        {
            PKTestCaseResults tempResults = new PKTestCaseResults(message, result, test, PKTestResultsTypeEnum.DealerPricing, this.ID, -1);
            tempResults.DealerDiscountErrors = dealerDiscountErrors;
            this.TempTestCaseResults.Add(tempResults);
        }

        /// <summary>
        /// Adds a result to the session for a pricing error.  This method simply adds the message and does not detail out what line items
        /// on the price report were off
        /// </summary>
        /// <param name="message"></param>
        /// <param name="result"></param>
        /// <param name="test"></param>
        public void AddPricingResult(string message, bool result, PKTest test)
        {
            AddPricingResult(message, result, test, null);
        }

        /// <summary>
        /// Adds a result to the session for a pricing error
        /// </summary>
        /// <param name="message"></param>
        /// <param name="result"></param>
        /// <param name="test"></param>
        public void AddPricingResult(string message, bool result, PKTest test, List<PKTestCaseModError> priceModErrors)
        {
            PKTestCaseResults tempResults = new PKTestCaseResults(message, result, test, PKTestResultsTypeEnum.Pricing, this.ID, -1);
            tempResults.PriceModErrors = priceModErrors;
            TempTestCaseResults.Add(tempResults);
        }

        /// <summary>
        /// Adds a result to the session for a zero price error
        /// </summary>
        /// <param name="message"></param>
        /// <param name="result"></param>
        /// <param name="test"></param>
        public void AddZeroPriceResult(string message, bool result, PKTest test)
        {
            PKTestCaseResults tempResults = new PKTestCaseResults(message, result, test, PKTestResultsTypeEnum.ZeroPrice, this.ID, -1);
            this.TempTestCaseResults.Add(tempResults);
        }

        /// <summary>
        /// Adds a result to the session for a price exceeding max allowed error
        /// </summary>
        /// <param name="message"></param>
        /// <param name="result"></param>
        /// <param name="test"></param>
        public void AddPriceExceedsMaxResult(string message, bool result, PKTest test)
        {
            PKTestCaseResults tempResults = new PKTestCaseResults(message, result, test, PKTestResultsTypeEnum.PriceExceedsMaxAllowed, this.ID, -1);
            this.TempTestCaseResults.Add(tempResults);
        }

        /// <summary>
        /// Adds QA differnces to the session
        /// </summary>
        /// <param name="result"></param>
        /// <param name="test"></param>
        /// <param name="qaDifferences"></param>
        public void AddQADifferences(bool result, PKTest test, HashSet<PKTestingQAError> qaDifferences)
        {
            // QA differences are stored under the PKConversion type, not a separate QA type.
            PKTestCaseResults tempResults = new PKTestCaseResults("QA Error", result, test, PKTestResultsTypeEnum.PKConversion, this.ID, -1);
            tempResults.QADifferences = qaDifferences;
            this.TempTestCaseResults.Add(tempResults);
        }

        /// <summary>
        /// Adds BOM differences to the session
        /// </summary>
        /// <param name="result"></param>
        /// <param name="test"></param>
        /// <param name="bomDifferences"></param>
        public void AddBOMDifferences(bool result, PKTest test, HashSet<PKTestingBOMCompareDifference> bomDifferences)
        {
            PKTestCaseResults tempResults = new PKTestCaseResults("BOM Error", result, test, PKTestResultsTypeEnum.BOM, this.ID, -1);
            tempResults.BOMDifferences = bomDifferences;
            this.TempTestCaseResults.Add(tempResults);
        }

        /// <summary>
        /// Adds a succesful test case to the session
        /// </summary>
        /// <param name="message"></param>
        /// <param name="test"></param>
        public void AddSuccessfulCase(string message, PKTest test)
        {
            this.AddResult(PKTestResultsTypeEnum.Success, message, true, test, -1);
        }

        /// <summary>
        /// Adds limitation differences to the session
        /// </summary>
        /// <param name="test"></param>
        /// <param name="limitationDifferences"></param>
        public void AddLimitationDifferences(bool result, PKTest test, List<string> limitationDifferences)
        {
            // LimitationDifferences and ExtraDataDifferences are not part of the binary form of a
            // result, so they are lost after a save and load.
            PKTestCaseResults tempResults = new PKTestCaseResults("Limitation error", result, test, PKTestResultsTypeEnum.LimitationError, this.ID, -1);
            tempResults.LimitationDifferences = limitationDifferences;
            this.TempTestCaseResults.Add(tempResults);
        }

        /// <summary>
        /// Adds extra data differences to the session
        /// </summary>
        /// <param name="result"></param>
        /// <param name="test"></param>
        /// <param name="extraDataDifferences"></param>
        public void AddExtraDataDifferences(bool result, PKTest test, HashSet<PKTestingExtraDataError> extraDataDifferences)
        {
            PKTestCaseResults tempResults = new PKTestCaseResults("Extra data error", result, test, PKTestResultsTypeEnum.ExtraDataError, this.ID, -1);
            tempResults.ExtraDataDifferences = extraDataDifferences;
            this.TempTestCaseResults.Add(tempResults);
        }
        
        /// <summary>
        /// Addes a test case results to the session.
        /// </summary>
        /// <param name="type"></param>
        /// <param name="message"></param>
        /// <param name="result"></param>
        /// <param name="test"></param>
        /// <param name="ruleID"></param>
        private void AddResult(PKTestResultsTypeEnum type, string message, bool result, PKTest test, int ruleID)
        {
            PKTestCaseResults tempResults = new PKTestCaseResults(message, result, test, type, this.ID, ruleID);
            this.TempTestCaseResults.Add(tempResults);
        }
        #endregion

        #region Serialization
        /// <summary>
        /// Gets the binary serialization byte array.
        /// </summary>
        /// <param name="writer">The writer.</param>
        /// <param name="CalledFromParent">TRUE if the root object of this object is calling to get a byte array.
        /// FALSE if discreet object calls to get a byte array.</param>
        /// <returns></returns>
        protected override byte[] GetBinarySerialization(ParadigmPlus.WebCommon.SerializationWriter writer, bool CalledFromParent)
        {
            /* Write current version */
            writer.WriteOptimized(m_iBinarySerializeVersion);

            // ConformanceRules may be null (the default constructor leaves it null); an empty
            // list is written in that case.
            this.TempTestCaseResults.GetBinarySerialization(writer);
            (this.ConformanceRules ?? new PKConformanceRules.PKConformanceRuleList()).GetBinarySerialization(writer);
            writer.Write(this.ID);
            writer.Write(this.RunDate);
            writer.Write(this.Username);

            writer.Write(this.CompareToTestCase);
            writer.Write(this.Compare2PKVersions);
            // Nullable writes keep null distinct from 0, so an unset PK version stays "latest
            // data" after loading.
            writer.WriteNullable(this.FirstPKVersion);
            writer.WriteNullable(this.SecondPKVersion);
            writer.Write(this.TestCaseCount);
            writer.WriteNullable(this.FirstPriceDate);
            writer.Write(this.SessionLabel);
            

            // The read order in LoadBinarySerialization must follow this write order field for
            // field.
            return ParadigmPlus.WebCommon.SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// Loads the binary serialization.
        /// </summary>
        /// <param name="reader">The reader.</param>
        /// <param name="CalledFromParent">TRUE if the object calling this function is the parent.
        /// FALSE if this object is called outside the assembly.</param>
        protected override void LoadBinarySerialization(ParadigmPlus.WebCommon.SerializationReader reader, bool CalledFromParent)
        {
            /* Get Version */
            Int16 iVersion = reader.ReadOptimizedInt16();
            if (iVersion != m_iBinarySerializeVersion)
            {
                throw new Exception(ParadigmPlus.WebCommon.SerializationReader.GetVersionMismatchMessage());
            }

            // Fresh instances are created before loading so nested data never merges into existing
            // entries.
            this.TempTestCaseResults = new PKTestCaseResultsList();
            this.TempTestCaseResults.LoadBinarySerialization(reader);
            this.ConformanceRules = new PKConformanceRules.PKConformanceRuleList();
            this.ConformanceRules.LoadBinarySerialization(reader);
            this.ID = reader.ReadInt32();
            this.RunDate = reader.ReadDateTime();
            this.Username = reader.ReadString();

            this.CompareToTestCase = reader.ReadBoolean();
            this.Compare2PKVersions = reader.ReadBoolean();
            this.FirstPKVersion = reader.ReadNullableInt32();
            this.SecondPKVersion = reader.ReadNullableInt32();
            this.TestCaseCount = reader.ReadInt32();
            this.FirstPriceDate = reader.ReadNullableDateTime();
            this.SessionLabel = reader.ReadString();

            // The reader is closed only when this session is the outermost object being loaded.
            if (!CalledFromParent)
            { reader.Close(); }
        }

        #endregion
        #endregion
    }
}
