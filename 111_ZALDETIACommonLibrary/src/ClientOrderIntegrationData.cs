/*
 * Carries a client's order integration settings: the client ID plus assembly, class and caption
 * strings. It provides a binary form through the WELLERIABinarySerialization base and a two-line
 * text summary.
 */
using WeltaRia.WebCommon;
using System;
using System.Linq;
using System.Text;

namespace ZALDETIA.CommonLibrary
{
    public class ClientOrderIntegrationData : WELLERIABinarySerialization
    {
        #region Constants

        private const short m_iBinarySerializeVersion = 1;

        #endregion

        #region Properties

        #region ClientID

        public Guid ClientID
        {
            get;
            set;
        }

        #endregion

        #region OrderIntegrationAssembly

        public string OrderIntegrationAssembly
        {
            get;
            set;
        }

        #endregion

        #region OrderIntegrationClass

        public string OrderIntegrationClass
        {
            get;
            set;
        }

        #endregion

        #region OrderIntegrationCaption

        public string OrderIntegrationCaption
        {
            get;
            set;
        }

        #endregion

        #endregion

        #region Methods

        /// <summary>
        /// Builds an "Assembly: " line and a "Class: " line, each ending in a newline, and
        /// substitutes (null) when a value is null or empty. The caption is not included.
        /// </summary>
        public string GetObjectInformation()
        {
            StringBuilder sb = new StringBuilder();
            sb.Append("Assembly: ");
            if ((OrderIntegrationAssembly != null) && (OrderIntegrationAssembly.Length > 0))
                sb.AppendLine(OrderIntegrationAssembly);
            else
                sb.AppendLine("(null)");
            sb.Append("Class: ");
            if ((OrderIntegrationClass != null) && (OrderIntegrationClass.Length > 0))
                sb.AppendLine(OrderIntegrationClass);
            else
                sb.AppendLine("(null)");
            return sb.ToString();
        }

        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            // The version is written first and checked first on load. The fields after it must
            // keep the same order and types in both methods.
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.Write(ClientID);
            writer.Write(OrderIntegrationAssembly);
            writer.Write(OrderIntegrationClass);
            writer.Write(OrderIntegrationCaption);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            // Any stored version other than 1 throws before any field is read.
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            this.ClientID = reader.ReadGuid();
            this.OrderIntegrationAssembly = reader.ReadString();
            this.OrderIntegrationClass = reader.ReadString();
            this.OrderIntegrationCaption = reader.ReadString();

            // A nested load leaves the reader open for the enclosing object, which still has data
            // to read.
            if (!CalledFromParent) reader.Close();
        }

        #endregion
    }
}
