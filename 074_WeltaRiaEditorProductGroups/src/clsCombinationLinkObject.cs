/*
 * Holds one node of a combination product group link: an optional parent node, a level, a name, a
 * link type, a product group ID, a link ID, and an object ID that is either a Guid or an int. The
 * Guid initializer sets the int ID to -1, and the int initializer sets the Guid ID to Guid.Empty.
 * The copy constructor relies on that -1 to pick the matching form. Only ProductGroup and LinkID
 * can change after construction.
 */
using System;
using System.Data.SqlClient;

using ZALDETIA.CommonLibrary.ProductGroups;

namespace WeltaRiaEditor.ProductGroups 
{
    public class clsCombinationLinkObject
    {
        /// <summary>
        /// Null for nodes built with the constructors that take no parent.
        /// </summary>
        private clsCombinationLinkObject m_oParentObject;
        private int m_iObjectLinkLevel; 
        private Guid m_gObjectID;
        /// <summary>
        /// -1 means the node is identified by m_gObjectID instead.
        /// </summary>
        private int m_iObjectID;
        private string m_sName;
        private LinkedObjectsForProductGroups m_eLinkType;
        private int m_iProductGroupID;
        private int m_iLinkID;

        public clsCombinationLinkObject(int LinkLevel, Guid ID, string Name, LinkedObjectsForProductGroups LinkType, int ProductGroupID, int LinkID)
        {
            this.Initialize(null, LinkLevel, ID, Name, LinkType, ProductGroupID, LinkID);
        }

        public clsCombinationLinkObject(int LinkLevel, int ID, string Name, LinkedObjectsForProductGroups LinkType, int ProductGroupID, int LinkID)
        {
            this.Initialize(null, LinkLevel, ID, Name, LinkType, ProductGroupID, LinkID);
        }

        public clsCombinationLinkObject(clsCombinationLinkObject ParentObject, int LinkLevel, Guid ID, string Name, LinkedObjectsForProductGroups LinkType, int ProductGroupID, int LinkID)
        {
            this.Initialize(ParentObject, LinkLevel, ID, Name, LinkType, ProductGroupID, LinkID);
        }

        public clsCombinationLinkObject(clsCombinationLinkObject ParentObject, int LinkLevel, int ID, string Name, LinkedObjectsForProductGroups LinkType, int ProductGroupID, int LinkID)
        {
            this.Initialize(ParentObject, LinkLevel, ID, Name, LinkType, ProductGroupID, LinkID);
        }

        /// <summary>
        /// Chooses the Guid or int initializer by testing ObjectIDInt for -1. An int node with ID
        /// -1 copies to the same field values either way, because its Guid is already Guid.Empty.
        /// The parent reference is shared with the original, not cloned, and a null original
        /// throws.
        /// </summary>
        public clsCombinationLinkObject(clsCombinationLinkObject oOriginal)
        {
            if (oOriginal.ObjectIDInt == -1)
                this.Initialize(oOriginal.ParentObject, oOriginal.LinkLevel, oOriginal.ObjectIDGuid, oOriginal.Name, oOriginal.LinkType, oOriginal.ProductGroup, oOriginal.LinkID);
            else
                this.Initialize(oOriginal.ParentObject, oOriginal.LinkLevel, oOriginal.ObjectIDInt, oOriginal.Name, oOriginal.LinkType, oOriginal.ProductGroup, oOriginal.LinkID);
        }

        public clsCombinationLinkObject ParentObject
        {
            get { return m_oParentObject; }
        }

        public int LinkLevel
        {
            get { return m_iObjectLinkLevel; }
        }

        public Guid ObjectIDGuid
        {
            get { return m_gObjectID; }
        }

        public int ObjectIDInt
        {
            get { return m_iObjectID; }
        }

        public string Name
        {
            get { return m_sName; }
        }

        public LinkedObjectsForProductGroups LinkType
        {
            get { return m_eLinkType; }
        }

        public int ProductGroup
        {
            get { return m_iProductGroupID; }
            set { m_iProductGroupID = value; }
        }

        public int LinkID
        {
            get { return m_iLinkID; }
            set { m_iLinkID = value; }
        }

        /// <summary>
        /// Guid form: the int ID is forced to -1 so that ObjectIDInt marks the node as
        /// Guid-identified.
        /// </summary>
        private void Initialize(clsCombinationLinkObject ParentObject, int LinkLevel, Guid ID, string Name, LinkedObjectsForProductGroups LinkType, int ProductGroupID, int LinkID)
        {
            m_oParentObject = ParentObject;
            m_iObjectLinkLevel = LinkLevel;
            m_gObjectID = ID;
            m_iObjectID = -1;
            m_sName = Name;
            m_eLinkType = LinkType;
            m_iProductGroupID = ProductGroupID;
            m_iLinkID = LinkID;
        }

        /// <summary>
        /// Int form: the Guid is cleared to Guid.Empty so that only the int ID carries identity.
        /// </summary>
        private void Initialize(clsCombinationLinkObject ParentObject, int LinkLevel, int ID, string Name, LinkedObjectsForProductGroups LinkType, int ProductGroupID, int LinkID)
        {
            m_oParentObject = ParentObject;
            m_iObjectLinkLevel = LinkLevel;
            m_gObjectID = Guid.Empty;
            m_iObjectID = ID;
            m_sName = Name;
            m_eLinkType = LinkType;
            m_iProductGroupID = ProductGroupID;
            m_iLinkID = LinkID;
        }
    }
}
