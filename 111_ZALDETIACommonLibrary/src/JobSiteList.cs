/*
 * Binds the generic binary-serializable list base to JobSite elements. Two overrides supply its
 * own version number, 1, and JobSite as the child type.
 */
using System;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    public class JobSiteList : WELLERIABinarySerializationList<JobSite>
    {

        #region Binary Serialize

        private const Int16 m_iBinarySerializeVersion = 1;
        protected override Int16 BinarySerializeVersion
        {
            get
            {
                return JobSiteList.m_iBinarySerializeVersion;
            }
        }

        protected override Type ChildObjectType
        {
            get
            {
                return typeof(JobSite);
            }
        }

        #endregion

    }
}
