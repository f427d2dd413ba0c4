using System;
using System.Data.SqlClient;
using System.Data.SqlTypes;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// This class holds all information for the PKTestTemplate table.  I test template describes
    /// the steps that should be taken for a particular automated test.  
    /// </summary>
    public class PKTestTemplate : WELLERIABinarySerialization
    {
        #region Variable Declarations
        /// <summary>
        /// binary serialize version
        /// </summary>
        private const Int16 m_iBinarySerializeVersion = 1;
        #endregion

        #region Properties

        /// <summary>
        /// The Auto Test Template ID
        /// </summary>
        public int ID { get; set; }

        /// <summary>
        /// The name of the test
        /// </summary>
        public string Name { get; set; }

        /// <summary>
        /// True if the test is active.
        /// </summary>
        public bool Active { get; set; }

        /// <summary>
        /// The email of the sender of an email report
        /// </summary>
        public string EmailFromAddress { get; set; }

        /// <summary>
        /// The subject of the email that should be sent out if the test fails
        /// </summary>
        public string EmailSubject { get; set; }

        /// <summary>
        /// The email of the recipient of an email report
        /// </summary>
        public string EmailToAddress { get; set; }

        /// <summary>
        /// Active report properties used to send an email report
        /// </summary>
        public ActiveReport EmailReport { get; set; }

        /// <summary>
        /// ZALDETIAUser that a test will be executed as
        /// </summary>
        public System.Guid RunAsUser { get; set; }

        /// <summary>
        /// The type of automation test this is.
        /// </summary>
        public PKAutomationTemplateTypeEnum Type { get; set; }

        /// <summary>
        /// The ID of the brand test case that should be used to create a new PK.  This ID
        /// is to a PKTestedAgainstClient table
        /// </summary>
        public int BrandID { get; set; }

        /// <summary>
        /// The conformance rules that should always be taken into account when running tests.
        /// </summary>
        public PKConformanceRules.PKConformanceRuleList DatabaseConformanceRules { get; set; }


        #endregion

        #region Constructor(s)

        /// <summary>
        /// Constructor
        /// </summary>
        public PKTestTemplate()
        {
            // -1 marks a template and brand not yet chosen or stored; Guid.Empty means no run-as
            // user.
            this.ID = -1;
            this.BrandID = -1;
            this.RunAsUser = Guid.Empty;
            // The rules and report are created here because serialization calls into them without
            // null checks.
            this.DatabaseConformanceRules = new PKConformanceRules.PKConformanceRuleList();
            this.EmailReport = new ActiveReport();
        }

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="type"></param>
        public PKTestTemplate(PKAutomationTemplateTypeEnum type) : this()
        {
            this.Type = type;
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
            /* Additional Data */
            writer.WriteOptimized(m_iBinarySerializeVersion);

            writer.Write(this.ID);
            writer.Write(this.Name);
            writer.Write(this.Active);
            writer.Write(this.EmailFromAddress);
            writer.Write(this.EmailSubject);
            writer.Write(this.EmailToAddress);
            // The report writes into the same stream inline, between EmailToAddress and RunAsUser.
            this.EmailReport.GetBinarySerialization(writer);
            writer.Write(this.RunAsUser);
            writer.Write(Convert.ToInt32(this.Type));
            writer.Write(this.BrandID);
            // The rules are stored as a separate length-prefixed byte array, not inline like
            // EmailReport, and the load reads them the same way.
            writer.Write(this.DatabaseConformanceRules.GetBinarySerialization());

            /* Return */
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
            this.Name = reader.ReadString();
            this.Active = reader.ReadBoolean();
            this.EmailFromAddress = reader.ReadString();
            this.EmailSubject = reader.ReadString();
            this.EmailToAddress = reader.ReadString();
            // The report loads into the instance made by the constructor, so the field must not be
            // null.
            this.EmailReport.LoadBinarySerialization(reader);
            this.RunAsUser = reader.ReadGuid();
            this.Type = (PKAutomationTemplateTypeEnum)reader.ReadInt32();
            this.BrandID = reader.ReadInt32();
            this.DatabaseConformanceRules.LoadBinarySerialization(reader.ReadByteArray());

            if (CalledFromParent == false)
            { reader.Close(); }
        }

        #endregion

        public System.Collections.Generic.List<PKAutomationTestFolder> StockUnits { get; set; } = new System.Collections.Generic.List<PKAutomationTestFolder>();
        public PricingPackage SourcePL { get; set; }
    }
}
