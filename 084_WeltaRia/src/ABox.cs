/*
 * Declares the abstract contract for a box part: cloning, width change, serialization in both
 * directions, a corner-key count, and the material, width, heartline and limitation settings. No
 * member has a body, so every behavior comes from subclasses of ASGPart.
 */
using System;
using System.Collections;
using System.Xml;
using System.Drawing;
using DorroTo.RenderControl;
using DorroTo.RenderControl.Primes;

namespace WeltaRia
{
    /// <summary>
    /// Summary description for ABox.
    /// </summary>
    public abstract class ABox : ASGPart
    {
        public abstract Object GetClone();
        public abstract LayerContainer SetWidth( float width );
        public abstract String GetSerialization();
        public abstract String LoadSerialization( XmlNode boxnode, ArrayList alPrimeContainers );
        public abstract int CountCornerKeys();

        public abstract String Type { get; set; }
        abstract public RenderControl RD { set; }
        abstract public AStainedGlass SG { get; set; }
        abstract public ArrayList Primes { get; set; }
        abstract public Color LineColor { get; set; }
        abstract public int FriendlyID { get; set; }
        /// <summary>
        /// Several sizes are strings (WidthInch, HeartlineInch, LimitationWidth) beside the float
        /// Width. The shown code sets no link between them, so a subclass decides whether one
        /// follows another.
        /// </summary>
        abstract public String WidthInch { get; set; }
        abstract public String Material { get; set; }
        abstract public String HeartlineInch { get; set; }
        abstract public String LimitationType { get; set; }
        abstract public String LimitationWidth { get; set; }
        abstract public float Width { get; set; }
        abstract public Truncation Truncation { get; set; }
        abstract public PrimeContainer PC { get; }        
    }
}
