/*
 * Represents a ratio as a list of float values, tagged with an id, a name, a look configuration, a
 * related answer id and a ratio type that defaults to SpecifyRatios.
 */
using System;
using System.Collections.Generic;

namespace WeltaRia
{
    public class Ratio : List<float>
    {
        private string m_name;
        private Guid m_relatedAnswerID;
        private RatioTypes m_ratioType = RatioTypes.SpecifyRatios;
        private int m_ratioID;

        /// <summary>
        /// Holds the look configuration passed in as isRowRatio.
        /// </summary>
        private LookConfigurations m_isRowRatio;

        /// <summary>
        /// Copies each value into this list instead of keeping ratioValues, so later changes to the
        /// source list do not reach the ratio; a null ratioValues throws in the foreach.
        /// </summary>
        public Ratio(int ratioID, string name, LookConfigurations isRowRatio, Guid answerID, List<float> ratioValues)
        {
            foreach( float f in ratioValues )
                this.Add(f);
            m_ratioID = ratioID;
            m_name = name;
            m_isRowRatio = isRowRatio;
            m_relatedAnswerID = answerID;
            m_ratioType = RatioTypes.SpecifyRatios;
        }

        /// <summary>
        /// Chains to the first constructor, then replaces its SpecifyRatios type with the given
        /// one.
        /// </summary>
        public Ratio(int ratioID, string name, LookConfigurations isRowRatio, Guid answerID, RatioTypes type, List<float> ratioValues)
            :this (ratioID, name, isRowRatio, answerID, ratioValues)
        {
            m_ratioType = type;
        }

        public RatioTypes Type
        {
            get
            {
                return m_ratioType;
            }
        }
        public Guid AnswerID
        {
            get
            {
                return m_relatedAnswerID;
            }
        }
        public string Name
        {
            get
            {
                return m_name;
            }
        }
        public int RatioID
        {
            get
            {
                return m_ratioID;
            }
        }
    }
}
