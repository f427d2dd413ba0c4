using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.IDataAccess;
using System;
using System.Data.SqlClient;

namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
    {
        /// <summary>
        /// Gets a <see cref="TransformationPKInfoList"/> containing the details of the Product Kit Versions which are defined as Transformation Releases.
        /// </summary>
        /// <returns>An object of type <see cref="TransformationPKInfoList"/></returns>
        public override TransformationPKInfoList GetTransformationPKInfo()
        {
            // Returns only rows with ConfiguratorType 0 that are flagged as transformation
            // releases. IsTransformationRelease is still read from each row, so every item will be
            // true.
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                // Retrieve details regarding the product kit versions
                // which are transformation releases
                var returnValue = new TransformationPKInfoList();

                // SELECT * reads by column name, so extra columns do no harm. A missing one throws
                // on access.
                using (var cmd = new SqlCommand("SELECT * FROM SynchronizedPKBrandVersionInfo WHERE ConfiguratorType = 0 AND IsTransformationRelease = 1", conn))
                using (var rdr = cmd.ExecuteReader())
                {
                    while (rdr.Read())
                    {
                        var i = new TransformationPKInfo();
                        i.PKVersion = Convert.ToInt32(rdr["PKVersion"]);
                        i.BrandID = Convert.ToInt32(rdr["BrandID"]);
                        i.IsTransformationRelease = Convert.ToBoolean(rdr["IsTransformationRelease"]);
                        // A NULL DateReleased makes this cast throw, which fails the whole load.
                        i.DateReleased = (DateTime)rdr["DateReleased"];

                        returnValue.Add(i);
                    }

                    return returnValue;
                }
            }
            );
        }
    }
}
