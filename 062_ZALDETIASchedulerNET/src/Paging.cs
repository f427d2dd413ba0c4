/*
 * Carries the settings for a paged data request and converts them to and from XML. The settings
 * are a page number and size, strings named PK, Fields, Tables, SPName, Filters, Filters2, Sorts
 * and Groups, a session ID, an item count and a set of boolean flags. Both serialization methods
 * find every public property by reflection on the runtime type and hand them to the
 * BaseSerialization base class, which does the reading and writing. The DataTable property sits
 * alongside these settings and is the only one marked with SerializationAttribute.
 */
using System.Xml;
using System.Reflection;
using System.Data;

using ZALDETIA.CommonLibrary;

namespace ZALDETIA.SchedulerNET
{
    public class Paging : BaseSerialization
    {
        #region mDataTable
        private DataTable mDataTable;
        /// <summary>
        /// The false flag is read by the base serialization and sets this property apart from the
        /// rest, which carry no SerializationAttribute.
        /// </summary>
        [SerializationAttribute(false)]
        public DataTable DataTable
        {
            get { return mDataTable; }
            set { mDataTable = value; }
        }
        #endregion
        #region GetLIImage
        private bool bGetLIImage;
        public bool GetLIImage
        {
            get { return bGetLIImage; }
            set { bGetLIImage = value; }
        }
        #endregion
        #region GetLIMImage
        private bool bGetLIMImage;
        public bool GetLIMImage
        {
            get { return bGetLIMImage; }
            set { bGetLIMImage = value; }
        }
        #endregion
        #region GetLISpecialOrderImage
        private bool bGetLISpecialOrderImage;
        public bool GetLISpecialOrderImage
        {
            get { return bGetLISpecialOrderImage; }
            set { bGetLISpecialOrderImage = value; }
        }
        #endregion
        #region GetLIAdditionalDrawing
        private bool bGetLIAdditionalDrawing;
        public bool GetLIAdditionalDrawing
        {
            get { return bGetLIAdditionalDrawing; }
            set { bGetLIAdditionalDrawing = value; }
        }
        #endregion
        #region GetLIMAdditionalDrawing
        private bool bGetLIMAdditionalDrawing;
        public bool GetLIMAdditionalDrawing
        {
            get { return bGetLIMAdditionalDrawing; }
            set { bGetLIMAdditionalDrawing = value; }
        }
        #endregion
        #region mGetQuoteHeader
        private bool mGetQuoteHeader;
        public bool GetQuoteHeader
        {
            get { return mGetQuoteHeader; }
            set { mGetQuoteHeader = value; }
        }
        #endregion
        #region mGetContact
        private bool mGetContact;
        public bool GetContact
        {
            get { return mGetContact; }
            set { mGetContact = value; }
        }
        #endregion
        #region mPK
        private string mPK = string.Empty;
        public string PK
        {
            get { return mPK; }
            set { mPK = value; }
        }
        #endregion
        #region mFields
        private string mFields = string.Empty;
        public string Fields
        {
            get { return mFields; }
            set { mFields = value; }
        }
        #endregion
        #region mTables
        private string mTables = string.Empty;
        public string Tables
        {
            get { return mTables; }
            set { mTables = value;}
        }
        #endregion
        #region mSPName
        private string mSPName = string.Empty;
        public string SPName
        {
            get { return mSPName; }
            set { mSPName = value; }
        }
        #endregion
        #region mPageNo
        /// <summary>
        /// Defaults to 1, and PageSize below defaults to 100; both are plain settings with no range
        /// checking, so zero or negative values pass through to whatever reads them.
        /// </summary>
        private int mPageNo = 1;
        public int PageNo
        {
            get { return mPageNo; }
            set { mPageNo = value; }
        }
        #endregion
        #region mPageSize
        private int mPageSize = 100;
        public int PageSize
        {
            get { return mPageSize; }
            set { mPageSize = value; }
        }
        #endregion
        #region mFilters
        private string mFilters = string.Empty;
        public string Filters
        {
            get { return mFilters;}
            set { mFilters = value;}
        }
        #endregion
        #region m_sFilter2
        /// <summary>
        /// Filters2 is stored in m_sFilter2, a separate string from Filters; both start empty.
        /// </summary>
        private string m_sFilter2 = string.Empty;
        public string Filters2
        {
            get { return m_sFilter2; }
            set { m_sFilter2 = value; }
        }
        #endregion
        #region mGetRecordCount
        /// <summary>
        /// The only flag that starts true; every other bool flag in this class starts false.
        /// </summary>
        private bool mGetRecordCount = true;
        public bool GetRecordCount
        {
            get { return mGetRecordCount;}
            set { mGetRecordCount = value;}
        }
        #endregion
        #region mGetData
        private bool mGetData;
        public bool GetData
        {
            get { return mGetData; }
            set { mGetData = value; }
        }
        #endregion
        #region mSorts
        private string mSorts = string.Empty;
        public string Sorts
        {
            get { return mSorts; }
            set { mSorts = value; }
        }
        #endregion
        #region mGroups
        private string mGroups = string.Empty;
        public string Groups
        {
            get { return mGroups; }
            set { mGroups = value; }
        }
        #endregion
        #region mItemCount
        /// <summary>
        /// Nothing in this class computes ItemCount; it is only stored and handed to serialization
        /// with the other properties.
        /// </summary>
        private int mItemCount;
        public int ItemCount
        {
            get { return mItemCount; }
            set { mItemCount = value; }
        }
        #endregion
        #region m_iSessionID
        private int m_iSessionID;
        public int SessionID
        {
            get { return m_iSessionID; }
            set { m_iSessionID = value; }
        }
        #endregion

        /// <summary>
        /// Reads values from sXml into this instance through the base class; because the property
        /// list comes from this.GetType(), a derived class's extra public properties are included
        /// as well.
        /// </summary>
        public void LoadSerialization(string sXml)
        {
            PropertyInfo[] oPropertyInfoCol ;

            oPropertyInfoCol = this.GetType().GetProperties();
            base.LoadSerialization( sXml, this.GetType(), this, oPropertyInfoCol );
        }

        /// <summary>
        /// Writes a Paging element around the properties written by the base class; the caller owns
        /// the writer, which must be positioned where an element may start, and this method neither
        /// flushes nor closes it.
        /// </summary>
        public void GetSerialization(XmlWriter oXmlTextWriter)
        {
            oXmlTextWriter.WriteStartElement("Paging");

            PropertyInfo[] oPropertyInfoCol;

            oPropertyInfoCol  = this.GetType().GetProperties();
            base.GetSerialization(oXmlTextWriter, this.GetType(), this, oPropertyInfoCol) ;

            oXmlTextWriter.WriteEndElement();
        }
    }
}
