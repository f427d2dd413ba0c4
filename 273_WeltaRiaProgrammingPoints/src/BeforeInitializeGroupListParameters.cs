/*
 * Property bag pairing the application object with a GroupDataList. It has no constructor, so both
 * stay null until assigned.
 */
using ZALDETIA.ApplicationObject;
using WeltaRia.WebCommon;

namespace WeltaRia.ProgrammingPoints
{
    public class BeforeInitializeGroupListParameters
    {
        public clsApplicationObject AppObject { get; set; }
        public GroupDataList GroupList { get; set; }
    }
}
