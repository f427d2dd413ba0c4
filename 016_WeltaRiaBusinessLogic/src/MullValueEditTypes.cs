/*
 * Ways a mull value is edited; NotSet is 0, the default.
 */
namespace WeltaRia.BusinessLogic
{
    internal enum MullValueEditTypes { NotSet, EditText, DropList, DropDown }
}
