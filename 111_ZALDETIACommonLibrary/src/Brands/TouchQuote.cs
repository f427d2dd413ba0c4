/*
 * Records which PK versions and brands are transformation releases, in a list searchable by PK
 * version.
 */
using System.Collections.Generic;
using System;

namespace ZALDETIA.CommonLibrary.Brands
{
    public class TransformationPKInfo
    {
        public int PKVersion { get; set; }
        public int BrandID { get; set; }
        public bool IsTransformationRelease { get; set; }
        public DateTime DateReleased { get; set; }
    }

    public class TransformationPKInfoList : List<TransformationPKInfo>
    {
        /// <summary>
        /// Linear scan that returns true at the first matching PKVersion and false for an empty
        /// list.
        /// </summary>
        public bool ContainsPKVersion(int PKVersionID)
        {
            foreach (TransformationPKInfo oPKInfo in this)
            {
                if (oPKInfo.PKVersion == PKVersionID)
                {
                    return (true);
                }
            }
            return (false);
        }
    }
}
