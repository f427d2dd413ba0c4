using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using ZALDETIA.CommonLibrary.PKConformanceRules;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// This class holds that information for a single test case result.  Any time a pk test
    /// is ran it returns one of these objects with its results.
    /// </summary>
    public class PKTestCaseResults : WELLERIABinarySerialization
    {
        #region Variable Declarations

        /// <summary>
        /// Version 1 covers the field set written below; adding a field needs a new version and a
        /// matching read branch.
        /// </summary>
        private const Int16 m_iBinarySerializeVersion = 1;

        #endregion

        #region Properties

        /// <summary>
        /// The ID of the Result
        /// </summary>
        public int ID { get; set; }

        /// <summary>
        /// The sales line that was tested
        /// </summary>
        public PKTest PKTestCase { get; private set; }

        /// <summary>
        /// The PKTestID from the previous test
        /// </summary>
        public int PKTestCaseID { get; set; }

        /// <summary>
        /// Type of error, why failed.
        /// </summary>
        public PKTestResultsTypeEnum Type { get; set; }

        /// <summary>
        /// The error message - why the test failed
        /// </summary>
        public string ErrorDescription { get; set; }

        /// <summary>
        /// True when the test was successful, False when not sucessful
        /// </summary>
        public bool Result { get; set; }

        /// <summary>
        /// Session ID to group test case results to
        /// </summary>
        public int SessionID { get; set; }

        /// <summary>
        /// The ID of the rule that was ran to get the result.
        /// </summary>
        public int PKConformanceRuleID { get; set; }

        /// <summary>
        /// List of possible errors of price mods
        /// </summary>
        public List<PKTestCaseModError> PriceModErrors { get; set; }

        /// <summary>
        /// List of possible errors of customer price mods
        /// </summary>
        public List<PKTestCaseModError> CustomerPriceModErrors { get; set; }

        /// <summary>
        /// List of possible errors of dealer discounts
        /// </summary>
        public List<PKTestCaseModError> DealerDiscountErrors { get; set; }

        /// <summary>
        /// Differences of problems found, when pk test was QA.
        /// </summary>
        public HashSet<PKTestingQAError> QADifferences { get; set; }

        /// <summary>
        /// Differences of problems found, when pk test and compared BOM differences
        /// </summary>
        public HashSet<PKTestingBOMCompareDifference> BOMDifferences { get; set; }

        /// <summary>
        /// Limitation errors differences
        /// </summary>
        public List<string> LimitationDifferences { get; set; }

        /// <summary>
        ///  Extra data errors differences
        /// </summary>
        public HashSet<PKTestingExtraDataError> ExtraDataDifferences { get; set; }

        #endregion

        #region Constructors

        /// <summary>
        /// Default Constructor
        /// </summary>
        public PKTestCaseResults()
        {
            // Collections stay null with this constructor until set or loaded.
            return;
        }

        /// <summary>
        /// Constructor with the price mod error list
        /// </summary>
        /// <param name="message"></param>
        /// <param name="result"></param>
        /// <param name="test"></param>
        /// <param name="type"></param>
        /// <param name="session"></param>
        /// <param name="ruleID"></param>
        /// <param name="priceModErrors"></param>
        /// <param name="customerPriceModeErrors"></param>
        public PKTestCaseResults(string message, bool result, PKTest test, PKTestResultsTypeEnum type, int session, int ruleID, List<PKTestCaseModError> priceModErrors, List<PKTestCaseModError> customerPriceModeErrors)
            : this(message, result, test, type, session, ruleID)
        {
            this.PriceModErrors = priceModErrors;
            this.CustomerPriceModErrors = customerPriceModeErrors;
        }

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="message"></param>
        /// <param name="result"></param>
        /// <param name="test"></param>
        /// <param name="ruleID"></param>
        public PKTestCaseResults(string message, bool result, PKTest test, PKTestResultsTypeEnum type, int session, int RuleID)
        {
            // -1 marks a result not yet stored.
            this.ID = -1;
            this.ErrorDescription = message;
            this.Result = result;
            this.PKTestCase = test;
            this.Type = type;
            this.SessionID = session;
            this.PKConformanceRuleID = RuleID;
            // A null test gives PKTestCaseID 0, while PKTestCase stays null; only the ID is saved
            // in binary form.
            this.PKTestCaseID = test == null ? 0 : test.PKTestID;
        }
        #endregion
        #region Methods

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
            /* Additional Data */
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.Write(this.ID);
            writer.Write(this.ErrorDescription);
            writer.Write(this.PKTestCaseID);
            // The enum is stored as its integer value, so renumbering members changes the meaning
            // of saved data.
            writer.Write(Convert.ToInt32(this.Type));
            writer.Write(this.SessionID);
            writer.Write(this.PKConformanceRuleID);

            // The collections are written in a fixed order that the load must repeat;
            // LimitationDifferences and ExtraDataDifferences are not written.
            BaseSerializationHelper.GetCollectionBinarySerialization<PKTestCaseModError>(writer, this.PriceModErrors);
            BaseSerializationHelper.GetCollectionBinarySerialization<PKTestCaseModError>(writer, this.CustomerPriceModErrors);
            BaseSerializationHelper.GetCollectionBinarySerialization<PKTestCaseModError>(writer, this.DealerDiscountErrors);
            BaseSerializationHelper.GetCollectionBinarySerialization<PKTestingQAError>(writer, this.QADifferences);
            BaseSerializationHelper.GetCollectionBinarySerialization<PKTestingBOMCompareDifference>(writer, this.BOMDifferences);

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

            /* Additional Data */
            this.ID = reader.ReadInt32();

            this.ErrorDescription = reader.ReadString();
            this.PKTestCaseID = reader.ReadInt32();
            // An integer with no matching member is still cast into the enum without error.
            this.Type = (PKTestResultsTypeEnum)reader.ReadInt32();
            this.SessionID = reader.ReadInt32();
            this.PKConformanceRuleID = reader.ReadInt32();

            // The five collections are read back in exactly the order they were written.
            this.PriceModErrors = BaseSerializationHelper.LoadCollectionBinarySerialization<List<PKTestCaseModError>, PKTestCaseModError>(reader, true);
            this.CustomerPriceModErrors = BaseSerializationHelper.LoadCollectionBinarySerialization<List<PKTestCaseModError>, PKTestCaseModError>(reader, true);
            this.DealerDiscountErrors = BaseSerializationHelper.LoadCollectionBinarySerialization<List<PKTestCaseModError>, PKTestCaseModError>(reader, true);
            this.QADifferences = BaseSerializationHelper.LoadCollectionBinarySerialization<HashSet<PKTestingQAError>, PKTestingQAError>(reader, true);
            this.BOMDifferences = BaseSerializationHelper.LoadCollectionBinarySerialization<HashSet<PKTestingBOMCompareDifference>, PKTestingBOMCompareDifference>(reader, true);

            if (CalledFromParent == false)
            { reader.Close(); }

        }

        #endregion

        #endregion

    }
}
