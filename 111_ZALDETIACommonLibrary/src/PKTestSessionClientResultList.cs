using System;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    ///  An in memory collection of <see cref="PKTestSessionClientResult"/> objects to designate the current client test result for each testcase in a given test session ID. This lits
    ///  holds <see cref="PKTestSessionClientResult"/> for ALL testcases in a give testsession ID.
    /// </summary>
    public class PKTestSessionClientResultList : WELLERIABinarySerializationList<PKTestSessionClientResult>
    {
        /// <summary>
        /// Declared but not read in this class; the version reported to the base list is the
        /// literal in BinarySerializeVersion below.
        /// </summary>
        private const Int16 m_iBinarySerializeVersion = 1;

        /// <summary>
        /// Version of the list's own binary layout, reported to the base list. Raise it whenever
        /// the stored list format changes.
        /// </summary>
        protected override Int16 BinarySerializeVersion
        {
            get
            {
                return 1;
            }
        }

        /// <summary>
        /// The type of item the base list holds. It must stay PKTestSessionClientResult to match
        /// the generic argument.
        /// </summary>
        protected override Type ChildObjectType
        {
            get
            {
                return typeof(PKTestSessionClientResult);
            }
        }
    }
}
