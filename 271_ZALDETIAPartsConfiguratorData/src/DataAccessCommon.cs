/*
 * Builds SQL text and runs queries against one or more parts databases to produce the part browser
 * tree, part search filters and window-tree ID lookups. GetFullTree composes a per-database SELECT
 * from token, security, brand and client-group fragments. It runs the SELECT through
 * ExecuteWithRetry, reads rows with ReadTreeNodes and links them with UnflattenTreeNodes, then
 * either sorts or flattens the combined result. The restriction helpers parse security XML into
 * hidden tree IDs, hidden windowsets and allowed brands, and return fragments starting with " AND"
 * that are appended after an existing WHERE condition. Client-group brand exclusions are cached on
 * each PartsDatabaseInfo after the first load and shared by the tree and search paths.
 * Provider-dependent text and connections follow DataProviderType: no value means SQL Server,
 * OleDb means an OleDb connection, and any other value throws NotSupportedException.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Xml;
using ZALDETIA.CommonLibrary;
using ZALDETIA.PartsConfigurator;
using System.Data.Common;
using System.Data.OleDb;
using FENMERO.ParadigmSqlRetry.Policy;
using FENMERO.ParadigmSqlRetry.SqlServer;
using System.Linq;
using System.Text;

namespace ZALDETIA.PartsConfigurator.Data
{
	/// <summary>
	/// Holds only static members and no fields. The only state kept between calls is written back
	/// onto PartsDatabaseInfo (the brand exclusion cache) and onto the PartTreeNode objects it
	/// builds or is given.
	/// </summary>
	internal class DataAccessCommon
	{
		/// <summary>
		/// Returns a fully built tree hiearchy for the Parts View tree picker/browser.  Not filtered for a specific Parent Node.
		/// </summary>
		/// <param name="dbInfos"></param>
		/// <returns></returns>
		public static List<PartTreeNode> GetFullTree(IEnumerable<PartsDatabaseInfo> dbInfos,
				string brandRestriction,
				int tokenId,
				bool useTokenFiltering,
				string securityRestrictionForTree,
				bool partsOnlyDealer,
				bool unFlattenNodes,
				bool loadPartIdsForTreeNodes,
				int? additionalDatabaseId)
		{
			// Receives the top-level nodes from every queried database. Nodes from different
			// databases can share an ID and are told apart by the AdditionalDatabaseID given to
			// each node in ReadTreeNodes.
			List<PartTreeNode> AllPartTreeNodes = new List<PartTreeNode>();
			foreach (PartsDatabaseInfo dbInfo in dbInfos)
			{
				// A null additionalDatabaseId queries every database. A value queries only the
				// database whose AdditionalDatabaseID equals it, so an unmatched value returns an
				// empty list.
				if (additionalDatabaseId.HasValue
						&& dbInfo.AdditionalDatabaseID != additionalDatabaseId)
					continue;

				// The image columns are selected only when the schema has TreeImages.
				// ReadTreeNodes checks the same flag to decide whether to read them, so the column
				// list and the reader must change together.
				string selectQuery = "SELECT ID, Label, ParentID";
				if (dbInfo.HasSchema(PartSchemaVersion.TreeImages))
					selectQuery += ", ImageLocation, ImageToolTip, QuestionName";
				// "Status = 0" opens the WHERE clause so that every fragment appended below can
				// begin with " AND".
				selectQuery += " FROM Tree WHERE Status = 0";

				// The boolean literal depends on the provider: 1 for SQL Server and true for
				// OleDb. Any other provider throws here, before a connection is opened.
				if (partsOnlyDealer)
					selectQuery += " AND AvailableForPartsOnlyDealer = " + GetBooleanValueForQuery(dbInfo.DataProviderType, true);

				if (useTokenFiltering)
					selectQuery += TokenRestrictionForTree(tokenId);

				// Appended verbatim. It is expected to be the output of
				// SecurityRestrictionForTree, which is either empty or " AND not exists (...)" and
				// is correlated on this table's ID column.
				selectQuery += securityRestrictionForTree;

				//Add restrictions based on client grouping
				//Restrictions are loaded on demand, not when the database is opened.

				if (!String.IsNullOrEmpty(brandRestriction))
					selectQuery += " AND (Tree.Type <> 3 OR (Tree.Type = 3 " + brandRestriction + "))";

				// Only brand rows (Type 3) are filtered by client-group exclusions, and all other
				// node types pass. For example, exclusions [4,9] add " AND (Tree.Type <> 3 OR
				// (Tree.Type = 3 AND ID IN (SELECT TreeID FROM Brands WHERE ID NOT IN (4,9))))".
				if (dbInfo.HasSchema(PartSchemaVersion.PartClientGroups))
				{
					// Queries the database only the first time for this dbInfo. Later calls reuse
					// BrandExclusionsForClientGrouping, which is null or non-empty.
					LoadBrandsExcludedByClientGroup(dbInfo);

					if (dbInfo.BrandExclusionsForClientGrouping != null && dbInfo.BrandExclusionsForClientGrouping.Count > 0)
					{
						selectQuery += " AND (Tree.Type <> 3 OR (Tree.Type = 3 AND ID IN " +
							"(SELECT TreeID FROM Brands WHERE ID NOT IN (" + String.Join(",", dbInfo.BrandExclusionsForClientGrouping) +
								"))))";
					}
				}  

				// Each database gets its own connection through ExecuteWithRetry. Because the SQL
				// Server path may run the callback again on retry, the lambda rebuilds its list
				// from scratch each time instead of adding to shared state.
				AllPartTreeNodes.AddRange(ExecuteWithRetry(dbInfo, (conn) =>
				{
					using (var selectCommand = conn.CreateCommand())
					{
						selectCommand.CommandText = selectQuery;
						List<PartTreeNode> list;
						using (DbDataReader reader = selectCommand.ExecuteReader())
						{
							// The reader is disposed before the same command and connection are
							// reused for the Tree2Parts query. A second reader cannot be opened
							// while this one is still open on the connection.
							list = ReadTreeNodes(reader, dbInfo);
						}

						// Linking happens before part IDs are attached, because
						// PopulatePartIdsForTree starts from the top-level nodes returned here and
						// walks down through ChildNodes.
						list = UnflattenTreeNodes(list);
						if (loadPartIdsForTreeNodes)
						{
							// Reuses the command and overwrites its CommandText. The mapping
							// covers the whole Tree2Parts table, not just the rows that passed the
							// tree filters.
							Dictionary<int, HashSet<int>> treeToParts = GetTreeToParts(selectCommand);
							foreach (var treeNode in list)
								PopulatePartIdsForTree(treeNode, treeToParts);
						}
						return list;
					}
				}));
			}

			// When unFlattenNodes is true, the hierarchy is kept and each level is sorted by
			// label. Otherwise the nodes are flattened into one unsorted list whose ChildNodes are
			// emptied.
			if (unFlattenNodes)
				RecursivelySortTree(AllPartTreeNodes);
			else
			{
				List<PartTreeNode> FlattenedTree = new List<PartTreeNode>();
				// For top-level [A,B] where A has children [A1,A2], the order is A, B, A1, A2,
				// then A1's descendants, then B's children. Each level is added whole before the
				// recursion goes down.
				FlattenTreeNodes(AllPartTreeNodes, FlattenedTree);
				AllPartTreeNodes = FlattenedTree;
			}


			return AllPartTreeNodes;
		}

		/// <summary>
		/// Maps each tree ID to the set of part IDs linked to it. For example, rows (5,10), (5,11),
		/// (5,10) give {5: {10,11}} because the HashSet drops the duplicate. It needs an open
		/// command whose connection has no other open reader.
		/// </summary>
		private static Dictionary<int,HashSet<int>> GetTreeToParts(IDbCommand selectCommand)
		{
			Dictionary<int, HashSet<int>> treeToParts = new Dictionary<int, HashSet<int>>();

			var query = "SELECT TreeId, PartId FROM Tree2Parts";
			selectCommand.CommandText = query;
			using (IDataReader reader = selectCommand.ExecuteReader())
			{
				while (reader.Read())
				{
					// The unboxing casts need both columns to be stored as 32-bit integers; any
					// other column type throws InvalidCastException.
					int treeNodeId = (int)reader["TreeId"];
					int partId = (int)reader["PartId"];
					if (treeToParts.ContainsKey(treeNodeId))
					{
						treeToParts[treeNodeId].Add(partId);
					}
					else
					{
						treeToParts.Add(treeNodeId, new HashSet<int> { partId });
					}
				}
			}

			return treeToParts;
		}

		/// <summary>
		/// Assigns the dictionary's own HashSet instance to the node, not a copy. A node with no
		/// Tree2Parts rows keeps its current PartIds. The method then recurses into every child.
		/// </summary>
		private static void PopulatePartIdsForTree(PartTreeNode treeNode, Dictionary<int,HashSet<int>> treeToParts)
		{
			if (treeToParts.TryGetValue(treeNode.ID, out HashSet<int> list))
				treeNode.PartIds = list;

			if(treeNode.ChildNodes != null && treeNode.ChildNodes.Count>0)
			{
				foreach (var node in treeNode.ChildNodes)
					PopulatePartIdsForTree(node, treeToParts);
			}
		}

		/// <summary>
		/// Returns the window tree IDs mapped to the part tree node of one style/shape. The caller
		/// owns the open command and its connection, and CommandText is overwritten. Null IDs are
		/// skipped, duplicates are kept, and no match gives an empty list.
		/// </summary>
		public static List<int> GetStyleWindowTreeIDs(int ID, DbCommand command)
		{
			List<int> treeIDList = new List<int>();
			command.CommandText = "SELECT WindowTreeID FROM StylesShapes AS ss " +
				"INNER JOIN WindowTreeToPartTree AS wtpt ON ss.TreeID = wtpt.PartTreeID WHERE ss.ID = ";
			command.CommandText += ID.ToString();
			using (DbDataReader reader = command.ExecuteReader())
			{
				while (reader.Read())
				{
					if (!reader.IsDBNull(0))
						treeIDList.Add(reader.GetInt32(0));
				}
			}
			return treeIDList;
		}

		/// <summary>
		/// Same lookup as GetStyleWindowTreeIDs, but it starts from a product's TreeID. The
		/// command's previous text is replaced, and no matching row gives an empty list.
		/// </summary>
		public static List<int> GetProductWindowTreeIDs(int ID, DbCommand command)
		{
			List<int> treeIDList = new List<int>();
			command.CommandText = "SELECT WindowTreeID FROM Products AS pd " +
				"INNER JOIN WindowTreeToPartTree AS wtpt ON pd.TreeID = wtpt.PartTreeID WHERE pd.ID = ";
			command.CommandText += ID.ToString();
			using (DbDataReader reader = command.ExecuteReader())
			{
				while (reader.Read())
				{
					if (!reader.IsDBNull(0))
						treeIDList.Add(reader.GetInt32(0));
				}
			}
			return treeIDList;
		}

		/// <summary>
		/// Same lookup for a catalog's TreeID. The command is reused as given, so it must already
		/// be on an open connection with no active reader.
		/// </summary>
		public static List<int> GetCatalogWindowTreeIDs(int ID, DbCommand command)
		{
			List<int> treeIDList = new List<int>();
			command.CommandText = "SELECT WindowTreeID FROM Catalogs AS ct " +
				"INNER JOIN WindowTreeToPartTree AS wtpt ON ct.TreeID = wtpt.PartTreeID WHERE ct.ID = ";
			command.CommandText += ID.ToString();
			using (DbDataReader reader = command.ExecuteReader())
			{
				while (reader.Read())
				{
					if (!reader.IsDBNull(0))
						treeIDList.Add(reader.GetInt32(0));
				}
			}
			return treeIDList;
		}

		/// <summary>
		/// Same lookup for a brand's TreeID. Null window tree IDs are skipped, and the order
		/// follows the rows returned.
		/// </summary>
		public static List<int> GetBrandWindowTreeIDs(int ID, DbCommand command)
		{
			List<int> treeIDList = new List<int>();
			command.CommandText = "SELECT WindowTreeID FROM Brands AS br " +
				"INNER JOIN WindowTreeToPartTree AS wtpt ON br.TreeID = wtpt.PartTreeID WHERE br.ID = ";
			command.CommandText += ID.ToString();
			using (DbDataReader reader = command.ExecuteReader())
			{
				while (reader.Read())
				{
					if (!reader.IsDBNull(0))
						treeIDList.Add(reader.GetInt32(0));
				}
			}
			return treeIDList;
		}

		/// <summary>
		/// Works in three phases on one command. First it collects part client grouping IDs matched
		/// by the client. Next it adds those matched by any of the client's groupings. Last it
		/// reads the brands linked to all collected groupings. It returns null, never an empty
		/// list, when no grouping matches or no brand rows come back.
		/// </summary>
		private static List<int> GetBrandsExcludedByClientGroup(IDbCommand command, PartsDatabaseInfo partsDatabaseInfo)
		{
			List<int> brandExclusions = null;
			HashSet<int> partClientGroupingIds = new HashSet<int>();
			// A row matches on ClientID. Otherwise it matches on IntegrationID together with
			// IntegrationID2, where a stored null or empty IntegrationID2 matches only when the
			// client's IntegrationID2 is also null or empty.
			command.CommandText = "SELECT PartClientGroupingID FROM PartClientGroupingsToClients WHERE " +
				"ClientID = @ClientID or (IntegrationID = @IntegrationID and (" +
				"IntegrationID2 = @IntegrationID2 or ((IntegrationID2 is null or IntegrationID2 = '') and @IntegrationID2 is null)))";
			AddParameterGuid(command, "@ClientID", partsDatabaseInfo.ClientInfo.ClientID, partsDatabaseInfo.DataProviderType);
			AddParameterAnsiString(command, "@IntegrationID", partsDatabaseInfo.ClientInfo.IntegrationID, 50, false);
			// emptyMeansNull is true here, so an empty IntegrationID2 is sent as DBNull. That
			// makes "@IntegrationID2 is null" true and lets the empty-or-null branch of the query
			// match.
			AddParameterAnsiString(command, "@IntegrationID2", partsDatabaseInfo.ClientInfo.IntegrationID2, 50, true);

			using (IDataReader reader = command.ExecuteReader())
			{
				while (reader.Read())
				{
					partClientGroupingIds.Add((int)reader["PartClientGroupingID"]);
				}
			}
			// Clears the parameters so the numbered parameters of the groupings query are not
			// mixed with the three used above.
			command.Parameters.Clear();

			if (partsDatabaseInfo.ClientInfo.Groupings != null && partsDatabaseInfo.ClientInfo.Groupings.Count>0)
			{
				// Numbers each grouping's clause and parameters. With two groupings the text is
				// clause 1, then " OR", then clause 2, using @ClientGroupingID1, @IntegrationID1
				// and @IntID21, then @ClientGroupingID2, @IntegrationID2 and @IntID22.
				int count = 1;
				StringBuilder commandText = new StringBuilder("SELECT PartClientGroupingID FROM PartClientGroupingsToClientGroupings WHERE ");
				string clauseFormat = " (ClientGroupingID = @ClientGroupingID{0} OR (IntegrationID = @IntegrationID{0} AND (IntegrationID2 = @IntID2{0} " +
						"OR ((IntegrationID2 IS NULL OR IntegrationID2 = '') AND @IntID2{0} IS NULL))))";

				foreach (ClientGrouping grouping in partsDatabaseInfo.ClientInfo.Groupings )
				{
					if(count != 1)
						commandText.AppendLine(" OR");
					commandText.AppendFormat(clauseFormat, count);
					commandText.AppendLine();
					AddParameterGuid(command, "@ClientGroupingID" + count.ToString(), grouping.ClientGroupingID, partsDatabaseInfo.DataProviderType);
					AddParameterAnsiString(command, "@IntegrationID" + count.ToString(), grouping.IntegrationID, 50, false);
					AddParameterAnsiString(command, "@IntID2" + count.ToString(), grouping.IntegrationID2, 50, true);
					count++;
				}
				command.CommandText = commandText.ToString();

				using (IDataReader reader = command.ExecuteReader())
				{
					while (reader.Read())
					{
						partClientGroupingIds.Add((int)reader["PartClientGroupingID"]);
					}
				}
			}
			// The HashSet unions the IDs from both queries without duplicates. The brand query
			// runs only when at least one grouping matched.
			if (partClientGroupingIds.Count > 0)
			{
				command.Parameters.Clear();

				// The IDs are written into the text directly. They come from an int column, so the
				// list holds only digits and commas.
				string partClientGroupIdString = String.Join(",", partClientGroupingIds);
				command.CommandText = "SELECT BrandID FROM PartClientGroupingsToBrands " +
						"WHERE PartClientGroupingID IN (" + partClientGroupIdString + ")";
				using (IDataReader reader = command.ExecuteReader())
				{
					while (reader.Read())
					{
						// The list is created on the first row only, so no brand rows leave the
						// result null. LoadBrandsExcludedByClientGroup stores that null as the
						// cached value.
						if (brandExclusions == null)
						{
							brandExclusions = new List<int>();
						}
						brandExclusions.Add((int)reader["BrandID"]);
					}
				}
			}

			return brandExclusions;
		}

		#region Parts View
		/// <summary>
		/// Returns a predicate with no leading AND. The browser root selects the Type 1 rows. Any
		/// other parent selects its children, including the children of spacer nodes recorded in
		/// HiddenSiblings. For example, parent 7 with HiddenSiblings [12,15] gives " ParentID in
		/// (7,12,15)".
		/// </summary>
		public static string ParentRestrictionForTree(PartTreeNode parent)
		{
			string sPredicate;
			if (parent.Type == PartTreeNodeType.PartBrowserRoot)
				sPredicate = " Type = 1";
			else if (parent.HiddenSiblings == null || parent.HiddenSiblings.Count == 0)
				sPredicate = " ParentID = " + parent.ID.ToString();
			else
			{
				sPredicate = " ParentID in (" + parent.ID.ToString();
				foreach (int sib in parent.HiddenSiblings)
					sPredicate += "," + sib.ToString();
				sPredicate += ")";
			}
			return sPredicate;
		}

		/// <summary>
		/// The browser root never has parts directly, so " 0 = 1" matches no rows. Any other parent
		/// matches parts on its own TreeID and on the TreeIDs of its hidden spacer nodes.
		/// </summary>
		public static string ParentRestrictionForParts(PartTreeNode parent)
		{
			string sPredicate;
			if (parent.Type == PartTreeNodeType.PartBrowserRoot)
				sPredicate = " 0 = 1";
			else
			{
				if (parent.HiddenSiblings == null || parent.HiddenSiblings.Count == 0)
					sPredicate = " TreeID = " + parent.ID.ToString();
				else
				{
					sPredicate = " TreeID in (" + parent.ID.ToString();
					foreach (int sib in parent.HiddenSiblings)
						sPredicate += "," + sib.ToString();
					sPredicate += ")";
				}
			}
			return sPredicate;
		}

		/// <summary>
		/// Removes nodes whose label is exactly one of the three spacer labels (case-sensitive) and
		/// moves each spacer's children up to the spacer's parent. The spacer's ID is then recorded
		/// in that parent's HiddenSiblings. For example, brand 10 with spacer 20 "All Catalogs"
		/// holding catalog 30 ends with 20 removed, 30.ParentID = 10 and 10.HiddenSiblings
		/// containing 20, so ParentRestrictionForTree(10) also finds rows stored under 20.
		/// </summary>
		internal static void FlattenSpacerNodes(List<PartTreeNode> oPartsNodes)
		{
			List<PartTreeNode> spacerNodes = new List<PartTreeNode>();
			Dictionary<int, int> spacerNodeIdToParentMap = new Dictionary<int, int>();
			Dictionary<int, List<int>> spacerNodeParentToChildMap = new Dictionary<int, List<int>>();
			List<int> allChildNodes; 
			
			foreach (PartTreeNode node in oPartsNodes)
			{
				string nodeLabel = node.Label;
				if (nodeLabel == "All Catalogs" || nodeLabel == "All Products" || nodeLabel == "All Styles/Shapes")
				{
					spacerNodes.Add(node);
					int nodeId = node.ID;
					int parentId = node.ParentID;
					spacerNodeIdToParentMap[nodeId] = parentId;
					if (!spacerNodeParentToChildMap.TryGetValue(parentId, out allChildNodes))
					{
						allChildNodes = new List<int>();
						spacerNodeParentToChildMap[parentId] = allChildNodes;
					}
					allChildNodes.Add(nodeId);
				}
			}

			// Removal happens after the scan because removing items from a List inside its own
			// foreach throws InvalidOperationException.
			foreach (PartTreeNode spacerNode in spacerNodes)
			{
				oPartsNodes.Remove(spacerNode);
			}

			foreach (var oPartsNode in oPartsNodes)
			{
				int nodeParentId = oPartsNode.ParentID;
				// Only nodes whose parent was a spacer are re-parented, and they move one level up
				// to the spacer's recorded parent.
				if (spacerNodeIdToParentMap.ContainsKey(nodeParentId))
				{
					oPartsNode.ParentID = spacerNodeIdToParentMap[nodeParentId];
				}

				// Spacer IDs are added to any existing HiddenSiblings list rather than replacing
				// it. The list is created when the node has none.
				if (spacerNodeParentToChildMap.TryGetValue(oPartsNode.ID, out allChildNodes))
				{
					if (oPartsNode.HiddenSiblings == null)
					{
						oPartsNode.HiddenSiblings = new List<int>();
					}

					oPartsNode.HiddenSiblings.AddRange(allChildNodes);
				}
			}
		}

		/// <summary>
		/// Runs a caller-supplied query as text and returns the flat, unlinked rows. The query must
		/// return ID, Label and ParentID, plus ImageLocation, ImageToolTip and QuestionName when
		/// the schema has TreeImages, because ReadTreeNodes reads those columns by name.
		/// </summary>
		public static List<PartTreeNode> QueryTreeNodes(string query, PartsDatabaseInfo dbInfo)
		{
			return ExecuteWithRetry(dbInfo, conn =>
			{
				using (var selectCommand = conn.CreateCommand())
				{
					selectCommand.CommandType = CommandType.Text;
					selectCommand.CommandText = query;
					using (DbDataReader reader = selectCommand.ExecuteReader())
					{
						return ReadTreeNodes(reader, dbInfo);
					}
				}
			});
		}

		/// <summary>
		/// Turns each row into a Normal node tagged with the database's AdditionalDatabaseID. ID
		/// must be a 32-bit integer column and Label must be non-null, because both are read with
		/// direct casts. ParentID goes through Convert.ToInt32, which accepts other numeric types.
		/// </summary>
		private static List<PartTreeNode> ReadTreeNodes(IDataReader reader, PartsDatabaseInfo dbInfo)
		{
			List<PartTreeNode> nodes = new List<PartTreeNode>();
			while (reader.Read())
			{
				PartTreeNode node = new PartTreeNode(PartTreeNodeType.Normal, dbInfo.AdditionalDatabaseID);
				node.ID = (int)reader["ID"];
				node.Label = (string)reader["Label"];
				node.ParentID = Convert.ToInt32(reader["ParentID"]);

                if (dbInfo.HasSchema(PartSchemaVersion.TreeImages))
				{
					string toolTip = null;
					if (reader["ImageLocation"] != DBNull.Value)
						node.ImageLocation = Convert.ToString(reader["ImageLocation"]);
					if (reader["ImageToolTip"] != DBNull.Value)
						toolTip = Convert.ToString(reader["ImageToolTip"]);
					if (reader["QuestionName"] != DBNull.Value)
						node.QuestionName = Convert.ToString(reader["QuestionName"]);

					// The tooltip falls back to the label when ImageToolTip is null or empty.
					// Without TreeImages the label is always used.
					node.ToolTip = String.IsNullOrEmpty(toolTip) ? node.Label : toolTip;

				}

				else
				{
					node.ToolTip = node.Label;
				}


				nodes.Add(node);
			}
			return nodes;
		}


		/// <summary>
		/// Links nodes into a forest by ParentID and returns the nodes whose ParentID is exactly 0.
		/// A duplicate ID throws ArgumentException from Dictionary.Add. A node whose positive
		/// ParentID is not in the list, for example because its parent was filtered out, is neither
		/// attached nor returned.
		/// </summary>
		private static List<PartTreeNode> UnflattenTreeNodes(List<PartTreeNode> completeTreeNodeList)
		{
			Dictionary<int, PartTreeNode> nodeIdToNodeMap = new Dictionary<int, PartTreeNode>();

			foreach (PartTreeNode node in completeTreeNodeList)
			{
				nodeIdToNodeMap.Add(node.ID, node);
			}

			foreach (PartTreeNode node in completeTreeNodeList)
			{
				PartTreeNode parentNode = null;

				// Children are appended in the order the list gives them. ParentID 0 and negative
				// values never attach to a parent.
				if ((node.ParentID > 0) && nodeIdToNodeMap.TryGetValue(node.ParentID, out parentNode))
				{
					if (parentNode.ChildNodes == null)
						parentNode.ChildNodes = new List<PartTreeNode>();
					parentNode.ChildNodes.Add(node);
				}
			}

			// Create a list of top level nodes
			List<PartTreeNode> topLevelNodes = new List<PartTreeNode>();

			// The top-level order follows the dictionary's enumeration, which Dictionary does not
			// guarantee. GetFullTree sorts the result only when unFlattenNodes is set.
			foreach (PartTreeNode treeNode in nodeIdToNodeMap.Values)
			{
				if (treeNode.ParentID == 0)
					topLevelNodes.Add(treeNode); // Only top level nodes in the temp list
			}
			return topLevelNodes;
		}

		/// <summary>
		/// Sorts each level in place by string.Compare, which is culture-sensitive and places null
		/// labels first. List.Sort is not stable, so nodes with equal labels may change order.
		/// </summary>
		private static void RecursivelySortTree(List<PartTreeNode> nodes)
		{
			if (nodes == null || nodes.Count == 0)
				return;
			nodes.Sort(delegate(PartTreeNode x, PartTreeNode y) { return string.Compare(x.Label, y.Label); });
			foreach (PartTreeNode node in nodes)
				RecursivelySortTree(node.ChildNodes);
		}

		/// <summary>
		/// Adds a whole level to flatList, then recurses into each node's children. It then empties
		/// each ChildNodes list (it is not set to null), so afterwards only ParentID still records
		/// the hierarchy.
		/// </summary>
		private static void FlattenTreeNodes(List<PartTreeNode> tree, List<PartTreeNode> flatList)
		{
			flatList.AddRange(tree);
			foreach (PartTreeNode node in tree)
			{
				if (node.ChildNodes != null)
				{
					FlattenTreeNodes(node.ChildNodes, flatList);
					node.ChildNodes.Clear();
				}
			}
		}
		#endregion

		#region Windowsets
		/// <summary>
		/// Reads part rows into Part-type nodes and closes the caller's reader when done. The label
		/// prefers the extended description and falls back to the part number. For example,
		/// PartNumber "A1", a null description and an ObsoleteDate before today give Label =
		/// Strings.Obsolete + "A1" and the NullDescriptionPartNumber tooltip.
		/// </summary>
		public static List<PartTreeNode> ReadPartNodes(DbDataReader reader,int intAdditionalDataBaseId)
		{
			List<PartTreeNode> nodes = new List<PartTreeNode>();

			while (reader.Read())
			{
				PartTreeNode node = new PartTreeNode(PartTreeNodeType.Part, intAdditionalDataBaseId);
				node.ID = (int)reader["ID"];
				string sPartNumber = string.Empty;
				string sDesc = null;
				if (reader["PartNumber"] != DBNull.Value)
				{
					sPartNumber = (string)reader["PartNumber"];
				}

				if (reader["PartExtendedDescription"] != DBNull.Value)
				{
					sDesc = (string)reader["PartExtendedDescription"];
				}

				string DescPrefix = string.Empty;
				// Compares against DateTime.Today in local time, so a part whose ObsoleteDate is
				// today already counts as obsolete.
				if (reader["ObsoleteDate"] != DBNull.Value && (Convert.ToDateTime(reader["ObsoleteDate"]) <= DateTime.Today))
				{
					DescPrefix = Strings.Obsolete;
				}

				if (reader["Stock"] != DBNull.Value)
				{
					node.StockItem = Convert.ToBoolean(reader["Stock"]);
				}

				// With a description, the PartNumber format string receives the part number as
				// argument 0 and the description as argument 1. A null part number becomes an
				// empty string, not null.
				if (sDesc != null)
				{
					node.Label = DescPrefix + sDesc;
					node.ToolTip = string.Format(Strings.PartNumber, sPartNumber, sDesc);
				}
				else
				{
					node.Label = DescPrefix + sPartNumber;
					node.ToolTip = string.Format(Strings.NullDescriptionPartNumber, sPartNumber);
				}

				nodes.Add(node);
			}
			reader.Close();
			return nodes;
		}
		#endregion

		#region Where-clause maintenance methods

		#region Token

		/// <summary>
		/// Token restriction for part search.
		/// </summary>
		/// <param name="TokenID">ID of the current token</param>
		/// <returns>SQL fragment to restrict part search to only items for the current token ID.  This may return an empty string.</returns>
		public static string TokenRestrictionForSearch(int TokenID)
		{
			// A TokenID of 0 or less adds no filter. A positive value allows rows whose token is
			// null or equal at all four levels. For example, 5 gives " AND (Brands.TokenID is null
			// OR Brands.TokenID = 5) AND ..." for Catalogs, Products and StylesShapes, so the
			// search query must join all four tables.
			string strTokenRestriction = string.Empty;

			if (TokenID > 0)
			{
				string token = TokenID.ToString();

				strTokenRestriction = " AND (Brands.TokenID is null OR Brands.TokenID = " + token +
					") AND (Catalogs.TokenID is null OR Catalogs.TokenID = " + token +
					") AND (Products.TokenID is null OR Products.TokenID = " + token +
					") AND (StylesShapes.TokenID is null OR " +
					"StylesShapes.TokenID = " + token + ")";
			}

			return strTokenRestriction;
		}

		/// <summary>
		/// Token restriction for tree.
		/// </summary>
		/// <param name="TokenID">ID of the current token</param>
		/// <returns>SQL fragment to restrict tree items to only items for the current token ID.  This may return an empty string.</returns>
		public static string TokenRestrictionForTree(int TokenID)
		{
			string strTokenRestriction = string.Empty;

			if (TokenID > 0)
			{
				// The TokenID column is unqualified, so it binds to the table in the tree query's
				// FROM clause. For example, 5 gives " AND (TokenID is null OR TokenID = 5)".
				strTokenRestriction = " AND (TokenID is null OR TokenID = " + TokenID.ToString() + ")";
			}

			return strTokenRestriction;
		}
		#endregion

		#region Security

		/// <summary>
		/// Security restriction for part search.
		/// </summary>
		/// <param name="SecurityXML">XML from client that represents restrictions.</param>
		/// <returns>SQL fragment to restrict part search by security XML.  This may return an empty string.</returns>
		public static string SecurityRestrictionForSearch(string SecurityXML)
		{
			// Builds up to two independent NOT EXISTS filters, one for hidden window trees and one
			// for hidden windowsets. Each tests the TreeID of the joined Brands, Catalogs,
			// Products and StylesShapes rows. The IDs were parsed as integers before being
			// inlined, so the lists contain only digits.
			string strSecurityRestriction = string.Empty;

			// Empty or null XML gives no hidden IDs and therefore no filter. XML that is not
			// well-formed makes LoadXml throw XmlException.
			List<string> oHiddenTreeIDs = GetHiddenTreeIDs(SecurityXML);

			if (oHiddenTreeIDs.Count > 0)
			{
				strSecurityRestriction += " AND not exists (SELECT PartTreeID FROM WindowTreeToPartTree WHERE PartTreeID in (Brands.TreeID,Catalogs.TreeID,Products.TreeID,StylesShapes.TreeID) AND WindowTreeID in (";

				strSecurityRestriction += oHiddenTreeIDs[0];

				// Starting at index 1 after writing index 0 gives a comma-separated list. For
				// example, hidden IDs [3,8] produce "WindowTreeID in (3,8))".
				for (int x = 1; x < oHiddenTreeIDs.Count; x++)
				{
					strSecurityRestriction += "," + oHiddenTreeIDs[x];

				}

				strSecurityRestriction += "))";

			}

			List<string> oHiddenWindowsets = GetHiddenWindowsets(SecurityXML);

			if (oHiddenWindowsets.Count > 0)
			{
				strSecurityRestriction += " AND not exists (SELECT PartTreeID " + 
					"FROM WindowSetsToPartTree WHERE PartTreeID in (Brands.TreeID,Catalogs.TreeID,Products.TreeID,StylesShapes.TreeID) AND WSID in (";

				strSecurityRestriction += oHiddenWindowsets[0];

				for (int x = 1; x < oHiddenWindowsets.Count; x++)
				{
					strSecurityRestriction += "," + oHiddenWindowsets[x];

				}

				strSecurityRestriction += "))";

			}

			return strSecurityRestriction;
		}

		/// <summary>
		/// Security restriction for tree views.  Filters to only make accessible tree items visible and also to only allow you to
		/// navigate into accessable tree items.
		/// </summary>
		/// <param name="SecurityXML">XML from client that represents restrictions.</param>
		/// <returns>SQL fragment to restrict tree viewing by security XML.  This may return an empty string.</returns>
		public static string SecurityRestrictionForTree(string SecurityXML)
		{
			// Same two filters as the search variant, but each is correlated with the tree row's
			// own ID through "PartTreeID = ID". A node is hidden when it is mapped to any hidden
			// window tree or windowset.
			string strSecurityRestriction = string.Empty;

			List<string> oHiddenTreeIDs = GetHiddenTreeIDs(SecurityXML);

			if (oHiddenTreeIDs.Count > 0)
			{
				strSecurityRestriction += " AND not exists (SELECT PartTreeID FROM WindowTreeToPartTree WHERE PartTreeID = ID AND WindowTreeID in (";

				strSecurityRestriction += oHiddenTreeIDs[0];

				for (int x = 1; x < oHiddenTreeIDs.Count; x++)
				{
					strSecurityRestriction += "," + oHiddenTreeIDs[x];

				}

				strSecurityRestriction += "))";

			}

			List<string> oHiddenWindowsets = GetHiddenWindowsets(SecurityXML);

			if (oHiddenWindowsets.Count > 0)
			{
				strSecurityRestriction += " AND not exists (SELECT PartTreeID " +
					"FROM WindowSetsToPartTree WHERE PartTreeID = ID AND WSID in (";

				strSecurityRestriction += oHiddenWindowsets[0];

				for (int x = 1; x < oHiddenWindowsets.Count; x++)
				{
					strSecurityRestriction += "," + oHiddenWindowsets[x];

				}

				strSecurityRestriction += "))";

			}

			return strSecurityRestriction;
		}
		#endregion

		#region Brand

		/// <summary>
		/// Brand restriction for part search results.
		/// </summary>
		/// <param name="securityXML">XML from client that represents restrictions.</param>
		/// <param name="returnNoneIfNoBrandsAllowed">If the security XML represents no brand permissions, return no brandsanyway
		/// (if false, return all brands)</param>
		/// <param name="filterByPartBrandID">Filter to the following list of Part.BrandIDs if the security XML represents no brand permissions.
		/// This is meant to provide a brand restrictions for additional databases.</param>
		/// <param name="partBrandIDFilter">See above.</param>
		/// <param name="brandRestrictionForSearch">A SQL fragment used to restrict sql searches that join the Brands table.</param>
		/// <returns>SQL fragment used to restrict sql searches that don't join the Brands table.</returns>
		public static string BrandRestriction(string securityXML, bool returnNoneIfNoBrandsAllowed, bool filterByPartBrandID,
			List<int> partBrandIDFilter, out string brandRestrictionForSearch, List<int> customAllowedBrandIDs)
		{
			// Returns two forms of one brand set. The return value filters tree rows by brand
			// TreeID and is wrapped by GetFullTree inside its Type 3 clause.
			// brandRestrictionForSearch is a bare comma list that GetBasePartSearchWhereClause
			// wraps in "Parts.BrandID IN (...)". Both outputs are empty when no brand restriction
			// applies.
			string brandRestriction = string.Empty;
			brandRestrictionForSearch = string.Empty;

			List<int> oAllowedBrandIDs = GetAllowedBrands(securityXML, returnNoneIfNoBrandsAllowed, filterByPartBrandID, partBrandIDFilter);
			List<int> allowedBrands = null;

			// Null from both sources means no restriction. If only one source is non-null, that
			// source is used. If both are non-null, the result is their intersection in
			// customAllowedBrandIDs order. For example, [3,8] from security XML and custom [8,9]
			// give [8].
			if (oAllowedBrandIDs == null && customAllowedBrandIDs != null)
				allowedBrands = customAllowedBrandIDs;
			else if (oAllowedBrandIDs != null && customAllowedBrandIDs == null)
				allowedBrands = oAllowedBrandIDs;
			else if (oAllowedBrandIDs != null && customAllowedBrandIDs != null) { 
				allowedBrands = new List<int>();
				foreach (int brandId in customAllowedBrandIDs)
                {
					if (oAllowedBrandIDs.Contains(brandId))
						allowedBrands.Add(brandId);
                }
			}
			
			if (allowedBrands != null)
			{
				if (allowedBrands.Count > 0)
				{
					// For example, allowed brands [8,12] give " AND ID IN (SELECT B.TreeID FROM
					// Brands B WHERE B.ID IN (8,12))" and a search list of "8,12".
					brandRestriction += " AND ID IN (SELECT B.TreeID FROM Brands B WHERE B.ID IN (";

					brandRestriction += allowedBrands[0].ToString();
					brandRestrictionForSearch += allowedBrands[0].ToString();

					for (int x = 1; x < allowedBrands.Count; x++)
					{
						brandRestriction += "," + allowedBrands[x].ToString();
						brandRestrictionForSearch += "," + allowedBrands[x].ToString();
					}

					brandRestriction += "))";

				}

				else
				{
					// An empty allowed set produces conditions on the value -1. These match
					// nothing unless a row actually has ID -1, so every brand is forbidden rather
					// than every brand being allowed.
					brandRestrictionForSearch += "-1";
					brandRestriction += " AND ID=-1";
				}
			}

			return brandRestriction;
		}

		/// <summary>
		/// General restriction for the Tree Picker selections that embedded in the Web Part search queries.
		/// </summary>
		/// <returns>SQL fragment used to restrict searches that don't join the Brands table to only enabled Brand, Catalog, Product, and Style/Shape items.</returns>
		public static string TypeRestriction()
		{
			// Excludes Type 0 tree rows. The column is unqualified, so the calling query must have
			// exactly one Type column in scope.
			return " AND Type <> 0";
		}
		#endregion
		#endregion

		#region Private/Internal methods
		/// <summary>
		/// Reads the root's "Configurators" child and stops at the first child whose first
		/// attribute equals the fixed configurator name. From that child's "Windowsets" element, it
		/// reads each child's first attribute as an integer and skips values that do not parse. A
		/// matching configurator without Windowsets ends the search with an empty list.
		/// </summary>
		private static List<string> GetHiddenWindowsets(string sSecurityXML)
		{
			List<string> oHiddenWindowsets = new List<string>();
			if (sSecurityXML == null || sSecurityXML.Length == 0) return oHiddenWindowsets;

			XmlDocument doc = new XmlDocument();
			doc.LoadXml(sSecurityXML);

			//Check for Configurators element
			XmlNode Configurators = doc.DocumentElement.SelectSingleNode("Configurators");
			if (Configurators != null)
			{
				foreach (XmlNode ChildNode in Configurators.ChildNodes)
				{
					if (GetAttrValue(ChildNode, 0) == "ParadigmPlus")	//ParadigmPlus is the security anme for the parts view 
					{
						XmlNode Windowsets = ChildNode.SelectSingleNode("Windowsets");
						if (Windowsets == null) break;

						foreach (XmlNode WindowSetIDNode in Windowsets.ChildNodes)
						{
							int windowSetId;
							if (Int32.TryParse(GetAttrValue(WindowSetIDNode, 0), out windowSetId))
								oHiddenWindowsets.Add(windowSetId.ToString());
						}
						break;
					}
				}
			}
			return oHiddenWindowsets;
		}

		/// <summary>
		/// Same walk as GetHiddenWindowsets, but it reads the children of the "TreeID" element. A
		/// missing TreeID element under the matching configurator ends the search with no hidden
		/// IDs.
		/// </summary>
		private static List<string> GetHiddenTreeIDs(string sSecurityXML)
		{
			List<string> oHiddenTreeIDs = new List<string>();
			if (sSecurityXML == null || sSecurityXML.Length == 0) return oHiddenTreeIDs;

			XmlDocument doc = new XmlDocument();
			doc.LoadXml(sSecurityXML);

			//Check for Configurators element
			XmlNode Configurators = doc.DocumentElement.SelectSingleNode("Configurators");
			if (Configurators != null)
			{
				foreach (XmlNode ChildNode in Configurators.ChildNodes)
				{
					if (GetAttrValue(ChildNode, 0) == "ParadigmPlus")	//ParadigmPlus is the Security name for both the parts view and the windowset editor
					{
						XmlNode TreeIDNodes = ChildNode.SelectSingleNode("TreeID");
						if (TreeIDNodes == null) break;

						foreach (XmlNode TreeIDNode in TreeIDNodes.ChildNodes)
						{
							int treeId;
							if (Int32.TryParse(GetAttrValue(TreeIDNode, 0), out treeId))
								oHiddenTreeIDs.Add(treeId.ToString());
						}
						break;
					}
				}
			}
			return oHiddenTreeIDs;
		}

		/// <summary>
		/// Returns null when no brand restriction applies. Otherwise it returns a list, where an
		/// empty list means no brand is allowed. Filtering with a null or empty filter list gives
		/// an empty list at once. A Brands element gives its brand IDs, intersected with the filter
		/// list when filtering is on. No Brands element and no returnNone flag gives a copy of the
		/// filter list when filtering, or null otherwise. For example, filter [2,5] with XML brands
		/// [5,7] gives [5].
		/// </summary>
		private static List<int> GetAllowedBrands(string securityXML, bool returnNoneIfNoBrandsAllowed, bool filterByPartBrandID, List<int> partBrandIDFilterList)
		{ 
			List<int> allowedBrands = new List<int>();

			// this means forbid all queries because no brands should be found
			if (filterByPartBrandID)
			{ 
				// if the list to filter is null or empty and we want to filter by that, return an empty list 
				// so all queries will be forbidden by adding "AND ID=-1" to queries later on 
				if (partBrandIDFilterList == null || partBrandIDFilterList.Count == 0)
				{ 
					return allowedBrands;
				}
			}

			bool brandsFound = false;
			if (!String.IsNullOrEmpty(securityXML))
			{
				XmlDocument doc = new XmlDocument();
				doc.LoadXml(securityXML);

				//Check for Configurators element
				XmlNode Configurators = doc.DocumentElement.SelectSingleNode("Configurators");
				if (Configurators != null)
				{
					foreach (XmlNode ChildNode in Configurators.ChildNodes)
					{
						if (GetAttrValue(ChildNode, 0) == "ParadigmPlusParts")	// ParadigmPlusParts is the security for the Parts View RSP
						{
							XmlNode Brands = ChildNode.SelectSingleNode("Brands");
							if (Brands == null)
							{
								break;
							}
							brandsFound = true;
							foreach (var oBrands in Brands.ChildNodes)
							{
								int oBrandId;
								// Brand IDs come from each child's inner text, not from an
								// attribute as with tree and windowset IDs. Whitespace text nodes
								// and non-numeric entries fail TryParse and are skipped.
								if (Int32.TryParse(((XmlNode)oBrands).InnerText.ToString(), out oBrandId))
								{
									// if filterByPartBrandID and the list is not null, filter the brands, 
									// by the brands in the given list. If not in the given list, don't add 
									// to the allowed brands list.
									if (filterByPartBrandID && partBrandIDFilterList != null && partBrandIDFilterList.Contains(oBrandId))
									{ 
										allowedBrands.Add(oBrandId);
									}

									// this just means that the passed in list should be ignored for filtering
									else if (!filterByPartBrandID)
									{ 
										allowedBrands.Add(oBrandId);
									}
								}
							}
							break;
						}
					}
				}
			}

			// brandsFound is set whenever the Brands element exists, even if it is empty. An empty
			// Brands element therefore yields an empty list, which forbids every brand, instead of
			// falling back to null or the filter list.
			if (allowedBrands.Count == 0 && !brandsFound && !returnNoneIfNoBrandsAllowed)
			{
				if (filterByPartBrandID)
				{ 
					allowedBrands.AddRange(partBrandIDFilterList);
				}

				// no brand permissions were found, so return null: no brand restriction is applied
				else
				{ 
					allowedBrands = null;
				}
			}
			return allowedBrands;
		}

		/// <summary>
		/// Looks up an attribute by position, not by name. A missing attribute returns "", which
		/// never equals a configurator name and fails integer parsing, so such nodes are skipped.
		/// </summary>
		private static string GetAttrValue(XmlNode node, int Count)
		{
			XmlNamedNodeMap nodeAttrb = node.Attributes;

			if (nodeAttrb != null && nodeAttrb.Count > Count)
			{
				return nodeAttrb.Item(Count).Value;
			}
			else
			{
				return "";
			}
		}
	
		/// <summary>
		/// Reads the reader's current row without advancing it, so the caller must call Read first.
		/// Every named column must be present in the result or the indexer throws. Null columns
		/// leave the matching property at its default.
		/// </summary>
		public static PartSearchResult LoadPartSearchData(DbDataReader reader, int additionalDatabaseID)
		{
			PartSearchResult Part = new PartSearchResult(additionalDatabaseID);
			Part.ID = Convert.ToInt32(reader["ID"]);

			if (reader["PartNumber"] != System.DBNull.Value)
			{
				Part.PartNumber = Convert.ToString(reader["PartNumber"]);
			}
			if (reader["PartExtendedDescription"] != System.DBNull.Value)
			{
				Part.Description = Convert.ToString(reader["PartExtendedDescription"]);
			}
			if (reader["BrandName"] != System.DBNull.Value)
			{
				Part.Brand = Convert.ToString(reader["BrandName"]);
			}

			if (reader["CatalogName"] != System.DBNull.Value)
			{
				Part.Catalog = Convert.ToString(reader["CatalogName"]);
			}

			if (reader["ProductName"] != System.DBNull.Value)
			{
				Part.Product = Convert.ToString(reader["ProductName"]);
			}

			if (reader["StyleShapeName"] != System.DBNull.Value)
			{
				Part.StyleShape = Convert.ToString(reader["StyleShapeName"]);
			}

			if (reader["AvailableDate"] != System.DBNull.Value)
			{
				Part.AvailableDate = Convert.ToDateTime(reader["AvailableDate"]);
			}

			if (reader["EndMfgDate"] != System.DBNull.Value )
			{ 
				Part.EndManufactureDate = Convert.ToDateTime(reader["EndMfgDate"]);
			}

			if (reader["ObsoleteDate"] != System.DBNull.Value)
			{
				Part.ObsoleteDate = Convert.ToDateTime(reader["ObsoleteDate"]);
			}

			if (reader["Stock"] != System.DBNull.Value)
			{
				Part.Stock = Convert.ToBoolean(reader["Stock"]);
			}

			return Part;
		}

		/// <summary>
		/// Each non-empty option adds one " AND" condition. For parameterized conditions, the value
		/// goes into parameterValues for the caller to bind under the same name. The full-text
		/// description path writes its condition from SQLHelper directly and adds no parameter. The
		/// date filters let rows with a null date pass.
		/// </summary>
		public static string BuildPartSearchOptionsWhereClause(PartSearchOptions options, out Dictionary<string, object> parameterValues)
		{
			parameterValues = new Dictionary<string, object>();
			string partSearchString = string.Empty;

			partSearchString += AndString("Brands.BrandName", options.Brand, "@BrandName", ref parameterValues);
			partSearchString += AndString("Catalogs.CatalogName", options.Catalog, "@CatalogName", ref parameterValues);
			partSearchString += AndString("Products.ProductName", options.Product, "@ProductName", ref parameterValues);
			partSearchString += AndString("StylesShapes.StyleShapeName", options.StyleShape, "@StyleShapeName", ref parameterValues);
			partSearchString += AndString("Parts.PartNumber", options.PartNumber, "@PartNumber", ref parameterValues);

			if (options.FullTextSearch)
			{
				partSearchString += " AND " + ZALDETIA.CommonLibrary.SQLHelper.MakeSQLStatementForFullTextWildCardSearch(options.Description,
					"Parts.PartExtendedDescription");
			}
			else
			{
				partSearchString += AndString("Parts.PartExtendedDescription", options.Description, "@Description", ref parameterValues);
			}

			partSearchString += AndDate("Parts.AvailableDate", options.AvailableDate, "@AvailableDate", true, ref parameterValues);
			partSearchString += AndDate("Parts.EndMfgDate", options.EndMfgDate, "@EndMfgDate", false, ref parameterValues);
			partSearchString += AndDate("Parts.ObsoleteDate", options.ObsoleteDate, "@ObsoleteDate", false, ref parameterValues);

			return partSearchString;
		}

		/// <summary>
		/// Adds the value, transformed by SQLHelper, under the given parameter name. The operator
		/// is LIKE or = as SQLHelper.NeedsLikeClause decides for the raw value. Dictionary.Add
		/// throws on a repeated name, which is why each column uses its own parameter.
		/// </summary>
		private static string AndString(string column, string value, string parameter, ref Dictionary<string, object> parameterValues)
		{
			if (!string.IsNullOrEmpty(value))
			{
				parameterValues.Add(parameter, ZALDETIA.CommonLibrary.SQLHelper.MakeSQLStatementForWildCardSearch(value));
				return " AND " + column + (ZALDETIA.CommonLibrary.SQLHelper.NeedsLikeClause(value) ? " LIKE " : " = ") + parameter;
			}
			return string.Empty;
		}

		private static string AndDate(string column, DateTime? value, string parameter, bool before, ref Dictionary<string, object> parameterValues)
		{
			if (value != null)
			{
				parameterValues.Add(parameter, value.Value);
				return " AND (" + column + (before ? " <= " : " >= ") + parameter + " OR " + column + " IS NULL)";
			}
			return string.Empty;
		}

		/// <summary>
		/// Always replaces part.ParentTreeNodes with a new list, which stays empty if either input
		/// is null. For each tree parent, it adds the first node whose ID matches. Matching uses ID
		/// only, so with nodes from several databases the first node with that ID wins. Unmatched
		/// parents are skipped.
		/// </summary>
		public static void BuildPartParentTreeNodes(Part part, List<ListTreeParent> treeParents, List<PartTreeNode> allTreeNodes)
		{
			part.ParentTreeNodes = new List<PartTreeNode>();

			if (treeParents != null && allTreeNodes != null)
			{
				treeParents.ForEach(oTreeParent =>
				{
					if (allTreeNodes.FirstOrDefault(oTreeNode => (oTreeNode.ID == oTreeParent.TreeID)) != null)
					{
						part.ParentTreeNodes.Add(allTreeNodes.FirstOrDefault(oTreeNode => (oTreeNode.ID == oTreeParent.TreeID)));
					}
				});
			}
		}

		/// <summary>
		/// Builds the common WHERE fragments for part search, each starting with " AND". The
		/// fragments keep active parts that are available before now and not yet obsolete. They
		/// then add the dealer, token, security, brand and client-group filters. The token filter
		/// is applied only when the schema has TokensAndTags.
		/// </summary>
		public static StringBuilder GetBasePartSearchWhereClause(bool partsOnlyDealer, int tokenId, bool useTokenFiltering,
			string securityRestrictionForSearch, string brandRestrictionForSearch, PartsDatabaseInfo dbInfo)
		{
			StringBuilder selectWhereClause = new StringBuilder();

			// The false literal is 0 on SQL Server and false on OleDb. Both comparisons with "now"
			// are strict, so a part whose AvailableDate equals the current time is excluded.
			selectWhereClause.AppendLine(" AND Parts.PartStatus = " + GetBooleanValueForQuery(dbInfo.DataProviderType, false));
			selectWhereClause.AppendLine(" AND (Parts.AvailableDate < " + GetCurrentDateValueForQuery(dbInfo.DataProviderType) +
				" OR Parts.AvailableDate IS NULL) AND (Parts.ObsoleteDate > " +
				GetCurrentDateValueForQuery(dbInfo.DataProviderType) + " OR Parts.ObsoleteDate IS NULL) ");

			if (partsOnlyDealer)
				selectWhereClause.AppendLine(" AND Parts.AvailableForPartsOnlyDealer = " + GetBooleanValueForQuery(dbInfo.DataProviderType, true));

			if (useTokenFiltering && dbInfo.HasSchema(PartSchemaVersion.TokensAndTags))
				selectWhereClause.AppendLine(TokenRestrictionForSearch(tokenId));

			// Uses Append rather than AppendLine because the security fragment is used as given
			// and may be empty.
			selectWhereClause.Append(securityRestrictionForSearch);

            if (!String.IsNullOrEmpty(brandRestrictionForSearch))
                selectWhereClause.AppendLine(" AND Parts.BrandID IN (" + brandRestrictionForSearch + ")");

			if (dbInfo.HasSchema(PartSchemaVersion.PartClientGroups))
			{
				LoadBrandsExcludedByClientGroup(dbInfo);

				if (dbInfo.BrandExclusionsForClientGrouping != null && dbInfo.BrandExclusionsForClientGrouping.Count > 0)
				{
					selectWhereClause.AppendLine(" AND Parts.BrandID NOT IN " +
							"(" + String.Join(",", dbInfo.BrandExclusionsForClientGrouping) +
							")");
				}
			}

			return selectWhereClause;
		}



		/// <summary>
		/// Renders a boolean literal for the query text. With no provider type it gives 1 or 0.
		/// With JetOleDb (a local Access database) it gives the words true or false. Any other provider throws, so callers
		/// must only pass a provider type this switch handles.
		/// </summary>
		private static string GetBooleanValueForQuery(DataProviderType? providerType, bool value)
		{
			// GetFullTree and GetBasePartSearchWhereClause call this for every database. A
			// provider outside these two cases therefore fails the whole call, not just one
			// database.
			if (!providerType.HasValue)
				return (value) ? "1" : "0";

			switch (providerType.Value)
			{
				case DataProviderType.OleDb:
					return (value) ? "true" : "false";

				default:
					throw new NotSupportedException();
			}
		}

		/// <summary>
		/// Renders "now" for the query text, following the same provider rules as
		/// GetBooleanValueForQuery: GetDate() with no provider type, Now() with JetOleDb, and an
		/// exception otherwise.
		/// </summary>
		private static string GetCurrentDateValueForQuery(DataProviderType? providerType)
		{
			if (!providerType.HasValue)
				return "GetDate()";

			switch (providerType.Value)
			{
				case DataProviderType.OleDb:
					return "Now()";

				default:
					throw new NotSupportedException();
			}
		}

		/// <summary>
		/// Loads the exclusions at most once per PartsDatabaseInfo. The loaded flag is set only
		/// after the query returns, so a failed query is retried on the next call. With a null
		/// ClientInfo or an older schema, nothing is loaded, the flag stays false and the cached
		/// value is left unchanged.
		/// </summary>
		public static void LoadBrandsExcludedByClientGroup(PartsDatabaseInfo partsDatabaseInfo)
		{
			if (partsDatabaseInfo.ClientInfo != null && partsDatabaseInfo.HasSchema(PartSchemaVersion.PartClientGroups) &&
				!partsDatabaseInfo.LoadedBrandExclusionForClientGrouping)
			{
				var oBrandExclusions = ExecuteWithRetry(partsDatabaseInfo, conn =>
				{
					using (var selectCommand = conn.CreateCommand())
					{
						return GetBrandsExcludedByClientGroup(selectCommand, partsDatabaseInfo);
					}
				});
				partsDatabaseInfo.BrandExclusionsForClientGrouping = oBrandExclusions;
				partsDatabaseInfo.LoadedBrandExclusionForClientGrouping = true;
			}
		}

		/// <summary>
		/// Runs a database callback with an open connection. With no provider type, the connection
		/// string goes to the SqlServerRetry policy, which owns the connection and retries. With
		/// JetOleDb, a single OleDbConnection is opened and disposed here, without retry. Any
		/// other provider throws NotSupportedException.
		/// </summary>
		private static TResult ExecuteWithRetry<TResult>(PartsDatabaseInfo partsDatabaseInfo, Func<DbConnection, TResult> process)
		{
			// On the SQL Server path the retry policy may run the callback more than once.
			// Callbacks must therefore build their result afresh on each run. No callback is
			// registered for retry errors.
			if (!partsDatabaseInfo.DataProviderType.HasValue)
			{
				// sync server: hard-coded to MSSQL
				var retry = new SqlServerRetry(partsDatabaseInfo.DatabaseConnectionString, (Action<RetryError>)null);
				return retry.ExecuteWithRetry<TResult>(process);
			}

			switch (partsDatabaseInfo.DataProviderType.Value)
			{
				case DataProviderType.OleDb:
					// client: connection would have been created by ZALDETIA.CommonLibrary.DataAccess
					using (var conn = new OleDbConnection(partsDatabaseInfo.DatabaseConnectionString))
					{
						// The OleDb connection is opened before the callback and disposed when the
						// callback returns or throws. The result must not depend on the connection
						// afterwards, for example by holding an open reader.
						conn.Open();
						return process(conn);
					}

				default:
					throw new NotSupportedException();
			}
		}

		/// <summary>
		/// A null value is always sent as DBNull. With emptyMeansNull, exactly "" is also sent as
		/// DBNull, while whitespace is sent unchanged. The size, 50 where used here, is set on the
		/// parameter.
		/// </summary>
		public static void AddParameterAnsiString(IDbCommand cmd, string name, string value, int size, bool emptyMeansNull)
		{
			var param = cmd.CreateParameter();
			param.ParameterName = name;
			param.DbType = DbType.AnsiString;
			param.Size = size;
			if (emptyMeansNull && value == string.Empty)
				value = null;
			param.Value = value == null ? (object)DBNull.Value : value;
			cmd.Parameters.Add(param);
		}

		/// <summary>
		/// OleDb receives the Guid as its hyphenated text form in a fixed-length string parameter
		/// of size 38. Every other case, including no provider type, sends a native Guid parameter.
		/// </summary>
		public static void AddParameterGuid(IDbCommand cmd, string name, Guid value, DataProviderType? providerType)
		{
			var param = cmd.CreateParameter();
			param.ParameterName = name;
			if (providerType.HasValue && providerType.Value == DataProviderType.OleDb)
			{
				param.DbType = DbType.StringFixedLength;
				param.Size = 38;
				param.Value = value.ToString();
			}
			else
			{
				param.DbType = DbType.Guid;
				param.Value = value;
			}
			cmd.Parameters.Add(param);
		}
		#endregion

		#region private/internal helpers  for Discount & Client
		/// <summary>
		/// Returns the Discounts of the first database whose AdditionalDatabaseID matches, or null
		/// when none matches.
		/// </summary>
		public static DiscountInfoList GetDiscounts(int additionalDatabaseId, IEnumerable<PartsDatabaseInfo> dbInfos)
		{
			foreach (var dbInfo in dbInfos)
			{
				if (dbInfo.AdditionalDatabaseID == additionalDatabaseId)
				{
					return dbInfo.Discounts;
				}
			}
			return null;
		}

		/// <summary>
		/// Returns the ClientInfo of the first matching database. When no database matches, it
		/// returns a new empty ClientInfo rather than null.
		/// </summary>
		public static ClientInfo GetClient(int additionalDatabaseId, IEnumerable<PartsDatabaseInfo> dbInfos)
		{
			foreach (var dbInfo in dbInfos)
			{
				if (dbInfo.AdditionalDatabaseID == additionalDatabaseId)
				{
					return dbInfo.ClientInfo;
				}
			}
			return new ClientInfo();
		}
		#endregion
	}
}
