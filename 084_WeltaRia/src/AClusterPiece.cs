/*
 * Declares the abstract cluster piece: its primes, line color, raw DXF bytes, image and thickness,
 * counters for solder, glass and caming, and serialization both ways. It derives from ASGPart and
 * has no method bodies; ClusterPieceList stores these pieces.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Xml;

namespace WeltaRia
{
	/// <summary>
	/// Summary description for ClusterPiece.
	/// </summary>
	public abstract class AClusterPiece : ASGPart
	{
        abstract public ArrayList Primes { get; set; }
        abstract public Color LineColor { get; set; }
        abstract public byte[] DXF { get; set; }
        abstract public int FriendlyID { get; set; }
        abstract public String ClusterType { get; set; }
        abstract public float Thickness { get; set; }
        abstract public bool HasBevel { get; set; }
        abstract public System.Drawing.Image Image { get; set; }
        abstract public int SolderCount { get; set; }
        abstract public int GlassPieces { get; set; }
        abstract public int CamingTotalLength { get; set; }
        abstract public int CamingArchedPieces { get; set; }
        abstract public int CamingPieces { get; set; }

        abstract public string GetSerialization();
        /// <summary>
        /// Unlike the other parts' loaders, this one takes a list named alLayerContainers. Because
        /// it is a plain ArrayList, the type of its elements is not checked.
        /// </summary>
        abstract public string LoadSerialization( System.Xml.XmlNode clusterpiecenode, System.Collections.ArrayList alLayerContainers );
	}
}
