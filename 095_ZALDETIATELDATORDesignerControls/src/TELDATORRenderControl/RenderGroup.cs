/*
 * Holds component IDs and point keys as two string lists, and answers membership questions by
 * plain string comparison.
 */
using System;
using System.Collections.Generic;

using WeltaRia.PKLibrary;

namespace ZALDETIA.TELDATORDesigner.Controls.TELDATORRenderControl
{
    public class RenderGroup
    {
        /// <summary>
        /// The properties hand out both lists directly, so callers fill and clear them, and nothing
        /// prevents duplicates.
        /// </summary>
        private ICollection<String> oComponentIDs = new List<String>();
        private ICollection<String> oPointKeys = new List<String>();

        public RenderGroup()
        { }

        public ICollection<String> ComponentIDs { get { return this.oComponentIDs; } }

        public ICollection<String> PointKeys { get { return this.oPointKeys; } }

        public Boolean ContainsComponent(String ComponentID)
        {
            return this.ComponentIDs.Contains(ComponentID);
        }

        public Boolean ContainsComponent(IComponent SourceComponent)
        {
            // Throws if SourceComponent is null, because its ID is read first.
            return this.ContainsComponent(SourceComponent.ID);
        }

        public Boolean ContainsPoint(String PointKey)
        {
            return this.PointKeys.Contains(PointKey);
        }

        public Boolean ContainsPoint(KeyValuePair<String, System.Drawing.PointF> SourcePoint)
        {
            // Only the key is checked; the point's coordinates play no part.
            return this.ContainsPoint(SourcePoint.Key);
        }
    }
}
