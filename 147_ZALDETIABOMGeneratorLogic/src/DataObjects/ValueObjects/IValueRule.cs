namespace ZALDETIA.BOMGenerator.Logic.DataObjects.ValueObjects
{
    public interface IValueRule
    {
        #region Public Members

        /// <summary>
        /// Gets or sets the unique database ID of this ValueRule instance
        /// </summary>
        string ID
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the name of this ValueRule instance
        /// </summary>
        string Name
        {
            get;
            set;
        }

        /// <summary>
        /// Gets the type of ValueRule; generally used to determin that hierarchy of the BOMGenerator object system which this object description.
        /// </summary>
        ValueRuleTypes RuleType
        {
            // Read-only; the implementing class decides its type.
            get;
        }

        /// <summary>
        /// Gets or sets whether this ValueRule instance is a standard or non-standard rule.
        /// </summary>
        bool Standard
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the default assignment level of this ValueRule instance
        /// </summary>
        AssignmentLevels AssignmentLevel
        {
            get;
            set;
        }
        #endregion
    }
}
