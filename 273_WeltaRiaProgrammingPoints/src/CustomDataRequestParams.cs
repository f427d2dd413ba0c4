/*
 * Carries a data request to a handler in one of two forms, a single-value query or a context
 * query. It also carries the quote, an optional line item master, an optional line item and a
 * result tree. Six constructors cover each query form combined with no master, a master only, or a
 * master and a line item. Each constructor sets only the query property of its own form, so the
 * other query property stays null and handlers can tell the form by which one is non-null.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;
using ApplicationQuery.Broker;

namespace WeltaRia.ProgrammingPoints
{
	public class CustomDataRequestParams : BaseLineItemMasterProgrammingPointParams
	{
		/// <summary>
		/// Private setters mean these values are fixed once a constructor has run.
		/// </summary>
		public SingleValueQuery Query { get; private set; }
		public ContextQuery ContextQuery { get; private set; }
		public ContextQueryResultTree ContextTree { get; private set; }
		public clsLineItem LineItem { get; private set; }

		// Line item is null 

		public CustomDataRequestParams(clsApplicationObject appObject, clsQuotation quote, SingleValueQuery query,
			ContextQueryResultTree contextTree)
			: base(appObject, quote, null)
		{
			// The base receives null as the line item master here, so this form carries neither a
			// master nor a line item.
			LineItem = null;
			Query = query;
			ContextTree = contextTree;
		}

		public CustomDataRequestParams(clsApplicationObject appObject, clsQuotation quote,
			clsLineItemMaster lineItemMaster,
			SingleValueQuery query, ContextQueryResultTree contextTree)
			: base(appObject, quote, lineItemMaster)
		{
			LineItem = null;
			Query = query;
			ContextTree = contextTree;
		}

		/// <summary>
		/// Only this constructor and the last one store a line item; every other constructor leaves
		/// it null.
		/// </summary>
		public CustomDataRequestParams(clsApplicationObject appObject, clsQuotation quote, clsLineItemMaster lineItemMaster,
			clsLineItem lineItem,
			SingleValueQuery query, ContextQueryResultTree contextTree)
			: base(appObject, quote, lineItemMaster)
		{
			LineItem = lineItem;
			Query = query;
			ContextTree = contextTree;
		}

		// Context lookups

		public CustomDataRequestParams(clsApplicationObject appObject, clsQuotation quote, ContextQuery query,
			ContextQueryResultTree contextTree)
			: base(appObject, quote, null)
		{
			LineItem = null;
			ContextQuery = query;
			ContextTree = contextTree;
		}

		public CustomDataRequestParams(clsApplicationObject appObject, clsQuotation quote,
			clsLineItemMaster lineItemMaster,
			ContextQuery query, ContextQueryResultTree contextTree)
			: base(appObject, quote, lineItemMaster)
		{
			LineItem = null;
			ContextQuery = query;
			ContextTree = contextTree;
		}

		public CustomDataRequestParams(clsApplicationObject appObject, clsQuotation quote, clsLineItemMaster lineItemMaster,
			clsLineItem lineItem,
			ContextQuery query, ContextQueryResultTree contextTree)
			: base(appObject, quote, lineItemMaster)
		{
			LineItem = lineItem;
			ContextQuery = query;
			ContextTree = contextTree;
		}
	}
}
