using System;
using System.Windows.Forms;
using ZALDETIA.TELDATORCore;

namespace ZALDETIA.TELDATORDesigner.Controls
{
    /// <summary>
    /// A "change type" menu entry: the element it changes and the type it changes it to.
    /// </summary>
    public class TELDATORTypeToolStripMenuItem : ToolStripMenuItem
    {
        public AEDMLElement TELDATORElement { get; set; }

        public Enum TypeValue { get; set; }

        public TELDATORTypeToolStripMenuItem(string Text)
            : base(Text)
        {
        }
    }
}
