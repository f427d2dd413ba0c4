using System;

namespace WeltaRia
{
    /// <summary>
    /// Identifies a dimension together with the numeric value or answer
    /// that a recommendation sets on it.
    /// </summary>
    public struct DimensionToSet
    {
        /// <summary>
        /// NumericValue and AnswerID are nullable, so an entry can set either one. Being a struct,
        /// it is copied on assignment.
        /// </summary>
        public Guid DimensionID;
        public float? NumericValue;
        public Guid? AnswerID;

        public DimensionToSet(Guid DimID, float? NumVal, Guid? AnsID)
        {
            DimensionID = DimID;
            NumericValue = NumVal;
            AnswerID = AnsID;
        }
    }
}
