/*
 * Answers configurator queries about the current window and window set from catalog product
 * definitions, and hands every query it doesn't handle to an optional inner broker. UpdateContext
 * sets the two products; until it is called the catalog domains yield NoResult. Single-value
 * queries are routed by domain through GetProductProperty, which maps a property name to a product
 * member. Context queries for "Window" and "Windowset" either build a fresh result tree or regraft
 * nodes from the tree they are given.
 */
using System.Collections.Generic;
using System.Linq;
using ApplicationQuery.Broker;

namespace WeltaRia
{
    internal class ConfiguratorDataBroker : AQueryBroker
    {
        /// <summary>
        /// Fallback for domains and properties this class doesn't handle. The parameterless
        /// constructor leaves it null, and then unhandled requests return NoResult or the incoming
        /// tree.
        /// </summary>
        private IQueryBroker m_oCenterpointBroker;

        /// <summary>
        /// Both stay null until UpdateContext runs. GetProductProperty returns NoResult for a null
        /// product without consulting the fallback broker.
        /// </summary>
        private IProductDefinition m_oCurrentWindow;
        private IProductDefinition m_oCurrentWindowset;

        public ConfiguratorDataBroker()
        {

        }

        public ConfiguratorDataBroker(IQueryBroker centerpointBroker)
        {
            m_oCenterpointBroker = centerpointBroker;
        }

        public override QueryFieldValue RequestData( SingleValueQuery request, ContextQueryResultTree contextTree)
        {
            QueryFieldValue qfvResult = QueryFieldValue.NoResult;

            // Example: domain "Catalog Current Window" with property "Shape" returns the current
            // window's Shape as a string. Any other domain bypasses the catalog products entirely.
            switch (request.Domain)
            {
                case "Catalog Current Window":
                    qfvResult = GetProductProperty(request, m_oCurrentWindow, contextTree);
                    break;
                case "Catalog Current Windowset":
                    qfvResult = GetProductProperty(request, m_oCurrentWindowset, contextTree);
                    break;
                default:
                    if (m_oCenterpointBroker != null)
                        qfvResult = m_oCenterpointBroker.RequestData(request, contextTree);
                    break;
            }

            return qfvResult;
        }

        public override ContextQueryResultTree RequestData(ContextQuery request,ContextQueryResultTree contextTree)
        {
            switch (request.Context.Domain)
            {
                case "Windowset":
                case "Window":
                    ContextQueryResultTree newTree = null;

                    // With no tree yet, a new one is rooted at ("Base", 0). A "Windowset" context
                    // adds one child ("Windowset", 0), while a "Window" context leaves the chain
                    // empty.
                    if (contextTree == null)
                    {
                        List<KeyValuePair<string, int>> contextChain = new List<KeyValuePair<string, int>>();
                        newTree = new ContextQueryResultTree("Base", 0);
                        if (request.Context.Domain == "Windowset")
                        {
                            contextChain.Add(new KeyValuePair<string, int>("Windowset", 0));
                            newTree.AddNode(contextChain.ToArray());
                        }

                        foreach (SingleValueQuery svq in request.Queries)
                        {
                            // Only queries in the "Windowset" domain get a result stored, read
                            // from the current window set; "Window" queries pass this test but add
                            // nothing.
                            if (svq.Domain == "Windowset" || svq.Domain == "Window")
                            {
                                if (svq.Domain == "Windowset")
                                    newTree.AddQueryResultAtNode(new QueryResults(svq, GetPropertyValue(m_oCurrentWindowset,svq.Property)), contextChain.ToArray());
                            }
                        }
                        return newTree;
                    }
                    else
                    {
                        // With an existing tree, every node found at the requested domain is
                        // flattened out of its clusters and grafted under the base of a new tree,
                        // so the result holds just those subtrees.
                        List<ContextQueryResultTreeNode> nodes =
                            contextTree.GetTreeNodeClustersAtDomain(request.Context.Domain)
                                .SelectMany(x => x.Select(y => y.Node)).ToList();

                        newTree = new ContextQueryResultTree();
                        foreach (ContextQueryResultTreeNode node in nodes)
                        {
                            newTree.GraftTreeNodeToBaseNode(node);

                        }

                        return newTree;
                    }

                default:
                    if (m_oCenterpointBroker != null)
                        return m_oCenterpointBroker.RequestData(request, contextTree);
                    // Returned unchanged when there is no fallback broker.
                    return contextTree;
            }
        }

        /// <summary>
        /// Note the argument order: window set first, window second.
        /// </summary>
        public void UpdateContext(IProductDefinition windowset, IProductDefinition window)
        {
            this.m_oCurrentWindow = window;
            this.m_oCurrentWindowset = windowset;
        }

        private QueryFieldValue GetProductProperty(SingleValueQuery request, IProductDefinition product, ContextQueryResultTree contextTree)
        {
            QueryFieldValue qfvResult = QueryFieldValue.NoResult;

            if (product != null)
            {
                // Name properties return the member's ToString text, and the "ID" variants return
                // the raw ID. An unknown property goes to the fallback broker when one exists.
                switch (request.Property)
                {
                    case "Series":
                        return new QueryFieldValue(product.SeriesName);
                    case "SeriesID":
                        return new QueryFieldValue(product.SeriesID);
                    case "ProductType":
                        return new QueryFieldValue(product.ProductType.ToString());
                    case "ProductTypeID":
                        return new QueryFieldValue(product.ProductTypeID);
                    case "Shape":
                        return new QueryFieldValue(product.Shape.ToString());
                    case "ShapeID":
                        return new QueryFieldValue(product.ShapeID);
                    case "BaseProductType":
                        return new QueryFieldValue(product.BaseProductType.ToString());
                    case "BaseProductTypeID":
                        return new QueryFieldValue(product.BaseProductTypeID);
                    case "ProductConfiguration":
                        return new QueryFieldValue(product.ProductConfiguration.ToString());
                    case "ProductConfigurationID":
                        return new QueryFieldValue(product.ProductConfigurationID);
                    default:
                        if (m_oCenterpointBroker != null)
                           return m_oCenterpointBroker.RequestData(request, contextTree);
                        break;
                }
            }

            return qfvResult;
        }
    }
}
