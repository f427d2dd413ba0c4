/*
 * Holds display settings for a line item in one view: back color, visibility, and whether and in
 * what color user-entered parts are shown. The parameterless constructor chains to the view
 * constructor with QuoteView. Other settings start as white, visible, no part coloring and an
 * empty color string, and no setter checks its value.
 */
#region Using
using System.Drawing;
#endregion Using

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Display style of a line item
    /// </summary>
    public class LineItemStyle
    {
        #region Member Variables

        private bool m_bColorUserEnteredParts;
        private LineItemViews m_eLineItemView;
        private Color m_cBackColor = Color.White;
        private bool m_bVisible = true;
        /// <summary>
        /// The part color is kept as a string, not a Color; nothing here parses or checks it.
        /// </summary>
        private string m_sUserEnteredPartColor = "";

        #endregion Member Variables

        #region Constructor
        /// <summary>
        /// Creates a style for the given view type
        /// </summary>
        /// <param name="viewType"></param>
        public LineItemStyle( LineItemViews viewType ) 
        {
            // Only the view is set here; the other fields keep their initializer defaults.
            m_eLineItemView = viewType;
        }
        /// <summary>
        /// Creates a style for the quote view
        /// </summary>
        public LineItemStyle() : this( LineItemViews.QuoteView )
        {
        }
        #endregion constructor

        #region Public Properties

        public Color BackColor
        {
            get
            {
                return ( m_cBackColor );
            }
            set
            {
                m_cBackColor = value;
            }
        }
        public bool Visible
        {
            get
            {
                return( m_bVisible );
            }
            set
            {
                m_bVisible = value;
            }
        }
        public string UserEnteredPartColor
        {
            get
            {
                return(m_sUserEnteredPartColor);
            }
            set
            {
                m_sUserEnteredPartColor = value;
            }
        }
        public bool ColorUserEnteredParts
        {
            get
            {
                return( m_bColorUserEnteredParts );
            }
            set
            {
                m_bColorUserEnteredParts = value;
            }
        }



        public LineItemViews LineItemView
        {
            get
            {
                return( m_eLineItemView );
            }
            set
            {
                m_eLineItemView = value;
            }
        }

        #endregion
    }
}
