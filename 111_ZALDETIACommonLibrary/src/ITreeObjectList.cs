// ITreeObjectList: a list of ITreeObject (InTreeList implements it); nothing calls it through the interface.
namespace ZALDETIA.CommonLibrary
{
    public interface ITreeObjectList
    {
    }
}
