using System;
using System.ComponentModel;
using System.Windows;

namespace ZALDETIA.GlobalChanges
{
    /// <summary>
    /// This defines a line item with check box selection
    /// </summary>
    [Serializable]
    public class GCLineItem : INotifyPropertyChanged
    {
        /// <summary>
        /// Basic constructor
        /// </summary>
        public GCLineItem()
        { }

        /// <summary>
        /// Constructor that makes a deep clone of itself
        /// </summary>
        public GCLineItem(GCLineItem orig)
        {
            //Copy all properties.
            m_bIsChecked = orig.m_bIsChecked;
            // m_bIsChecked is copied through the field, so no PropertyChanged is raised. The
            // original's subscribers are not carried over, so a clone starts with no listeners.
            IsEnabled = orig.IsEnabled;
            IsLIMWithMultipleLines = orig.IsLIMWithMultipleLines;
            SwitchBackgroundColor = orig.SwitchBackgroundColor;
            IsVisible = orig.IsVisible;
            LIMIndexInQuote = orig.LIMIndexInQuote;
            LineItemID = orig.LineItemID;
            LineItemMasterID = orig.LineItemMasterID;
            CommentRoom = orig.CommentRoom;
            DisplayDescription = orig.DisplayDescription;
            LineItemNumber = orig.LineItemNumber;
            BrandID = orig.BrandID;
        }

        /// <summary>
        /// The window reads this from the first line of the first edit when it records usage
        /// statistics.
        /// </summary>
        public int BrandID { get; set; }

        #region Properties
        private bool m_bIsChecked = false;
        /// <summary>
        /// Whether line item checkbox is checked(selected) 
        /// </summary>
        public bool IsChecked
        {
            get { return m_bIsChecked; }
            set
            {
                // An unchanged value raises nothing. This keeps the copying loops in the window
                // from firing for lines already in that state.
                if (m_bIsChecked == value) return;
                m_bIsChecked = value;
                RaisePropertyChanged("IsChecked");
            }
        }

        /// <summary>
        /// Whether line item is LIM that has multiple lines
        /// </summary>
        public bool IsLIMWithMultipleLines { get; set; }

        /// <summary>
        /// Whether line item checkbox is enabled 
        /// </summary>
        public bool IsEnabled { get; set; }

        /// <summary>
        /// Whether Line Item row is visible
        /// </summary>
        public Visibility IsVisible { get; set; }

        /// <summary>
        /// Checkbox's associated line item master id (empty if not found)
        /// </summary>
        public Guid LineItemMasterID { get; set; }

        /// <summary>
        /// Checkbox's associated line item id (empty if not found)
        /// </summary>
        public Guid LineItemID { get; set; }

        /// <summary>
        /// Line item number for display
        /// </summary>
        public string LineItemNumber { get; set; }

        /// <summary>
        /// Line item comment room for display
        /// </summary>
        public string CommentRoom { get; set; }

        /// <summary>
        /// Line item display description for display
        /// </summary>
        public string DisplayDescription { get; set; }

        /// <summary>
        /// Index of the line item master in the quote
        /// </summary>
        public int LIMIndexInQuote { get; set; }

        /// <summary>
        /// switch background color between White/Gray 
        /// </summary>
        public bool SwitchBackgroundColor { get; set;}
        #endregion Properties

        #region Events

        public event PropertyChangedEventHandler PropertyChanged;

        private void RaisePropertyChanged(string propName)
        {
            // The handler is taken into a local so it cannot become null between the check and the
            // call.
            PropertyChangedEventHandler ph = PropertyChanged;
            if(ph != null)
            {
                ph(this, new PropertyChangedEventArgs(propName));
            }
        }
        #endregion
    }
}
