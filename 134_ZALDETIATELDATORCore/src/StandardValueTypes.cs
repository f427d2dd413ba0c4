/*
 * Standard value type choices; all but NotSpecified carry a display label.
 */
using System;

namespace ZALDETIA.TELDATORCore
{
    public enum StandardValueTypes
    {
        NotSpecified,

        [EnumDescription("String")]
        String,

        [EnumDescription("Double")]
        Double,

        [EnumDescription("Single")]
        Single
    }
}
