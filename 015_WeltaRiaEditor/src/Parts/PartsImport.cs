/*
 * Imports parts from a CSV file with a header row and writes them and their node-string hierarchy
 * to SQL Server in one transaction. Import parses the file into an XmlDocument, turns each row
 * into a Part, checks its discount code against its brand, assigns new IDs and saves it,
 * collecting the parts that carry a node string. If every row passed,
 * ImportNodeStringNodeTableFromPartNodeStrings merges those pipe-separated paths into the existing
 * NodeStringNode tree and saves the new nodes, then PartTreeBuilder rebuilds the part tree in the
 * same transaction. Any failure rolls everything back and rethrows, leaving row errors in
 * ErrorMessages. Progress goes out through ProgressTick in two stages unless silent mode is on.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using ZALDETIA.CommonLibrary;
using System.Xml;
using SharedExternal;

namespace WeltaRiaEditor.Parts {
    public class PartsImport {

        /// <summary>
        /// The handler receives the rows or tree steps completed so far, the total, and which stage
        /// is running.
        /// </summary>
        public delegate void ProgressTickHandler(int Completed, int Total, ImportProgressStage Stage);
        /// <summary>
        /// Import raises this directly whenever silentMode is false, so a handler has to be
        /// attached before such an import.
        /// </summary>
        public event ProgressTickHandler ProgressTick;

        /// <summary>
        /// Replaced by a fresh list each time Import reaches its transaction. The row loop stops at
        /// the first failing row, so the list holds at most one message, and it is left in place
        /// when Import throws.
        /// </summary>
        public List<string> ErrorMessages {
            get {
                return m_ErrorMessages;
            }
        }

        /// <summary>
        /// Every command in this class runs on this connection and is enlisted in the import
        /// transaction, so the connection must already be open when Import begins that transaction.
        /// </summary>
        private SqlConnection m_SQLConn;
        private List<string> m_ErrorMessages;
        /// <summary>
        /// When true, no ProgressTick events are raised and the tree builder's progress is not
        /// forwarded.
        /// </summary>
        private bool m_bSilentMode;
        /// <summary>
        /// Passed only to each part's discount code validation.
        /// </summary>
        private string m_sCenterPointConnectionString;

        public PartsImport(SqlConnection conn, bool silentMode, string centerPointConnString ) {
            m_SQLConn = conn;
            m_bSilentMode = silentMode;
            m_sCenterPointConnectionString = centerPointConnString;

        }

        /// <summary>
        /// The rows are all-or-nothing: any load, validation or save failure leaves no part
        /// written.
        /// </summary>
        public void Import(string FileName) {
            List<Part> Parts = new List<Part>();

            // The whole file is parsed before the transaction opens, so a malformed file fails
            // before any database work.
            using (XmlCsvReader xmlReader = new XmlCsvReader(
                new Uri(FileName),
                new NameTable()
                )) {
                xmlReader.FirstRowHasColumnNames = true;
                xmlReader.ForceColumnsToUpperCase = true;
                XmlDocument doc = new XmlDocument();
                doc.Load(xmlReader);

                // Loaded once, before the transaction begins, and reused by every row's discount
                // code check.
                Dictionary<int, int> dictPKIDToBrandID = ClassLibrary.GetPKBrandsToBrands( m_SQLConn );

                // This ReadCommitted transaction spans the part saves, the node-string saves and
                // the tree rebuild, so they commit or roll back together.
                using (SqlTransaction tx = m_SQLConn.BeginTransaction(IsolationLevel.ReadCommitted, "ImportPartsTransaction")) {
                    try {
                        //instantiate counters
                        int i = 1;
                        // rowCount is the total reported as progress, i numbers rows from 1 for
                        // error messages, and j counts the rows processed for progress.
                        int rowCount = doc.DocumentElement.ChildNodes.Count;
                        int j = 0;
                        string errorMessage = String.Empty;
                        
                        // init error message storage
                        m_ErrorMessages = new List<string>();

                        if (!m_bSilentMode) {
                            ProgressTick(0, rowCount, ImportProgressStage.StoringParts);
                        }

                        // init the part ID counter
                        int iPartID = Part.GetMaxID(m_SQLConn, tx, "Parts") + 1;

                        // loop through nodes - getting the XmlNode object
                        foreach (XmlNode node in doc.DocumentElement.ChildNodes) {
                            // create new part
                            Part part = new Part();

                            // A row that fails to load stops the import at that row, later rows
                            // are not read, and the non-empty error list triggers the rollback
                            // below.
                            if (!part.LoadFromImportXML(node, out errorMessage)) {
                                m_ErrorMessages.Add(
                                    "Errors for row " + i.ToString() + ":" + errorMessage
                                );
                                break;
                            }

                            // if we have a discount code id in the node string
                            // check that the discount code is associated with 
                            // the brand also in the node string
                            if (
                                !string.IsNullOrEmpty(part.DiscountCodeName) && 
                                !part.DiscountCodeIsValidForBrand(m_sCenterPointConnectionString ,dictPKIDToBrandID, out errorMessage)
                                ) {
                                // The brand check runs only when a discount code name is present,
                                // and a failure stops at this row just as a load error does.
                                m_ErrorMessages.Add(
                                    "Errors for row " + i.ToString() + ": " + errorMessage
                                );
                                break;
                            }

                            //after everything is validated_add the part
                            if (m_ErrorMessages.Count == 0) {
                                // if the part ID is not already known
                                if (part.ID < 1) {
                                    // New IDs continue from the highest existing ID in Parts, read
                                    // inside the transaction: with a maximum of 41, the first new
                                    // part gets 42 and the next 43. Rows that already carry an ID
                                    // of 1 or more keep it.
                                    part.ID = iPartID++;
                                }
                                // The brand is resolved before the part is saved, and both steps
                                // run inside the transaction.
                                part.CreateOrLoadBrand(m_SQLConn, tx);
                                part.SaveToDatabase(m_SQLConn, tx);
                                // Every valid part is saved, but only parts with a node string are
                                // kept for the node-string pass.
                                if (!string.IsNullOrEmpty(part.NodeString)) {
                                    Parts.Add(part);
                                }
                            }

                            //progress bar
                            if (!m_bSilentMode) {
                                // The pre-increment reports 1 after the first row, so the last
                                // tick equals rowCount when no row fails.
                                ProgressTick(++j, rowCount, ImportProgressStage.StoringParts);
                            }

                            //row counter
                            i++;
                        }

                        // if we had no errors
                        if (m_ErrorMessages.Count == 0) {

                            // add the node string nodes
                            ImportNodeStringNodeTableFromPartNodeStrings(Parts, tx);

                            //Rebuild the part tree
                            PartTreeBuilder builder = new PartTreeBuilder(m_SQLConn, tx, true);
                            if (!m_bSilentMode) {
                                // The builder's progress is forwarded as the BuildingTree stage
                                // only when not silent.
                                builder.ProgressTick += new PartTreeBuilder.ProgressTickHandler(builder_ProgressTick);
                            }
                            // The builder was given the same transaction, so the rebuild runs with
                            // the parts and nodes written above still uncommitted.
                            builder.RebuildTree();
                        }
                        else {
                            // Thrown only to reach the catch and roll back; the row error is
                            // carried in ErrorMessages, not in the exception.
                            throw new ApplicationException();
                        }
                        tx.Commit();
                    }
                    catch {
                        try {
                            // Rollback errors are swallowed so that the bare throw rethrows the
                            // original exception.
                            tx.Rollback();
                        }
                        catch { }
                        throw;
                    }
                }
            }
        }

        /// <summary>
        /// Merges the parts' pipe-separated node strings into the existing NodeStringNode hierarchy
        /// and inserts only the nodes that are new. Existing nodes are loaded into trees grouped by
        /// master entity kind and ID. Paths are then matched or added segment by segment, and
        /// finally every tree is walked and saved.
        /// </summary>
        private void ImportNodeStringNodeTableFromPartNodeStrings(List<Part> Parts, SqlTransaction Trans) {
            // Keyed by kind and then by master entity ID, each entry holds that entity's top-level
            // nodes.
            Dictionary<PartTreeType, Dictionary<int, NodeStringNodeList>> dictMasterEntityItems = new Dictionary<PartTreeType, Dictionary<int, NodeStringNodeList>>();
            dictMasterEntityItems.Add(PartTreeType.Brand, new Dictionary<int, NodeStringNodeList>());
            dictMasterEntityItems.Add(PartTreeType.Catalog, new Dictionary<int, NodeStringNodeList>());
            dictMasterEntityItems.Add(PartTreeType.Product, new Dictionary<int, NodeStringNodeList>());
            dictMasterEntityItems.Add(PartTreeType.StyleShape, new Dictionary<int, NodeStringNodeList>());

            // Every loaded or attached node is indexed by its ID here so that children can find
            // their parent.
            Dictionary<int, NodeStringNode> dictNodeStringNodes = new Dictionary<int, NodeStringNode>();
            {
                // first enter the top level root items
                using (SqlCommand cmd = new SqlCommand("SELECT NodeStringNodeID, NodeStringName, NodeStringBrandID, NodeStringCatalogID, NodeStringProductID, NodeStringStyleShapeID FROM NodeStringNode WHERE (NodeStringBrandID IS NOT NULL AND NodeStringBrandID > 0) OR (NodeStringCatalogID IS NOT NULL AND NodeStringCatalogID > 0) OR (NodeStringProductID IS NOT NULL AND NodeStringProductID > 0) OR (NodeStringStyleShapeID IS NOT NULL AND NodeStringStyleShapeID > 0)", m_SQLConn, Trans))
                using (SqlDataReader dr = cmd.ExecuteReader()) {
                    while (dr.Read()) {
                        NodeStringNodeList lstTopLevelNodes = null;
                        PartTreeType type = PartTreeType.FreeForm;
                        // The kind comes from the first non-null column in the order Brand,
                        // Catalog, Product, StyleShape, with StyleShape as the fallback. For
                        // example, a row with BrandID NULL and CatalogID 7 is filed under Catalog
                        // key 7 with CatalogID set to 7.
                        object objMasterEntityID = dr["NodeStringBrandID"];
                        if (objMasterEntityID != null && objMasterEntityID != DBNull.Value) {
                            type = PartTreeType.Brand;
                        }
                        else {
                            objMasterEntityID = dr["NodeStringCatalogID"];
                            if (objMasterEntityID != null && objMasterEntityID != DBNull.Value) {
                                type = PartTreeType.Catalog;
                            }
                            else {
                                objMasterEntityID = dr["NodeStringProductID"];
                                if (objMasterEntityID != null && objMasterEntityID != DBNull.Value) {
                                    type = PartTreeType.Product;
                                }
                                else {
                                    objMasterEntityID = dr["NodeStringStyleShapeID"];
                                    type = PartTreeType.StyleShape;
                                }
                            }
                        }

                        Dictionary<int, NodeStringNodeList> dictionary = dictMasterEntityItems[type];
                        int masterEntityID = Convert.ToInt32(objMasterEntityID);
                        if (!dictionary.TryGetValue(masterEntityID, out lstTopLevelNodes)) {
                            lstTopLevelNodes = new NodeStringNodeList();
                            dictionary[masterEntityID] = lstTopLevelNodes;
                        }
                        int nodeID = Convert.ToInt32(dr["NodeStringNodeID"]);

                        NodeStringNode node = new NodeStringNode(dr["NodeStringName"].ToString(), nodeID);
                        switch (type) {
                            case PartTreeType.Brand:
                                node.BrandID = masterEntityID;
                                break;
                            case PartTreeType.Catalog:
                                node.CatalogID = masterEntityID;
                                break;
                            case PartTreeType.Product:
                                node.ProductID = masterEntityID;
                                break;
                            case PartTreeType.StyleShape:
                                node.StyleShapeID = masterEntityID;
                                break;
                        }
                        // Top-level nodes are indexed by ID as well as listed under their entity,
                        // so the child pass can attach to them.
                        dictNodeStringNodes[nodeID] = node;
                        lstTopLevelNodes.Add(node);
                    }
                }
            }

            // now handle the children
            // keep looping until we have exhausted new children to add
            List<NodeStringNode> nodesWithParent = new List<NodeStringNode>();
            // Child rows have no master entity and a positive parent. They are read into a flat
            // list and attached in the passes below.
            using (SqlCommand cmd = new SqlCommand("SELECT NodeStringNodeID, NodeStringName, NodeStringParentID FROM NodeStringNode WHERE (NodeStringBrandID IS NULL OR NodeStringBrandID <= 0) AND (NodeStringCatalogID IS NULL OR NodeStringCatalogID <= 0) AND (NodeStringProductID IS NULL OR NodeStringProductID <= 0) AND (NodeStringStyleShapeID IS NULL OR NodeStringStyleShapeID <= 0) AND NodeStringParentID IS NOT NULL AND NodeStringParentID > 0", m_SQLConn, Trans))
            using (SqlDataReader dr = cmd.ExecuteReader()) {
                while (dr.Read()) {
                    int nodeID = Convert.ToInt32(dr["NodeStringNodeID"]);
                    NodeStringNode node = new NodeStringNode(dr["NodeStringName"].ToString(), nodeID);
                    node.ParentID = Convert.ToInt32(dr["NodeStringParentID"]);
                    nodesWithParent.Add(node);
                }
            }
            // Each pass attaches the nodes whose parent is already indexed and then indexes them,
            // so deeper levels attach on later passes. For example, with A at top level, B under A
            // and C under B, read in the order C then B, the first pass attaches B and the second
            // attaches C.
            while (nodesWithParent.Count > 0) {
                NodeStringNodeList nodesWithParentAdded = new NodeStringNodeList();
                foreach (NodeStringNode curNode in nodesWithParent) {
                    NodeStringNode tmpNode;
                    if (dictNodeStringNodes.TryGetValue(curNode.ParentID, out tmpNode)) {
                        tmpNode.Children.Add(curNode);
                        dictNodeStringNodes[curNode.NodeStringNodeID] = curNode;
                        nodesWithParentAdded.Add(curNode);
                    }
                }
                if (nodesWithParentAdded.Count > 0) {
                    foreach (NodeStringNode curNode in nodesWithParentAdded) {
                        nodesWithParent.Remove(curNode);
                    }
                }
                else {
                    // A pass that attaches nothing ends the loop, and nodes whose parent never
                    // appears are dropped from every tree.
                    nodesWithParent.Clear();
                }
            }


            // iterate thru each mapping and push to DB
            foreach (Part curPart in Parts) {
                if (!string.IsNullOrEmpty(curPart.NodeString)) {
                    PartTreeType type = PartTreeType.FreeForm;
                    int masterEntityID;
                    // The most specific master entity wins, from StyleShape first down to Brand,
                    // and -1 means unset. A part with none of them set is skipped.
                    if (curPart.StyleShapeID != -1) {
                        type = PartTreeType.StyleShape;
                        masterEntityID = curPart.StyleShapeID;
                    }
                    else if (curPart.ProductID != -1) {
                        type = PartTreeType.Product;
                        masterEntityID = curPart.ProductID;
                    }
                    else if (curPart.CatalogID != -1) {
                        type = PartTreeType.Catalog;
                        masterEntityID = curPart.CatalogID;
                    }
                    else if (curPart.BrandID != -1) {
                        type = PartTreeType.Brand;
                        masterEntityID = curPart.BrandID;
                    }
                    else {
                        continue;
                    }
                    Dictionary<int, NodeStringNodeList> dictionary = dictMasterEntityItems[type];
                    NodeStringNodeList lstTopLevelNodeStringNodes;
                    if (!dictionary.TryGetValue(masterEntityID, out lstTopLevelNodeStringNodes)) {
                        lstTopLevelNodeStringNodes = new NodeStringNodeList();
                        dictionary[masterEntityID] = lstTopLevelNodeStringNodes;
                    }
                    // Each segment is one level: "A|B|C" finds or adds A under the entity, B under
                    // A and C under B, so parts sharing a prefix share those nodes.
                    string[] splitNodes = curPart.NodeString.Split('|');
                    NodeStringNode lastNode = null;
                    for (int i = 0; i < splitNodes.Length; i++) {
                        string nodeString = splitNodes[i];
                        if (i == 0) {
                            //create new dummy if no such existing entity
                            lastNode = lstTopLevelNodeStringNodes.FindOrAddTopLevelNodeStringNode(nodeString, type, masterEntityID);
                        }
                        else {
                            //look for an already existing node
                            //if not there, create with proper parentid
                            lastNode = lastNode.Children.FindOrAddSubNodeStringNode(nodeString, lastNode);
                        }
                    }
                }
            }
            // Saves each tree starting from its top-level nodes, across all four kinds.
            foreach(Dictionary<int, NodeStringNodeList> dictItem in dictMasterEntityItems.Values) {
                foreach(NodeStringNodeList nodeStringNodes in dictItem.Values) {
                    foreach (NodeStringNode curNode in nodeStringNodes) {
                        SaveNodeStringNode(curNode, Trans);
                    }
                }
            }
        }

        /// <summary>
        /// Writes the node if it is new, then recurses into every child, so new nodes beneath
        /// existing ones are saved too. Existing nodes are not rewritten.
        /// </summary>
        private void SaveNodeStringNode(NodeStringNode item, SqlTransaction Trans) {
            // -1 marks a node not yet in the database, while loaded nodes carry their stored ID.
            if (item.NodeStringNodeID == -1) {
                using (SqlCommand cmd = new SqlCommand(item.BuildInsertStatement(true), m_SQLConn, Trans)) {
                    // The insert's scalar result is parsed as the new ID and handed to the
                    // children before they are saved, which is why parents are written before
                    // their children. If the result is null or not an integer, or the node has no
                    // children, no parent ID is pushed down.
                    object objResult = cmd.ExecuteScalar();
                    if (objResult != null && objResult != DBNull.Value && item.Children.Count > 0) {
                        int parentID = -1;
                        if (int.TryParse(objResult.ToString(), out parentID)) {
                            item.SetParentIDofChildren(parentID);
                        }
                    }
                }
            }
            foreach (NodeStringNode child in item.Children) {
                SaveNodeStringNode(child, Trans);
            }
        }

        /// <summary>
        /// Adapts the tree builder's two-argument progress callback to this class's event, tagging
        /// it as the BuildingTree stage.
        /// </summary>
        void builder_ProgressTick(int Completed, int Total) {
            if (!m_bSilentMode) {
                ProgressTick(Completed, Total, ImportProgressStage.BuildingTree);
            }
		}

        /// <summary>
        /// Tells progress listeners whether part rows or tree rebuild steps are being counted.
        /// </summary>
        public enum ImportProgressStage {
            StoringParts = 0,
            BuildingTree = 1
        }
    }
}
