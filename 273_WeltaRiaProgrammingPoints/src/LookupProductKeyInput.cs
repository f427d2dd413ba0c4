/*
 * Pairs a request to look up one product key with the result of that lookup: a status and message,
 * the brand and window set found, and the question-and-answer list tied to the key. The result
 * starts with an empty question list and BrandID set to -1.
 */
using ZALDETIA.CommonLibrary;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    public class LookupProductKeyInput : BaseProgrammingPointParams
    {
        public LookupProductKeyInput(clsApplicationObject appObject, string productKey) : base(appObject)
        {
            ProductKey = productKey;
        }

        public override string ToString()
        {
            return "ProductKey: " + ProductKey;
        }

        public string ProductKey { get; set; }
    }

    public class LookupProductKeyResults
    {
        public enum LookupResult
        {
            Error = -1,
            Success = 0,
            ProductKeyNotFound = 1,
            ProductKeyDiscontinued = 2,
            BrandIDNotFound = 3
        }

        public LookupProductKeyResults()
        {
            Questions = new ProductKeyQuestionAndAnswerList();
            // The -1 marks that no brand has been filled in. Status is not set here, so it starts
            // as Success, the enum's zero value, until a lookup changes it.
            BrandID = -1;
        }

        public int WindowSetID { get; set; }

        public int BrandID { get; set; }

        public ProductKeyQuestionAndAnswerList Questions { get; set; }

        public LookupResult Status { get; set; }
        public string Message { get; set; }
    }
}
