/*
 * Parameters for a quote display programming point: the quote and application object from the base
 * class, an optional callback for setting the note field, and five untyped data slots. All members
 * are plain get/set wrappers, so values pass through unchanged, and every one starts null.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    public class DisplayQuoteInfo : BaseQuoteProgrammingPointParams
    {
        #region  Declare new
        private DisplayQuoteCallBackFunction m_dSetNoteCallBack;
        /// <summary>
        /// Slots with no fixed meaning in this class; their contents are set and read by code that
        /// uses these parameters.
        /// </summary>
        private object m_oExtraData1;
        private object m_oExtraData2;
        private object m_oExtraData3;
        private object m_oExtraData4;
        private object m_oExtraData5;

        public DisplayQuoteInfo(clsApplicationObject appObject, clsQuotation quote)
            : base(appObject, quote)
        {
        }
        #endregion
        #region Declare Properties

        /// <summary>
        /// Any call back function for when the note field is set. Need this for both after display and after copy.
        /// </summary>
        public delegate object DisplayQuoteCallBackFunction(object Param);
        /// <summary>
        /// Null unless assigned, since the constructor leaves it alone, so code invoking it has to
        /// check for null.
        /// </summary>
        public DisplayQuoteCallBackFunction SetNoteCallBack
        {
            get { return m_dSetNoteCallBack; }
            set { m_dSetNoteCallBack = value; }
        }

        public object ExtraData1
        {
            get { return m_oExtraData1; }
            set { m_oExtraData1 = value; }
        }

        public object ExtraData2
        {
            get { return m_oExtraData2; }
            set { m_oExtraData2 = value; }
        }

        public object ExtraData3
        {
            get { return m_oExtraData3; }
            set { m_oExtraData3 = value; }
        }

        public object ExtraData4
        {
            get { return m_oExtraData4; }
            set { m_oExtraData4 = value; }
        }

        public object ExtraData5
        {
            get { return m_oExtraData5; }
            set { m_oExtraData5 = value; }
        }
        #endregion
    }
}
