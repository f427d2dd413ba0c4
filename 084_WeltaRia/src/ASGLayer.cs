using System;
using System.Collections;
using System.Xml;
using ZALDETIA.CommonLibrary;
using DorroTo.RenderControl.Primes;

namespace WeltaRia;
/// <summary>
/// Base for one decorative glass layer: a named list of pieces, area and perimeter totals, and a
/// drawing container.
/// </summary>
public abstract class ASGLayer : MarshalByRefObject, IDisposable, ICloneable
{
    #region Constructor

    public ASGLayer()
    {
    }

    #endregion

    #region Clone

    public object Clone()
    {
        // Always returns null, so ICloneable callers get no copy from this class.
        return null;
    }

    #endregion

    #region Dispose

    /// <summary>
    /// Does nothing. Here, disposing releases no resources.
    /// </summary>
    public void Dispose()
    {
    }

    #endregion

    #region Abstract methods and Properties


    public abstract Guid LayerID
    {
        get;
        set;
    }

    /// <summary>
    /// Get or set pieces
    /// </summary>
    public abstract SGPieceList Pieces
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
    /// Get or set total glass area
    /// </summary>
    public abstract float TotalGlassArea
    {
        get;
        set;
    }

    /// <summary>
    /// Get or set total glass box area
    /// </summary>
    public abstract float TotalGlassBoxArea
    {
        get;
        set;
    }

    /// <summary>
    /// Get or set box area
    /// </summary>
    public abstract float BoxArea
    {
        get;
        set;
    }

    /// <summary>
    /// Get or set box perimeter
    /// </summary>
    public abstract float BoxPerimeter
    {
        get;
        set;
    }

    /// <summary>
    /// Get or set Prime Container Reference
    /// </summary>
    public abstract PrimeContainer PC
    {
        get;
        set;
    }


    /// <summary>
    /// Adds a piece
    /// </summary>
    /// <param name="Piece"></param>
    public abstract void AddPiece(ASGPiece Piece);

    /// <summary>
    /// Removes a piece
    /// </summary>
    /// <param name="RemoveID"></param>
    /// <returns></returns>
    public abstract ASGPiece RemovePiece(Guid RemoveID);

    /// <summary>
    /// Produces Serialized Layer
    /// </summary>
    /// <returns></returns>
    public abstract string GetSerialization();

    /// <summary>
    /// Loads a Layer from a serialization
    /// </summary>
    /// <param name="sgpiecenode"></param>
    /// <param name="alPrimeContainers"></param>
    /// <returns></returns>
    public abstract string LoadSerialization(XmlNode sgpiecenode, ArrayList alPrimeContainers);

    #endregion
}

/// <summary>
/// ArrayList of ASGLayer. The typed indexer casts, so a slot holding any other type throws
/// InvalidCastException when read.
/// </summary>
public class SGLayerList : ZALDETIAArrayList
{

    /// <summary>
    /// Custom SGLayerList(capacity)
    /// </summary>
    /// <param name="capacity"></param>
    public SGLayerList(int capacity)
        : base(capacity)
    {
    }

    /// <summary>
    /// Custom SGLayerList(collection)
    /// </summary>
    /// <param name="collection"></param>
    public SGLayerList(ICollection collection)
        : base(collection)
    {
    }

    public SGLayerList()
    {
    }

    /// <summary>
    /// Indexer for strong typing
    /// </summary>
    public new ASGLayer this[int indexin]
    {
        get { return (ASGLayer)base[indexin]; }
        set { base[indexin] = value; }
    }
}

/// <summary>
/// Base for one piece of glass within a layer. It adds the glass properties, the drawing primes and
/// its own XML form to the common part fields.
/// </summary>
public abstract class ASGPiece : ASGPart
{

    #region Abstract Methods and Properties
    public abstract ArrayList Primes { get; set; }
    public abstract System.Drawing.Color LineColor { get; set; }
    public abstract int FriendlyID { get; set; }
    public abstract string GlassType { get; set; }
    public abstract string Thickness { get; set; }
    public abstract string BevelWidth { get; set; }
    public abstract bool CanBevel { get; set; }
    public abstract bool IsBeveled { get; set; }
    public abstract bool HasGrain { get; set; }
    public abstract float GrainDirection { get; set; }
    public abstract System.Drawing.Bitmap Image { get; set; }
    public abstract LayerContainer LC { get; set; }
    /// <summary>
    /// Does the piece have a radius at any point
    /// </summary>
    public abstract bool HasRadius { get; }
    public abstract float Difficulty { get; set; }
    public abstract string Color { get; set; }
    public abstract string Texture { get; set; }

    public abstract string GetSerialization();

    public abstract string LoadSerialization(XmlNode sgpiecenode, ArrayList alLayerContainers);
    #endregion
}

/// <summary>
/// ArrayList of ASGPiece. The typed indexer casts on read, the same as SGLayerList.
/// </summary>
public class SGPieceList : ZALDETIAArrayList
{

    /// <summary>
    /// Custom SGPieceList(capacity)
    /// </summary>
    /// <param name="capacity"></param>
    public SGPieceList(int capacity)
        : base(capacity)
    {
    }

    /// <summary>
    /// Custom SGPieceList(collection)
    /// </summary>
    /// <param name="collection"></param>
    public SGPieceList(ICollection collection)
        : base(collection)
    {
    }

    public SGPieceList()
    {
    }

    /// <summary>
    /// Indexer for strong typing
    /// </summary>
    public new ASGPiece this[int indexin]
    {
        get { return (ASGPiece)base[indexin]; }
        set { base[indexin] = value; }
    }
}
