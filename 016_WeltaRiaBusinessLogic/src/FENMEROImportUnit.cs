/*
 * Holds one child unit's import result: its ID and the question groups its name-value pairs
 * produced.
 */
using System;
using System.Collections.Generic;
using System.Text;

namespace WeltaRia.BusinessLogic
{
    public class FENMEROImportUnit
    {
        public FENMEROImportUnit()
        {
            QuestionGroups = new FENMEROImportQuestionGroups();
        }

        public string ID { get; set; }

        /// <summary>
        /// Parses the text after the first dot when there is one, otherwise the whole ID. So 3.12
        /// gives 12 and 7 gives 7, while 1.2.3 throws because 2.3 is not an integer; a null ID also
        /// throws.
        /// </summary>
        public int IntegerID
        {
            get
            {
                if (ID.IndexOf('.') > -1)
                {
                    return int.Parse(ID.Substring(ID.IndexOf('.') + 1));

                }
                return int.Parse(ID);
            }
        }

        public FENMEROImportQuestionGroups QuestionGroups { get; }

        public string ToLongString()
        {
            StringBuilder sb = new StringBuilder();
            sb.AppendLine("Unit=" + ID);
            foreach (var item in QuestionGroups)
            {
                sb.AppendLine(string.Format("Group=[{0}] UseFallbackOnFailure={1}", item.Name, item.UseFallbackOnFailure));
                foreach (var question in item.Questions)
                {
                    sb.AppendLine(question.ToLongString());
                }
            }
            return sb.ToString();
        }

        public override string ToString()
        {
            return ID;
        }
    }

    public class FENMEROImportUnits : List<FENMEROImportUnit>
    { }
}
