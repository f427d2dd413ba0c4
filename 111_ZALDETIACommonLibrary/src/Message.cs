using System;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
	/// <summary>
	/// List of Message items.
	/// </summary>
	public class MessageList : WELLERIABinarySerializationList<Message>
	{

        private const short m_iBinarySerializeVersion = 1;
        protected override short BinarySerializeVersion
        {
            get { return m_iBinarySerializeVersion; }
        }
        protected override Type ChildObjectType
        {
            get { return typeof(Message); }
        }
        public MessageList()
        {
        }
    }

    /// <summary>
    /// Represents an item in MessageList
    /// </summary>
    public class Message : WELLERIABinarySerialization
    {
        #region BinarySerialization

        /// <summary>Serialization version number</summary>
        private const short m_iBinarySerializeVersion = 2;

        private Guid messageID;
        private Guid machineID;
        private Guid userid;
        private string messageText = "";
        private DateTime messageDate = System.DateTime.MinValue;
        private string messageName = "";
        private bool backGroundProcessing = false;
        private bool displayMessageToUser = false;
        private bool processingFinished = false;
        private bool messageRead = false;
        private bool m_bErrorOccurred = false;
        private bool m_bLocallyIssued = false;
        private int m_iReasonForLocalDL = -1;
        public Message()
        {
            messageID = Guid.Empty;
            machineID = Guid.Empty;
            userid = Guid.Empty;
        }

        private string m_sErrorMessage = "";
        private Guid m_gQuoteID = Guid.Empty;

        public Guid MessageID
        {
            get { return messageID; }
            set { messageID = value; }
        }

        public Guid MachineID
        {
            get { return machineID; }
            set { machineID = value; }
        }

        public Guid QuoteID
        {
            get { return m_gQuoteID; }
            set { m_gQuoteID = value; }
        }

        public Guid UserID
        {
            get { return userid; }
            set { userid = value; }
        }

        /// <summary>
        /// Human readable message
        /// </summary>
        public string MessageText
        {
            get { return messageText; }
            set { messageText = value; }
        }

        public DateTime MessageDate
        {
            get { return messageDate; }
            set { messageDate = value; }
        }

        /// <summary>
        /// Generic message name identifier
        /// </summary>
        public string MessageName
        {
            get { return messageName; }
            set { messageName = value; }
        }

        /// <summary>
        /// BackGroundProcessing flag.
        /// </summary>
        ///<remarks>
        ///true - Causes the Marketing Admin UI to stay open while the message is processing
        ///false - will managed any UI for the user.
        ///</remarks>
        public bool BackGroundProcessing
        {
            get { return backGroundProcessing; }
            set { backGroundProcessing = value; }
        }

        public bool DisplayMessageToUser
        {
            get { return displayMessageToUser; }
            set { displayMessageToUser = value; }
        }

        public bool ProcessingFinished
        {
            get { return processingFinished; }
            set { processingFinished = value; }
        }

        public bool MessageRead
        {
            get { return messageRead; }
            set { messageRead = value; }
        }

        public override string ToString()
        {
            return MessageName;
        }

        /// <summary>
        /// Gets or sets whether an error occurred
        /// </summary>
        public bool ErrorOccurred
        {
            get { return m_bErrorOccurred; }
            set { m_bErrorOccurred = value; }
        }

        /// <summary>
        /// Gets or sets whether the downloading machiine was used to create the local copy of the quote
        /// (applies to CheckConfigTool reponse only) 
        /// </summary>
        public bool LocallyIssued
        {
            get { return m_bLocallyIssued; }
            set { m_bLocallyIssued = value; }
        }

        /// <summary>
        /// contains reason local DL was required
        /// </summary>
        public int ReasonForLocalDL
        {
            get { return m_iReasonForLocalDL; } 
            set { m_iReasonForLocalDL = value; }
        }

        /// <summary>
        /// Gets or sets the message that may be 
        /// shown to user if error occurs
        /// </summary>
        public string ErrorMessage
        {
            get { return m_sErrorMessage; }
            set { m_sErrorMessage = value; }
        }

        public bool OverWriteLocalQuote { get; set; }

        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.Write(ErrorMessage);
            writer.Write(MachineID);
            writer.Write(MessageDate);
            writer.Write(MessageID);
            writer.Write(MessageName);
            writer.Write(MessageText);
            writer.Write(QuoteID);
            writer.Write(UserID);
            writer.Write(ReasonForLocalDL);

            //FENMEROBitContainer class
            this.GetBinarySerializationBitFlags().GetBinarySerialization(writer);

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            ErrorMessage = reader.ReadString();
            machineID = reader.ReadGuid();
            MessageDate = reader.ReadDateTime();
            messageID = reader.ReadGuid();
            messageName = reader.ReadString();
            MessageText = reader.ReadString();
            QuoteID = reader.ReadGuid();
            userid = reader.ReadGuid();
            m_iReasonForLocalDL = reader.ReadInt32();

            //FENMEROBitContainer class
            FENMEROBitContainerCollection bitContainer = new FENMEROBitContainerCollection();
            bitContainer.LoadBinarySerialization(reader);

            this.ReadBinarySerializationBitFlags(bitContainer);

            // Close the reader if the caller is the top most module
            if (CalledFromParent == false) reader.Close();
        }

        /// <summary>
        /// Gets the Bit Flags for This Class.
        /// </summary>
        /// <returns></returns>
        private FENMEROBitContainerCollection GetBinarySerializationBitFlags()
        {
            FENMEROBitContainerCollection bitFlags = new FENMEROBitContainerCollection();
            bitFlags["BackGroundProcessing"] = BackGroundProcessing;
            bitFlags["DisplayMessageToUser"] = DisplayMessageToUser;
            bitFlags["ErrorOccurred"] = ErrorOccurred;
            bitFlags["MessageRead"] = MessageRead ;
            bitFlags["ProcessingFinished"] = ProcessingFinished;
            bitFlags["LocallyIssued"] =  LocallyIssued;
            bitFlags["OverWriteLocalQuote"] = OverWriteLocalQuote;
            return bitFlags;
        }

        /// <summary>
        /// Sets the Bit Flags for This Class
        /// </summary>
        /// <param name="flags"></param>
        /// <returns></returns>
        private void ReadBinarySerializationBitFlags(FENMEROBitContainerCollection flags)
        {
            
            BackGroundProcessing = flags["BackGroundProcessing"];
            DisplayMessageToUser = flags["DisplayMessageToUser"];
            ErrorOccurred = flags["ErrorOccurred"];
            MessageRead = flags["MessageRead"];
            ProcessingFinished = flags["ProcessingFinished"];
            LocallyIssued = flags["LocallyIssued"];
            OverWriteLocalQuote = flags["OverWriteLocalQuote"];
        }

        #endregion
    }
}
