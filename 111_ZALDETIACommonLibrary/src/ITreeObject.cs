// ITreeObject: a node of a product tree kept in a flat list (ImageOverlayTreeNode implements it; InTreeList orders and
// regroups them by these members).
namespace ZALDETIA.CommonLibrary
{
    public interface ITreeObject
    {
        int ID { get; set; }
        int ParentTreeID { get; set; }
        int TreeOrder { get; set; }
    }
}
