/*
 * Declares what every backer part must provide: a cloning method, conversion to and from a string
 * form, and the window shape, render control, primes, line color, thickness and truncation
 * settings. It has no method bodies, so each subclass of ASGPart supplies the behavior.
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
    /// Summary description for ABacker.
    /// </summary>
    public abstract class ABacker : ASGPart
    {
        public abstract object GetClone();
        public abstract String GetSerialization();
        public abstract String LoadSerialization( XmlNode backernode, ArrayList alPrimeContainers );

        public abstract WindowTypes WindowShape { get; set; }
        /// <summary>
        /// RD has only a setter, so callers can hand over a RenderControl but cannot read it back
        /// through this type.
        /// </summary>
        abstract public RenderControl RD { set; }
        abstract public ArrayList Primes { get; set; }
        abstract public Color LineColor { get; set; }
        abstract public int FriendlyID { get; set; }
        abstract public String Type { get; set; }
        abstract public String Thickness { get; set; }
        abstract public Truncation Truncation { get; set; }
        abstract public PrimeContainer PC { get; }        
    }
}
