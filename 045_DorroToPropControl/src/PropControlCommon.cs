/*
 * Holds the data model behind a property grid. A category keeps an ordered list of attribute
 * items, and a nested category is stored in that same list as an attribute item of type
 * SubCategory whose first value is the child category. The lookup and depth methods walk this
 * structure. Attribute items carry a label, a raw attribute string, a value list, an editor kind
 * and a data kind, plus optional alternate attributes whose row heights add up. Change event
 * arguments pair an item with an answer, kept as an object, as a string and, when it is one, as a
 * list answer.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
namespace DorroTo.PropControl
{
    /// <summary>
    /// A node in the category tree; child categories and plain attributes share one list, so their
    /// display order is the order they were added.
    /// </summary>
    public class PropCategoryItem
    {
        private Guid m_gID;
        private string m_sLabel;
        private bool m_fExpanded;
        private object m_Tag;
        /// <summary>
        /// Each element must be a PropAttributeItem: the typed foreach loops below cast every
        /// element and throw InvalidCastException on anything else.
        /// </summary>
        private ArrayList m_alAttributePropItems;
        public PropCategoryItem(string sLabel)
        {
            // Every category gets a fresh Guid and starts expanded and visible, with no parent.
            m_gID = System.Guid.NewGuid();
            m_sLabel = sLabel;
            m_fExpanded = true;
            m_Tag = null;
            m_alAttributePropItems = new ArrayList();
            this.Visible = true;
            this.ParentCategory = null;
            this.DrawGroupBar = false;
            this.InfoLinkURL = null;
            this.InfoLinkIcon = null;
            this.InfoLinkMessage = null;
        }
        public Guid ID
        {
            get
            {
                return m_gID;
            }
            set
            {
                m_gID = value;
            }
        }
        public string Label
        {
            get
            {
                return m_sLabel;
            }
            set
            {
                m_sLabel = value;
            }
        }
        public object Tag
        {
            get
            {
                return m_Tag;
            }
            set
            {
                m_Tag = value;
            }
        }
        public bool Expanded
        {
            get
            {
                return m_fExpanded;
            }
            set
            {
                m_fExpanded = value;
            }
        }
        public bool Visible { get; set; }
        /// <summary>
        /// Only AddSubCategory assigns this, so a category that was never added under another keeps
        /// null here and counts as a root in Depth.
        /// </summary>
        public PropCategoryItem ParentCategory { get; protected set; }
        public bool DrawGroupBar { get; set; }
        public ArrayList AttributePropItems { get { return m_alAttributePropItems; } }
        public override string ToString()
        {
            return this.m_sLabel;
        }
        /// <summary>
        /// Wraps an existing category in a SubCategory attribute item so it can sit in the same
        /// list as ordinary attributes.
        /// </summary>
        public void AddSubCategory(PropCategoryItem oPCI)
        {
            PropAttributeItem pai = new PropAttributeItem(oPCI.Label, null);
            // The wrapper reuses the category's Guid, so the attribute item and the category it
            // holds can be matched by ID.
            pai.ID = oPCI.ID;
            pai.Type = PropAttributeType.SubCategory;
            // Slot 0 of Values is where GetSubCategories and GetSubCategoryByLabel read the child
            // category back.
            pai.Values.Add(oPCI);
            oPCI.ParentCategory = this;
            m_alAttributePropItems.Add(pai);
        }
        /// <summary>
        /// Same wrapping as the overload above, but it builds the category from a label and returns
        /// it, so the caller can add attributes to it.
        /// </summary>
        public PropCategoryItem AddSubCategory(string sLabel)
        {
            PropCategoryItem newPCI = new PropCategoryItem(sLabel);
            PropAttributeItem pai = new PropAttributeItem(sLabel, null);
            pai.ID = newPCI.ID;
            pai.Type = PropAttributeType.SubCategory;
            pai.Values.Add(newPCI);
            newPCI.ParentCategory = this;
            m_alAttributePropItems.Add(pai);
            return (newPCI);
        }
        public List<PropCategoryItem> GetSubCategories()
        {
            // The capacity is the full item count, an upper bound, since only SubCategory items
            // are copied.
            List<PropCategoryItem> oPCIs = new List<PropCategoryItem>(this.AttributePropItems.Count);
            foreach (PropAttributeItem pai in this.AttributePropItems)
            {
                if (pai.Type == PropAttributeType.SubCategory)
                {
                    oPCIs.Add((PropCategoryItem)pai.Values[0]);
                }
            }
            return (oPCIs);
        }
        /// <summary>
        /// Returns the first direct child in insertion order whose label is equal by case-sensitive
        /// ordinal comparison, or null; grandchildren are not searched.
        /// </summary>
        public PropCategoryItem GetSubCategoryByLabel(string LabelToFind)
        {
            foreach (PropAttributeItem pai in this.AttributePropItems)
            {
                if (pai.Type == PropAttributeType.SubCategory)
                {
                    PropCategoryItem oPCI = (PropCategoryItem)pai.Values[0];
                    if (oPCI.Label == LabelToFind)
                    {
                        return oPCI;
                    }
                }
            }
            return null;
        }
        public PropAttributeItem GetAttributeByLabel(string LabelToFind, bool SkipSubCategories)
        {
            foreach (PropAttributeItem pai in this.AttributePropItems)
            {
                if (pai.Label == LabelToFind)
                    if (!SkipSubCategories || (SkipSubCategories && (pai.Type != PropAttributeType.SubCategory)))
                    {
                        return pai;
                    }
            }
            return null;
        }
        /// <summary>
        /// Used in the indenting of subsections.
        /// </summary>
        /// <returns>The depth this category is located in the PropControl categories.</returns>
        public int Depth()
        {
            // Recurses up the parent chain, for example root 0, its child 1, and a grandchild 2.
            int Depth = 0;
            if (this.ParentCategory != null)
                Depth = this.ParentCategory.Depth() + 1;
            return Depth;
        }
        public string InfoLinkIcon { get; set; }
        public string InfoLinkURL { get; set; }
        public string InfoLinkMessage { get; set; }
    }
    /// <summary>
    /// One row in the grid. Type chooses the editor kind, DataType the kind of data, and Values
    /// holds its entries or, for SubCategory, the child category.
    /// </summary>
    public class PropAttributeItem
    {
        private Guid m_gID;
        private string m_sLabel;
        private string m_sAttribute;
        private object m_Tag;
        private ArrayList m_alValues;
        private PropAttributeType m_eType;
        private bool m_fLocked;
        private PropDataType m_eDataType;
        private Color m_backgroundcolor;
        private ImageList m_imageListIcon;
        private int m_iMaxLength;
        /// <summary>
        /// Starts as an empty array, so the total alternate height is 0 until alternates are
        /// assigned.
        /// </summary>
        private PropAttributeItem[] oAlternateAttributes = new PropAttributeItem[] { };
        private string sAlternateAttributeValue = string.Empty;
        /// <summary>
        /// Default height of one alternate row; the total height is this times the number of
        /// alternates.
        /// </summary>
        private int iAlternateAttributeItemHeight = 13;
        /// <summary>The one-based position a caller asks for the item in its category (243's window group control).</summary>
        public int Index { get; set; }
        public PropAttributeItem(string sLabel, string sAttribute)
        {
            // New items default to static text of Text data, unlocked, on a white background.
            m_gID = System.Guid.NewGuid();
            m_sLabel = sLabel;
            m_sAttribute = sAttribute;
            m_Tag = null;
            m_alValues = new ArrayList();
            m_eType = PropAttributeType.StaticText;
            m_fLocked = false;
            m_eDataType = PropDataType.Text;
            m_backgroundcolor = Color.White;
            // Each item owns a separate ImageList instance unless the property is replaced.
            m_imageListIcon = new ImageList();
            m_iMaxLength = 0;
            this.InfoLinkURL = null;
            this.InfoLinkIcon = null;
            this.InfoLinkMessage = null;
        }
        public ImageList ImageListIcon { get { return m_imageListIcon; } set { m_imageListIcon = value; } }
        public Guid ID { get { return m_gID; } set { m_gID = value; } }
        public string Label { get { return m_sLabel; } set { m_sLabel = value; } }
        public Color BackGroundColor { get { return m_backgroundcolor; } set { m_backgroundcolor = value; } }
        public string Attribute { get { return m_sAttribute; } set { m_sAttribute = value; } }
        public object Tag { get { return m_Tag; } set { m_Tag = value; } }
        public ArrayList Values { get { return m_alValues; } set { m_alValues = value; } }
        public PropAttributeType Type { get { return m_eType; } set { m_eType = value; } }
        public bool Locked { get { return m_fLocked; } set { m_fLocked = value; } }
        public PropDataType DataType { get { return m_eDataType; } set { m_eDataType = value; } }
        public int MaxLength { get { return m_iMaxLength; } set { m_iMaxLength = value; } }
        public PropAttributeItem[] AlternateAttributes
        {
            get
            {
                return this.oAlternateAttributes;
            }
            set
            {
                if (this.oAlternateAttributes != value)
                {
                    this.oAlternateAttributes = value;
                }
            }
        }
        public string AlternateAttributeValue
        {
            get
            {
                return this.sAlternateAttributeValue;
            }
            set
            {
                if (this.sAlternateAttributeValue != value)
                {
                    this.sAlternateAttributeValue = value;
                }
            }
        }
        public int AlternateAttributeItemHeight
        {
            get
            {
                return this.iAlternateAttributeItemHeight;
            }
            set
            {
                if (this.iAlternateAttributeItemHeight != value)
                {
                    this.iAlternateAttributeItemHeight = value;
                }
            }
        }
        /// <summary>
        /// A non-empty AlternateAttributeValue takes precedence; with the default empty string the
        /// plain Attribute is returned.
        /// </summary>
        public string GetAttributeValue()
        {
            if (this.AlternateAttributeValue.Length > 0)
            {
                return this.AlternateAttributeValue;
            }
            return this.Attribute;
        }
        /// <summary>
        /// With the default height 13 and three alternates this gives 39; with no alternates it
        /// gives 0.
        /// </summary>
        public int GetAlternateAttributesTotalHeight()
        {
            return this.AlternateAttributeItemHeight * this.AlternateAttributes.Length;
        }
        public string InfoLinkIcon { get; set; }
        public string InfoLinkURL { get; set; }
        public string InfoLinkMessage { get; set; }
    }
    /// <summary>
    /// Carries the changed item and its new answer. The constructors route the answer through the
    /// SetAnswer overload matching its static type.
    /// </summary>
    public class PropChangeEventArgs
    {
        public PropChangeEventArgs()
        {
        }
        public PropChangeEventArgs(PropAttributeItem Attribute)
        {
            this.Attribute = Attribute;
        }
        public PropChangeEventArgs(PropAttributeItem Attribute, PropListAnswer Answer)
        {
            this.Attribute = Attribute;
            SetAnswer(Answer);
        }
        public PropChangeEventArgs(PropAttributeItem Attribute, object Answer)
        {
            this.Attribute = Attribute;
            SetAnswer(Answer);
        }
        public PropChangeEventArgs(PropAttributeItem Attribute, string Answer)
        {
            this.Attribute = Attribute;
            SetAnswer(Answer);
        }
        public PropAttributeItem Attribute;
        public object Answer;
        public string StringAnswer { get; set; }
        public PropListAnswer ListAnswer { get; set; }
        /// <summary>
        /// A string answer is its own StringAnswer and clears any earlier ListAnswer.
        /// </summary>
        internal void SetAnswer(string Answer)
        {
            this.Answer = Answer;
            this.StringAnswer = Answer;
            this.ListAnswer = null;
        }
        internal void SetAnswer(PropListAnswer Answer)
        {
            this.Answer = Answer;
            // A null list answer sets StringAnswer to null instead of calling ToString on it.
            this.StringAnswer = Answer == null ? null : Answer.ToString();
            this.ListAnswer = Answer;
        }
        /// <summary>
        /// Used when the answer's static type is object. A PropListAnswer passed this way still
        /// fills ListAnswer.
        /// </summary>
        internal void SetAnswer(object Answer)
        {
            this.Answer = Answer;
            // A null answer leaves StringAnswer and ListAnswer as they were, and a non-list answer
            // leaves ListAnswer untouched.
            if (Answer != null)
            {
                this.StringAnswer = Answer.ToString();
                if (Answer is PropListAnswer)
                {
                    this.ListAnswer = (PropListAnswer)Answer;
                }
            }
        }
    }
    /// <summary>
    /// A choice from a list, identified by a Guid, by an integer, or by neither, depending on the
    /// constructor used.
    /// </summary>
    public class PropListAnswer
    {
        private Guid m_gID;
        private string m_sDisplayName;
        public PropListAnswer()
        {
            // The parameterless form keeps Guid.Empty, an empty display name and IntID 0.
            m_gID = Guid.Empty;
            m_sDisplayName = "";
            this.IntID = 0;
        }
        public PropListAnswer(string DisplayName, Guid ID)
        {
            m_gID = ID;
            m_sDisplayName = DisplayName;
            this.IntID = 0;
        }
        public PropListAnswer(string DisplayName, int IntID)
        {
            m_gID = Guid.Empty;
            m_sDisplayName = DisplayName;
            this.IntID = IntID;
        }
        public Guid ID { get { return m_gID; } set { m_gID = value; } }
        public int IntID { get; set; }
        public string DisplayName { get { return m_sDisplayName; } set { m_sDisplayName = value; } }
        /// <summary>
        /// The display name is what SetAnswer stores as StringAnswer for a list answer.
        /// </summary>
        public override string ToString() { return m_sDisplayName; }
    }
    public class CheckBoxComboBoxItemChangedEventArgs
    {
        public CheckBoxComboBoxItemChangedEventArgs(PropAttributeItem attribute, CheckBoxComboBoxItem changedItem, CheckBoxComboBoxListControl parentCheckBoxComboBox)
        {
            Attribute = attribute;
            ChangedItem = changedItem;
            // The parent is read through a cast of changedItem.Parent, so changedItem must be
            // non-null and its Parent must be a CheckBoxComboBoxListControl, or this throws.
            ParentCheckBoxComboBox = (CheckBoxComboBoxListControl)changedItem.Parent;
        }
        public PropAttributeItem Attribute { get; private set; }
        public CheckBoxComboBoxItem ChangedItem { get; private set; }
        public CheckBoxComboBoxListControl ParentCheckBoxComboBox { get; private set; }
    }
    /// <summary>
    /// Pairs a category name with an expanded flag; it is visible only inside this assembly.
    /// </summary>
    class CategoryState
    {
        private string m_sName;
        private bool m_bExpanded;
        public CategoryState(string Name, bool Expanded)
        {
            m_sName = Name;
            m_bExpanded = Expanded;
        }
        public string Name { get { return m_sName; } set { m_sName = value; } }
        public bool Expanded { get { return m_bExpanded; } set { m_bExpanded = value; } }
    }
    /// <summary>
    /// Editor kinds, numbered in order from StaticText 0 to SubCategory 10, DropDownCheckBox 11 and
    /// Unknown 12.
    /// </summary>
    public enum PropAttributeType
    {
        StaticText,
        EditText,
        DropList,
        DropDown,
        CustomA,
        CustomB,
        PictureList,
        DropDownImage,
        DateTimeRange,
        TextBoxWithCheckBox,
        SubCategory,
        DropDownCheckBox,
        Unknown,
        /// <summary>
        /// An alias: Unspecified and Unknown are both 12 and compare equal.
        /// </summary>
        Unspecified = Unknown
    }
    public enum PropDataType
    {
        /// <summary>
        /// Text 0, Integer 1 and Float 2 follow the default numbering.
        /// </summary>
        Text,
        Integer,
        Float,
        // Named by the older DEC controls (243).
        String = Text,
        /// <summary>
        /// Set explicitly to 3, just past Float, so it does not share a value the way String shares
        /// 0 with Text.
        /// </summary>
        Character = 3
    }
}
