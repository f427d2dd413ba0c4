/*
 * Holds a security group's identity, name, XML permission text, description, level, sort order and
 * integration ID, and writes and reads them through the shared binary serialization base.
 * GetBinarySerialization and LoadBinarySerialization must stay in step: both start with the
 * version number and then handle the seven fields in one fixed order, ending with IntegrationID. A
 * typed ArrayList wrapper gives indexed access to groups.
 */
using WeltaRia.WebCommon;
using System;
using System.Collections;

namespace ZALDETIA.CommonLibrary
{
    public class GroupSecuritys : WELLERIABinarySerialization
    {

        #region Constructors

        /// <summary>
        /// Every string starts as String.Empty and both integers as 0, so a default-constructed
        /// group serializes without null strings unless a caller assigns one.
        /// </summary>
        public GroupSecuritys()
        {
            m_GroupID = Guid.Empty;
            m_sGroupName = String.Empty;
            m_sGroupSecurityXML = String.Empty;
            m_sGroupDescription = String.Empty;
            IntegrationID = String.Empty;
            m_iGroupSecurityLevel = 0;
            m_iOrderBy = 0;
        }
        #endregion Constructors

        #region Version

        /// <summary>
        /// GetBinarySerialization writes this number first and LoadBinarySerialization compares
        /// against it. It has to change whenever the field list or order changes, because data
        /// carrying any other number is refused.
        /// </summary>
        private Int16 m_iBinarySerializeVersion = 2;

        #endregion Version

        #region Declarations

        private Guid m_GroupID;
        private String m_sGroupName;
        private String m_sGroupSecurityXML;
        private String m_sGroupDescription;
        private Int32 m_iGroupSecurityLevel;
        private Int32 m_iOrderBy;

        #endregion Declarations

        #region Properties
        public Guid GroupID
        {
            get { return m_GroupID; }
            set { m_GroupID = value; }
        }

        public String GroupName
        {
            get { return m_sGroupName; }
            set { m_sGroupName = value; }
        }

        public String IntegrationID { get; set; }

        public String GroupSecurityXML
        {
            get { return m_sGroupSecurityXML; }
            set { m_sGroupSecurityXML = value; }
        }

        public String GroupDescription
        {
            get { return m_sGroupDescription; }
            set { m_sGroupDescription = value; }
        }

        public Int32 GroupSecurityLevel
        {
            get { return m_iGroupSecurityLevel; }
            set { m_iGroupSecurityLevel = value; }
        }

        public Int32 OrderBy
        {
            get { return m_iOrderBy; }
            set { m_iOrderBy = value; }
        }
        #endregion Properties

        #region NewBinary

        protected override byte[] GetBinarySerialization(SerializationWriter writer, Boolean CalledFromParent)
        {
            // binary serialization
            writer.WriteOptimized(m_iBinarySerializeVersion);

            writer.WriteOptimized(m_GroupID);
            writer.WriteOptimized(m_sGroupName);
            writer.WriteOptimized(m_sGroupSecurityXML);
            writer.WriteOptimized(m_sGroupDescription);
            writer.WriteOptimized(m_iGroupSecurityLevel);
            writer.WriteOptimized(m_iOrderBy);
            // IntegrationID comes last, after the two integers, and LoadBinarySerialization reads
            // it in the same last position. Moving it on one side only would misread every value
            // after that point.
            writer.WriteOptimized(IntegrationID);
            // call this at the end of all serialization
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, Boolean CalledFromParent)
        {
            Int16 iBinarySerializeVersion = reader.ReadOptimizedInt16();
            // Any version other than 2 throws before a field is assigned, so the object keeps its
            // previous values.
            if (iBinarySerializeVersion != m_iBinarySerializeVersion)
            {
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            }

            m_GroupID = reader.ReadOptimizedGuid();
            m_sGroupName = reader.ReadOptimizedString();
            m_sGroupSecurityXML = reader.ReadOptimizedString();
            m_sGroupDescription = reader.ReadOptimizedString();
            m_iGroupSecurityLevel = reader.ReadOptimizedInt32();
            m_iOrderBy = reader.ReadOptimizedInt32();
            IntegrationID = reader.ReadOptimizedString();

            if (!CalledFromParent)
            {
                // close this instance, otherwise wait for parent to close it (except for root level objects)
                reader.Close();
            }

        }

        #endregion NewBinary

    }

    public class GroupSecuritysList : ArrayList
    {
        /// <summary>
        /// The getter casts each element, so reading an index that holds another type throws
        /// InvalidCastException.
        /// </summary>
        public new GroupSecuritys this[int indexin]
        {
            set { base[indexin] = value; }
            get { return (GroupSecuritys)base[indexin]; }
        }

    }
}
