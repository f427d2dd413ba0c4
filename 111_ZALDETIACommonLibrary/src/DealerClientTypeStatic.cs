/*
 * Converts dealer client types to and from fixed display strings, and tests whether a type is
 * present in a flags value. The two string methods are inverses only for Builder and
 * PropertyOwner.
 */
using System;

namespace ZALDETIA.CommonLibrary
{
    public class DealerClientTypeStatic
    {

        /// <summary>
        /// Maps Builder and PropertyOwner to their single flag and any other type to All, which
        /// then passes only if the flags contain every bit of All. Example: Builder checked against
        /// Builder|PropertyOwner gives (Builder &amp; flags) == Builder, so the result is true.
        /// </summary>
        public static Boolean DealerClientTypeIncludedInFlags(DealerClientType DealerClientType, DealerClientTypeFlags DealerClientTypeFlags)
        {
            DealerClientTypeFlags checkforflag = DealerClientTypeFlags.All;

            if (DealerClientType == DealerClientType.Builder)
            {
                checkforflag = DealerClientTypeFlags.Builder;
            }
            else if (DealerClientType == DealerClientType.PropertyOwner)
            {
                checkforflag = DealerClientTypeFlags.PropertyOwner;
            }

            return (checkforflag & DealerClientTypeFlags) == checkforflag;
        }

        public static string ConvertToReadableString(DealerClientType DealerClientType)
        {
            string returnValue = "";
            if (DealerClientType == DealerClientType.Builder)
            {
                returnValue = "Builder";
            }
            else if (DealerClientType == DealerClientType.PropertyOwner)
            {
                returnValue = "Property Owner";
            }
            return returnValue;
        }

        /// <summary>
        /// The match is exact and case-sensitive, so anything else gives NotSpecified, including
        /// the "" that ConvertToReadableString returns for other types. A null argument throws
        /// NullReferenceException from data.Equals.
        /// </summary>
        public static DealerClientType ConvertFromReadableString(string data)
        {
            DealerClientType returnValue = DealerClientType.NotSpecified;
            if (data.Equals("Builder"))
            {
                returnValue = DealerClientType.Builder;
            }
            else if (data.Equals("Property Owner"))
            {
                returnValue = DealerClientType.PropertyOwner;
            }
            return returnValue;
        }
    }
}
