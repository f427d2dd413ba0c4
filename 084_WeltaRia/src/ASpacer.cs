using System;
using System.Collections;
using System.Drawing;
using System.Xml;
using DorroTo.RenderControl;
using DorroTo.RenderControl.Primes;

namespace WeltaRia;
/// <summary>
/// Base for a spacer part: its type, channel, width and heartline, its limitation data, and the
/// drawing primes.
/// </summary>
public abstract class ASpacer : ASGPart
{

    #region Abstract Properties and methods

    /// <summary>
    /// Set the rendering control
    /// </summary>
    public abstract DorroTo.RenderControl.RenderControl RD { set; }


    /// <summary>
    /// Get or set prime list
    /// </summary>
    public abstract ArrayList Primes
    {
        get;
        set;
    }

    /// <summary>
    /// Get or set StainedGlass
    /// </summary>
    public abstract AStainedGlass SG
    {
        get;
        set;
    }

    /// <summary>
    /// Get or set line color
    /// </summary>
    public abstract Color LineColor
    {
        get;
        set;
    }

    /// <summary>
    /// Get or set friendly id
    /// </summary>
    public abstract int FriendlyID
    {
        get;
        set;
    }

    /// <summary>
    /// Get or set spacer type
    /// </summary>
    public abstract string Type
    {
        get;
        set;
    }

    /// <summary>
    /// Get or set channel type
    /// </summary>
    public abstract string ChannelType
    {
        get;
        set;
    }

    /// <summary>
    /// Get or set the thickness
    /// </summary>
    public abstract string Thickness
    {
        get;
        set;
    }

    /// <summary>
    /// Get or set Width in inches
    /// </summary>
    public abstract string WidthInch
    {
        get;
        set;
    }

    /// <summary>
    /// get or set the width
    /// </summary>
    public abstract float Width
    {
        get;
        set;
    }

    /// <summary>
    /// Get or set Heartline
    /// </summary>
    public abstract string Heartline
    {
        get;
        set;
    }

    /// <summary>
    /// Get or set the Limitation type
    /// </summary>
    public abstract string LimitationType
    {
        get;
        set;
    }

    /// <summary>
    /// Get or set the limitation width
    /// </summary>
    public abstract string LimitationWidth
    {
        get;
        set;
    }

    /// <summary>
    /// Get the prime container
    /// </summary>
    public abstract PrimeContainer PC
    {
        // Read-only here. SetWidth returns the layer container that results from a width change.
        get;
    }

    /// <summary>
    /// Get or set truncation
    /// </summary>
    public abstract Truncation Truncation
    {
        get;
        set;
    }

    /// <summary>
    /// Set the width for piece and primes
    /// </summary>
    /// <param name="width"></param>
    /// <returns></returns>
    public abstract LayerContainer SetWidth(float width);

    /// <summary>
    /// Get serialization
    /// </summary>
    /// <returns></returns>
    public abstract string GetSerialization();

    /// <summary>
    /// Load Serialization
    /// </summary>
    /// <param name="spacernode"></param>
    /// <param name="alPrimeContainers"></param>
    /// <returns></returns>
    public abstract string LoadSerialization(XmlNode spacernode, ArrayList alPrimeContainers);

    #endregion
}
