/*
 * A record that links a window set, a tree node ID and a series family ID to a set of answer
 * Guids.
 */
using System;
using System.Collections.Generic;

namespace WeltaRia.Data
{
    public class GpsWindowSetMapping
    {
        /// <summary>
        /// The empty constructor leaves AnswerIDs null, so a HashSet must be assigned before answer
        /// IDs can be added.
        /// </summary>
        public GpsWindowSetMapping()
        {
        }

        public HashSet<Guid> AnswerIDs { get; set; }
        public int WindowSetID { get; set; }
        public int BrandProductTreeNodeID { get; set; }
        public int SeriesFamilyID { get; set; }
    }
}
