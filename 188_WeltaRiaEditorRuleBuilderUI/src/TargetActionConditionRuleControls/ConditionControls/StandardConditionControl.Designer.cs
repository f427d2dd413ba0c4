using System;
using System.Collections.Generic;
using System.Windows.Forms;
using TenTec.Windows.iGridLib;
using WeltaRiaEditor.PKScriptGenerator;

namespace WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.ConditionControls
{
    /// <summary>
    /// The condition control's state and layout: the tree of fields a condition can be made of,
    /// the grid of conditions (one group of rows a case; the cases are or'ed), the assign buttons and
    /// the toolbar, and the relationship and option lists the condition rows are filled from.
    /// </summary>
    public partial class StandardConditionControl
    {
        private const string COLKEY_VISIBILITY = "Visibility";

        private SimpleRule oSourceRule;
        private CustomFunctionTypes oCustomFunctionType;
        private int iPriceBookID;
        private bool bShowCustomSizingConditions;
        private bool bShowWindowLocationConditions;
        private bool bShowWindowQAConditions = true;
        private bool bShowGrilleAppQACondiations = true;
        private bool bShowWrappingQAConditions = true;
        private bool bShowGrilleAppConditions = true;
        private bool bShowGrillePatternConditions = true;
        private bool bShowWindowDAConditions = true;

        private int m_iCurrentCase = 1;
        private int m_iPasteIntoCase = 1;
        private int m_iNumOfAndOrRules;
        private bool m_IncludeCustom;
        private bool m_bSetVisibilityColumnData;
        private QuestionConditionTypes m_oInsertQuestionConditionType;
        private readonly List<String> m_lActiveErrors = new List<String>();
        private readonly List<String> m_lDataErrors = new List<String>();
        private Dictionary<string, bool> m_dicCollapseState = new Dictionary<string, bool>();

        private readonly Dictionary<string, iGDropDownList> oAvailableRelationshipTypeListings = new Dictionary<string, iGDropDownList>();
        private readonly iGDropDownList oAvailableCustomSizingOptions = new iGDropDownList();
        private readonly iGDropDownList oAvailableWindowLocationOptions = new iGDropDownList();
        private readonly iGDropDownList oAvailableShapeTypeOptions = new iGDropDownList();

        public event EventHandler v;
        public event EventHandler w;
        public event EventHandler x;
        public event EventHandler y;
        public event EventHandler z;
        public event EventHandler aa;
        public event EventHandler ab;
        public event EventHandler ac;
        public event EventHandler ad;
        public event EventHandler ae;
        public event EventHandler af;
        public event EventHandler ag;

        private TreeView tvAvailableFields;
        private Button btnAssign;
        private Button btnUnassign;

        public StandardConditionControl()
        {
            InitializeComponent();

            // "=" and "<>", "=" alone, or every relationship, each shown as its editor spelling.
            oAvailableRelationshipTypeListings["EqualOrNotEqual"] = CreateRelationshipListing(ConditionTypes.Equal, ConditionTypes.NotEqual);
            oAvailableRelationshipTypeListings["EqualOnly"] = CreateRelationshipListing(ConditionTypes.Equal);
            oAvailableRelationshipTypeListings["All"] = CreateRelationshipListing(ConditionTypes.Equal, ConditionTypes.NotEqual, ConditionTypes.GreaterThan,
                ConditionTypes.GreaterThanOrEqual, ConditionTypes.LessThan, ConditionTypes.LessThanOrEqual);

            // The option lists hold each member's number, as the rows compare them to the rule's.
            AddOptions(oAvailableCustomSizingOptions, typeof(CustomSizings));
            AddOptions(oAvailableWindowLocationOptions, typeof(WeltaRia.StandardWindowLocations));
            AddOptions(oAvailableShapeTypeOptions, typeof(ShapeGroups));
        }

        private static iGDropDownList CreateRelationshipListing(params ConditionTypes[] Types)
        {
            iGDropDownList oListing = new iGDropDownList();
            foreach (ConditionTypes oType in Types)
                oListing.Items.Add(oType, ConditionTypeDescriptorAttribute.GetAttribute(oType).VBDescription);
            return oListing;
        }

        private static void AddOptions(iGDropDownList Options, Type EnumType)
        {
            foreach (object oValue in Enum.GetValues(EnumType))
                if ((int)oValue != 0)
                    Options.Items.Add((int)oValue, Enum.GetName(EnumType, oValue));
        }

        private void InitializeComponent()
        {
            this.tvAvailableFields = new TreeView();
            this.btnAssign = new Button();
            this.btnUnassign = new Button();
            this.iGridConditions = new iGrid();
            ToolStrip tsConditions = new ToolStrip();
            FlowLayoutPanel pnlAssign = new FlowLayoutPanel();
            this.SuspendLayout();

            this.tvAvailableFields.Dock = DockStyle.Left;
            this.tvAvailableFields.Width = 220;
            this.tvAvailableFields.HideSelection = false;
            this.tvAvailableFields.AfterSelect += new TreeViewEventHandler(this.tvAvailableFields_AfterSelect);
            this.tvAvailableFields.KeyUp += new KeyEventHandler(this.tvAvailableFields_KeyUp);
            this.tvAvailableFields.DoubleClick += new EventHandler(this.tvAvailableFields_DoubleClick);

            this.btnAssign.Text = ">";
            this.btnAssign.Width = 30;
            this.btnAssign.Enabled = false;
            this.btnAssign.Click += new EventHandler(this.btnAssign_Click);
            this.btnUnassign.Text = "<";
            this.btnUnassign.Width = 30;
            this.btnUnassign.Click += new EventHandler(this.btnUnassign_Click);
            pnlAssign.FlowDirection = FlowDirection.TopDown;
            pnlAssign.Dock = DockStyle.Left;
            pnlAssign.Width = 36;
            pnlAssign.Controls.Add(this.btnAssign);
            pnlAssign.Controls.Add(this.btnUnassign);

            tsConditions.Dock = DockStyle.Top;
            tsConditions.Items.Add("Add Case", null, this.tsbAddCase_Click);
            tsConditions.Items.Add("Insert", null, this.tsbInsert_Click);
            tsConditions.Items.Add("Delete", null, this.tsbDelete_Click);
            tsConditions.Items.Add("Move Up", null, this.tsbMoveUp_Click);
            tsConditions.Items.Add("Move Down", null, this.tsbMoveDown_Click);
            tsConditions.Items.Add("Expand All", null, this.tsbExpandAll_Click);
            tsConditions.Items.Add("Collapse All", null, this.tsbCollapseAll_Click);
            tsConditions.Items.Add("Copy", null, this.tsbCopy_Click);
            tsConditions.Items.Add("Paste", null, this.tsbPaste_Click);

            this.iGridConditions.Dock = DockStyle.Fill;
            this.iGridConditions.Cols.Add("Case", "Case", 40);
            this.iGridConditions.Cols.Add("Field", "Field", 200);
            this.iGridConditions.Cols.Add("Relationship", "Relationship", 80);
            this.iGridConditions.Cols.Add("Value", "Value", 200);
            this.iGridConditions.Cols.Add(COLKEY_VISIBILITY, "Visibility", 60).Visible = false;
            this.iGridConditions.CellClick += new iGCellClickEventHandler(this.iGridConditions_CellClick);
            this.iGridConditions.RowHdrClick += new iGRowHdrClickEventHandler(this.iGridConditions_RowHdrClick);
            this.iGridConditions.KeyDown += new KeyEventHandler(this.iGridConditions_KeyDown);

            this.Controls.Add(this.iGridConditions);
            this.Controls.Add(pnlAssign);
            this.Controls.Add(this.tvAvailableFields);
            this.Controls.Add(tsConditions);
            this.Name = "StandardConditionControl";
            this.Size = new System.Drawing.Size(600, 220);
            this.ResumeLayout(false);
        }
    }
}
