using System.Collections;
using System.Drawing;
using DorroTo.RenderControl;
using ZALDETIA.CommonLibrary;
using System;

namespace WeltaRia;
/// <summary>
/// Base for a full decorative glass configuration: its layers, clusters, caming, spacer, groove,
/// box and backers, its size, status and serialization.
/// </summary>
public abstract class AStainedGlass : MarshalByRefObject, IDisposable, ICloneable
{
    #region Properties

    /// <summary>
    /// Get or set the action string
    /// </summary>
    public abstract string ActionString
    {
        get;
        set;
    }

    /// <summary>
    /// Get or set the name
    /// </summary>
    public abstract string Name
    {
        get;
        set;
    }

    /// <summary>
    /// Get or set the Design name
    /// </summary>
    public abstract string DesignName
    {
        get;
        set;
    }

    /// <summary>
    /// Get or set the starting point
    /// </summary>
    public abstract PointF StartPoint
    {
        get;
        set;
    }

    /// <summary>
    /// Get prime containers
    /// </summary>
    public abstract ArrayList PrimeContainers
    {
        get;
    }

    /// <summary>
    /// Get or set the rendering control
    /// </summary>
    public abstract DorroTo.RenderControl.RenderControl RD
    {
        get;
        set;
    }

    /// <summary>
    /// Get or set the SGImageList
    /// </summary>
    public abstract SGImageList ImageList
    {
        get;
        set;
    }


    /// <summary>
    /// Get or set the list of SGLayers
    /// </summary>
    public abstract SGLayerList SGList
    {
        get;
        set;
    }

    /// <summary>
    /// Get or set the list of ClusterLayers
    /// </summary>
    public abstract ClusterLayerList ClusterList
    {
        get;
        set;
    }

    /// <summary>
    /// get or set the flag as to whether caming will be generated
    /// </summary>
    public abstract bool CamingExcluded
    {
        get;
        set;
    }

    /// <summary>
    /// Is the Caming object
    /// </summary>
    public abstract ACaming Caming
    {
        get;
        set;
    }

    /// <summary>
    /// Is the Rectangular caming
    /// </summary>
    public abstract ACamingList CamingList
    {
        get;
        set;
    }

    /// <summary>
    /// Get or set the spacer
    /// </summary>
    public abstract ASpacer Spacer
    {
        get;
        set;
    }

    /// <summary>
    /// Get or set the Groove
    /// </summary>
    public abstract AGroove Groove
    {
        get;
        set;
    }

    /// <summary>
    /// Get or set the box
    /// </summary>
    public abstract ABox Box
    {
        get;
        set;
    }

    /// <summary>
    /// Get or set the backer
    /// </summary>
    public abstract ABacker Backer
    {
        get;
        set;
    }

    /// <summary>
    /// Get or set the backer2
    /// </summary>
    public abstract ABacker Backer2
    {
        get;
        set;
    }

    /// <summary>
    /// Get or set the database id of the glass
    /// </summary>
    public abstract int ID
    {
        get;
        set;
    }

    /// <summary>
    /// Get or set the glass family
    /// </summary>
    public abstract string Family
    {
        get;
        set;
    }

    /// <summary>
    /// Get or set the part number
    /// </summary>
    public abstract string PartNumber
    {
        get;
        set;
    }

    /// <summary>
    /// Get or set the unit type
    /// </summary>
    public abstract SGUnitType UnitType
    {
        get;
        set;
    }

    /// <summary>
    /// Get or set the unit status
    /// </summary>
    public abstract ConfigurationStatus Status
    {
        get;
        set;
    }

    /// <summary>
    /// Get or set the Total Thickenss of the Configuration
    /// </summary>
    public abstract string TotalThickness
    {
        get;
        set;
    }


    /// <summary>
    /// Get or set the image
    /// </summary>
    public abstract Image Image
    {
        get;
        set;
    }

    /// <summary>
    /// Get or set the width
    /// </summary>
    public abstract float Width
    {
        get;
        set;
    }

    /// <summary>
    /// Get or set the height
    /// </summary>
    public abstract float Height
    {
        get;
        set;
    }

    /// <summary>
    /// Get or set the Dimension1
    /// </summary>
    public abstract float Dimension1
    {
        get;
        set;
    }

    /// <summary>
    /// Get or set the Dimension2
    /// </summary>
    public abstract float Dimension2
    {
        get;
        set;
    }

    /// <summary>
    /// Get or set the description
    /// </summary>
    public abstract string Description
    {
        get;
        set;
    }

    /// <summary>
    /// Get or set the unit type option
    /// </summary>
    public abstract SGUnitTypeOption UnitTypeOption
    {
        get;
        set;
    }

    /// <summary>
    /// Get or set the window shape
    /// </summary>
    public abstract WindowTypes WindowShape
    {
        get;
        set;
    }


    #endregion

    #region Dispose

    /// <summary>
    /// Dispose
    /// </summary>
    public void Dispose()
    {
    }

    #endregion

    #region Clone

    /// <summary>
    /// Clone
    /// </summary>
    /// <returns></returns>
    public object Clone()
    {
        // Always returns null, the same as the other base classes in these files.
        return null;
    }

    #endregion

    #region Abstract Methods


    /// <summary>
    /// The out string overload returns a flag with a text result. The second overload returns a
    /// list.
    /// </summary>
    public abstract bool CheckConfiguration(out string sConfiguration);

    public abstract ArrayList CheckConfiguration();

    public abstract bool CheckLimitation(string sPart, ASGPart part, ref ArrayList alLimitations);

    public abstract string GetSerialization();
    public abstract string LoadSerialization(string sXML);
    public abstract string LoadSerializationFromFile(string sFileName);

    /// <summary>
    /// SortPrimeContainers method to sort primecontainers
    /// </summary>
    public abstract void SortPrimeContainers();

    public abstract ArrayList GetAllLayers();

    /// <summary>
    /// Builds the glass from the caming and box widths and the heartline offsets. The remaining
    /// flags control polyline output, origin-only lines, and the removal of hanging or
    /// origin-crossing pairs shorter than the given tolerances.
    /// </summary>
    public abstract ArrayList GenerateGlass(float CamingWidth, float CamingHeartlineOffset,
         float BoxWidth, float BoxHeartlineOffset, Color GlassColor, bool SaveAsPolyline, bool OriginLinesOnly,
         bool RemoveHangingPairs, float RemoveHangingTolerance, bool RemovePairsCrossingOrigin,
         float MinimumPairLength);

    public abstract void GenerateSpacerSingle(string SpacerName, float SpacerDimension,
         Color SpacerColor);

    public abstract void GenerateBoxSingle(string BoxName, float BoxDimension, Color BoxColor);

    public abstract void DrawConstructionLine(string Name, float Distance);

    #endregion
}
