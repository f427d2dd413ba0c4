// The managed accessory information of a line (missing from the first commit).
namespace ZALDETIA.CommonLibrary
{
    public class LineItemManagedAccessoryInformationList : WELLERIABinarySerializationList<LineItemManagedAccessoryInformation>
    {
        protected override short BinarySerializeVersion
        {
            get { return 1; }
        }

        protected override System.Type ChildObjectType
        {
            get { return typeof(LineItemManagedAccessoryInformation); }
        }
    }
}
