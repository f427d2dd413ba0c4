/*
 * A bindable list of render groups that answers whether any group holds a given component or
 * point. As a BindingList, it raises list-change notifications to bound controls when groups are
 * added or removed.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;

namespace ZALDETIA.TELDATORDesigner.Controls.TELDATORRenderControl
{
    public class RenderGroupCollection : BindingList<RenderGroup>
    {
        public RenderGroupCollection()
            : base()
        { }

        public Boolean ContainsComponent(String ComponentID)
        {
            // Stops at the first matching group. An empty collection, or one where no group has
            // the ID, gives false.
            foreach (RenderGroup oGroup in this)
            {
                if (oGroup.ContainsComponent(ComponentID)) { return true; }
            }

            return false;
        }

        public Boolean ContainsComponent(WeltaRia.PKLibrary.IComponent SourceComponent)
        {
            return this.ContainsComponent(SourceComponent.ID);
        }

        public Boolean ContainsPoint(String PointKey)
        {
            foreach (RenderGroup oGroup in this)
            {
                if (oGroup.ContainsPoint(PointKey)) { return true; }
            }

            return false;
        }

        public Boolean ContainsPoint(KeyValuePair<String, System.Drawing.PointF> SourcePoint)
        {
            return this.ContainsPoint(SourcePoint.Key);
        }
    }
}
