// Stand-in for the maker's ApplicationQuery library (not in the checkout, not served by NuGet): the query types and
// brokers its callers use, called members only. A query names a domain and a property; a broker answers single values
// and context queries, the latter as a tree of nodes (domain + index) holding query results.
using System;
using System.Collections.Generic;
using System.Linq;
using ApplicationQuery.Caching;

namespace ApplicationQuery.Broker
{
    /// <summary>A value answered to a query; NoResult when the broker knows none.</summary>
    public class QueryFieldValue
    {
        public static readonly QueryFieldValue NoResult = new QueryFieldValue(null) { HasResult = false };

        public object Value { get; private set; }
        public bool HasResult { get; private set; }

        public QueryFieldValue(object value)
        {
            Value = value;
            HasResult = true;
        }

        public override string ToString()
        {
            return Value == null ? string.Empty : Value.ToString();
        }
    }

    /// <summary>One property of one domain ("Quote"/"QuoteNumber").</summary>
    public class SingleValueQuery
    {
        public string Domain { get; private set; }
        public string Property { get; private set; }

        public SingleValueQuery(string domain, string property)
        {
            Domain = domain;
            Property = property;
        }

        public string GetKey()
        {
            return Domain + "|" + Property;
        }
    }

    /// <summary>The domain a context query is answered in (one tree node per item of it).</summary>
    public class QueryContext
    {
        public string Domain { get; private set; }

        public QueryContext(string domain)
        {
            Domain = domain;
        }

        public string GetKey()
        {
            return "Context|" + Domain;
        }
    }

    /// <summary>Queries answered for every item of a context domain.</summary>
    public class ContextQuery
    {
        public QueryContext Context { get; private set; }
        public List<SingleValueQuery> Queries { get; private set; }

        public ContextQuery(QueryContext context, IEnumerable<SingleValueQuery> queries)
        {
            Context = context;
            Queries = new List<SingleValueQuery>(queries ?? Enumerable.Empty<SingleValueQuery>());
        }

        public string GetKey()
        {
            return Context.GetKey() + "[" + string.Join(",", Queries.Select(q => q.GetKey())) + "]";
        }
    }

    public class QueryResults
    {
        public SingleValueQuery Query { get; private set; }
        public QueryFieldValue Value { get; private set; }

        public QueryResults(SingleValueQuery query, QueryFieldValue value)
        {
            Query = query;
            Value = value;
        }
    }

    public class ContextQueryResultTreeNode
    {
        public string Domain { get; private set; }
        public int Index { get; private set; }
        public List<QueryResults> Results { get; private set; }
        public List<ContextQueryResultTreeNode> Children { get; private set; }

        public ContextQueryResultTreeNode(string domain, int index)
        {
            Domain = domain;
            Index = index;
            Results = new List<QueryResults>();
            Children = new List<ContextQueryResultTreeNode>();
        }
    }

    /// <summary>A node found by a search of the tree, with the chain of (domain, index) leading to it.</summary>
    public class ContextQueryResultTreeNodeMatch
    {
        public ContextQueryResultTreeNode Node { get; private set; }
        public KeyValuePair<string, int>[] Chain { get; private set; }

        public ContextQueryResultTreeNodeMatch(ContextQueryResultTreeNode node, KeyValuePair<string, int>[] chain)
        {
            Node = node;
            Chain = chain;
        }
    }

    /// <summary>Results of context queries: a base node, under it nodes addressed by chains of (domain, index).</summary>
    public class ContextQueryResultTree
    {
        public ContextQueryResultTreeNode BaseNode { get; private set; }

        public ContextQueryResultTree() : this("Base", 0) { }

        public ContextQueryResultTree(string baseDomain) : this(baseDomain, 0) { }

        public ContextQueryResultTree(string baseDomain, int index)
        {
            BaseNode = new ContextQueryResultTreeNode(baseDomain, index);
        }

        /// <summary>Makes the nodes of the chain under the base node that don't exist yet; returns the last.</summary>
        public ContextQueryResultTreeNode AddNode(KeyValuePair<string, int>[] chain)
        {
            ContextQueryResultTreeNode node = BaseNode;
            foreach (var link in chain)
            {
                var child = node.Children.FirstOrDefault(c => c.Domain == link.Key && c.Index == link.Value);
                if (child == null)
                {
                    child = new ContextQueryResultTreeNode(link.Key, link.Value);
                    node.Children.Add(child);
                }
                node = child;
            }
            return node;
        }

        public void AddQueryResultAtNode(QueryResults result, KeyValuePair<string, int>[] chain)
        {
            AddNode(chain).Results.Add(result);
        }

        /// <summary>The nodes of a domain, one cluster per parent node (siblings together), in tree order.</summary>
        public IEnumerable<IEnumerable<ContextQueryResultTreeNodeMatch>> GetTreeNodeClustersAtDomain(string domain)
        {
            var clusters = new List<List<ContextQueryResultTreeNodeMatch>>();
            if (BaseNode.Domain == domain)
                clusters.Add(new List<ContextQueryResultTreeNodeMatch> { new ContextQueryResultTreeNodeMatch(BaseNode, new KeyValuePair<string, int>[0]) });
            Collect(BaseNode, new List<KeyValuePair<string, int>>(), domain, clusters);
            return clusters;
        }

        private static void Collect(ContextQueryResultTreeNode parent, List<KeyValuePair<string, int>> chain, string domain, List<List<ContextQueryResultTreeNodeMatch>> clusters)
        {
            List<ContextQueryResultTreeNodeMatch> cluster = null;
            foreach (var child in parent.Children)
            {
                chain.Add(new KeyValuePair<string, int>(child.Domain, child.Index));
                if (child.Domain == domain)
                {
                    if (cluster == null)
                        clusters.Add(cluster = new List<ContextQueryResultTreeNodeMatch>());
                    cluster.Add(new ContextQueryResultTreeNodeMatch(child, chain.ToArray()));
                }
                Collect(child, chain, domain, clusters);
                chain.RemoveAt(chain.Count - 1);
            }
        }

        /// <summary>Hangs a node (with what is under it) directly under the base node.</summary>
        public void GraftTreeNodeToBaseNode(ContextQueryResultTreeNode node)
        {
            BaseNode.Children.Add(node);
        }
    }

    public interface IQueryBroker
    {
        /// <summary>The domains this broker answers.</summary>
        IEnumerable<string> GetDataDomains();
        QueryFieldValue RequestData(SingleValueQuery request, ContextQueryResultTree contextTree);
        ContextQueryResultTree RequestData(ContextQuery request, ContextQueryResultTree contextTree);
    }

    public abstract class AQueryBroker : IQueryBroker
    {
        public virtual IEnumerable<string> GetDataDomains()
        {
            return Enumerable.Empty<string>();
        }

        public abstract QueryFieldValue RequestData(SingleValueQuery request, ContextQueryResultTree contextTree);
        public abstract ContextQueryResultTree RequestData(ContextQuery request, ContextQueryResultTree contextTree);

        public QueryFieldValue RequestData(SingleValueQuery request)
        {
            return RequestData(request, null);
        }

        public ContextQueryResultTree RequestData(ContextQuery request)
        {
            return RequestData(request, null);
        }

        /// <summary>Reads a public property or field of the object by name; NoResult when the object or the name is missing.</summary>
        protected static QueryFieldValue GetPropertyValue(object source, string property)
        {
            if (source == null || string.IsNullOrEmpty(property))
                return QueryFieldValue.NoResult;
            var type = source.GetType();
            var prop = type.GetProperty(property);
            if (prop != null && prop.GetIndexParameters().Length == 0)
                return new QueryFieldValue(prop.GetValue(source, null));
            var field = type.GetField(property);
            return field != null ? new QueryFieldValue(field.GetValue(source)) : QueryFieldValue.NoResult;
        }
    }

    /// <summary>
    /// A broker that keeps its answers in caches: a request is answered from the cache when it is there, else by GetData,
    /// whose item (value and expiry) is stored under the request's key.
    /// </summary>
    public abstract class ACachingBroker : AQueryBroker
    {
        private readonly IApplicationQueryCache<QueryFieldValue> m_oValueCache;
        private readonly IApplicationQueryCache<ContextQueryResultTree> m_oTreeCache;

        protected ACachingBroker(IApplicationQueryCache<QueryFieldValue> valueCache, IApplicationQueryCache<ContextQueryResultTree> treeCache)
        {
            m_oValueCache = valueCache;
            m_oTreeCache = treeCache;
        }

        protected abstract ApplicationQueryCacheItemWithPolicy<QueryFieldValue> GetData(SingleValueQuery request, ContextQueryResultTree contextTree);
        protected abstract ApplicationQueryCacheItemWithPolicy<ContextQueryResultTree> GetData(ContextQuery request, ContextQueryResultTree contextTree);

        public override QueryFieldValue RequestData(SingleValueQuery request, ContextQueryResultTree contextTree)
        {
            return Fetch(m_oValueCache, "Value|" + request.GetKey(), () => GetData(request, contextTree)) ?? QueryFieldValue.NoResult;
        }

        public override ContextQueryResultTree RequestData(ContextQuery request, ContextQueryResultTree contextTree)
        {
            // An answer built on a given tree depends on that tree: only answers built from nothing are kept.
            if (contextTree != null)
                return GetData(request, contextTree).Data;
            return Fetch(m_oTreeCache, "Tree|" + request.GetKey(), () => GetData(request, null));
        }

        private static T Fetch<T>(IApplicationQueryCache<T> cache, string key, Func<ApplicationQueryCacheItemWithPolicy<T>> getData) where T : class
        {
            T data;
            if (cache.TryGetValue(key, out data))
                return data;
            var item = getData();
            if (item == null || item.Data == null)
                return null;
            cache.Set(new ApplicationQueryCacheItem<T>(key, null, item.Data), item.Policy);
            return item.Data;
        }
    }
}
