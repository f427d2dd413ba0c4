/*
 * Declares a virtual function with settable ID, Name, a RepositoryFunction flag and separate
 * ParameterNames and ParameterValues arrays; FunctionType is get-only, so the implementing class
 * fixes it.
 */
namespace ZALDETIA.BOMGenerator.Logic.DataObjects.VirtualFunctionObjects
{
    public interface IVirtualFunction
    {
        string ID
        {
            get;
            set;
        }

        string Name
        {
            get;
            set;
        }

        bool RepositoryFunction
        {
            get;
            set;
        }

        string[] ParameterNames
        {
            get;
            set;
        }

        string[] ParameterValues
        {
            get;
            set;
        }

        FunctionTypes FunctionType
        {
            get;
        }
    }
}
