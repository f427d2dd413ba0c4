/*
 * Keeps an in-memory list of rules and rule groups for one rule type, loaded from SQL Server, and
 * rebuilds them into a display tree. The load methods fill Groups and Rules. UpdateGroupedRules
 * then hangs each rule and nested group under its parent group and orders everything by rule
 * order. The handlers for moving rules and for creating, editing and deleting groups write
 * straight to the database. Most of them then reload groups before rules and rebuild the tree,
 * because the rebuild looks up each ParentGroupID among the loaded groups.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data.SqlClient;
using System.Windows.Input;
using System.Collections;
using System.Collections.ObjectModel;

using WeltaRiaEditor.PKScriptGenerator;

namespace WeltaRiaEditor.RuleBuilder.UI
{
    /// <summary>
    /// Rule collection whose groups and rules are both stored as RVPKRule nodes; a ParentGroupID of
    /// -1 marks a node with no parent group.
    /// </summary>
    public class RVPKRuleCollection : ARuleCollection
    {
        /// <summary>
        /// Group nodes, kept across reloads so state such as IsExpanded survives; LoadGroupsFromDB
        /// only appends groups whose IDs are not already here.
        /// </summary>
        public List<ARuleNode> Groups { get; set; }
        /// <summary>
        /// Loaded rules in query order; And and Or rows do not appear here, because they are
        /// attached to the rule that follows them.
        /// </summary>
        public List<ARuleNode> Rules { get; set; }
        private List<string> m_lColumns;

        /// <summary>
        /// PrimaryRuleTypeID, PricebookID and CurrentParametricID use -2 to mean "not set";
        /// LoadRulesFromDB picks its query by checking the last two against -2.
        /// </summary>
        public int PrimaryRuleTypeID { get; set; }
        public int PricebookID { get; set; }
        public int CurrentParametricID { get; set; }

        
        public RVPKRuleCollection(string ConnString)
        {
            this.PrimaryRuleTypeID = -2;
            this.PricebookID = -2;
            this.CurrentParametricID = -2;

            this.ConnectionString = ConnString;
            this.Groups = new List<ARuleNode>();
            this.Rules = new List<ARuleNode>();
            // Assigned through the property setter, so the backing list exists before the getter's
            // first rebuild clears it.
            this.GroupedRules = new ObservableCollection<ARuleNode>();
            
        }


        public override List<string> Columns
        {
            get
            {
                return new List<string>(){"ID","Order","Target/Action","Condition"};
            }
            set
            {
                m_lColumns = value;
            }
        }

        public override List<int> ColumnSizes
        {
            get
            {
                return new List<int>() { 70, 70, -1, -1 };
            }
        }

        private ObservableCollection<ARuleNode> m_lGroupedRules;
        /// <summary>
        /// Each read of the getter rebuilds the whole tree from Groups and Rules before returning
        /// the same list instance.
        /// </summary>
        public override ObservableCollection<ARuleNode> GroupedRules
        {
            get
            {
                UpdateGroupedRules();
               
                
                return m_lGroupedRules;
            
            }
            set
            {
                m_lGroupedRules = value;
            }

        }



        /// <summary>
        /// A single rule dropped onto itself only needs a rebuild; any other move is written to the
        /// database and then everything is reloaded.
        /// </summary>
        public override void RuleView_ItemsMoved(object sender, ItemsMovedArgs e)
        {
            //A few possible actions

            //1. Just moved a rule up or down in it's parent group.
            if (e.RulesMoving.Count == 1 && e.RulesMoving[0].ID == e.DestinationRule.ID)
            {
                //this is a simple sorting operation.
               
                UpdateGroupedRules();
                return;
            }

            else
            {
                // One connection serves every stored procedure call in the loops below and is
                // closed once they finish.
                SqlConnection DbConnection = new SqlConnection(this.ConnectionString);

                DbConnection.Open();

                foreach (ARuleNode RuleToMove in e.RulesMoving)
                {
                    SqlParameter RuleID = new SqlParameter("RuleID", RuleToMove.ID);
                    // Every moving rule gets the destination rule's Order, and the MoveSimpleRule
                    // procedure places it at that position.
                    SqlParameter TargetOrder = new SqlParameter("TargetOrder", e.DestinationRule.Order );

                    SqlCommand ShiftRule = new SqlCommand("MoveSimpleRule", DbConnection);
                    ShiftRule.CommandType = System.Data.CommandType.StoredProcedure;
                    ShiftRule.Parameters.Add(RuleID);
                    ShiftRule.Parameters.Add(TargetOrder);

                    ShiftRule.ExecuteNonQuery();
                }
                
                //Now handled the fact that a rule moved groups, but not it's order this time.                
                foreach (ARuleNode TargetRule in e.RulesChangingGroups)
                {
                    
                    // Group changes run after the reordering, so each rule in RulesChangingGroups
                    // ends up under DestinationGroupID.
                    SqlParameter TargetGroup = new SqlParameter("TargetGroupID", e.DestinationGroupID);
                    SqlParameter TargetRuleID = new SqlParameter("RuleID", TargetRule.ID);
                    SqlCommand ShiftGroup = new SqlCommand("MoveSimpleRuleIntoGroup", DbConnection);
                    ShiftGroup.CommandType = System.Data.CommandType.StoredProcedure;

                    ShiftGroup.Parameters.Add(TargetGroup);
                    ShiftGroup.Parameters.Add(TargetRuleID);
                    ShiftGroup.ExecuteNonQuery();

                }

                DbConnection.Close();
                // Groups load before rules and the rebuild runs last, because the rebuild fails on
                // any rule whose ParentGroupID is not among the loaded groups.
                LoadGroupsFromDB();
                LoadRulesFromDB();
                UpdateGroupedRules();
            }


        }

        /// <summary>
        /// Inserts a group named NewGroup under e.ParentGroupID and passes its identity back in
        /// e.ID; the in-memory lists are left unchanged.
        /// </summary>
        public override void Ruleview_NewGroup(object sender, NewGroupArgs e)
        {
            SqlConnection DbConnection = new SqlConnection(this.ConnectionString);
            DbConnection.Open();

            // SCOPE_IDENTITY returns the ID generated by this insert, which ExecuteScalar reads as
            // the first column of the trailing SELECT.
            string CreateQuery = "INSERT INTO SimpleRuleGroups ([ParentGroupID],[Name],[Description],[RuleType]) VALUES (@ParentGroupID,'NewGroup','',@RuleType) SELECT NEWID = SCOPE_IDENTITY()";

            SqlCommand CreateGroupCmd = new SqlCommand(CreateQuery, DbConnection);
            CreateGroupCmd.Parameters.AddWithValue("ParentGroupID", e.ParentGroupID);
            CreateGroupCmd.Parameters.AddWithValue("RuleType", this.PrimaryRuleTypeID);

            object NewIdentity = CreateGroupCmd.ExecuteScalar();
            
            
            DbConnection.Close();

            // Convert.ToInt32 is used because SCOPE_IDENTITY comes back as a decimal, not an int.
            e.ID = Convert.ToInt32(NewIdentity);
        }

        /// <summary>
        /// Deletes a group without losing what it holds: its rules and child groups move up to
        /// e.ParentGroupID before the group row is removed.
        /// </summary>
        public override void Ruleview_DeleteGroup(object sender, DeleteGroupArgs e)
        {
            SqlConnection DbConnection = new SqlConnection(this.ConnectionString);
            DbConnection.Open();

            SqlCommand MoveSubRules = new SqlCommand("UPDATE SimpleRules SET ParentGroupID = @ParentGroupID WHERE ParentGroupID = @GroupID ", DbConnection);
            MoveSubRules.Parameters.AddWithValue("ParentGroupID", e.ParentGroupID);
            MoveSubRules.Parameters.AddWithValue("GroupID", e.GroupID);
            MoveSubRules.ExecuteNonQuery();

            SqlCommand MoveSubGroups = new SqlCommand("UPDATE SimpleRuleGroups SET ParentGroupID = @ParentGroupID WHERE ParentGroupID = @GroupID ", DbConnection);
            MoveSubGroups.Parameters.AddWithValue("ParentGroupID", e.ParentGroupID);
            MoveSubGroups.Parameters.AddWithValue("GroupID", e.GroupID);
            MoveSubGroups.ExecuteNonQuery();

            SqlCommand DeleteGroup = new SqlCommand("DELETE FROM SimpleRuleGroups WHERE ID = @GroupID ", DbConnection);
            DeleteGroup.Parameters.AddWithValue("GroupID", e.GroupID);
            DeleteGroup.ExecuteNonQuery();

            DbConnection.Close();

            //Remove them from the in-memory lists.
            for (int i = Groups.Count - 1; i > -1; i--)
            {
                // The loop runs backwards so each Remove shifts only entries that have already
                // been checked.
                ARuleNode CheckGroup = Groups[i];
                if (CheckGroup.ID == e.GroupID)
                {
                    Groups.Remove(CheckGroup);
                }
                else if (CheckGroup.ParentGroupID == e.GroupID)
                {
                    // Direct child groups are dropped as well, because their ParentGroupID changed
                    // in the database and the reload only appends IDs that are missing here.
                    Groups.Remove(CheckGroup);
                }
            }

            LoadGroupsFromDB();
            LoadRulesFromDB();

            UpdateGroupedRules();
        }

        /// <summary>
        /// Renames a group and/or moves it under a new parent, then reloads the group so the new
        /// values appear.
        /// </summary>
        public override void Ruleview_EditGroup(object sender, EditGroupArgs e)
        {
            SqlConnection DbConnection = new SqlConnection(this.ConnectionString);
            DbConnection.Open();

            string UpdateQuery = "UPDATE SimpleRuleGroups SET ";
            if (e.NewName != null)
            {
                UpdateQuery += "Name = @GroupName ,";
            }
            // A NewParentGroupID of -2 leaves the parent unchanged, just as a null NewName leaves
            // the name unchanged.
            if (e.NewParentGroupID != -2)
            {
                UpdateQuery += "ParentGroupID = @ParentGroupID ";
            }
            
            // A trailing comma remains only when just the name is being set, for example "UPDATE
            // SimpleRuleGroups SET Name = @GroupName ,".
            if(UpdateQuery[UpdateQuery.Length-1] == ',')
            {
                //trim it to get rid of any extra commas at the end
                UpdateQuery = UpdateQuery.Substring(0, UpdateQuery.Length - 1);

            }
            UpdateQuery += " WHERE ID = @GroupID ";
            
            SqlCommand UpdateGroup = new SqlCommand(UpdateQuery, DbConnection);
            // Parameters are added whether or not the query uses them, and a null name is sent as
            // DBNull.
            UpdateGroup.Parameters.AddWithValue("GroupName", (object)e.NewName ?? DBNull.Value);
            UpdateGroup.Parameters.AddWithValue("ParentGroupID", e.NewParentGroupID);
            UpdateGroup.Parameters.AddWithValue("GroupID", e.GroupID);
            UpdateGroup.ExecuteNonQuery();

            DbConnection.Close();

            //remove the old groups from memory
            bool IsExpanded = false;
            // The edited group is dropped so LoadGroupsFromDB creates it again with the new
            // values; its expanded state is saved first, since the new node starts out collapsed.
            foreach (ARuleNode grp in Groups)
            {
                if (grp.ID == e.GroupID)
                {
                    IsExpanded = grp.IsExpanded;
                    // The break is required: removing from Groups while a foreach is enumerating
                    // it would throw on the next step.
                    Groups.Remove(grp);
                    break;
                }
            }


            LoadGroupsFromDB();
            LoadRulesFromDB();

            UpdateGroupedRules();
            // The expanded state is restored on the reloaded node, which the lookup can only find
            // after LoadGroupsFromDB has run.
            if (IsExpanded || e.ForceExpand)
            {
                foreach (ARuleNode grp in Groups)
                {
                    if (grp.ID == e.GroupID)
                    {
                        grp.IsExpanded = true;
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Only the first selected node is checked; a node with child rules gets Edit and Delete
        /// only.
        /// </summary>
        public override void RuleView_ContextMenuCheck(object sender, ContextMenuCheckArgs e)
        {
            //if the rule is an and, dont allow inserting, copying, or move into a new group
            if (e.SelectedRules.Count > 0 && e.SelectedRules[0].ChildRules.Count>0)
            {
                e.AllowedChoices = ContextMenuChoices.Edit | ContextMenuChoices.Delete;
            }

            else
            {
                e.AllowedChoices = ContextMenuChoices.Edit | ContextMenuChoices.Delete
                    | ContextMenuChoices.Insert | ContextMenuChoices.Copy | ContextMenuChoices.MoveIntoNewGroup
                    | ContextMenuChoices.CopyDescriptionToClipboard;
            }
        }

        /// <summary>
        /// Enumerates the current tree without rebuilding it first, unlike the GroupedRules getter.
        /// </summary>
        public override IEnumerator GetEnumerator()
        {
            return m_lGroupedRules.GetEnumerator();
        }

        /// <summary>
        /// Searches only Rules, so groups never match the filter.
        /// </summary>
        public List<ARuleNode> GetMatchingItems(string FilterString)
        {
            List<ARuleNode> lRules = new List<ARuleNode>();

            foreach (ARuleNode sr in this.Rules)
            {
                if (sr.MatchesFilterString(FilterString))
                {
                    lRules.Add(sr);
                }
            }

            return lRules;
        }

        public void FireCollectionChanged()
        {
            UpdateGroupedRules();
        }

        /// <summary>
        /// Rebuilds the display tree. Ungrouped rules go in the top level, and each group takes the
        /// smallest Order found in its subtree. Groups with no rules anywhere beneath them keep
        /// 9999999 and are left out of the tree.
        /// </summary>
        private void UpdateGroupedRules()
        {
            //checking if a group is orphaned. need a dictionary lookup for ID to group.
            Dictionary<int,ARuleNode> dGroupIDToGroup = new Dictionary<int,ARuleNode>();

            foreach (ARuleNode grp in this.Groups)
            {
                // Child lists and orders are reset here because this runs again on every
                // GroupedRules read and after every reload.
                grp.ChildRules.Clear(); //In case we are reloading.
                dGroupIDToGroup.Add(grp.ID, grp);
                // 9999999 is the "no rules below" marker that is tested again when groups are
                // placed.
                grp.Order = 9999999;
            }

            //clear the member list, and rebuild it in a bit
            this.m_lGroupedRules.Clear();
            
            foreach (ARuleNode rl in this.Rules)
            {

                //If the rule is ungrouped, add it directly to the main list
                if (rl.ParentGroupID == -1)
                {
                    m_lGroupedRules.Add(rl);
                }

                else
                {
                    // The indexer throws KeyNotFoundException when a rule's parent group was not
                    // loaded.
                    ARuleNode g = dGroupIDToGroup[rl.ParentGroupID];

                    rl.NodeParent = g;
                    g.ChildRules.Add(rl); //add it into the parents child rule list.
                    // The group's Order becomes its lowest child rule Order; for example, rules
                    // ordered 5 and 3 in the same group leave it at 3.
                    if (g.Order > rl.Order)
                    {
                        g.Order = rl.Order;
                    }
                }

            }

            // Parent links for groups are set in a separate pass, so the ancestor walk below can
            // follow NodeParent up to the root.
            foreach (ARuleNode group in this.Groups)
            {
                if (group.ParentGroupID != -1)
                {
                    ARuleNode parent = dGroupIDToGroup[group.ParentGroupID];
                    group.NodeParent = parent;
                }
            }
            foreach (ARuleNode group in this.Groups)
            {
                if (group.NodeParent != null)
                {
                    // Each group pushes its Order to every ancestor. An empty parent of a group
                    // ordered 3 therefore drops from 9999999 to 3 and is shown.
                    for (ARuleNode parent = group.NodeParent; parent != null; parent = parent.NodeParent)
                    {
                        if (group.Order < parent.Order)
                        {
                            parent.Order = group.Order;
                        }
                    }
                }
            }

            foreach (ARuleNode grp in this.Groups)
            {
                if (grp.Order != 9999999)
                {
                    if (grp.ParentGroupID == -1)
                    {
                        bool bAdded = false;
                        // The group goes in front of the first top-level item with a greater
                        // Order, or at the end if there is none.
                        for (int i = 0; i < this.m_lGroupedRules.Count; i++)
                        {
                            if (m_lGroupedRules[i].Order > grp.Order)
                            {
                                this.m_lGroupedRules.Insert(i, grp);
                                bAdded = true;
                                break;
                            }
                        }
                        if (!bAdded)
                        {
                            this.m_lGroupedRules.Add(grp);
                        }
                    }
                    else
                    {
                        ARuleNode group = dGroupIDToGroup[grp.ParentGroupID];
                        // A nested group goes into its parent's ChildRules in the same way,
                        // ordered among the rules and groups already placed there.
                        if (group.ChildRules.Count == 0)
                        {
                            group.Order = Math.Min(group.Order, grp.Order);
                            group.ChildRules.Add(grp);
                        }
                        else
                        {
                            bool bAdded = false;
                            for (int i = 0; i < group.ChildRules.Count; i++)
                            {
                                if (group.ChildRules[i].Order > grp.Order)
                                {
                                    group.Order = Math.Min(group.Order, grp.Order);
                                    group.ChildRules.Insert(i, grp);
                                    bAdded = true;
                                    break;
                                }
                            }
                            if (!bAdded)
                            {
                                group.ChildRules.Add(grp);
                            }
                        }
                    }
                }
            }
        }


        /// <summary>
        /// Only sets HasErrors to true; flags set by earlier calls are never cleared here.
        /// </summary>
        public void SetErrorsInCurrentRules(List<int> BadRuleIDs)
        {
            foreach (ARuleNode srCheckRule in this.Rules)
            {
                if (BadRuleIDs.Contains(srCheckRule.ID))
                {
                    srCheckRule.HasErrors = true;
                }
            }
        }

       

        /// <summary>
        /// Replaces Rules from one of three queries: by pricebook if PricebookID is set, otherwise
        /// by parametric if CurrentParametricID is set, otherwise by rule type alone.
        /// </summary>
        public void LoadRulesFromDB()
        {
            SqlConnection DbConnection = new SqlConnection(this.ConnectionString);
            // The wait cursor is reset in finally, which also covers the early return and any
            // database exception.
            Mouse.OverrideCursor = Cursors.Wait;
            try
            {
                DbConnection.Open();

                SqlDataReader dReader = null;

                if (this.PricebookID != -2)
                {
                    SqlCommand pricebookQuery =
                        new SqlCommand("SELECT SimpleRules.Type,SimpleRules.Action,SimpleRules.ID,SimpleRules.ParentGroupID,SimpleRules.RuleOrder,SimpleRules.Description FROM PricingRules INNER JOIN SimpleRules AS SimpleRules ON PricingRules.SimpleRuleID = SimpleRules.ID WHERE (SimpleRules.Action IS NULL OR SimpleRules.Action NOT IN (11,15)) AND SimpleRules.Type = @RuleType" +
                       " AND PricingRules.PriceBookID = @PricebookID ORDER BY SimpleRules.RuleOrder", DbConnection);
                    pricebookQuery.Parameters.AddWithValue("RuleType", this.PrimaryRuleTypeID);
                    pricebookQuery.Parameters.AddWithValue("PricebookID", this.PricebookID);

                    dReader = pricebookQuery.ExecuteReader();
                }

                else if (this.CurrentParametricID != -2)
                {
                    SqlCommand paraQuery =
                        new SqlCommand("SELECT SimpleRules.Type,SimpleRules.Action,SimpleRules.ID,SimpleRules.ParentGroupID,SimpleRules.RuleOrder,SimpleRules.Description FROM DrawingRules INNER JOIN SimpleRules AS SimpleRules ON DrawingRules.SimpleRuleID = SimpleRules.ID WHERE (SimpleRules.Action IS NULL OR SimpleRules.Action NOT IN (11,15)) AND SimpleRules.Type = @RuleType" +
                        " AND DrawingRules.TargetParametric = @ParametricID ORDER BY SimpleRules.RuleOrder", DbConnection);
                    paraQuery.Parameters.AddWithValue("RuleType", this.PrimaryRuleTypeID);
                    paraQuery.Parameters.AddWithValue("ParametricID", this.CurrentParametricID);

                    dReader = paraQuery.ExecuteReader();
                }

                else
                {
                    // For these three rule types, with neither pricebook nor parametric set,
                    // nothing loads and Rules keeps its previous contents.
                    if (this.PrimaryRuleTypeID == 32 ||
                        this.PrimaryRuleTypeID == 9 ||
                        this.PrimaryRuleTypeID == 10)
                    {
                        DbConnection.Close();
                        return;
                    }
                    SqlCommand ruleTypeQuery = new SqlCommand("SELECT SimpleRules.Type,SimpleRules.Action,SimpleRules.ID,SimpleRules.ParentGroupID,SimpleRules.RuleOrder,SimpleRules.Description FROM SimpleRules AS SimpleRules WHERE (SimpleRules.Action IS NULL OR SimpleRules.Action NOT IN (11,15)) AND SimpleRules.Type = @RuleType ORDER BY SimpleRules.RuleOrder", DbConnection);
                    ruleTypeQuery.Parameters.AddWithValue("RuleType", this.PrimaryRuleTypeID);
                    dReader = ruleTypeQuery.ExecuteReader();

                }

                //Need to keep the "selected" status of the prior rule loads.
                ARuleNode selectedItem = null;
                // The selected rule is remembered by ID so the fresh node with that ID can be
                // marked as selected after the reload.
                foreach (ARuleNode r in this.Rules)
                {
                    if (r.IsSelected)
                    {
                        selectedItem = r;
                        break;
                    }
                }

                //Reset
                this.Rules = new List<ARuleNode>();

                // Holds the And rows and the Or rows seen since the last plain rule, waiting to be
                // attached to the next plain rule.
                List<ARuleNode> lAndedRules = null;
                List<ARuleNode> lDupeRules = null;



                while (dReader.Read())
                {
                    RVPKRule r = new RVPKRule();
                    r.RuleType = (SimpleRuleTypes)GetReaderIntUsingConvert(dReader, "Type");
                    r.Action = (SRActions)GetReaderIntUsingConvert(dReader, "Action");
                    r.ID = GetReaderInt(dReader, "ID");
                    r.ParentGroupID = GetReaderInt(dReader, "ParentGroupID");
                    // RuleOrder is read as a decimal and floored, so 4.7 becomes 4.
                    r.Order = Convert.ToInt32(Math.Floor((decimal)dReader["RuleOrder"]));
                    // NextAvailableRuleOrder only grows; after loading orders 2 and 7 it is at
                    // least 8.
                    if (this.NextAvailableRuleOrder <= r.Order)
                    {
                        this.NextAvailableRuleOrder = r.Order + 1;
                    }
                    
                    if (dReader["description"] != DBNull.Value)
                    {
                        r.FullDescription = (string)dReader["description"];
                    }

                    if (r.Action == SRActions.And)
                    {
                        if (lAndedRules == null)
                        {
                            lAndedRules = new List<ARuleNode>();
                        }
                        lAndedRules.Add(r);
                    }
                    else if (r.Action == SRActions.Or)
                    {
                        if (lDupeRules == null)
                        {
                            lDupeRules = new List<ARuleNode>();
                        }
                        // An Or row takes the And rows gathered before it. For rows And a, Or c,
                        // And b, plain d, the result is c.AndedRules = [a], d.AndedRules = [b] and
                        // d.OrRules = [c].
                        r.AndedRules = lAndedRules;
                        lAndedRules = null;
                        lDupeRules.Add(r);
                        
                    }
                    else
                    {
                        // And or Or rows that come after the last plain rule are never attached to
                        // anything.
                        r.AndedRules = lAndedRules;
                        r.OrRules = lDupeRules;

                        //Reset all temp objects.
                        lAndedRules = null;
                        lDupeRules = null;

                        // RuleIndex is the rule's position in the new Rules list.
                        r.RuleIndex = this.Rules.Count;

                        Rules.Add(r);





                    }
                }


                dReader.Close();
                DbConnection.Close();

                //Set the selection status.
                if (selectedItem != null)
                {
                    foreach (ARuleNode r in this.Rules)
                    {
                        if (r.ID == selectedItem.ID)
                        {
                            r.IsSelected = true;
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

        /// <summary>
        /// Appends only groups whose IDs are not yet in Groups; every new group starts with Order
        /// 9999999 until UpdateGroupedRules works out its real Order.
        /// </summary>
        public void LoadGroupsFromDB()
        {


            SqlConnection DbConnection = new SqlConnection(this.ConnectionString);

            DbConnection.Open();

            SqlDataReader dReader = null;




            List<int> lExistingGroups = new List<int>();
            foreach (ARuleNode rl in this.Groups)
            {
                lExistingGroups.Add(rl.ID);
            }

            SqlCommand tableQuery = new SqlCommand("SELECT * FROM SimpleRuleGroups WHERE RuleType = @RuleType", DbConnection);
            tableQuery.Parameters.AddWithValue("RuleType", this.PrimaryRuleTypeID);
            dReader = tableQuery.ExecuteReader();

            while (dReader.Read())
            {
                // A direct cast, so the ID column must be an int.
                if (!lExistingGroups.Contains((int)dReader["ID"]))
                {
                    RVPKRule r = new RVPKRule();
                    r.Name = (string)dReader["Name"];
                    r.ID = GetReaderInt(dReader, "ID");
                    r.ParentGroupID = GetReaderInt(dReader, "ParentGroupID");
                    r.Order = 9999999;
                    r.RuleIndex = this.Groups.Count;

                    //This is a group
                    Groups.Add(r);
                }

            }

            dReader.Close();
            DbConnection.Close();
        }


        /// <summary>
        /// NULL becomes -1; Convert accepts other numeric column types, which the plain cast in
        /// GetReaderInt does not.
        /// </summary>
        private static int GetReaderIntUsingConvert(SqlDataReader r, string Field)
        {
            if (r[Field] == DBNull.Value)
            {
                return -1;
            }
            return Convert.ToInt32(r[Field]);
        }

        private static int GetReaderInt(SqlDataReader r, string Field)
        {
            if (r[Field] == DBNull.Value)
            {
                return -1;
            }
            return (int)r[Field];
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
            foreach (ARuleNode g in this.Groups)
            {
                g.IsExpanded = false;
            }
        }

        public override void ExpandAll()
        {
            foreach (ARuleNode g in this.Groups)
            {
                g.IsExpanded = true;
            }
        }


        /// <summary>
        /// Clears every selection, then selects the first rule with the given ID, if any.
        /// </summary>
        public override void SelectItem(int ItemID)
        {
            this.ClearSelection();
            foreach (ARuleNode r in this.Rules)
            {
                if (r.ID == ItemID)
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
