using System;
using System.Collections.Generic;

namespace WeltaRia
{
    /// <summary>The target dimension value of a dimension answer (table WindowDimensionAnswersToTargetDimensionValue).</summary>
    public class DimensionAnswerTargetValue
    {
        public Guid AnswerID { get; set; }
        public float TargetValue { get; set; }
    }

    public class DimensionAnswerTargetValueList : List<DimensionAnswerTargetValue>
    {
    }
}
