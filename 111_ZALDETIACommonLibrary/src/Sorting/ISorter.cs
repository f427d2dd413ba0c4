/*
 * ISorter orders an IList through a void method, so its result lands in the list itself; ISwap
 * moves elements by index.
 */
using System.Collections;
namespace ZALDETIA.CommonLibrary.Sorting
{
    public interface ISorter
    {
        void Sort(IList list);
    }
    public interface ISwap
    {
        void Swap(IList array, int left, int right);
        void Set(IList array, int left, int right);
        void Set(IList array, int left, object obj);
    }
}
