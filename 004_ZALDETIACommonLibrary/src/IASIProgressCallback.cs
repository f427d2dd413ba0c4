// IASIProgressCallback: a progress display a worker thread drives (ZALDETIAProgressBox implements it).
namespace ZALDETIA.CommonLibrary
{
    public interface IASIProgressCallback
    {
        void Initialize(int minimum, int maximum);
        void SetText(string text);
        void Increment(int val);
        void StepTo(int val);
        void Destroy();
    }
}
