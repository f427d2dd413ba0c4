/*
 * Event data naming a moved point and giving its new coordinates.
 */
using System;
using System.Drawing;

namespace ZALDETIA.TELDATORDesigner.Controls.TELDATORRenderControl
{
    public class PointMovedEventArgs : EventArgs
    {
        private String sName = String.Empty;
        private PointF oPoint = PointF.Empty;

        public PointMovedEventArgs(String NewName, PointF NewPoint)
        {
            this.Name = NewName;
            this.Point = NewPoint;
        }

        public String Name
        {
            get { return this.sName; }
            // The setters are protected, so outside code can only read Name and Point. A null name
            // passed to the constructor replaces the empty-string default.
            protected set { if (this.sName != value) { this.sName = value; } }
        }

        public PointF Point
        {
            get { return this.oPoint; }
            protected set { if (this.oPoint != value) { this.oPoint = value; } }
        }
    }
}
