/*
 * Works in the reverse direction from a product key lookup. It carries the current key, brand,
 * window set and a list of question answers, and gets back a key with a status and message. It
 * also defines that answer list, which tests whether every answer it is given appears among its
 * own. The single answer type matches another when its group, question and answer names agree,
 * ignoring case.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using System.Collections.Generic;
using System.Text;

namespace WeltaRia.ProgrammingPoints
{
    public class ReverseLookupProductKeyInput : BaseProgrammingPointParams
    {
        public ReverseLookupProductKeyInput(clsApplicationObject appObject, string currentKey, int brandID, int windowsetID, ProductKeyQuestionAndAnswerList questions) : base(appObject)
        {
            CurrentProductKey = currentKey;
            BrandID = brandID;
            WindowsetID = windowsetID;
            Questions = questions;
        }

        public string CurrentProductKey { get; set; }

        public int BrandID { get; set; }

        public int WindowsetID { get; set; }

        public ProductKeyQuestionAndAnswerList Questions { get; set; }

        /// <summary>
        /// Only the brand and window set IDs are written, each on its own line; the current key and
        /// the questions are left out.
        /// </summary>
        public override string ToString()
        {
            StringBuilder sb = new StringBuilder();
            sb.AppendLine("BrandID: " + BrandID);
            sb.AppendLine("WSID: " + WindowsetID);

            return sb.ToString();
        }
    }

    public class ReverseLookupProductKeyResults
    {
        public enum LookupResult
        {
            Error = -1,
            Success = 0,
            NoKeyFound = 1
        }

        public string ProductKey { get; set; }

        public string Message { get; set; }
        /// <summary>
        /// No constructor sets this, so a new result starts as Success, the zero value, until it is
        /// set.
        /// </summary>
        public LookupResult Status { get; set; }
    }

    public class ProductKeyQuestionAndAnswerList : List<ProductKeyQuestionAndAnswer>
    {
        /// <summary>
        /// Every entry in input must have an equal entry in this list; extra entries here are
        /// ignored. Example: this list {A, B} with input {A} gives true, input {C} gives false, and
        /// input {A, A} gives true against a single A. An empty input always gives true.
        /// </summary>
        public bool MatchesAll(ProductKeyQuestionAndAnswerList input)
        {
            if (input.Count == 0 && this.Count == 0)
            {
                return true;
            }

            foreach (ProductKeyQuestionAndAnswer qa in input)
            {
                bool foundMatch = false;
                foreach (ProductKeyQuestionAndAnswer mine in this)
                {
                    if (ProductKeyQuestionAndAnswer.IsEqual(qa, mine))
                    {
                        foundMatch = true;
                        break;
                    }
                }
                if (!foundMatch)
                {
                    return false;
                }
            }
            return true;
        }
    }

    public class ProductKeyQuestionAndAnswer
    {
        public ProductKeyQuestionAndAnswer(string questionGroup, string question, string answer)
        {
            this.QuestionGroupName = questionGroup;
            this.QuestionName = question;
            this.AnswerName = answer;
        }
        public string QuestionGroupName { get; set; }
        public string QuestionName { get; set; }
        public string AnswerName { get; set; }

        /// <summary>
        /// Two nulls are equal and one null is not. string.Compare with ignoreCase true treats two
        /// null names as equal and a null name as different from any text.
        /// </summary>
        public static bool IsEqual(ProductKeyQuestionAndAnswer x, ProductKeyQuestionAndAnswer y)
        {
            if (x == null && y == null)
            {
                return true;
            }
            else if (x == null || y == null)
            {
                return false;
            }

            if (string.Compare(x.QuestionGroupName, y.QuestionGroupName, true) == 0 &&
                string.Compare(x.QuestionName, y.QuestionName, true) == 0 &&
                string.Compare(x.AnswerName, y.AnswerName, true) == 0)
            {
                return true;
            }
            return false;
        }
    }
}
