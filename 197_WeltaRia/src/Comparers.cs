/*
 * IComparer types that sort answers, dimensions, questions, extensible mull questions and question
 * groups, either ascending by a numeric order field or by BackendName through string.Compare. Each
 * one casts its object arguments straight to the expected type, so sorting a list that holds
 * another type throws InvalidCastException. The by-name comparers and QuestionGroupComparer return
 * 0 when either argument is null; the order comparers do no null check. Three of them derive from
 * MarshalByRefObject, so they can be passed across application-domain boundaries by reference.
 */
using System;
using System.Collections;
using System.Resources;

namespace WeltaRia
{
    /// <summary>
    /// This is the class to get sorting to sort/compare items in ascending order
    /// </summary>
    public class AnswerComparer : IComparer
    {
        /// <summary>
        /// The result comes from Order alone, so answers with equal Order compare equal, and an
        /// unstable sort such as ArrayList.Sort may leave them in any relative order.
        /// </summary>
        public int Compare(object obj1, object obj2)
        {
            // A null argument casts to null, and reading Order on it then throws.
            Answer oA1 = (Answer)obj1;
            Answer oA2 = (Answer)obj2;
            //this compares two answer objects
            if (oA1.Order < oA2.Order)
            {
                return -1;
            }
            else if (oA1.Order > oA2.Order)
            {
                return 1;
            }
            else
            {
                return 0;
            }
        }
    }

    public class DimensionComparerByBackendName : IComparer
    {
        public int Compare(object obj1, object obj2)
        {
            if (obj1 != null && obj2 != null)
            {
                Dimension q1 = (Dimension)obj1;
                Dimension q2 = (Dimension)obj2;

                // string.Compare is culture-sensitive and case-sensitive by default, and a null
                // BackendName sorts before any non-null name.
                return string.Compare(q1.BackendName, q2.BackendName);
            }

            // A null on either side gives 0, so this comparer does not move nulls to either end.
            return 0;
        }
    }
    public class DimensionComparer : IComparer
    {
        public int Compare(object obj1, object obj2)
        {
            Dimension oDim1 = (Dimension)obj1;
            Dimension oDim2 = (Dimension)obj2;
            //this compares two dimension objects
            if (oDim1.Order < oDim2.Order)
            {
                return -1;
            }
            else if (oDim1.Order > oDim2.Order)
            {
                return 1;
            }
            else
            {
                return 0;
            }
        }
    }

    public class QuestionComparerByBackendName : IComparer
    {
        public int Compare(object obj1, object obj2)
        {
            if (obj1 != null && obj2 != null)
            {
                Question q1 = (Question)obj1;
                Question q2 = (Question)obj2;

                return string.Compare(q1.BackendName, q2.BackendName);
            }

            return 0;
        }
    }

    /// <summary>
    /// MarshalByRefObject lets code in another application domain use this comparer through a proxy
    /// instead of a serialized copy.
    /// </summary>
    public class ExtensibleMullQuestionComparer : MarshalByRefObject, IComparer
    {
        public int Compare(object obj1, object obj2)
        {
            ExtensibleMullQuestion oQ1 = (ExtensibleMullQuestion)obj1;
            ExtensibleMullQuestion oQ2 = (ExtensibleMullQuestion)obj2;
            // this compares two question objects
            if (oQ1.QuestionOrder < oQ2.QuestionOrder)
            {
                // For QuestionOrder values 3 and 7 this returns -1, so the first question sorts
                // earlier.
                return -1;
            }
            else if (oQ1.QuestionOrder > oQ2.QuestionOrder)
            {
                return 1;
            }
            else
            {
                return 0;
            }
        }
    }
    public class QuestionComparer : MarshalByRefObject, IComparer
    {
        public int Compare(object obj1, object obj2)
        {
            Question oQ1 = (Question)obj1;
            Question oQ2 = (Question)obj2;
            //this compares two question objects
            if (oQ1.QuestionOrder < oQ2.QuestionOrder)
            {
                return -1;
            }
            else if (oQ1.QuestionOrder > oQ2.QuestionOrder)
            {
                return 1;
            }
            else
            {
                return 0;
            }
        }
    }

    public class QuestionGroupComparerByBackendName : IComparer
    {
        public int Compare(object obj1, object obj2)
        {
            if (obj1 != null && obj2 != null)
            {
                QuestionGroup oQ1 = (QuestionGroup)obj1;
                QuestionGroup oQ2 = (QuestionGroup)obj2;

                return string.Compare(oQ1.BackendName, oQ2.BackendName);
            }

            return 0;
        }
    }

    public class QuestionGroupComparer : MarshalByRefObject, IComparer
    {
        public int Compare(object obj1, object obj2)
        {
            // Unlike QuestionComparer, a null argument here returns 0 instead of throwing when
            // GroupOrder is read.
            if (obj1 != null && obj2 != null)
            {
                QuestionGroup oQ1 = (QuestionGroup)obj1;
                QuestionGroup oQ2 = (QuestionGroup)obj2;
                //this compares two question group objects
                if (oQ1.GroupOrder < oQ2.GroupOrder)
                {
                    return -1;
                }
                else if (oQ1.GroupOrder > oQ2.GroupOrder)
                {
                    return 1;
                }
                else
                {
                    return 0;
                }
            }

            return 0;
        }
    }
}
