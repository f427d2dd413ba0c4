using System;
using System.Collections.Generic;

namespace WeltaRiaEditor.RuleBuilder.UI
{
    /// <summary>
    /// Holds information about what rules are moving and where
    /// </summary>
    public class ItemsMovedArgs : EventArgs
    {
        /// <summary>
        /// -2 is the "not supplied" value for IDs and orders in every args class in this file.
        /// Handlers must test for -2, not 0.
        /// </summary>
        public ItemsMovedArgs()
        {
            // The lists start empty rather than null, so senders can Add to them and handlers can
            // enumerate them without null checks.
            this.RulesMoving = new List<ARuleNode>();
            this.RulesChangingGroups = new List<ARuleNode>();
            this.GroupsMoving = new List<ARuleNode>();
            // With DestinationRule null, the rules are added to this group rather than placed
            // relative to a rule.
            this.DestinationGroupID = -2;
        }

        /// <summary>
        /// Gets the list of rules that are moving
        /// </summary>
        public List<ARuleNode> RulesMoving { get; set; }

        /// <summary>
        /// Gets the list of rules that are changing groups
        /// </summary>
        public List<ARuleNode> RulesChangingGroups { get; set; }

        /// <summary>
        /// Gets the list of groups that are moving
        /// </summary>
        public List<ARuleNode> GroupsMoving { get; set; }

        /// <summary>
        /// Gets the destination rule - null if we are adding to the rule node's group
        /// </summary>
        public ARuleNode DestinationRule { get; set; }

        /// <summary>
        /// What is the destination group ID?
        /// </summary>
        public int DestinationGroupID { get; set; }
    }

    /// <summary>
    /// Holds information about groups being created
    /// </summary>
    public class NewGroupArgs : EventArgs
    {
        /// <summary>
        /// Prepares a new instance of the class
        /// </summary>
        public NewGroupArgs()
        {
            // Both IDs stay -2 until the sender fills in the parent or the handler fills in the
            // new group's ID.
            this.ParentGroupID = -2;
            this.ID = -2;
        }

        /// <summary>
        /// Gets and sets the parent group ID
        /// </summary>
        public int ParentGroupID { get; set; }

        /// <summary>
        /// Gets or sets the ID of the group being created
        /// </summary>
        public int ID { get; set; }
    }

    /// <summary>
    /// Holds information about a context check that requires the control's parent process
    /// to handle the context event
    /// </summary>
    public class ContextMenuCheckArgs : EventArgs
    {
        /// <summary>
        /// Prepares a new instance of the class
        /// </summary>
        public ContextMenuCheckArgs()
        {
            // No choices are allowed until the handler widens AllowedChoices.
            this.SelectedRules = new List<ARuleNode>();
            this.AllowedChoices = ContextMenuChoices.None;
        }

        /// <summary>
        /// Gets or sets the list of rules that are selected
        /// </summary>
        public List<ARuleNode> SelectedRules { get; set; }

        /// <summary>
        /// Gets or sets the available choices
        /// </summary>
        public ContextMenuChoices AllowedChoices { get; set; }
    }

    /// <summary>
    /// Holds information about a rule being edited
    /// </summary>
    public class EditRuleArgs : EventArgs
    {
        /// <summary>
        /// Prepares a new instance of the class
        /// </summary>
        public EditRuleArgs()
        {
            // RuleID is -2 until the sender sets the rule to edit.
            this.RuleID = -2;
        }

        /// <summary>
        /// Gets or sets the rule that requested editing
        /// </summary>
        public int RuleID { get; set; }
    }


    /// <summary>
    /// Holds information about a group being edited
    /// </summary>
    public class EditGroupArgs : EventArgs
    {
        /// <summary>
        /// Prepares a new instance of the class
        /// </summary>
        public EditGroupArgs()
        {
            // NewName null and NewParentGroupID -2 each mean "unchanged". A handler checks them
            // independently, because one edit may change only the name or only the parent.
            this.GroupID = -2;
            this.NewName = null;
            this.NewParentGroupID = -2;
            this.ForceExpand = false;
        }

        /// <summary>
        /// Gets and sets the group that is being edited
        /// </summary>
        public int GroupID { get; set; }

        /// <summary>
        /// Gets and sets the new name of the group that was changed -
        /// is null if the name was not changed
        /// </summary>
        public string NewName { get; set; }

        /// <summary>
        /// Gets and sets the new parent of the group that was changed
        /// is -2 if there was no change
        /// </summary>
        public int NewParentGroupID { get; set; }

        /// <summary>
        /// Gets and sets whether to force-expand the group that was edited
        /// </summary>
        public bool ForceExpand { get; set; }
    }


    /// <summary>
    /// Holds information about a group that requests deletion
    /// </summary>
    public class DeleteGroupArgs : EventArgs
    {
        /// <summary>
        /// Prepares a new instance of the class
        /// </summary>
        public DeleteGroupArgs()
        {
            // ParentGroupID says where the deleted group's rules go. -2 means it was not supplied.
            this.GroupID = -2;
            this.ParentGroupID = -2;
        }

        /// <summary>
        /// Gets and sets the group that should be deleted
        /// </summary>
        public int GroupID { get; set; }

        /// <summary>
        /// Gets and sets the parent group that a deleted group's
        /// rules should be placed in
        /// </summary>
        public int ParentGroupID { get; set; }
    }

    /// <summary>
    /// Holds information about a rule being created
    /// </summary>
    public class NewRuleArgs : EventArgs
    {
        /// <summary>
        /// Prepares a new instance of the class
        /// </summary>
        public NewRuleArgs()
        {
            // settings
            this.ID = -2;
            // ID stays -2 until the handler creates the rule and writes the new ID back.
            // DesiredOrder -2 asks the handler to choose the position.
            this.DesiredOrder = -2;
            this.RefreshRulesAfterCreation = false;
        }

        /// <summary>
        /// Gets and sets the rule's desired order - pass in -2 if not desired (calculate the most logical location)
        /// </summary>
        public int DesiredOrder { get; set; }

        /// <summary>
        /// Gets and sets whether or not to refresh the rule tree after creation is complete
        /// </summary>
        public bool RefreshRulesAfterCreation { get; set; }

        /// <summary>
        /// Gets and sets the newly created rule's ID
        /// </summary>
        public int ID { get; set; }
    }

    /// <summary>
    /// Holds information about a rule being created
    /// </summary>
    public class CopyRuleArgs : EventArgs
    {
        /// <summary>
        /// Prepares a new instance of the class
        /// </summary>
        public CopyRuleArgs()
        {
            // settings
            this.ID = -2;
            // SourceRuleID names the rule to copy, and ID receives the copy's ID. Both are -2
            // until set.
            this.SourceRuleID = -2;
            this.DesiredOrder = -2;
            this.RefreshRulesAfterCreation = false;
        }

        /// <summary>
        /// Gets or sets the ID of the source rule
        /// </summary>
        public int SourceRuleID { get; set; }

        /// <summary>
        /// Gets and sets the rule's desired order - pass in -2 if not desired (calculate the most logical location)
        /// </summary>
        public int DesiredOrder { get; set; }

        /// <summary>
        /// Gets and sets whether or not to refresh the rule tree after creation is complete
        /// </summary>
        public bool RefreshRulesAfterCreation { get; set; }

        /// <summary>
        /// Gets and sets the newly created rule's ID
        /// </summary>
        public int ID { get; set; }
    }
}
