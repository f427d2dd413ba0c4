/*
 * Defines the two project tree sort orders as fixed instances, each with a display name and a
 * numeric code, and maps stored codes back to those instances.
 */
using System;

namespace ZALDETIA.ApplicationPrefs
{
    public class ProjectTreeSortOrders
    {
        private const int ORDER_BY_LAST_UPDATE_CODE = 0;
        private const int ORDER_ALPHABETICALLY = 1;

        /// <summary>
        /// Code 0 gives OrderByLastUpdate; code 1 and any other code, such as 7, fall back to
        /// OrderAlphabetically.
        /// </summary>
        internal static ProjectTreeSortOrders GetOrderFromCode(int code)
        {
            switch (code)
            {
                case ORDER_BY_LAST_UPDATE_CODE:
                    return OrderByLastUpdate;
                case ORDER_ALPHABETICALLY:
                    return OrderAlphabetically;
                default:
                    return OrderAlphabetically;
            }
        }

        public static ProjectTreeSortOrders OrderByLastUpdate = new ProjectTreeSortOrders("Chronological", ORDER_BY_LAST_UPDATE_CODE);
        public static ProjectTreeSortOrders OrderAlphabetically = new ProjectTreeSortOrders("Alphabetical", ORDER_ALPHABETICALLY);

        private string m_sDisplayName;
        private Int16 m_iCode;

        private ProjectTreeSortOrders(string newDisplayName, Int16 newCode)
        {
            m_sDisplayName = newDisplayName;
            m_iCode = newCode;
        }

        public override string ToString()
        {
            return m_sDisplayName;
        }

        /// <summary>
        /// Two orders are equal when their display names match ignoring case, so Alphabetical
        /// equals any object whose ToString gives "alphabetical". GetHashCode uses the code
        /// instead.
        /// </summary>
        public override bool Equals(object obj)
        {
            return this.ToString().ToLower().Equals(obj.ToString().ToLower());
        }

        public override int GetHashCode()
        {
            return this.Code;
        }

        public int Code
        {
            get { return (int)m_iCode; }
        }
    }
}
