/*
 * Defines per-line callbacks, each keyed by an index, for showing text, errors, an updating state
 * or an UpdatePKResult, plus a cancellation check.
 */
using ZALDETIA.UpdatePKBusinessLogic;


namespace ZALDETIA.UpdatePK
{
    public interface UpdateLineItemsUIProcessor
    {
        void SetLineUIObjectError(int index, string Message);
        void SetLineUIObjectResult(int index, UpdatePKResult result);
        void SetLineUIObjectText(int index, string Message);
        void SetLineUIObjectUpdating(int index);
        bool IsCanceled();
    }
}
