/*
 * Holds one special-order line's display values as plain get/set properties over private fields,
 * and converts them to and from a versioned binary stream through the two
 * WELLERIABinarySerialization overrides. GetBinarySerialization writes a leading version short and
 * then every property in a fixed sequence. LoadBinarySerialization checks that short and reads the
 * values back in the same sequence with matching encodings, so the two methods must always change
 * together. SpecialOrderDisplayList reports its own version number and the SpecialOrderDisplay
 * element type to its generic list base.
 */
using WeltaRia.WebCommon;
using System;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Every property passes straight through to its private field with no validation. Values such
    /// as an all-empty Guid or a null string are stored as given and serialized unchanged.
    /// </summary>
    public class SpecialOrderDisplay : WELLERIABinarySerialization
	{
        /// <summary>
        /// GetBinarySerialization writes this version tag first and LoadBinarySerialization
        /// compares it. Data whose leading short is not 1 is rejected with an exception instead of
        /// being read field by field.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;

        public Guid LineItemID
        {
            get
            {
                return m_gLineItemID;
            }
            set
            {
                m_gLineItemID = value;
            }
        }

        public string QuoteNumber
        {
            get
            {
                return m_sQuoteNumber;
            }
            set
            {
                m_sQuoteNumber = value;
            }
        }

        public Guid ClientID
        {
            get
            {
                return m_gClientID;
            }
            set
            {
                m_gClientID = value;
            }
        }

        public int MasterNumber
        {
            get
            {
                return m_iMasterNumber;
            }
            set
            {
                m_iMasterNumber = value;
            }
        }
        
        public int ItemID
        {
            get
            {
                return m_iItemID;
            }
            set
            {
                m_iItemID = value;
            }
        }

        public int LineNumber
        {
            get
            {
                return m_iLineNumber;
            }
            set
            {
                m_iLineNumber = value;
            }
        }

        /// <summary>
        /// This enum value and SpecialOrderStatusID below are stored and serialized independently.
        /// Neither setter updates the other, so callers must set both when they need to agree.
        /// </summary>
        public Quotation.SpecialOrderStatus SpecialOrderStatus
        {
            get
            {
                return m_eSpecialOrderStatus;
            }
            set
            {
                m_eSpecialOrderStatus = value;
            }
        }

        public int SpecialOrderStatusID
        {
            get
            {
                return m_iSpecialOrderStatusID;
            }
            set
            {
                m_iSpecialOrderStatusID = value;
            }
        }

        public Quotation.SpecialOrderWorkStatuses SpecialOrderWorkStatus
        {
            get
            {
                return m_eSpecialOrderWorkStatus;
            }
            set
            {
                m_eSpecialOrderWorkStatus = value;
            }
        }

        public string Description
        {
            get
            {
                return m_sDescription;
            }
            set
            {
                m_sDescription = value;
            }
        }

        public Guid QuoteID
        {
            get
            {
                return m_gQuoteID;
            }
            set
            {
                m_gQuoteID = value;
            }
        }

        public Guid LineItemMasterID
        {
            get
            {
                return m_gLineItemMasterID;
            }
            set
            {
                m_gLineItemMasterID = value;
            }
        }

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

        public int Approval
        {
            get
            {
                return m_iApproval;
            }
            set
            {
                m_iApproval = value;
            }
        }

        public bool OrderPending
        {
            get
            {
                return m_OrderPending;
            }
            set
            {
                m_OrderPending = value;
            }
        }

        public Guid OwnerUserID
        {
            get
            {
                return m_gOwnerUserID;
            }
            set
            {
                m_gOwnerUserID = value;
            }
        }

        public Guid AssignedToUserID
        {
            get
            {
                return m_gAssignedToUserID;
            }
            set
            {
                m_gAssignedToUserID = value;
            }
        }

        public string Token
        {
            get
            {
                return m_sToken;
            }
            set
            {
                m_sToken = value;
            }
        }

        public DateTime EngineeringDate
        {
            get { return m_dtEngineeringDate; }
            set { m_dtEngineeringDate = value;}
        }

        public DateTime FirstSentToEngineeringDate
        {
            get { return m_dtFirstSentToEngineeringDate; }
            set { m_dtFirstSentToEngineeringDate = value; }
        }

        public string TerritoryID
        {
            get
            {
                return m_sTerritoryID;
            }
            set
            {
                m_sTerritoryID = value;
            }
        }

        public DateTime OrderDate
        {
            get { return m_dtOrderDate; }
            set { m_dtOrderDate = value; }
        }

        public string UserComments
        {
            get { return m_sUserComments; }
            set { m_sUserComments = value; }
        }

        private Guid m_gLineItemID;
        private string m_sQuoteNumber;
        private Guid m_gClientID;
        private int m_iMasterNumber;
        /// <summary>
        /// These two dates start at the value SQLHelper.GetMinSmallDateTime() returns, not the
        /// DateTime default. OrderDate below has no initializer, so it starts at DateTime.MinValue
        /// until it is set.
        /// </summary>
        private DateTime m_dtEngineeringDate = SQLHelper.GetMinSmallDateTime();
        private DateTime m_dtFirstSentToEngineeringDate = SQLHelper.GetMinSmallDateTime();
        private int m_iLineNumber;
        private Quotation.SpecialOrderStatus m_eSpecialOrderStatus;
        private int m_iSpecialOrderStatusID;
        private Quotation.SpecialOrderWorkStatuses m_eSpecialOrderWorkStatus;
        private string m_sDescription;
        private Guid m_gQuoteID;
        private Guid m_gLineItemMasterID;
        private Guid m_gUserID;
        private int m_iApproval;
        private bool m_OrderPending;
        private int m_iItemID;
        private DateTime m_dtOrderDate;
        private Guid m_gAssignedToUserID;
        private Guid m_gOwnerUserID;
        private string m_sToken;
        private string m_sUserComments;
        private string m_sTerritoryID;

		#region "Serialization"

		/// <summary>
		/// Writes the version short and then all twenty-three properties in a fixed order that
		/// LoadBinarySerialization reads back one for one. Inserting, removing or reordering a
		/// write here without the same change there shifts every later value.
		/// </summary>
		protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
		{
			writer.WriteOptimized(m_iBinarySerializeVersion);

            // Approval is written in the optimized integer form, unlike ItemID, LineNumber and the
            // other ints. The reader must therefore use ReadOptimizedInt32 for Approval and
            // ReadInt32 for the others.
            writer.WriteOptimized(Approval);
            writer.Write(AssignedToUserID);
            writer.Write(ClientID);
            writer.Write(Description);
            writer.Write(EngineeringDate);
            writer.Write(FirstSentToEngineeringDate);
            writer.Write(ItemID);
            writer.Write(LineItemID);
            writer.Write(LineItemMasterID);
            writer.Write(LineNumber);
            writer.Write(MasterNumber);
            writer.Write(OrderDate);
            writer.Write(OrderPending);
            writer.Write(OwnerUserID);
            writer.Write(QuoteID);
            writer.Write(QuoteNumber);
            // Both enums are converted to int and written in optimized form, and the loader casts
            // the int back. Renumbering enum members therefore changes what stored data means.
            writer.WriteOptimized(Convert.ToInt32(SpecialOrderStatus));
            writer.Write(SpecialOrderStatusID);
            writer.WriteOptimized(Convert.ToInt32(SpecialOrderWorkStatus));
            writer.Write(TerritoryID);
            writer.Write(Token);
            writer.Write(UserComments);
            writer.Write(UserID);

			// The CalledFromParent flag is passed on to SerializationWriter.ReturnData, whose
			// result becomes this method's return value.
			return SerializationWriter.ReturnData(writer, CalledFromParent);
		}

		/// <summary>
		/// Reads the values in exactly the order and encodings GetBinarySerialization writes them,
		/// assigning each through its public setter.
		/// </summary>
		protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
		{
			// The version is read first. Any value other than 1 throws before a single property is
			// assigned, so the object keeps its previous state.
			if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion) {
				throw new Exception(SerializationReader.GetVersionMismatchMessage());
			}

            Approval = reader.ReadOptimizedInt32();
            AssignedToUserID = reader.ReadGuid();
            ClientID = reader.ReadGuid();
            Description = reader.ReadString();
            EngineeringDate = reader.ReadDateTime();
            FirstSentToEngineeringDate = reader.ReadDateTime();
            ItemID = reader.ReadInt32();
            LineItemID = reader.ReadGuid();
            LineItemMasterID = reader.ReadGuid();
            LineNumber = reader.ReadInt32();
            MasterNumber = reader.ReadInt32();
            OrderDate = reader.ReadDateTime();
            OrderPending = reader.ReadBoolean();
            OwnerUserID = reader.ReadGuid();
            QuoteID = reader.ReadGuid();
            QuoteNumber = reader.ReadString();
            // The int is cast to the enum without a range check, so a number that no member
            // defines is kept as it is.
            SpecialOrderStatus = (Quotation.SpecialOrderStatus)reader.ReadOptimizedInt32();
            SpecialOrderStatusID = reader.ReadInt32();
            SpecialOrderWorkStatus = (Quotation.SpecialOrderWorkStatuses)reader.ReadOptimizedInt32();
            TerritoryID = reader.ReadString();
            Token = reader.ReadString();
            UserComments = reader.ReadString();
            UserID = reader.ReadGuid();

			// Only a top-level load closes the reader. When CalledFromParent is true the reader is
			// left open for the caller to continue with.
			if (!CalledFromParent) {
				reader.Close();
			}
		}
		
		#endregion
	}

    /// <summary>
    /// Reports two things to its generic list base: its own version short, separate from the
    /// element's, and SpecialOrderDisplay as the element type.
    /// </summary>
    public class SpecialOrderDisplayList : WELLERIABinarySerializationList<SpecialOrderDisplay>
    {
        private const short m_iBinarySerializeVersion = 1;

        protected override short BinarySerializeVersion
        {
            get { return m_iBinarySerializeVersion; }
        }

        protected override Type ChildObjectType
        {
            get { return typeof(SpecialOrderDisplay); }
        }
    }
}
