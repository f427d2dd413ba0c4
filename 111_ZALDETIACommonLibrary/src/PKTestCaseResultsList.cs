using System;
using System.Collections.Generic;
using System.Data.SqlClient;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// This class is a container for holding all of the pk test results that are the
    /// result of an test
    /// </summary>
    public class PKTestCaseResultsList : WELLERIABinarySerializationList<PKTestCaseResults>
    {

        #region Variable Declarations

        private const Int16 m_iBinarySerializeVersion = 1;

        #endregion

        #region Constructors

        /// <summary>
        /// Default Constructor
        /// </summary>
        public PKTestCaseResultsList() { }

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="capacity"></param>
        public PKTestCaseResultsList(int capacity) : base(capacity) { }

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="collection"></param>
        public PKTestCaseResultsList(IEnumerable<PKTestCaseResults> collection) : base(collection) { }

        #endregion


        /// <summary>
        /// The list base class writes and checks this version ahead of the items.
        /// </summary>
        protected override Int16 BinarySerializeVersion
        {
            get { return m_iBinarySerializeVersion; }
        }

        /// <summary>
        /// The list base class uses this type to create items when loading.
        /// </summary>
        protected override Type ChildObjectType
        {
            get { return typeof(PKTestCaseResults); }
        }

    }
}
