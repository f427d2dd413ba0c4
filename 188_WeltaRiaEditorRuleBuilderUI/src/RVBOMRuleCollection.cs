/*
 * Keeps the rules and rule groups of one rule type and target in memory, loads them from SQL
 * Server and arranges them into a tree for a rule view. LoadGroupsFromDB and LoadRulesFromDB fill
 * the flat Groups and Rules lists. UpdateGroupedRules rebuilds GroupedRules from those lists,
 * placing each rule under its group and ordering groups by the lowest order found inside them. The
 * handlers for moves and group edits write to the database first, then reload both lists and
 * regroup. PrimaryRuleTypeID and PrimaryTargetID must both be set before any rules load.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Windows.Input;
using WeltaRiaEditor.PKScriptGenerator;

namespace WeltaRiaEditor.RuleBuilder.UI
{
    /// <summary>
    /// Base shape a rule view works against: columns, the grouped tree, handlers for its move and
    /// group events, and selection and expand helpers. The base enumerator returns null, and
    /// RVBOMRuleCollection overrides it.
    /// </summary>
    public abstract class ARuleCollection : System.Collections.IEnumerable
    {
        public string ConnectionString {get;set;}
        public int NextAvailableRuleOrder {get;set;}
        public abstract List<String> Columns { get; set; }
        public abstract List<int> ColumnSizes { get; }
        public abstract ObservableCollection<ARuleNode> GroupedRules { get; set; }

        public abstract void RuleView_ItemsMoved(object sender, ItemsMovedArgs e);
        public abstract void Ruleview_NewGroup(object sender, NewGroupArgs e);
        public abstract void Ruleview_DeleteGroup(object sender, DeleteGroupArgs e);
        public abstract void Ruleview_EditGroup(object sender, EditGroupArgs e);
        public abstract void RuleView_ContextMenuCheck(object sender, ContextMenuCheckArgs e);
        public virtual System.Collections.IEnumerator GetEnumerator()
        {
            return null;
		}

        public abstract void ClearSelection();

        public abstract void CollapseAll();

        public abstract void ExpandAll();

        public abstract void SelectItem(int ItemID);

        public abstract int GetSelectedRuleID();

        public abstract ARuleNode GetRule(int RuleID);
    }

    public class RVBOMRuleCollection : ARuleCollection
    {
        public int PrimaryRuleTypeID { get; set; }
        public int PrimaryTargetID { get; set; }
        
        /// <summary>
        /// -2 marks type and target as unset; LoadRulesFromDB does nothing until both get real
        /// values.
        /// </summary>
        public RVBOMRuleCollection(string ConnString)
        {
            this.ConnectionString = ConnString;
            this.PrimaryRuleTypeID = -2;
            this.PrimaryTargetID = -2;
            Groups = new List<ARuleNode>();
            Rules = new List<ARuleNode>();
            GroupedRules = new ObservableCollection<ARuleNode>();
        }

        private List<string> m_lColumns;
        public override List<string> Columns { get { return new List<string>() { "ID", "Order", "Target/Action", "Condition" }; } set { m_lColumns = value; } }
        /// <summary>
        /// Fixed widths of 70 for ID and Order; the two text columns get -1.
        /// </summary>
        public override List<int> ColumnSizes { get { return new List<int> { 70, 70, -1, -1 }; } }

        private ObservableCollection<ARuleNode> m_lGroupedRules;
        public override ObservableCollection<ARuleNode> GroupedRules
        {
            get
            {
                // Every read rebuilds the tree from Rules and Groups, clearing and refilling the
                // same ObservableCollection instance rather than replacing it.
                UpdateGroupedRules();
                return m_lGroupedRules;
            }

            set { m_lGroupedRules = value; }
        }

        private List<ARuleNode> m_lRules;
        public List<ARuleNode> Rules { get { return m_lRules; } set { m_lRules = value; } }
        private List<ARuleNode> m_lGroups;
        public List<ARuleNode> Groups { get { return m_lGroups; } set { m_lGroups = value; } }

        public override System.Collections.IEnumerator GetEnumerator()
        {
			// A fresh enumerator is made over m_lGroupedRules on every call, so each enumeration
			// starts at the beginning.
			return this.m_lGroupedRules.GetEnumerator();
        }

        /// <summary>
        /// Rebuilds the tree after a caller has changed Rules or Groups directly.
        /// </summary>
        public void FireCollectionChanged()
        {
            UpdateGroupedRules();
        }

        private void UpdateGroupedRules()
        {
            // Groups are indexed by ID. A duplicate group ID makes Add throw, and a ParentGroupID
            // that names no loaded group makes the indexer below throw KeyNotFoundException.
            Dictionary<int, ARuleNode> GroupsLookupTable = new Dictionary<int, ARuleNode>();
            foreach (ARuleNode n in m_lGroups)
            {
                n.ChildRules.Clear();
                GroupsLookupTable.Add(n.ID, n);
                // 9999999 is a high start so the minimum-order passes below can only lower it; a
                // group still holding it afterwards has no rules beneath it.
                n.Order = 9999999;
            }

            m_lGroupedRules.Clear();
            foreach (ARuleNode n in m_lRules)
            {
                // ParentGroupID -1, which GetReaderInt yields for NULL, means the rule sits at the
                // top level.
                if (n.ParentGroupID == -1)
                {
                    m_lGroupedRules.Add(n);
                }
                else
                {
                    ARuleNode r = GroupsLookupTable[n.ParentGroupID];
                    n.NodeParent = r; 
                    r.ChildRules.Add(n);
                    // A group takes the smallest order of its direct rules: rules with orders 7
                    // and 4 give the group order 4.
                    if (r.Order > n.Order)
                        r.Order = n.Order;
                }
            }

            // Links each nested group to its parent group so the next pass can walk up the chain.
            foreach (ARuleNode n in m_lGroups)
            {
                if (n.ParentGroupID != -1)
                {
                    ARuleNode r = GroupsLookupTable[n.ParentGroupID];
                    n.NodeParent = r;
                }
            }

            foreach (ARuleNode n in m_lGroups)
            {
                if (n.NodeParent != null)
                {
                    ARuleNode r;
                    // Walks every ancestor, so the lowest order anywhere in a subtree reaches the
                    // top. A rule of order 5 in C, where C sits inside B (order 12) and B inside A
                    // (no rules), makes both B and A 5, whatever the order of Groups.
                    for (r = n.NodeParent; r != null; r = r.NodeParent)
                    {
                        if (n.Order < r.Order)
                            r.Order = n.Order;
                    }
                }
            }

            foreach (ARuleNode n in m_lGroups)
            {
                // Groups left at 9999999 contain no rules at any depth and are not placed in the
                // tree.
                if (n.Order != 9999999)
                {
                    if (n.ParentGroupID == -1)
                    {
                        bool bDone = false;
                        // Inserts before the first root item with a higher order, keeping the root
                        // sorted; on equal order the group goes after the existing item.
                        for (int i = 0; i < m_lGroupedRules.Count; i++)
                        {
                            if (m_lGroupedRules[i].Order > n.Order)
                            {
                                m_lGroupedRules.Insert(i, n);
                                bDone = true;
                                break;
                            }
                        }
                        if (!bDone)
                            m_lGroupedRules.Add(n);
                    }
                    else
                    {
                        // Nested groups are merged into their parent's ChildRules by order in the
                        // same way; the rules there were added in query order, which is by
                        // RuleOrder.
                        ARuleNode r = GroupsLookupTable[n.ParentGroupID];
                        
                        // there are none, so we just insert
                        if (r.ChildRules.Count == 0)
                        {
                            r.Order = Math.Min(r.Order, n.Order);
                            r.ChildRules.Add(n);
                        }
                        else
                        {
                            bool bNeedToInsert = false;
                            for (int i = 0; i < r.ChildRules.Count; i++)
                            {
                                // we have at least one, compare
                                if (r.ChildRules[i].Order > n.Order)
                                {
                                    r.Order = Math.Min(r.Order, n.Order);
                                    r.ChildRules.Insert(i, n);
                                    bNeedToInsert = true;
                                    break;
                                }
                            }
                            if (!bNeedToInsert)
                                r.ChildRules.Add(n);
                        }
                    }

                }
            }
        }

        public override void RuleView_ItemsMoved(object sender, ItemsMovedArgs e)
        {
            // Dropping a single rule onto itself changes nothing stored, so only the tree is
            // rebuilt.
            if (e.RulesMoving.Count == 1 && e.RulesMoving[0].ID == e.DestinationRule.ID)
            {
                UpdateGroupedRules();
                return;
            }


            SqlConnection conn = new SqlConnection(ConnectionString);
            conn.Open();
            // Each moved rule is sent to MoveSimpleRule with the destination's order. Group
            // changes follow on the same connection.
            foreach (ARuleNode n in e.RulesMoving)
            {
                SqlCommand sc = new SqlCommand("MoveSimpleRule", conn);
                sc.CommandType = CommandType.StoredProcedure;
                sc.Parameters.Add(new SqlParameter("RuleID", n.ID));
                sc.Parameters.Add(new SqlParameter("TargetOrder", e.DestinationRule.Order));
                sc.ExecuteNonQuery();
            }
            foreach (ARuleNode n in e.RulesChangingGroups)
            {
                SqlCommand sc = new SqlCommand("MoveSimpleRuleIntoGroup", conn);
                sc.CommandType = CommandType.StoredProcedure;
                sc.Parameters.Add(new SqlParameter("RuleID", n.ID));
                sc.Parameters.Add(new SqlParameter("TargetGroupID", e.DestinationGroupID));
                sc.ExecuteNonQuery();
            }
            conn.Close();

            // Groups load before rules and the tree is rebuilt last, since grouping needs both
            // lists current.
            LoadGroupsFromDB();
            LoadRulesFromDB();
            UpdateGroupedRules();
        }

        public List<ARuleNode> GetMatchingItems(string FilterString)
        {
            // Searches Rules only, so groups never appear in the result; each node's
            // MatchesFilterString decides.
            List<ARuleNode> lMatches = new List<ARuleNode>();

            foreach(ARuleNode node in this.Rules)
            {
                if (node.MatchesFilterString(FilterString))
                    lMatches.Add(node);
            }

            return lMatches;
        }

        public void LoadGroupsFromDB()
        {
            SqlConnection conn = new SqlConnection(ConnectionString);
            conn.Open();

            SqlDataReader r = null;

            // Groups already held are skipped, so their node objects, including IsExpanded state,
            // survive a reload. To pick up changed values a caller must first remove the group
            // from Groups, as the delete and edit handlers do.
            List<int> lIDsToSkip = new List<int>();
            foreach (ARuleNode n in m_lGroups)
            {
                lIDsToSkip.Add(n.ID);
            }

            {
                // Groups are filtered by rule type only, not by target.
                SqlCommand C = new SqlCommand("SELECT * FROM SimpleRuleGroups WHERE RuleType = @RuleType", conn);
                C.Parameters.AddWithValue("RuleType", this.PrimaryRuleTypeID);
                r = C.ExecuteReader();
                while (r.Read())
                {
                    if (!lIDsToSkip.Contains((int)r["ID"]))
                    {
                        RVBOMRule rule = new RVBOMRule();
                        rule.Name = (string)r["Name"];
                        rule.ID = GetReaderInt(r, "ID");
                        rule.ParentGroupID = GetReaderInt(r, "ParentGroupID");
                        // Order starts at the same high value UpdateGroupedRules uses; RuleIndex
                        // is the node's position in Groups.
                        rule.Order = 9999999;
                        rule.RuleIndex = m_lGroups.Count;
                        this.m_lGroups.Add(rule);
                    }
                }
                r.Close();
                conn.Close();
            }
        }

        public void SetErrorsInCurrentRules(List<int> BadRuleIDs)
        {
            // Only sets HasErrors; unlisted rules keep their flag. Since LoadRulesFromDB builds
            // new nodes, the flags do not carry over a reload.
            foreach (ARuleNode n in m_lRules)
            {
                if (BadRuleIDs.Contains(n.ID))
                    n.HasErrors = true;
            }
        }



        public void LoadRulesFromDB()
        {
            // Either value still at the -2 default leaves Rules untouched.
            if (this.PrimaryTargetID == -2 || this.PrimaryRuleTypeID == -2)
                return;

            try
            {
                // The wait cursor shows during the query; the finally block resets it even if the
                // query or an unknown rule type throws.
                Mouse.OverrideCursor = Cursors.Wait;

                SqlConnection conn = new SqlConnection(ConnectionString);
                conn.Open();

                SqlDataReader r = null;

                string sql = "SELECT * FROM BOM_Rules INNER JOIN SimpleRules ON br_SimpleRuleID = SimpleRules.ID ";
                sql += "WHERE (SimpleRules.Action IS NULL OR SimpleRules.Action NOT IN (11,15)) AND SimpleRules.Type = @RuleType";

                if (this.PrimaryTargetID != -2)
                {
                    // The rule type picks which BOM_Rules target column must equal
                    // PrimaryTargetID; a type not listed throws NotImplementedException.
                    switch ((SimpleRuleTypes)this.PrimaryRuleTypeID)
                    {
                        case SimpleRuleTypes.RuleTypeBOMAssembly:
                        case SimpleRuleTypes.RuleTypeBOMAssemblyPredicate:
                            sql += " AND br_TargetAssemblyID = @TargetID";
                            break;
                        case SimpleRuleTypes.RuleTypeBOMInstructionHasAssembly:
                        case SimpleRuleTypes.RuleTypeBOMInstructionHasAssemblyPredicate:
                        case SimpleRuleTypes.RuleTypeBOMInstructionAlert:
                        case SimpleRuleTypes.RuleTypeBOMInstructionAlertPieceCount:
                            sql += " AND br_TargetAssmInstrID = @TargetID";
                            break;
                        case SimpleRuleTypes.RuleTypeBOMPartIsStructure:
                        case SimpleRuleTypes.RuleTypeBOMPartIsStructurePredicate:
                        case SimpleRuleTypes.RuleTypeBOMPartAssemblyControl:
                        case SimpleRuleTypes.RuleTypeBOMPartAssemblyControlPredicate:
                        case SimpleRuleTypes.RuleTypeBOMPartQuantity:
                        case SimpleRuleTypes.RuleTypeBOMPartQuantityPredicate:
                            sql += " AND br_TargetPartID = @TargetID";
                            break;
                        case SimpleRuleTypes.RuleTypeBOMPartInstructionHasPart:
                        case SimpleRuleTypes.RuleTypeBOMPartInstructionHasPartPredicate:
                        case SimpleRuleTypes.RuleTypeBOMPartInstructionQuantity:
                        case SimpleRuleTypes.RuleTypeBOMPartInstructionQuantityPredicate:
                            sql += " AND br_TargetPartInstrID = @TargetID";
                            break;
                        case SimpleRuleTypes.RuleTypeBOMRoutingCodeIsOption:
                        case SimpleRuleTypes.RuleTypeBOMRoutingCodeIsOptionPredicate:
                            sql += " AND br_TargetRoutingCodeID = @TargetID";
                            break;
                        default:
                            throw new NotImplementedException("Unrecognized BOM rule type ");

                    }

                }
                sql += " ORDER BY SimpleRules.RuleOrder";
                SqlCommand C = new SqlCommand(sql, conn);
                C.Parameters.AddWithValue("RuleType", this.PrimaryRuleTypeID);
                C.Parameters.AddWithValue("TargetID", this.PrimaryTargetID);
                r = C.ExecuteReader();
                
                ARuleNode oCurrentSelectedRule = null;
                // The selected rule is remembered before the list is replaced. After loading, the
                // new node with the same ID is selected, so selection survives a reload.
                foreach (ARuleNode n in this.Rules)
                {
                    if (n.IsSelected)
                    {
                        oCurrentSelectedRule = n;
                        break;
                    }
                }

                this.m_lRules = new List<ARuleNode>();
                List<ARuleNode> myAndedRules = null;
                List<ARuleNode> myOrRules = null;
                
                while (r.Read())
                {
                    RVBOMRule rule = new RVBOMRule();
                    
                    rule.RuleType = (SimpleRuleTypes)GetReaderIntUsingConvert(r, "Type");
                    rule.Action = (SRActions)GetReaderIntUsingConvert(r, "Action");
                    rule.ID = GetReaderInt(r, "br_SimpleRuleID");
                    // RuleOrder is read as decimal and floored, so 12.7 becomes 12.
                    // NextAvailableRuleOrder then rises to 13 if it was 12 or less; it is never
                    // lowered.
                    rule.Order = Convert.ToInt32(Math.Floor((decimal)r["RuleOrder"]));
                    if (this.NextAvailableRuleOrder <= rule.Order)
                        this.NextAvailableRuleOrder = rule.Order + 1;
                    rule.ParentGroupID = GetReaderInt(r, "ParentGroupID");
					if(r["Description"] != System.DBNull.Value)
						rule.FullDescription = (string)r["Description"];
					
                    // And and Or rows are not listed on their own; they attach to the next listed
                    // row. For rows A (And), B (Or), C (And) and D (other action), B gets
                    // AndedRules [A], and D gets AndedRules [C] and OrRules [B]. Only D enters
                    // Rules. Pending And or Or rows after the last other row are dropped.
                    if (rule.Action == SRActions.And)
                    {
                        if (myAndedRules == null)
                            myAndedRules = new List<ARuleNode>();

                        myAndedRules.Add(rule);
                    }
                    else if (rule.Action == SRActions.Or)
                    {
                        if (myOrRules == null)
                            myOrRules = new List<ARuleNode>();

						rule.AndedRules = myAndedRules;
						myAndedRules = null;
                        myOrRules.Add(rule);
                    }
                    else
                    {
                        rule.AndedRules = myAndedRules;
                        rule.OrRules = myOrRules;
                        myAndedRules = null;
                        myOrRules = null;
                        // RuleIndex is the position among listed rules, not the row's position in
                        // the query.
                        rule.RuleIndex = this.m_lRules.Count;
                        this.m_lRules.Add(rule);
                    }
                }
                r.Close();
                conn.Close();


                if (oCurrentSelectedRule != null)
                {
                    foreach (ARuleNode n in this.Rules)
                    {
                        if (n.ID == oCurrentSelectedRule.ID)
                        {
                            n.IsSelected = true;
                            break;
                        }
                    }
                }
                
            }
            finally
            {
                Mouse.OverrideCursor = null;
            }
        }




        private static int GetReaderIntUsingConvert(SqlDataReader r, string Field)
        {
            // Convert.ToInt32 accepts any convertible numeric column type; NULL becomes -1.
            if (r[Field] != DBNull.Value)
                return Convert.ToInt32(r[Field]);
            return -1;
        }

        private static int GetReaderInt(SqlDataReader r, string Field)
        {
            // Direct unboxing needs the column to hold an int; NULL becomes -1.
            if (r[Field] != DBNull.Value)
                return (int)r[Field];
            return -1;
        }
        public override void RuleView_ContextMenuCheck(object sender, ContextMenuCheckArgs e)
        {
            // don't let users delete groups that have rules inside of them
            // RTC #4966
            if (e.SelectedRules.Count > 0 && e.SelectedRules[0].ChildRules.Count > 0) 
            {
                // Only the first selected node is checked; if it has children, the menu offers
                // just Edit and Delete.
                e.AllowedChoices = ContextMenuChoices.Edit | ContextMenuChoices.Delete; 
                return;
            }

            // Otherwise Insert, Copy, MoveIntoNewGroup and CopyDescriptionToClipboard are added to
            // Edit and Delete, combined as flags with bitwise OR.
            e.AllowedChoices = ContextMenuChoices.Edit | ContextMenuChoices.Delete | ContextMenuChoices.Insert;
            e.AllowedChoices = e.AllowedChoices | ContextMenuChoices.Copy;
            e.AllowedChoices = e.AllowedChoices | ContextMenuChoices.MoveIntoNewGroup;
            e.AllowedChoices = e.AllowedChoices | ContextMenuChoices.CopyDescriptionToClipboard;
        }


        public override void Ruleview_NewGroup(object sender, NewGroupArgs e)
        {
            SqlConnection conn = new SqlConnection(ConnectionString);
            conn.Open();
            // The group is stored with the fixed name NewGroup and an empty description.
            // SCOPE_IDENTITY returns its new ID, which is written back to e.ID; the lists are not
            // reloaded here.
            SqlCommand C = new SqlCommand("INSERT INTO SimpleRuleGroups ([ParentGroupID],[Name],[Description],[RuleType]) VALUES (@ParentGroupID,'NewGroup','',@RuleType) SELECT NEWID = SCOPE_IDENTITY()", conn);
            C.Parameters.AddWithValue("ParentGroupID", e.ParentGroupID);
            C.Parameters.AddWithValue("RuleType", this.PrimaryRuleTypeID);
            object oNewGroupID = C.ExecuteScalar();
            conn.Close();
            e.ID = Convert.ToInt32(oNewGroupID);
        }

        public override void Ruleview_DeleteGroup(object sender, DeleteGroupArgs e)
        {
            SqlConnection conn = new SqlConnection(ConnectionString);
            conn.Open();

            // Rules and subgroups of the deleted group move to its parent before the group row is
            // deleted, so its direct children are not left pointing at a removed ID.
            SqlCommand C = new SqlCommand("UPDATE SimpleRules SET ParentGroupID = @ParentGroupID WHERE ParentGroupID = @GroupID ", conn);
            C.Parameters.AddWithValue("ParentGroupID", e.ParentGroupID);
            C.Parameters.AddWithValue("GroupID", e.GroupID);
            C.ExecuteNonQuery();


            C = new SqlCommand("UPDATE SimpleRuleGroups SET ParentGroupID = @ParentGroupID WHERE ParentGroupID = @GroupID ", conn);
            C.Parameters.AddWithValue("ParentGroupID", e.ParentGroupID);
            C.Parameters.AddWithValue("GroupID", e.GroupID);
            C.ExecuteNonQuery();
            C = new SqlCommand("DELETE FROM SimpleRuleGroups WHERE ID = @GroupID ", conn);
            C.Parameters.AddWithValue("GroupID", e.GroupID);
            C.ExecuteNonQuery();
            conn.Close();

            // Drops the deleted group and its direct subgroups from Groups, walking backward so
            // removals don't shift unvisited items. LoadGroupsFromDB then re-adds the subgroups
            // with their new ParentGroupID.
            for (int i = Groups.Count - 1; i > -1; i--)
            {
                ARuleNode n = Groups[i];
                if (n.ID == e.GroupID)
                {
                    Groups.Remove(n);
                }
                else if (n.ParentGroupID == e.GroupID)
                {
                    Groups.Remove(n);
                }
            }

            LoadGroupsFromDB();
            LoadRulesFromDB();
            UpdateGroupedRules();
        }

        public override void Ruleview_EditGroup(object sender, EditGroupArgs e)
        {
            SqlConnection conn = new SqlConnection(ConnectionString);
            conn.Open();
            
            string sql = "UPDATE SimpleRuleGroups SET ";
            // A null NewName leaves the name unchanged, and NewParentGroupID -2 leaves the parent
            // unchanged.
            if (e.NewName != null)
            {
                sql += "Name = @GroupName ,";
            }
            if (e.NewParentGroupID != -2)
            {
                sql += "ParentGroupID = @ParentGroupID ";
            }
            // Drops the trailing comma when only the name changes, so "SET Name = @GroupName ,"
            // becomes "SET Name = @GroupName ". With both set, the comma separates the two
            // assignments.
            if (sql[sql.Length - 1] == ',')
                sql = sql.Substring(0, sql.Length - 1);
            sql += " WHERE ID = @GroupID ";
            SqlCommand C = new SqlCommand(sql, conn);
            // Both parameters are always added even when the SQL doesn't use them; a null name is
            // sent as DBNull.
            C.Parameters.AddWithValue("GroupName", (object)e.NewName ?? DBNull.Value);
            C.Parameters.AddWithValue("ParentGroupID", e.NewParentGroupID);
            C.Parameters.AddWithValue("GroupID", e.GroupID);
            C.ExecuteNonQuery();
            conn.Close();
            
            bool wasExpanded = false;
            // The edited group is removed from Groups so LoadGroupsFromDB reads it again with its
            // new values, since that method skips groups it already holds. Its expanded state is
            // saved first.
            foreach (ARuleNode r in this.m_lGroups)
            {
                if (r.ID == e.GroupID)
                {
                    wasExpanded = r.IsExpanded;
                    m_lGroups.Remove(r);
                    break;
                }
            }

            LoadGroupsFromDB();
            LoadRulesFromDB();
            UpdateGroupedRules();
            

            // Re-expands the freshly loaded node if it was expanded before or if the caller asks.
            if (wasExpanded || e.ForceExpand)
            {
                foreach (ARuleNode r in this.Groups)
                {
                    if (r.ID == e.GroupID)
                    {
                        r.IsExpanded = true;
                        break;
                    }
                }
            }
        }


        public override void ClearSelection()
        {
            foreach (ARuleNode r in this.Rules)
            {
                r.IsSelected = false;
            }
        }

        public override void CollapseAll()
        {
            foreach (ARuleNode r in this.Groups)
            {
                r.IsExpanded = false;
            }
        }

        public override void ExpandAll()
        {
            foreach (ARuleNode r in this.Groups)
            {
                r.IsExpanded = true;
            }
        }

        /// <summary>
        /// Clears first, so at most one rule ends up selected by this call; an unknown ID leaves
        /// none selected.
        /// </summary>
        public override void SelectItem(int ItemID)
        {
            this.ClearSelection();
            foreach (ARuleNode r in this.Rules)
            {
                if(r.ID == ItemID)
                {
                    r.IsSelected = true;
                    break;
                }
            }
        }

        public override int GetSelectedRuleID()
        {
            foreach (ARuleNode r in this.Rules)
            {
                if (r.IsSelected)
                {
                    return r.ID;
                }
            }
            // -2 means no rule is selected.
            return -2;
        }

        /// <summary>
        /// Searches Rules only, so a group ID returns null.
        /// </summary>
        public override ARuleNode GetRule(int RuleID)
        {
            foreach (ARuleNode r in this.Rules)
            {
                if (r.ID == RuleID)
                {
                    return r;
                }
            }
            return null;
        }
    }
}
