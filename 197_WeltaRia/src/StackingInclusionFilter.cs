using System;
using System.Collections.Generic;

namespace WeltaRia
{
    /// <summary>
    /// Defines a filter not to add a specific mulled and in which table to look to ensure that it's not added.
    /// </summary>
    public class StackingInclusionFilter
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="StackingInclusionFilter"/> class.
        /// </summary>
        /// <param name="ExistingWSID">ID of the existing window series.</param>
        /// <param name="Side">The side the window series must be on.</param>
        public StackingInclusionFilter(int ExistingWSID, MullingSides Side)
        {
            // UseStandardInclusionsTable starts false until set, which selects the building
            // standard inclusions table.
            this.ExistingWSID = ExistingWSID;
            this.Side = Side;
        }

        /// <summary>
        /// Gets the ID of the existing window series.
        /// </summary>
        public int ExistingWSID { get; private set; }

        /// <summary>
        /// Gets the side the new window series must be on.
        /// </summary>
        public MullingSides Side { get; private set; }

        /// <summary>
        /// Gets or sets a value indicating if the filter should be applied to the standard inclusions
        /// table or the building standard inclusions table.
        /// </summary>
        /// <value>
        ///   <c>true</c> if [use standard inclusions table] otherwise USBS <c>false</c>.
        /// </value>
        public bool UseStandardInclusionsTable { get; set; }
    }

    /// <summary>
    /// Defines a list of stacking inclusion filters.
    /// </summary>
    public class StackingInclusionFilterList : List<StackingInclusionFilter>
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="StackingInclusionFilterList"/> class.
        /// </summary>
        public StackingInclusionFilterList()
            : base()
        {
        } 

        /// <summary>
        /// Initializes a new instance of the <see cref="StackingInclusionFilterList"/> class.
        /// </summary>
        /// <param name="capacity">The capacity.</param>
        public StackingInclusionFilterList(int capacity)
            : base(capacity)
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="StackingInclusionFilterList"/> class.
        /// </summary>
        /// <param name="collection">The collection.</param>
        public StackingInclusionFilterList(IEnumerable<StackingInclusionFilter> collection)
            : base(collection)
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="StackingInclusionFilterList"/> class.
        /// </summary>
        /// <param name="Item">The item.</param>
        public StackingInclusionFilterList(StackingInclusionFilter Item)
            : base(1)
        {
            // The capacity of 1 matches the single item added.
            this.Add(Item);
        }

        /// <summary>
        /// Finds the by table.
        /// </summary>
        /// <param name="UseStandardInclusionsTable">if set to <c>true</c> [use standard inclusions table] otherwise USBS.</param>
        /// <returns>The list of filters where UseStandardInclusionsTable == use standard inclusions table.</returns>
        public StackingInclusionFilterList FindByTable(bool UseStandardInclusionsTable)
        {
            // Count is the most the result can hold. The result shares the filter instances and is
            // empty when none match.
            StackingInclusionFilterList lsFound = new StackingInclusionFilterList(this.Count);
            foreach (StackingInclusionFilter item in this)
            {
                if (item.UseStandardInclusionsTable == UseStandardInclusionsTable)
                {
                    lsFound.Add(item);
                }
            }
            return lsFound;
        }
    }
}
