/*
 * Describes a lookup function: ID, Name, a repository flag and two string arrays holding parameter
 * names and parameter values. FunctionType always reports LookupFunction. The arrays are stored
 * independently, so nothing here keeps their lengths equal. No constructor is declared, so
 * everything starts null or false.
 */
using System.Data.SqlClient;
using System.Xml.Serialization;
using System.Windows.Forms;

namespace ZALDETIA.BOMGenerator.Logic.DataObjects.VirtualFunctionObjects
{
    public class LookupFunction : IVirtualFunction
    {
        #region Class Properties
        public string ID
        {
            get { return sID; }
            set { sID = value; }
        }

        public string Name
        {
            get { return sName; }
            set { sName = value; }
        }

        public string[] ParameterNames
        {
            get { return sParameterNames; }
            set { sParameterNames = value; }
        }

        /// <summary>
        /// The setter keeps the caller's array reference, so later changes to that array appear
        /// here too.
        /// </summary>
        public string[] ParameterValues
        {
            get { return sParameterValues; }
            set { sParameterValues = value; }
        }

        public FunctionTypes FunctionType
        {
            get { return FunctionTypes.LookupFunction; }
        }

        public bool RepositoryFunction
        {
            get { return bRepositoryFunction; }
            set { bRepositoryFunction = value; }
        }

        #endregion

        #region Private Variables

        private string sID;
        private string sName;
        private bool bRepositoryFunction;
        private string[] sParameterNames;
        private string[] sParameterValues;
        #endregion
    }
}
