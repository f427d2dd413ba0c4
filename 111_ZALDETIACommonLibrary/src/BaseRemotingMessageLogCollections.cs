using System;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Represents the log search used when searching for remoting function messages.
    /// </summary>
    public class FunctionRemotingMessageLogSearch : BaseRemotingMessageLogSearch
    {
        private string m_sMethodName;

        /// <summary>
        /// The name of the remoting function to retrieve records for.
        /// </summary>
        public string MethodName
        {
            get
            {
                return this.m_sMethodName;
            }

            set
            {
                m_sMethodName = value;
            }
        }


        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            // Base fields are written first, with true so the base does not finish the data; the
            // derived fields follow, so the read order must match.
            base.GetBinarySerialization(writer, true);
            
            //write the derived data
            writer.Write(this.m_sMethodName);

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            // The base reads its own version and fields without closing the reader, which leaves
            // it positioned at MethodName.
            base.LoadBinarySerialization(reader, true);


            this.MethodName = reader.ReadString();

            if (CalledFromParent == false)
                reader.Close();
        }
    }

    /// <summary>
    /// Represents the log search used when searching for remoting audit messages.
    /// </summary>    
    public class AuditRemotingMessageLogSearch : BaseRemotingMessageLogSearch
    {
        /// <summary>
        /// -1 is the value that means every audit event is searched.
        /// </summary>
        private int m_iEvent = -1;

        /// <summary>
        /// The audit event specified to search for.
        /// Defaults to -1 (retrieve all audit events)
        /// </summary>
        public int Event
        {
            get
            {
                return m_iEvent;
            }
            set
            {
                m_iEvent = value;
            }
        }

        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            base.GetBinarySerialization(writer, true);

            // The derived class writes no version of its own; only the base's version guards the
            // layout, so a change to the fields here goes undetected.
            writer.WriteOptimized(this.m_iEvent);

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            base.LoadBinarySerialization(reader, true);

            this.m_iEvent = reader.ReadOptimizedInt32();

            if (CalledFromParent == false)
                reader.Close();
        }
    }

    /// <summary>
    /// Provides common attributes/functionality between other search log objects in the CommonLibrary_Core project.
    /// Classes deriving from this should specify their own search fields and update the serialization accordingly.
    /// </summary>
    public class BaseRemotingMessageLogSearch : WELLERIABinarySerialization
    {
        private const short m_iBinarySerializeVersion = 1;

        private DateTime m_dtStartDate;
        private DateTime m_dtStopDate;

        private int m_iMaxRecords;

        private Guid m_gUserID;
        private Guid m_gMachineID;

        private Int64 m_iTokenID;

        /// <summary>
        /// The specified search token ID.  This is an internal ID that was initially returned
        /// from functions to the client.  It can be used for determining what the subsequent function
        /// calls were when searching by function name.
        /// Defaults to zero (no search restrictions on token ID)
        /// </summary>
        public Int64 TokenID
        {
            get
            {
                return m_iTokenID;
            }

            set
            {
                m_iTokenID = value;
            }
        }

        /// <summary>
        /// Max number of records to retrieve in the search.
        /// </summary>
        public int MaxRecords
        {
            get
            {
                return this.m_iMaxRecords;
            }
            set
            {
                m_iMaxRecords = value;
            }
        }

        /// <summary>
        /// The datetime to start the log search at.
        /// </summary>
        public DateTime StartDate
        {
            get
            {
                return this.m_dtStartDate;
            }
            set
            {
                m_dtStartDate = value;
            }
        }

        /// <summary>
        /// The datetime to stop the log search at.
        /// </summary>
        public DateTime StopDate
        {
            get
            {
                return this.m_dtStopDate;
            }
            set
            {
                m_dtStopDate = value;
            }
        }

        /// <summary>
        /// The user ID to search for.
        /// </summary>
        public Guid UserID
        {
            get
            {
                return m_gUserID;
            }
            set
            {
                m_gUserID = value;
            }
        }

        /// <summary>
        /// The machine ID to search for.
        /// </summary>
        public Guid MachineID
        {
            get
            {
                return m_gMachineID;
            }
            set
            {
                m_gMachineID = value;
            }
        }

        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            // Written as a short, which is why the reader uses ReadOptimizedInt16.
            writer.WriteOptimized(m_iBinarySerializeVersion);

            writer.Write(this.m_gMachineID);
            // MaxRecords and TokenID use the fixed-size Write, so the reader must use ReadInt32
            // and ReadInt64, not the optimized forms.
            writer.Write(this.m_iMaxRecords);
            // The optimized DateTime form is paired with ReadOptimizedDateTime; mixing it with
            // ReadDateTime would shift every field that follows.
            writer.WriteOptimized(this.m_dtStartDate);
            writer.WriteOptimized(this.m_dtStopDate);
            writer.Write(this.m_iTokenID);
            writer.Write(m_gUserID);

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            int iVersionFound = reader.ReadOptimizedInt16();

            // Any version other than 1 throws, and derived search classes inherit this check.
            if (iVersionFound != m_iBinarySerializeVersion)  //Version 1 of this object
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            this.MachineID = reader.ReadGuid();
            this.MaxRecords = reader.ReadInt32();
            this.StartDate = reader.ReadOptimizedDateTime();
            this.StopDate = reader.ReadOptimizedDateTime();
            this.TokenID = reader.ReadInt64();
            this.UserID = reader.ReadGuid();

            if (CalledFromParent == false)
                reader.Close();
        }
    }
}
