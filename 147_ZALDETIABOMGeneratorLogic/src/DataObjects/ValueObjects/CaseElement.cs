/*
 * Pairs a string ID with two IValueRule references, kept as the case option rule and the case
 * value rule. The properties only store and return them, with no validation, so any of the three
 * may be null.
 */
using System.Data.SqlClient;
using System.Xml.Serialization;
using System.Windows.Forms;

namespace ZALDETIA.BOMGenerator.Logic.DataObjects.ValueObjects
{
    public class CaseElement
    {
        #region Properties

        /// <summary>
        /// CaseElementList finds elements by comparing this value with ==, so it serves as the
        /// lookup key there.
        /// </summary>
        public string ID
        {
            get { return sID; }
            set { sID = value; }
        }

        public IValueRule CaseOptionValueRule
        {
            get { return oCaseOptionValueRule; }
            set { oCaseOptionValueRule = value; }
        }

        public IValueRule CaseValueValueRule
        {
            get { return oCaseValueValueRule; }
            set { oCaseValueValueRule = value; }
        }

        #endregion

        #region Private Variables

        private string sID;
        private IValueRule oCaseOptionValueRule;
        private IValueRule oCaseValueValueRule;

        #endregion


    }
}
