using System;
using System.Collections.Generic;
using System.Data.SqlClient;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Container class for holding 0 or more auto test templates
    /// </summary>
    public class PKTestTemplateList : WELLERIABinarySerializationList<PKTestTemplate>
    {

        #region Variable Declarations

        /// <summary>
        /// The version of the list container, written ahead of the templates.
        /// </summary>
        private const Int16 m_iBinarySerializeVersion = 1;

        #endregion

        #region Constructors

        /// <summary>
        /// Default Contructor
        /// </summary>
        public PKTestTemplateList() { }

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="capacity"></param>
        public PKTestTemplateList(int capacity) : base(capacity) { }

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="collection"></param>
        public PKTestTemplateList(IEnumerable<PKTestTemplate> collection) : base(collection) { }

        #endregion

        protected override Int16 BinarySerializeVersion
        {
            // Checked by the list base class on load; other values are rejected.
            get { return m_iBinarySerializeVersion; }
        }

        protected override Type ChildObjectType
        {
            // The list base class creates items of this type when loading.
            get { return typeof(PKTestTemplate); }
        }

    }
}
