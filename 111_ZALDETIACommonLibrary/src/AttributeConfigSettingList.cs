/*
 * A named list type holding AttributeConfigSetting entries, adding no behavior.
 */
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    public class AttributeConfigSettingList : List<AttributeConfigSetting>
    {

    }
}
