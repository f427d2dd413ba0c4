/*
 * Typed collection of POLimitedInfo whose binary serialization comes from its generic base, which
 * takes its stream version and element type from the two overrides here.
 */
using System;

namespace ZALDETIA.CommonLibrary.Purchasing
{
    public class POLimitedInfoList : WELLERIABinarySerializationList<POLimitedInfo>
    {
        #region Indexers

        #region Index Notes (do not delete!)
        /// arguments: index="0"
        #endregion

        public new POLimitedInfo this[int indexin]
        {
            get { return base[indexin]; }
            set { base[indexin] = value; }
        }

        #endregion

        #region Binary Serialization

        private const short m_iBinarySerializeVersion = 1;
        /// <summary>
        /// Version for the list's own stream, separate from each element's version constant.
        /// </summary>
        protected override short BinarySerializeVersion { get { return m_iBinarySerializeVersion; } }
        protected override Type ChildObjectType
        {
            get { return typeof(POLimitedInfo); }
        }
        #endregion

    }
}
