// ITreeObjectList: missing from the first commit; written from its callers. A list of ITreeObject (InTreeList
// implements it); nothing calls it through the interface.
namespace ZALDETIA.CommonLibrary
{
    public interface ITreeObjectList
    {
    }
}
