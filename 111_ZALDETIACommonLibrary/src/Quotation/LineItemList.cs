/*
 * Holds a quote's tree of line items: each clsLineItem carries its own LineItemList of children,
 * so lookup, cloning and XML writing recurse through these lists. FindByID and
 * GetLineWithDuplicateID walk the tree, and CloneMe copies it one top-level item at a time. The
 * GetSerialization overloads all end in one XmlWriter-based method that either writes every item
 * or, when hashing, writes only value-add, special-order and force-change items. LoadSerialization
 * rebuilds items from XML, and the binary version and element type are reported to the base list.
 * The file also defines a property attribute for export flags and a list of quote IDs with archive
 * flags.
 */
using System;
using System.Text;
using System.Collections;
using System.Collections.Generic;
using System.Xml;


namespace ZALDETIA.CommonLibrary.Quotation
{
	/// <summary>
	/// Represents a collections of line items.  This is a strongyl typed collection class for the LineItem class.
	/// </summary>

	public class LineItemList : WELLERIABinarySerializationList<clsLineItem>
	{
		/// <summary>
		/// Version number handed to the base list through BinarySerializeVersion.
		/// </summary>
		const Int16 m_iBinarySerializeVersion = 1;

		#region "Constructors"
		public LineItemList() { }

		public LineItemList( int capacity ) : base( capacity ) { }

		public LineItemList( IEnumerable<clsLineItem> collection ) : base( collection ) { }

		/// <summary>
		/// Each element is cast to clsLineItem as it is read, so any element of another type throws
		/// InvalidCastException partway through, leaving the items before it already added.
		/// </summary>
		public LineItemList( System.Collections.ArrayList collection )
		{
			foreach( clsLineItem oLI in collection )
			{
				Add( oLI );
			}
		}
		#endregion

		/// <summary>
		/// Finds the first quote line item that has the matching ID.  First it searches the root items, then it searches their children.   If nothing is found, nothing is returned.
		/// </summary>
		/// <param name="lineItemID"></param>
		/// <remarks></remarks>
		public clsLineItem FindByID( Guid lineItemID )
		{
			// The first pass checks only this level, so a match here wins over a deeper item with
			// the same ID.
			foreach( clsLineItem oLI in this )
			{
				if( oLI.LineItemID == lineItemID )
					return oLI;
			}

			// Each child list runs the same two-pass search, so the second pass finishes one
			// top-level item's whole subtree before moving to the next.
			foreach( clsLineItem oLI in this )
			{
				clsLineItem oLITest = oLI.LineItems.FindByID( lineItemID );
				if( oLITest != null )
					return oLITest;
			}
			return null;
		}

		/// <summary>
		/// Finds the first quote line item that has a Guid in the HashSet lineItemIDs.  First it searches the root items, then it searches their children.   If nothing is found, nothing is returned.
		/// </summary>
		/// <param name="lineItemIDs"></param>
		/// <remarks></remarks>
		public clsLineItem GetLineWithDuplicateID( HashSet<Guid> lineItemIDs )
		{
			// A null set means a fresh check starting with this list; callers can pass a shared
			// set to check across several lists.
			if( lineItemIDs == null )
			{
				lineItemIDs = new HashSet<Guid>();
			}

			foreach( clsLineItem oLI in this )
			{
				// HashSet.Add returns false when the ID is already present, so the first repeat
				// found in depth-first order is reported. Example: IDs A, B(child A) puts A in the
				// set, then the child's A fails to add.
				if( !lineItemIDs.Add( oLI.LineItemID ) )
				{
					return oLI;
				}
				// When the repeat is inside the children, the item at this level that owns that
				// subtree is returned, not the child whose ID repeats.
				if( oLI.LineItems != null && oLI.LineItems.Count != 0 && oLI.LineItems.GetLineWithDuplicateID( lineItemIDs ) != null )
				{
					return oLI;
				}
			}
			return null;
		}

		/// <summary>
		/// Default clone: new line item IDs, with the master ID set as the original ID.
		/// </summary>
		public LineItemList CloneMe()
		{
			return this.CloneMe( true, true );
		}

		/// <summary>
		/// Builds a new list from each top-level item's SmartClone; children are handled by
		/// SmartClone, and the two flags are passed to it unchanged.
		/// </summary>
		public LineItemList CloneMe( bool GenerateNewLineItemIDs, bool SetMasterIDAsOriginalID )
		{
			LineItemList oLIList = new LineItemList();
			foreach( clsLineItem oLI in this )
			{
				oLIList.Add( oLI.SmartClone( GenerateNewLineItemIDs, SetMasterIDAsOriginalID ) );
			}
			return oLIList;
		}

		#region "XML Serialization"
		/// <summary>
		/// Forwards with IncludeHistoryEntry set to false.
		/// </summary>
		public string GetSerialization( bool ForExport, bool isTwoSteper, bool IncludeCustomerPricing, bool SerializeEmptyFields, bool forHashing, List<string> ExcludedFields, bool IncludeDrawings, LineItemUnitDrawingComparison LIUDC )
		{
			return GetSerialization( ForExport, isTwoSteper, IncludeCustomerPricing, SerializeEmptyFields, forHashing, ExcludedFields, IncludeDrawings, LIUDC, false );
		}

		/// <summary>
		/// Forwards with no excluded fields, drawings included and no drawing comparison.
		/// </summary>
		public string GetSerialization( bool ForExport, bool isTwoSteper, bool IncludeCustomerPricing, bool SerializeEmptyFields, bool forHashing )
		{
			return GetSerialization( ForExport, isTwoSteper, IncludeCustomerPricing, SerializeEmptyFields, forHashing, null, true, null );
		}

		/// <summary>
		/// Core writer. AddChildrenElement wraps the output in a single Children element.
		/// oCompareLineItem is passed unchanged to each item's own GetSerialization.
		/// </summary>
		public void GetSerialization( bool ForExport, bool isTwoSteper, bool IncludeCustomerPricing, bool SerializeEmptyFields, bool forHashing, List<string> ExcludedFields, bool IncludeDrawings, LineItemUnitDrawingComparison LIUDC, bool IncludeHistoryEntry, XmlWriter myXmlTextWriter, bool AddChildrenElement, clsLineItem oCompareLineItem )
		{
			if( ExcludedFields == null )
			{
				// initialize since we are going to be checking upon this in other places :(
				ExcludedFields = new List<string>( 0 );
			}

			// Per-item drawing comparison, looked up by LineItemID when a comparison tree was
			// given and left null otherwise.
			LineItemUnitDrawingComparison LIUDC2;
			// Tracks whether a Children element was opened, so it is closed exactly once at the
			// end whichever branches wrote.
			bool addedChildrenElement = false;

			// Normal path: one LineItemList element holding every top-level item.
			if( forHashing == false )
			{
				if( AddChildrenElement )
				{
					myXmlTextWriter.WriteStartElement( "Children" );
					addedChildrenElement = true;
				}

				myXmlTextWriter.WriteStartElement( "LineItemList" );
				foreach( clsLineItem oLineItem in this )
				{
					LIUDC2 = null;
					if( LIUDC != null )
					{
						LIUDC2 = LIUDC.FindLIUnitDrawingComparison( oLineItem.LineItemID );
					}
					oLineItem.GetSerialization( ForExport, isTwoSteper, IncludeCustomerPricing, SerializeEmptyFields, forHashing, ExcludedFields, IncludeDrawings, LIUDC2, IncludeHistoryEntry, myXmlTextWriter, oCompareLineItem );
				}
				myXmlTextWriter.WriteEndElement();
			}
			else
			{
				// hashing, only add the line item items that are Value Add items
				if( ContainsValueAddLI( this ) )
				{
					// When hashing, up to three LineItemList elements can be written, one per
					// category, all under the same Children element. An item that is both
					// value-add and special order appears in both lists.
					if( AddChildrenElement )
					{
						myXmlTextWriter.WriteStartElement( "Children" );
						addedChildrenElement = true;
					}

					myXmlTextWriter.WriteStartElement( "LineItemList" );
					this.SerializeValueAddItems( this, myXmlTextWriter, ForExport, isTwoSteper, IncludeCustomerPricing, SerializeEmptyFields, forHashing, ExcludedFields, IncludeDrawings, LIUDC, IncludeHistoryEntry, oCompareLineItem );
					myXmlTextWriter.WriteEndElement();
				}

				//CR: 14941, Grouping issue investigation: only add whatever has Special Order Information.
				if( ContainsSpecialOrderLI( this ) )
				{
					// The check on addedChildrenElement keeps a second category from opening a
					// second Children element.
					if( AddChildrenElement && !addedChildrenElement )
					{
						myXmlTextWriter.WriteStartElement( "Children" );
						addedChildrenElement = true;
					}

					myXmlTextWriter.WriteStartElement( "LineItemList" );
					this.SerializeSpecialOrderItems( this, myXmlTextWriter, ForExport, isTwoSteper, IncludeCustomerPricing, SerializeEmptyFields, forHashing, ExcludedFields, IncludeDrawings, LIUDC, IncludeHistoryEntry, oCompareLineItem );
					myXmlTextWriter.WriteEndElement();
				}

				// Check to see if any line item needs to Force Hashcode Change, then Serialize those lineitems
				if( LIForceHashCodeChange( this ) )
				{
					if( AddChildrenElement && !addedChildrenElement )
					{
						myXmlTextWriter.WriteStartElement( "Children" );
						addedChildrenElement = true;
					}

					myXmlTextWriter.WriteStartElement( "LineItemList" );
					this.SerializeChangedLineItems( this, myXmlTextWriter, ForExport, isTwoSteper, IncludeCustomerPricing, SerializeEmptyFields, forHashing, ExcludedFields, IncludeDrawings, LIUDC, IncludeHistoryEntry, oCompareLineItem );
					myXmlTextWriter.WriteEndElement();
				}
			}//Hashingending here

			// Closes the Children element opened by whichever category wrote first; with no
			// category written, nothing was opened and nothing is closed.
			if( addedChildrenElement )
				myXmlTextWriter.WriteEndElement();
		}

		/// <summary>
		/// Writes into a StringBuilder with shared settings, no Children wrapper and a new blank
		/// clsLineItem as the compare item. Flush and Close must come before sb.ToString so
		/// buffered output reaches the builder.
		/// </summary>
		public String GetSerialization( bool ForExport, bool isTwoSteper, bool IncludeCustomerPricing, bool SerializeEmptyFields, bool forHashing, List<string> ExcludedFields, bool IncludeDrawings, LineItemUnitDrawingComparison LIUDC, bool IncludeHistoryEntry )
		{
			StringBuilder sb = new StringBuilder();
			XmlWriter myXmlTextWriter = XmlWriter.Create( sb, XmlSettingHelper.GetSettings() );

			GetSerialization( ForExport, isTwoSteper, IncludeCustomerPricing, SerializeEmptyFields, forHashing, ExcludedFields, IncludeDrawings, LIUDC, IncludeHistoryEntry, myXmlTextWriter, false, new clsLineItem() );

			myXmlTextWriter.Flush();
			myXmlTextWriter.Close();

			return sb.ToString();
		}

		/// <summary>
		/// Writes each value-add item, then descends into its children. A non-value-add item ends
		/// the descent, so value-add items under it are not visited.
		/// </summary>
		private void SerializeValueAddItems( LineItemList oLIList, System.Xml.XmlWriter myXmlTextWriter, bool ForExport, bool isTwoStepper, bool IncludeCustomerPricing, bool SerializeEmptyFields, bool forHashing, List<string> ExcludedFields, bool IncludeDrawings, LineItemUnitDrawingComparison LIUDC, bool IncludeHistoryEntry, clsLineItem oCompareLineItem )
		{
			foreach( clsLineItem oLI in oLIList )
			{
				if( oLI.ConfiguratorType == ConfiguratorTypes.ValueAdd )
				{
					LineItemUnitDrawingComparison LIUDC2 = null;
					if( LIUDC != null )
					{
						LIUDC2 = LIUDC.FindLIUnitDrawingComparison( oLI.LineItemID );
					}
					oLI.GetSerialization( ForExport, isTwoStepper, IncludeCustomerPricing, SerializeEmptyFields, forHashing, ExcludedFields, IncludeDrawings, LIUDC2, IncludeHistoryEntry, myXmlTextWriter, oCompareLineItem );
					// Children look up their drawing comparison in the parent's found comparison
					// (LIUDC2), not in the caller's original one.
					this.SerializeValueAddItems( oLI.LineItems, myXmlTextWriter, ForExport, isTwoStepper, IncludeCustomerPricing, SerializeEmptyFields, forHashing, ExcludedFields, IncludeDrawings, LIUDC2, IncludeHistoryEntry, oCompareLineItem );
				}
			}
		}

		/// <summary>
		/// Returns true when an item at this level is value-add; otherwise the result is taken from
		/// recursing into each item's children in turn.
		/// </summary>
		private bool ContainsValueAddLI( LineItemList oLIList )
		{
			bool ContainsValueAdd = false;
			foreach( clsLineItem oLI in oLIList )
			{
				if( oLI.ConfiguratorType == ConfiguratorTypes.ValueAdd )
				{
					ContainsValueAdd = true;
					break;
				}
				else
					ContainsValueAdd = ContainsValueAddLI( oLI.LineItems );
			}
			return ContainsValueAdd;
		}

		/// <summary>
		/// Returns true when an item in the given list has ForceHashCodeChange set.
		/// </summary>
		private bool LIForceHashCodeChange( LineItemList oLIList )
		{
			bool TestForceHashCodeChange = false;
			foreach( clsLineItem oLI in oLIList )
			{
				if( oLI.ForceHashCodeChange )
				{
					TestForceHashCodeChange = true;
					break;
				}
				else
					LIForceHashCodeChange( oLI.LineItems );
			}
			return TestForceHashCodeChange;
		}

		/// <summary>
		/// Same pattern as SerializeValueAddItems, keyed on ForceHashCodeChange: only children of a
		/// flagged item are visited.
		/// </summary>
		private void SerializeChangedLineItems( LineItemList oLIList, System.Xml.XmlWriter myXmlTextWriter, bool ForExport, bool isTwoStepper, bool IncludeCustomerPricing, bool SerializeEmptyFields, bool forHashing, List<string> ExcludedFields, bool IncludeDrawings, LineItemUnitDrawingComparison LIUDC, bool IncludeHistoryEntry, clsLineItem oCompareLineItem )
		{
			foreach( clsLineItem oLI in oLIList )
			{
				if( oLI.ForceHashCodeChange )
				{
					LineItemUnitDrawingComparison LIUDC2 = null;
					if( LIUDC != null )
					{
						LIUDC2 = LIUDC.FindLIUnitDrawingComparison( oLI.LineItemID );
					}
					oLI.GetSerialization( ForExport, isTwoStepper, IncludeCustomerPricing, SerializeEmptyFields, forHashing, ExcludedFields, IncludeDrawings, LIUDC2, IncludeHistoryEntry, myXmlTextWriter, oCompareLineItem );
					this.SerializeChangedLineItems( oLI.LineItems, myXmlTextWriter, ForExport, isTwoStepper, IncludeCustomerPricing, SerializeEmptyFields, forHashing, ExcludedFields, IncludeDrawings, LIUDC2, IncludeHistoryEntry, oCompareLineItem );
				}
			}
		}

		/// <summary>
		/// Same pattern keyed on HasSpecialOrderData: only children of an item with special-order
		/// data are visited.
		/// </summary>
		private void SerializeSpecialOrderItems( LineItemList oLIList, XmlWriter myXmlTextWriter, bool ForExport, bool isTwoStepper, bool IncludeCustomerPricing, bool SerializeEmptyFields, bool forHashing, List<string> ExcludedFields, bool IncludeDrawings, LineItemUnitDrawingComparison LIUDC, bool IncludeHistoryEntry, clsLineItem oCompareLineItem )
		{
			foreach( clsLineItem oLI in oLIList )
			{
				if( oLI.HasSpecialOrderData() )
				{
					LineItemUnitDrawingComparison LIUDC2 = null;
					if( LIUDC != null )
					{
						LIUDC2 = LIUDC.FindLIUnitDrawingComparison( oLI.LineItemID );
					}
					oLI.GetSerialization( ForExport, isTwoStepper, IncludeCustomerPricing, SerializeEmptyFields, forHashing, ExcludedFields, IncludeDrawings, LIUDC2, IncludeHistoryEntry, myXmlTextWriter, oCompareLineItem );
					this.SerializeSpecialOrderItems( oLI.LineItems, myXmlTextWriter, ForExport, isTwoStepper, IncludeCustomerPricing, SerializeEmptyFields, forHashing, ExcludedFields, IncludeDrawings, LIUDC2, IncludeHistoryEntry, oCompareLineItem );
				}

			}
		}
		/// <summary>
		/// Mirrors ContainsValueAddLI using HasSpecialOrderData.
		/// </summary>
		private bool ContainsSpecialOrderLI( LineItemList oLIList )
		{
			bool ContainsSpecialOrder = false;
			foreach( clsLineItem oLI in oLIList )
			{
				if( oLI.HasSpecialOrderData() )
				{
					ContainsSpecialOrder = true;
					break;
				}
				else
					ContainsSpecialOrder = ContainsSpecialOrderLI( oLI.LineItems );
			}
			return ContainsSpecialOrder;
		}

		/// <summary>
		/// Parses the whole string and reads items from the root element's children. Malformed XML
		/// throws from LoadXml before any item is added.
		/// </summary>
		public void LoadSerialization( string serialization )
		{
			XmlDocument oXmlDocument = new XmlDocument();

			oXmlDocument.LoadXml( serialization );
			LoadSerialization( oXmlDocument.DocumentElement );
		}

		/// <summary>
		/// Each child node becomes one new line item appended after any items already in the list;
		/// the list is not cleared first.
		/// </summary>
		public void LoadSerialization( XmlNode node )
		{
			clsLineItem oLI;

			foreach( XmlNode oNodeLineItem in node.ChildNodes )
			{
				oLI = new clsLineItem();
				oLI.LoadSerialization( oNodeLineItem );
				Add( oLI );
			}
		}
		#endregion

		#region "IBinarySerializable"
		/// <summary>
		/// Reported to the base list for binary serialization.
		/// </summary>
		protected override short BinarySerializeVersion
		{
			get
			{
				return m_iBinarySerializeVersion;
			}
		}

		/// <summary>
		/// Element type that the base list uses for binary serialization.
		/// </summary>
		protected override Type ChildObjectType
		{
			get
			{
				return typeof( clsLineItem );
			}
		}

		#endregion
	}

	#region "DealerXMLAttribute"

	/// <summary>
	/// Only properties can carry this attribute. Flags are set once in the constructor and exposed
	/// read-only.
	/// </summary>
	[AttributeUsage( AttributeTargets.Property )]
	public class DealerXMLExportAttribute : Attribute
	{
		bool bIsExportable;
		bool bNeedsSpecialHandling;
		bool bVisibleByTwoStepUsers;
		string sDescription;

		/// <summary>
		/// Only IsExportable is required; the others default to false, false and an empty
		/// description.
		/// </summary>
		public DealerXMLExportAttribute( bool IsExportable, bool NeedsSpecialHandling = false, bool VisibleByTwoStepUsers = false, string Description = "" )
		{
			bIsExportable = IsExportable;
			bNeedsSpecialHandling = NeedsSpecialHandling;
			bVisibleByTwoStepUsers = VisibleByTwoStepUsers;
			sDescription = Description;
		}

		public bool IsExportable
		{
			get
			{
				return bIsExportable;
			}
		}

		public bool NeedsSpecialHandling
		{
			get
			{
				return bNeedsSpecialHandling;
			}
		}

		public bool VisibleByTwoStepUsers
		{
			get
			{
				return bVisibleByTwoStepUsers;
			}
		}

		public string Description
		{
			get
			{
				return sDescription;
			}
		}
	}
	#endregion

	#region "Quote Archive"
	/// <summary>
	/// This class represents a base class for a Quote class to be archived in the database.  Only what is needed for archiving is in here to make the process faster.
	/// DO NOT ADD MORE METHODS OR PROPERTIES TO THIS CLASS THAT AREN'T NECESSARY FOR ARCHIVING QUOTES :-)
	/// </summary>
	/// <remarks></remarks>
	/// 
	public class QuoteArchiveBaseList : List<QuoteArchiveBase>
	{
		/// <summary>
		/// Returns the IDs of quotes not archived, in list order; duplicates are kept.
		/// </summary>
		public List<Guid> GetNonArchivedGuids()
		{
			List<Guid> oList = new List<Guid>();
			foreach( QuoteArchiveBase oQuote in this )
			{
				if( !oQuote.IsArchived )
				{
					oList.Add( oQuote.QuoteID );
				}
			}
			return oList;
		}

		/// <summary>
		/// Counterpart of GetNonArchivedGuids for archived quotes.
		/// </summary>
		public List<Guid> GetArchivedGuids()
		{
			List<Guid> oList = new List<Guid>();
			foreach( QuoteArchiveBase oQuote in this )
			{
				if( oQuote.IsArchived )
				{
					oList.Add( oQuote.QuoteID );
				}
			}
			return oList;
		}

		/// <summary>
		/// Same result as GetNonArchivedGuids, but each Guid is boxed into an ArrayList.
		/// </summary>
		public ArrayList GetNonArchivedGuidsArrayList()
		{
			ArrayList oList = new ArrayList();
			foreach( QuoteArchiveBase oQuote in this )
			{
				if( !oQuote.IsArchived )
				{
					oList.Add( oQuote.QuoteID );
				}
			}
			return oList;
		}
	}

	/// <summary>
	/// Immutable pair of quote ID and archive flag, set only in the constructor.
	/// </summary>
	public class QuoteArchiveBase
	{
		Guid m_gQuoteID;
		bool m_bIsArchived;

		public QuoteArchiveBase( Guid quoteID, bool isArchived )
		{
			m_gQuoteID = quoteID;
			m_bIsArchived = isArchived;
		}

		public Guid QuoteID
		{
			get
			{
				return m_gQuoteID;
			}
		}

		public bool IsArchived
		{
			get
			{
				return m_bIsArchived;
			}
		}
	}
	#endregion
}
