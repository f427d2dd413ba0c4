// DealerClientTypeFlags: a set of dealer client types (DealerClientTypeStatic tests one with &).
using System;

namespace ZALDETIA.CommonLibrary
{
    [Flags]
    public enum DealerClientTypeFlags
    {
        Builder = 1,
        PropertyOwner = 2,
        All = Builder | PropertyOwner
    }
}
