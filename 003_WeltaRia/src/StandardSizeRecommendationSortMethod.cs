/*
 * Holds one named sort choice for the standard sizes display: a list of property names, a list of
 * ascending flags and a comparer. The constructor keeps the list references it is given, and the
 * interface members return those same objects, so later changes the caller makes to the lists show
 * through here.
 */
using System.Collections.Generic;
using System.Collections;

namespace WeltaRia
{
    /// <summary>
    /// Basic class represent the properties on <see cref="IStandardSizeRecommendation">
    /// to sort a collection of recommendations by in standard sizes display.
    /// </summary>
    public class StandardSizeRecommendationSortMethod : IStandardSizeRecommendationSortMethod
    {
        private List<bool> m_isAscending;
        private string m_display;
        private List<string> m_properties;
        private IComparer m_customComparer;

        public StandardSizeRecommendationSortMethod(List<string> properties, string name, List<bool> isAscending, IComparer customCompareMethod)
        {
            m_properties = properties;
            m_display = name;
            m_isAscending = isAscending;
            m_customComparer = customCompareMethod;
        }

        /// <summary>
        /// Returns the display name, so a control that shows an object's text lists this choice by
        /// that name.
        /// </summary>
        public override string ToString()
        {
            return m_display;
        }

        List<string> IStandardSizeRecommendationSortMethod.Properties
        {
            get { return m_properties; }
        }

        List<bool> IStandardSizeRecommendationSortMethod.IsAscending
        {
            get { return m_isAscending; ;}
        }

        string IStandardSizeRecommendationSortMethod.Display
        {
            get { return m_display; }
        }

        public IComparer CustomComparer
        {
            get { return m_customComparer; }
        }
    }
}
