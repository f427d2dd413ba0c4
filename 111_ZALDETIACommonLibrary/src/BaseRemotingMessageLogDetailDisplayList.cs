/*
 * Declares binary-serializable types for logged remoting calls: two lists that tell their shared
 * base list class a format version and an element type, and a detail record. The record writes a
 * version number, then its detail data, entry time and log type, and reads them back in the same
 * order. Loading stops with an exception if the stored version differs from the record's own.
 */
using System;
using WeltaRia.WebCommon;


namespace ZALDETIA.CommonLibrary
{
    public class BaseRemotingMessageLogDetailDisplayList : WELLERIABinarySerializationList<BaseRemotingMessageLogDetailDisplay>
    {
        //should be incremented on each Serialization change.
        const short m_iBinarySerializeVersion = 1;

        protected override short BinarySerializeVersion
        {
            get
            {
                return m_iBinarySerializeVersion;
            }
        }

        protected override Type ChildObjectType
        {
            get
            {
                return typeof(BaseRemotingMessageLogDetailDisplay);
            }
        }
    }
    /// <summary>
    /// Represents the detailed information for a remoting function call that was logged.
    /// </summary>
    public class BaseRemotingMessageLogDetailDisplay : WELLERIABinarySerialization
    {
        const short m_iBinarySerializeVersion = 1;

        private DateTime m_dtEntryTime;
        private DetailDataList m_oDetailData;
        private RemotingMessageLogTypes m_eRemotingMessageLogType;

        /// <summary>
        /// DetailData is created here because both serialization methods call into it directly.
        /// </summary>
        public BaseRemotingMessageLogDetailDisplay()
        {
            this.m_oDetailData = new DetailDataList();
        }

        /// <summary>
        /// Optional data for this logged function call.
        /// </summary>
        public DetailDataList DetailData
        {
            get
            {
                return m_oDetailData;
            }
            set
            {
                m_oDetailData = value;
            }
        }

        public RemotingMessageLogTypes RemotingMessageLogType
        {
            get
            {
                return m_eRemotingMessageLogType;
            }

            set
            {
                m_eRemotingMessageLogType = value;
            }
        }



        /// <summary>
        /// Time that this row was logged.
        /// </summary>
        public DateTime EntryTime
        {
            get
            {
                return m_dtEntryTime;
            }
            set
            {
                m_dtEntryTime = value;
            }
        }

        /// <summary>
        /// The write order here must match the read order in LoadBinarySerialization exactly,
        /// starting with the version number.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);

            this.DetailData.GetBinarySerialization(writer);
            writer.Write(this.EntryTime);
            // The enum is stored as its integer value and cast back on load, so renumbering
            // RemotingMessageLogTypes members changes what old data means, while renaming them
            // does not.
            writer.WriteOptimized(Convert.ToInt32(this.RemotingMessageLogType));

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            // A mismatch throws before any field is read, so the object keeps its prior state.
            int iVersionFound = reader.ReadOptimizedInt16();

            if (iVersionFound != m_iBinarySerializeVersion)  //Version 1 of this object
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            
            this.DetailData.LoadBinarySerialization(reader);
            this.EntryTime = reader.ReadDateTime();
            this.RemotingMessageLogType = (RemotingMessageLogTypes)reader.ReadOptimizedInt32();

            // When true, an enclosing object is still reading from the same stream, so only a
            // top-level load closes the reader.
            if (CalledFromParent == false)
                reader.Close();
        }
        /// <summary>
        /// These four properties are neither written nor read by the binary serialization, so they
        /// come back as defaults after a round trip.
        /// </summary>
        public int ID { get; set; }
        public int SequenceNumber { get; set; }
        public string DetailText { get; set; }
        public int MessageLength { get; set; }
    }

    /// <summary>
    /// Same pattern as the detail list above, for BaseRemotingMessageLogDisplay items; being
    /// internal, it is usable only inside this assembly.
    /// </summary>
    internal class BaseRemotingMessageLogDisplayList : WELLERIABinarySerializationList<BaseRemotingMessageLogDisplay>
    {
        //should be incremented on each Serialization change.
        const short m_iBinarySerializeVersion = 1;

        protected override short BinarySerializeVersion
        {
            get
            {
                return m_iBinarySerializeVersion;
            }
        }

        protected override Type ChildObjectType
        {
            get
            {
                return typeof(BaseRemotingMessageLogDisplay);
            }
        }
    }
}
