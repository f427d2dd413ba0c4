using System;
using System.Collections.Generic;
using System.Linq;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.ProgrammingPoints;
using System.Runtime.Caching;
using ApplicationQuery.Caching;
using System.Collections;

namespace ApplicationQuery.Broker
{
    /// <summary>
    /// Uncached source of quote, user, security and client data for one quote. Custom data is
    /// passed on to the plug-in.
    /// </summary>
    public class BraberenQueryBroker : AQueryBroker
    {
        private clsApplicationObject m_oAppObject;
        private AProgrammingPoints m_oProgrammingPoints;
        private clsQuotation m_oQuote;

        #region Constructors
        public BraberenQueryBroker(clsApplicationObject appObject, clsQuotation quote, AProgrammingPoints programmingPoints)
        {
            m_oAppObject = appObject;
            m_oQuote = quote;
            m_oProgrammingPoints = programmingPoints;
        }
        #endregion

        #region Overriden members
        /// <summary>
        /// Provides with listing of the domains that will be utilized and queried by this broker.
        /// </summary>
        /// <returns></returns>
        public override IEnumerable<string> GetDataDomains()
        {
            // Line Item and Line Item Master are listed for context queries only. A single value
            // query in those domains throws.
            yield return "Quote";
            yield return "Quote Header";
            yield return "User";
            yield return "User Security";
            yield return "Client";
            yield return "Custom";

            yield return "Line Item Master";
            yield return "Line Item";

            yield break;
        }

        /// <summary>
        /// Provides with Single value for a given query.
        /// </summary>
        /// <param name="query"></param>
        /// <returns></returns>
        public override QueryFieldValue RequestData(SingleValueQuery request, ContextQueryResultTree contextTree)
        {
            switch (request.Domain)
            {
                case "Quote":
                    return HandleQuoteRequests(request);
                case "Quote Header":
                    return HandleQuoteHeaderRequests(request);
                case "User":
                    return HandleUserRequests(request);
                case "User Security":
                    return HandleUserSecurityRequests(request);
                case "Client":
                    return HandleClientRequests(request);
                case "Custom":
                    var result = HandleCustomRequests(request, contextTree);
                    // Both a null result and a null value become NoResult, so callers never get
                    // null back.
                    return result == null || result.Value == null ? QueryFieldValue.NoResult : result.Value;
                case "Line Item":
                case "Line Item Master":
                    //Want to continue to throw an exception here for now.
                    //This will help us to ensure the domain list is adhered to
                    throw new Exception(string.Format("Braberen does not support single value queries in the {0} domain.", request.Domain));
                default:
                    return QueryFieldValue.NoResult;
            }
        }

        /// <summary>
        /// Provides with a ContextQueryResultTree for a given contextquery.
        /// </summary>
        /// <param name="query"></param>
        /// <returns></returns>
        public override ContextQueryResultTree RequestData(ContextQuery request, ContextQueryResultTree contextTree)
        {
            ContextQueryResultTree graftTree = null;
            //If we choose to not utilize a contextTree with a base node (which we should not do)
            //We have to create the base node else represented by the request.
            //For example our requests are built on a per request basis.
            if (contextTree == null)
            {
                // parentChain is the path to the current node. Every Add below must be matched by
                // a RemoveAt at the same level, or later nodes would be placed under the wrong
                // parent.
                var parentChain = new List<KeyValuePair<string, int>>();
                graftTree = new ContextQueryResultTree("Base");
                //There should only ever be one quote.
                if (request.Context.Domain == "Quote")
                {
                    // The Quote node always has index 0 because a tree covers only one quote.
                    parentChain.Add(new KeyValuePair<string, int>("Quote", 0));
                    graftTree.AddNode(parentChain.ToArray());
                }

                // Master and line item nodes are added, and removed again, only in a Quote, Line
                // Item Master or Line Item context.
                bool addItemNodes = request.Context.Domain == "Quote" || request.Context.Domain == "Line Item Master" || request.Context.Domain == "Line Item";

                // Only Quote, Line Item Master and Line Item queries are answered here. Queries in
                // other domains add nothing to the tree.
                foreach (var query in request.Queries)
                {
                    //For now we will only handle quote requests here.
                    //Why?  Well in order to utilize certain portions of the adaptive search (like order information),
                    //We would be required to actually load the line item masters and line items to get their information.
                    //Well if/when we load them and they are not then needed or used again, this can be more expensive to load.
                    //We are facing this because of how the adaptive search for braberen is structured.
                    //No choices, no separation of context variants, etc.
                    //Its kept as bare backbones of our variants and our schemas.
                    //This really in my mind only makes sense at autoquote
                    if (query.Domain == "Quote" || query.Domain == "Line Item Master" || query.Domain == "Line Item")
                    {
                        if (query.Domain == "Quote")
                        {
                            graftTree.AddQueryResultAtNode(new QueryResults(query, GetPropertyValue(m_oQuote, query.Property)), parentChain.ToArray());
                        }

                        if (query.Domain == "Line Item Master" || query.Domain == "Line Item")
                        {
                            //Iterate all line item masters
                            for (int i = 0; i < m_oQuote.LineItemMasters.Count; i++)
                            {
                                var lineItemMaster = m_oQuote.LineItemMasters[i];
                                // Master nodes are added when the context is Quote, Line Item
                                // Master or Line Item, so line items stay under their own master.
                                if (addItemNodes)
                                {
                                    parentChain.Add(new KeyValuePair<string, int>("Line Item Master", i));
                                    graftTree.AddNode(parentChain.ToArray());
                                }

                                if (query.Domain == "Line Item Master")
                                {
                                    graftTree.AddQueryResultAtNode(new QueryResults(query, GetPropertyValue(lineItemMaster, query.Property)), parentChain.ToArray());
                                }

                                if (query.Domain == "Line Item")
                                {
                                    //Iterate all line items
                                    for (int j = 0; j < lineItemMaster.LineItems.Count; j++)
                                    {
                                        // The cast assumes LineItems holds only clsLineItem; any
                                        // other item throws InvalidCastException.
                                        var lineItem = (clsLineItem)lineItemMaster.LineItems[j];
                                        if (addItemNodes)
                                        {
                                            parentChain.Add(new KeyValuePair<string, int>("Line Item", j));
                                            graftTree.AddNode(parentChain.ToArray());
                                        }

                                        if (query.Domain == "Line Item")
                                        {
                                            graftTree.AddQueryResultAtNode(new QueryResults(query, GetPropertyValue(lineItem, query.Property)), parentChain.ToArray());
                                        }

                                        // Uses the same condition as the Add above, so the chain
                                        // goes back to its parent master.
                                        if (addItemNodes)
                                        {
                                            parentChain.RemoveAt(parentChain.Count - 1);
                                        }
                                    }
                                }

                                if (addItemNodes)
                                {
                                    parentChain.RemoveAt(parentChain.Count - 1);
                                }
                            }
                        }
                    }
                }
                return graftTree;
            }

            // With a context tree, the existing nodes at the requested domain are copied under a
            // new base. Nothing is fetched again.
            var nodeClusters = contextTree.GetTreeNodeClustersAtDomain(request.Context.Domain);
            var treeNodes = nodeClusters.SelectMany(x => x.Select(y => y.Node)).ToList();
            graftTree = new ContextQueryResultTree();
            foreach (var node in treeNodes)
            {
                graftTree.GraftTreeNodeToBaseNode(node);
            }
            return graftTree;
        }

        /// <summary>
        /// Hands the plug-in the app object, quote, query and tree. The result may be null, and
        /// callers must check.
        /// </summary>
        internal CustomDataRequestResults HandleCustomRequests(SingleValueQuery request, ContextQueryResultTree contextTree)
        {
            return m_oProgrammingPoints.CustomDataRequest(new CustomDataRequestParams(m_oAppObject, m_oQuote, request, contextTree));
        }
        private QueryFieldValue HandleCustomRequestsPrivate(SingleValueQuery request, ContextQueryResultTree contextTree)
        {
            var result = HandleCustomRequests(request, contextTree);
            return result == null || result.Value == null ? QueryFieldValue.NoResult : result.Value;
        }

        internal CustomDataRequestResults HandleCustomRequests(ContextQuery request, ContextQueryResultTree contextTree)
        {
            return m_oProgrammingPoints.CustomDataRequest(new CustomDataRequestParams(m_oAppObject, m_oQuote, request, contextTree));
        }

        private ContextQueryResultTree HandleCustomRequestsPrivate(ContextQuery request, ContextQueryResultTree contextTree)
        {
            var result = HandleCustomRequests(request, contextTree);
            // The null check is on Value, but what is returned is ContextQueryResults, which may
            // still be null.
            return result == null || result.Value == null ? contextTree ?? new ContextQueryResultTree() : result.ContextQueryResults;
        }

        private ContextQueryResultTree HandleCustomRequests(clsLineItemMaster lineItemMaster, clsLineItem lineItem, ContextQuery request, ContextQueryResultTree contextTree)
        {
            var result = m_oProgrammingPoints.CustomDataRequest(new CustomDataRequestParams(m_oAppObject, m_oQuote, lineItemMaster, lineItem, request, contextTree));
            // Falls back to the incoming tree, or to a new empty tree, so the result is never
            // null.
            return result == null || result.ContextQueryResults == null ? contextTree ?? new ContextQueryResultTree() : result.ContextQueryResults;
        }


        #region HandleRequest
        private static QueryFieldValue HandleLineItemMasterRequests(clsLineItemMaster lineItemMaster, SingleValueQuery query)
        {
            return GetPropertyValue(lineItemMaster, query.Property);
        }


        private static QueryFieldValue HandleLineItemRequests(clsLineItem lineItem, SingleValueQuery query)
        {
            return GetPropertyValue(lineItem, query.Property);
        }

        private QueryFieldValue HandleClientRequests(SingleValueQuery request)
        {
            if (request.Property == "ClientGrouping")
            {
                // Groupings are joined with commas, for example groups A and B give "A,B". No
                // groupings give an empty string.
                var ci = m_oAppObject.DataAccess.GetConfiguratorClientInfo(m_oQuote.ClientID);
                return new QueryFieldValue(string.Join(",", ci.Groupings.Select(g => g.GroupBackendName)));
            }
            else
            {
                return GetPropertyValue(m_oQuote.clientinfo, request.Property);
            }
        }

        private QueryFieldValue HandleQuoteHeaderRequests(SingleValueQuery request)
        {
            // Any property is read through the header's standard node lookup; the name is not
            // checked here.
            return new QueryFieldValue(m_oQuote.QuoteHeader.GetStandardQuoteHeaderNodeValue(request.Property));
        }

        private QueryFieldValue HandleQuoteRequests(SingleValueQuery request)
        {

            // Listed fields are read directly. Any other name falls through to GetPropertyValue by
            // name.
            switch (request.Property)
            {
                case "QuoteNumber":
                    return new QueryFieldValue(m_oQuote.QuoteNumber);
                case "UserQuoteNumber":
                    return new QueryFieldValue(m_oQuote.UserQuoteNumber);
                case "CreationDate":
                    return new QueryFieldValue(m_oQuote.CreationDate);
                case "FirstOrderDate":
                    return new QueryFieldValue(m_oQuote.FirstOrderDate);
                case "OrderDate":
                    return new QueryFieldValue(m_oQuote.OrderDate);
                default:
                    return GetPropertyValue(m_oQuote, request.Property);
            }
        }

        private QueryFieldValue HandleUserRequests(SingleValueQuery request)
        {
            if (request.Property == "UserName")
            {
                return new QueryFieldValue(m_oAppObject.User.UserName);
            }
            else
            {
                return GetPropertyValue(m_oAppObject.User, request.Property);
            }
        }

        private QueryFieldValue HandleUserSecurityRequests(SingleValueQuery request)
        {
            // The security check's result is returned as text from ToString(), so rules compare it
            // as a string.
            return new QueryFieldValue(ZALDETIA.User.UserSecurityParser.ValidateSecurity(m_oAppObject.User.SecurityXML, request.Property).ToString());
        }
        #endregion
        #endregion
    }
}
