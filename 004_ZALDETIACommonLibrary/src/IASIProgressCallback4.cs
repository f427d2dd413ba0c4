// IASIProgressCallback4: a progress control that runs a worker's UI updates on its own thread
// (ZALDETIAThreadControl4 implements it; 130's quote download calls Invoke).
namespace ZALDETIA.CommonLibrary
{
    public interface IASIProgressCallback4
    {
        object Invoke(System.Delegate method);
        object Invoke(System.Delegate method, params object[] args);
        bool Canceled { get; }
        bool UICreated { get; }
        void AbortWorkWithOptionalMessage(string Message);
        void InitializeByDelegateOnly();
        void TerminateByDelegateOnly();
        void TerminateWithoutDelegate();
        void CancelButtonEnable(bool Value);
        void SetMin(int min);
        void SetMax(int max);
        void SetCurrentValue(int value);
        void SetLabelValue(string value);
    }
}
