/*
 * Orders Part objects for a list sort by part number or description, with the field and direction
 * fixed when the sorter is built. Compare first places nulls, then compares the chosen string
 * field, and finally flips the sign for descending order, so the direction also moves null parts
 * from the front to the end.
 */
using System;
using System.Collections.Generic;
using System.Collections;

namespace ZALDETIA.PartsConfigurator
{
    /// <summary>
    /// Compares parts for ordering them.
    /// </summary>
    public class PartListSorter : IComparer<Part>
    {
        /// <summary>
        /// Only PartNumber and PartDescription produce an ordering; None and PartID make every pair
        /// compare equal.
        /// </summary>
        private PartSearchOrderBy m_eOrderBy;
        private bool m_bSortAscending;

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="OrderBy"></param>
        /// <param name="SortAscending"></param>
        public PartListSorter(PartSearchOrderBy OrderBy, bool SortAscending)
        {
            m_eOrderBy = OrderBy;
            m_bSortAscending = SortAscending;
        }

        /// <summary>
        /// Compares two parts
        /// </summary>
        /// <param name="x"></param>
        /// <param name="y"></param>
        /// <returns></returns>
        public int Compare(Part x, Part y)
        {
            int iRetVal = 0;
            if (x == null && y == null)
            {
                iRetVal = 0;
            }
            else if (x == null)
            {
                // A null part ranks before any part in ascending order; after the descending flip
                // it ranks after it.
                iRetVal = -1;
            }
            else if (y == null)
            {
                iRetVal = 1;
            }
            else
            {
                if (m_eOrderBy != PartSearchOrderBy.None)
                {
                    bool bDoCompare = true;
                    string sxComp = null;
                    string syComp = null;

                    if (m_eOrderBy == PartSearchOrderBy.PartNumber)
                    {
                        sxComp = x.PartNumber;
                        syComp = y.PartNumber;
                    }
                    else if (m_eOrderBy == PartSearchOrderBy.PartDescription)
                    {
                        sxComp = x.Description;
                        syComp = y.Description;
                    }
                    else
                    {
                        iRetVal = 0;
                        bDoCompare = false;
                    }

                    if (bDoCompare)
                    {
                        // Null fields count as empty strings, so a part with no number sorts with
                        // blank ones instead of throwing; string.CompareTo uses the current
                        // culture.
                        iRetVal = (sxComp == null ? string.Empty : sxComp).CompareTo(syComp == null ? string.Empty : syComp);
                    }

                }
            }

            if (!m_bSortAscending)
            {
                // The result is normalised to -1, 0 or 1 rather than negated, so a comparison of 3
                // becomes -1 and 0 stays 0, keeping equal parts equal.
                iRetVal = (iRetVal > 0 ? -1 : (iRetVal < 0 ? 1 : 0));
            }

            return iRetVal;
        }
    }
}
