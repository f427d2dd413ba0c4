using System;
using DorroTo.RenderControl;

namespace WeltaRia;
/// <summary>
/// Common base for glass parts and spacers: identity, part data, box size, area and perimeter.
/// </summary>
public abstract class ASGPart : MarshalByRefObject, IDisposable, ICloneable
{
    #region Abstract properties

    /// <summary>
    /// Get or set ID
    /// </summary>
    public abstract Guid ID
    {
        get;
        set;
    }

    /// <summary>
    /// Get or set name
    /// </summary>
    public abstract string Name
    {
        get;
        set;
    }

    /// <summary>
    /// Get or set part name
    /// </summary>
    public abstract string PartName
    {
        get;
        set;
    }

    /// <summary>
    /// Get or set part number
    /// </summary>
    public abstract string PartNumber
    {
        get;
        set;
    }

    /// <summary>
    /// Get or set description
    /// </summary>
    public abstract string Description
    {
        get;
        set;
    }

    /// <summary>
    /// Get or set width
    /// </summary>
    public abstract float BoxWidth
    {
        get;
        set;
    }

    /// <summary>
    /// GET or set height
    /// </summary>
    public abstract float BoxHeight
    {
        get;
        set;
    }

    /// <summary>
    /// Get or set area
    /// </summary>
    public abstract float Area
    {
        get;
        set;
    }

    /// <summary>
    /// Get or set perimeter
    /// </summary>
    public abstract float Perimeter
    {
        get;
        set;
    }

    /// <summary>
    /// Get or set the box area
    /// </summary>
    public abstract float BoxArea
    {
        get;
        set;
    }

    /// <summary>
    /// Get or set the box perimeter
    /// </summary>
    public abstract float BoxPerimeter
    {
        get;
        set;
    }


    #endregion

    #region Clone
    public object Clone()
    {
        // Always returns null. Clone copies nothing.
        return null;
    }

    #endregion

    #region Dispose
    public void Dispose()
    {
    }

    #endregion
}
