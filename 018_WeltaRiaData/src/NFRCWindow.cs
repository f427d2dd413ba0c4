/*
 * Holds the five numeric product identifiers copied from an AWindow so windows can be compared and
 * grouped by them. Equality compares all five fields, and the hash is taken from the colon-joined
 * text of those same fields, so equal instances always hash alike.
 */
using System;

using WeltaRia;

namespace WeltaRia.Data
{
  public class NFRCWindow : IEquatable<NFRCWindow>
  {
    public Int32 SeriesID { get; private set; }
    public Int32 ProductTypeID { get; private set; }
    public Int32 ShapeID { get; private set; }
    public Int32 BaseProductTypeID { get; private set; }
    public Int32 ProductConfigurationID { get; private set; }

    /// <summary>
    /// Copies the IDs once; later changes to the source window do not reach this instance.
    /// </summary>
    public NFRCWindow(AWindow SourceWindow)
    {
      this.SeriesID = SourceWindow.SeriesID;
      this.ProductTypeID = SourceWindow.ProductTypeID;
      this.ShapeID = SourceWindow.ShapeID;
      this.BaseProductTypeID = SourceWindow.BaseProductTypeID;
      this.ProductConfigurationID = SourceWindow.ProductConfigurationID;
    }

    /// <summary>
    /// Joins the IDs in declaration order, e.g. series 3, type 1, shape 2, base type 1,
    /// configuration 4 gives "3:1:2:1:4".
    /// </summary>
    public override string ToString()
    {
      return String.Format("{0}:{1}:{2}:{3}:{4}",
          this.SeriesID.ToString(),
          this.ProductTypeID.ToString(),
          this.ShapeID.ToString(),
          this.BaseProductTypeID.ToString(),
          this.ProductConfigurationID.ToString());
    }

    public bool Equals(NFRCWindow OtherWindow)
    {
      return this.SeriesID == OtherWindow.SeriesID &&
          this.ProductTypeID == OtherWindow.ProductTypeID &&
          this.ShapeID == OtherWindow.ShapeID &&
          this.BaseProductTypeID == OtherWindow.BaseProductTypeID &&
          this.ProductConfigurationID == OtherWindow.ProductConfigurationID;
    }

    /// <summary>
    /// Hashes the ToString text, which holds exactly the fields Equals compares.
    /// </summary>
    public override Int32 GetHashCode()
    {
      return this.ToString().GetHashCode();
    }
  }
}
