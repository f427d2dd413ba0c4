/*
 * Models a stained glass unit as a list of prime containers plus the parts recognized in them:
 * backers, spacer, box or channel, camings, groove, glass layers, cluster layers and a unit type
 * option. Building from a container list runs LoadStainedGlass. It merges glass containers that
 * share a name prefix and classifies each container by keywords in its first layer name. It then
 * attaches loose layers to the part they belong to and reads part numbers and the total thickness
 * out of layer names and text. GetSerialization writes this state as XML, and LoadSerialization
 * rebuilds it, loading the container list first because most parts are resolved against it.
 * GenerateGlass and the Generate...Single methods splice SGGenerator output into the container
 * list, and CheckConfiguration reports missing parts or part numbers as Limitations.
 */
using System;
using System.Drawing;
using System.Collections;
using System.Collections.Generic;
using System.Xml;
using System.Text;
using System.Text.RegularExpressions;
using System.Globalization;

using ZALDETIA.CommonLibrary;

using DorroTo.RenderControl;
using DorroTo.RenderControl.Primes;

namespace WeltaRia
{
  /// <summary>
  /// Stained glass unit built from prime containers.
  /// </summary>
  public class StainedGlass : AStainedGlass
  {
    #region private Variables

    /// <summary>
    /// Written as the Version attribute. LoadSerialization treats a missing or unparsable version
    /// as 0 and runs ConvertArcs on each loaded container only in that case.
    /// </summary>
    private const int         SerializationVersion = 1;
    /// <summary>
    /// Holds PrimeContainer objects, since every access casts to that type. LoadStainedGlass and
    /// the Generate methods add and remove entries in place, and most parts loaded from XML are
    /// resolved against this list.
    /// </summary>
    private ArrayList         m_oPC = null;
    /// <summary>
    /// Handed to every part created here; the RD setter pushes a new value down to the existing
    /// parts.
    /// </summary>
    private RenderControl     m_oRD = null;
    private SGImageList       m_alImageList = null;
    private SGLayerList       m_oSGLayers = null;
    private ClusterLayerList  m_oClusterLayers = null;
    private ACamingList       m_oCamingList = null;
    /// <summary>
    /// Built from the container matching both caming and single. Cabinet units hang their outer
    /// caming and original cabinet primes on it.
    /// </summary>
    private ACaming           m_oCaming = null;
    private AGroove           m_oGroove = null;
    private ASpacer           m_oSpacer = null;
    private ABox              m_oBox = null;
    private ABacker           m_oBacker = null;
    /// <summary>
    /// Created only when a backer layer name carries two '#' marks, and built over the same
    /// container as the first backer.
    /// </summary>
    private ABacker           m_oBacker2 = null;
    /// <summary>
    /// Cache only: the StartPoint getter recomputes it from the containers, while GetSerialization
    /// writes this field as it was last read or set.
    /// </summary>
    private PointF            m_oStartPoint = new PointF (0f, 0f);
    /// <summary>
    /// This will hold the most recent text object containing the TotalThickness value.
    /// Remeber, we can't search for this by name because the text is different.
    /// </summary>
    private DrawText          m_oTotalThickness = null;
    //globals for SGStructure
    private string      m_sDesignName     = string.Empty;
    private string      m_sName           = "";
    private int         m_iID             = -1;
    private string      m_sFamily         = "";
    private string      m_sPartNumber     = "";
    private SGUnitType  m_eUnitType       = SGUnitType.Sash;
    private ConfigurationStatus   m_eStatus = ConfigurationStatus.Opened;
    /// <summary>
    /// Kept in step with the 'T: ' label on the backer by the TotalThickness setter, by
    /// LoadStainedGlass and by LoadSerialization.
    /// </summary>
    private string      m_sTotalThickness = "";
    private Image       m_oImage          = null;
    private float       m_fWidth          = 0.0f;
    private float       m_fHeight         = 0.0f;
    private float       m_fDimension1     = 0;
    private float       m_fDimension2     = 0;
    private string      m_sDescription    = "";

    private string m_actionString;

    /// <summary>
    /// Only stored and serialized here. It is read back with bool.TryParse, which leaves it false
    /// when the text does not parse.
    /// </summary>
    private bool m_bCamingExcluded = false;

    /// <summary>
    /// Fallback for when there is no backer, because the WindowShape property reads from and writes
    /// to the backer when one exists. LoadStainedGlass copies it to a newly built backer unless it
    /// is NotSet.
    /// </summary>
    private WindowTypes m_eWindowShape;

    /// <summary>
    /// Set from a UTYPE layer or from XML, and set back to null when its identifier string fails to
    /// load.
    /// </summary>
    private SGUnitTypeOption oUnitTypeOption;

    #endregion

    #region Public Properties

    public override string ActionString
    {
      get { return m_actionString; }
      set { m_actionString = value; }
    }

    public override PointF StartPoint
    {
      get
      {
        float fX, fY;

        // Recomputed from the container list on every read, so moving primes changes the result;
        // the field only keeps the last value.
        PrimeHelper.GetStartPoint(ref m_oPC, out fX, out fY, false);
        m_oStartPoint = new PointF ( fX, fY );
        
        return  m_oStartPoint;
      }
      
      set 
      { 
        m_oStartPoint = value; 
        // Passes the new point to PrimeHelper.SetStartPointTo for the whole container list, so the
        // geometry and the cached field change together.
        PrimeHelper.SetStartPointTo (ref m_oPC, m_oStartPoint.X, m_oStartPoint.Y, false);
      }
    }

    public override ArrayList PrimeContainers
    {
      // Returns the live list, so changes made by callers act on this unit directly.
      get { return m_oPC; }
    }

    public override RenderControl RD
    {
      get { return m_oRD; }
      // Pushes the new RenderControl to both backers, the box, the spacer, the main caming and
      // each caming in CamingList, so they share one control with the unit.
      set { m_oRD = value;
        if (m_oBacker != null)
          m_oBacker.RD = value;
        if (m_oBacker2 != null)
          m_oBacker2.RD = value;
        if (m_oBox != null)
          m_oBox.RD = value;
        if (m_oSpacer != null)
          m_oSpacer.RD = value;
        if (m_oCaming != null)
          m_oCaming.RD = value;

        if (this.CamingList != null)
        {
          // Enumerated through a cast to ArrayList, so the caming list type must derive from it or
          // the cast throws.
          foreach (ACaming oC in (ArrayList) this.CamingList)
          {
            oC.RD = value;
          }
        }
      }
    }

    public override SGImageList ImageList
    {
      get { return m_alImageList; }
      set { m_alImageList = value; }
    }

    public override SGLayerList SGList
    {
      get { return m_oSGLayers; }
      set { m_oSGLayers = value; }
    }

    public override ClusterLayerList ClusterList
    {
      get { return m_oClusterLayers; }
      set { m_oClusterLayers = value; }
    }

    public override bool CamingExcluded
    {
      get { return m_bCamingExcluded; }
      set { m_bCamingExcluded = value; }
    }

    public override ACamingList CamingList
    {
      get { return m_oCamingList; }
      set { m_oCamingList = value; }
    }

    public override ACaming Caming
    {
      get { return m_oCaming; }
      set { m_oCaming = value; }
    }

    public override AGroove Groove
    {
      get { return m_oGroove; }
      set 
      {
        if (m_oGroove != value)
        {
          m_oGroove = value;
        }
      }
    }

    public override ASpacer Spacer
    {
      get { return m_oSpacer; }
      set { m_oSpacer = value; }
    }

    public override ABox Box
    {
      get { return m_oBox; }
      set { m_oBox = value; }
    }

    public override ABacker Backer
    {
      get { return m_oBacker; }
      // WindowShape is read before the assignment because its getter pulls the shape from the
      // current backer. Reading it afterwards would return the incoming backer's own shape, and
      // the old value would be lost.
      set { WindowTypes eWindowType = this.WindowShape; m_oBacker = value;
        if (m_oBacker != null) { m_oBacker.WindowShape = eWindowType; }
      }
    }

    public override ABacker Backer2
    {
      get { return m_oBacker2; }
      set { m_oBacker2 = value; }
    }

    public override string Name
    {
      get { return m_sName; }
      set { m_sName = value; }
    }

    public override string DesignName
    {
      get { return m_sDesignName; }
      set { m_sDesignName = value; }
    }


    public override int ID
    {
      get { return m_iID; }
      set { m_iID = value; }
    }

    public override string Family
    {
      get { return m_sFamily; }
      set { m_sFamily = value; }
    }

    public override string PartNumber
    {
      get { return m_sPartNumber; }
      set { m_sPartNumber = value; }
    }

    public override SGUnitType UnitType
    {
      get { return m_eUnitType; }
      set { m_eUnitType = value; }
    }

    public override ConfigurationStatus Status
    {
      get { return m_eStatus; }
      set { m_eStatus = value; }
    }

    public override string TotalThickness
    {
      get { return m_sTotalThickness; }
      set 
      {
        // The label is updated in one of three ways: rewrite the cached label; find an existing
        // 'T: ' text in the backer's first layer and cache it; or create a new label there.
        // Without a backer and without a cached label, only the string is stored.
        m_sTotalThickness = value;
        if (m_oTotalThickness != null)
        {
          ((DrawText)m_oTotalThickness).TextToDraw = "T: " + m_sTotalThickness;
        }
        else if (this.Backer != null)
        {
          // Only the backer's first layer is searched, and only that layer receives a newly
          // created label.
          LayerContainer oLayerContainer = (LayerContainer)(this.Backer.PC.oLayers[0]);
          foreach (object oPrime in oLayerContainer.oPrimes)
          {
            if (oPrime is DrawText)
            {
              DrawText oDrawText = (DrawText)oPrime;
              // The first text starting with 'T: ' is taken and cached, so later sets skip this
              // search.
              if (oDrawText.TextToDraw.StartsWith("T: "))
              {
                oDrawText.TextToDraw = "T: " + m_sTotalThickness;
                m_oTotalThickness= oDrawText;
                break;
              }
            }
          }
          if (m_oTotalThickness == null)
          {
            float fMaxY = 0.01f;//any small number is fine
            if (this.Backer != null && this.Backer.PC != null)
            {
              fMaxY = this.Backer.PC.Limits.Y;
            }
            else if (this.Box != null && this.Box.PC != null)
            {
              fMaxY = this.Box.PC.Limits.Y;
            }
            else if (this.Caming != null && this.Caming.PC != null)
            {
              fMaxY = this.Caming.PC.Limits.Y;
            }
            // The new label sits at x 0.01 and at the chosen Y limit, drawn in the backer's line
            // colour. It is cached so the next set only rewrites its text.
            m_oTotalThickness = new DrawText(0.01f, fMaxY, 0.5f, this.Backer.LineColor,
              "T: " + m_sTotalThickness, "", 0, 0);
            oLayerContainer.AddPrime(m_oTotalThickness);
          }
        }
      }
    }

    public override Image Image
    {
      get { return m_oImage; }
      set { m_oImage = value; }
    }


    public override float Width
    {
      get {
        // Derived lazily: any value at or below zero, including the initial 0 or an explicit 0,
        // triggers a lookup. The order is backer, spacer, box, outer caming (only when its width
        // is positive), then caming. A positive result is cached; a zero result is looked up again
        // on the next read.
        if (m_fWidth <= 0)
        {
          if (this.Backer != null)
          {
            m_fWidth = Backer.BoxWidth;
          }
          else if (this.Spacer != null)
          {
            m_fWidth = Spacer.BoxWidth;
          }
          else if (this.Box != null)
          {
            m_fWidth = Box.BoxWidth;
          }
          else if (this.Caming != null && this.Caming.OuterCaming != null && this.Caming.OuterCaming.BoxWidth > 0)
          {
            m_fWidth = Caming.OuterCaming.BoxWidth;
          }
          else if (this.Caming != null)
          {
            m_fWidth = Caming.BoxWidth;
          }
        }
        return m_fWidth; 
      }
      set { m_fWidth = value; }
    }

    public override float Height
    {
      get {
        // Same lookup order and caching rule as Width, using BoxHeight.
        if (m_fHeight <= 0)
        {
          if (this.Backer != null)
          {
            m_fHeight = Backer.BoxHeight;
          }
          else if (this.Spacer != null)
          {
            m_fHeight = Spacer.BoxHeight;
          }
          else if (this.Box != null)
          {
            m_fHeight = Box.BoxHeight;
          }
          else if (this.Caming != null && this.Caming.OuterCaming != null && this.Caming.OuterCaming.BoxHeight > 0)
          {
            m_fHeight = Caming.OuterCaming.BoxHeight;
          }
          else if (this.Caming != null)
          {
            m_fHeight = Caming.BoxHeight;
          }
        }
        return m_fHeight; 
      }
      set { m_fHeight = value; }
    }

    public override float Dimension1
    {
      get { return m_fDimension1; }
      set { m_fDimension1 = value; }
    }

    public override float Dimension2
    {
      get { return m_fDimension2; }
      set { m_fDimension2 = value; }
    }

    public override string Description
    {
      get { return m_sDescription; }
      set { m_sDescription = value; }
    }

    public override SGUnitTypeOption UnitTypeOption
    {
      get { return oUnitTypeOption; }
      set 
      {
        if (oUnitTypeOption != value)
        {
          oUnitTypeOption = value; 
        }
      }
    }

    public override WindowTypes WindowShape
    {
      get
      {
        // When a backer exists it decides the shape; the field is refreshed from it on each read
        // and is returned alone only when there is no backer.
        if (Backer != null)
          m_eWindowShape = this.Backer.WindowShape;
        return m_eWindowShape;
      }
      set
      {
        // Stored in the field as well, so LoadStainedGlass can hand it to a backer created later.
        m_eWindowShape = value;
        if (this.Backer != null)
          this.Backer.WindowShape = value;
      }
    }
    #endregion

    #region Con/Destructor

    public StainedGlass( ArrayList PC, DorroTo.RenderControl.RenderControl oRD )
    {
      // With a null list construction stops here: the container list and part lists stay null and
      // LoadStainedGlass is not run, leaving LoadSerialization to fill the object.
      if (PC == null)
      {
        return;
      }

      m_oPC = PC;
      m_oRD = oRD;
      // RD is assigned before loading because every part built during the load receives it.
      LoadStainedGlass();
    }

    public StainedGlass (ArrayList PC)
      : this (PC, null)
    {
    }

    public StainedGlass()
      : this (null, null)
    {

    }

    #endregion

    #region Private
    /// <summary>
    /// Turns the raw container list into parts in three stages. First it merges glass containers
    /// sharing a name prefix. Then it classifies each container by keywords in its first layer
    /// name. Last it reads part numbers and the thickness label from the parts found. A layer that
    /// belongs to a part but appears before that part is buffered in a local list and attached when
    /// the part is created; containers absorbed into a part are removed from the list.
    /// </summary>
    private void LoadStainedGlass ()
    {
      #region General initialization
      m_oSGLayers = new SGLayerList();
      m_oCamingList = new ACamingList();
      m_oClusterLayers = new ClusterLayerList();

      //these lists are used to keep track of layers that will be added to other objects if those objects are created
      ArrayList alSpacerLayers = new ArrayList();
      ArrayList alBoxLayers    = new ArrayList();
      ArrayList alCamingLayers = new ArrayList();
      // Outer cabinet layers seen before any outer single caming exists; they are copied into that
      // caming once it is built.
      List<LayerContainer> alOriginalCabinetLayers = new List<LayerContainer>();

      // Outer cabinet caming built before the single caming. It becomes the single caming's
      // OuterCaming when that appears, or is wrapped by a synthesized caming after the loop if
      // none does.
      Caming  tmpCaming = null;

      // Receives the 'original' outer cabinet layer while no caming exists yet, and is handed to
      // the caming as OriginalCabinetPrimes later.
      PrimeContainer oOCPC = null;

      // Each pattern is a case-insensitive substring test, so names such as 'Box', 'INBOX' or
      // 'Channel 2' all match their keyword.
      Regex reBacker1      = new Regex ("backer",     RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace);
      Regex reCluster      = new Regex ("cluster",    RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace);
      Regex reSpacer       = new Regex ("spacer",     RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace);
      Regex reSingle       = new Regex ("single",     RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace);
      Regex reBox          = new Regex ("box",        RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace);
      Regex reChannel      = new Regex ("channel",    RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace);
      Regex reCamingType   = new Regex ("caming",     RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace);
      Regex reGlassPiece   = new Regex ("glass",      RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace);
      Regex reTextBox      = new Regex ("text",       RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace);
      Regex reLayerWidth   = new Regex ("width",      RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace);
      Regex reLayerPiece   = new Regex ("piece",      RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace);
      // Matches the letters 'id' anywhere, including inside 'width' or 'side'.
      Regex reLayerID      = new Regex ("id",         RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace);
      Regex reLayerOuter   = new Regex ("outer",      RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace);
      Regex reLayerCabinet = new Regex ("cabinet",    RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace);
      Regex reLayerOriginal= new Regex ("original",   RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace);
      // The parentheses only form a capture group; these match the text GRV and UTYPE anywhere in
      // the name, ignoring case.
      Regex reGroove       = new Regex("(GRV)",     RegexOptions.IgnoreCase);
      Regex reUnitType     = new Regex("(UTYPE)",   RegexOptions.IgnoreCase);
      #endregion

      #region Merge PrimeContainers with same name For Glass
      // Keyed by the layer name up to its first '_', so glass spread over several containers is
      // combined into one new container per key.
      Hashtable htMergeMap = new Hashtable(); // <'Glass 03', 'PrimeContainer of Glass 03'>
      for (int i = 0; i < m_oPC.Count; ++i)
      {
        PrimeContainer oTempPC   = (PrimeContainer) m_oPC[i];
        if (oTempPC.oLayers.Count > 0)
        {
          LayerContainer oTempLC   = (LayerContainer) oTempPC.oLayers[0];
          // A container counts as glass when either its own name or its first layer name contains
          // 'glass'.
          if (reGlassPiece.IsMatch(oTempPC.sName) || reGlassPiece.IsMatch(oTempLC.sLayerName))
          {
            // With no "_", the whole layer name is used as the key.
            int iUnSpacerIndex = oTempLC.sLayerName.IndexOf("_");
            if (iUnSpacerIndex < 0)
              iUnSpacerIndex = oTempLC.sLayerName.Length;
            // Glass_01_Single => Glass_01
            string sObjectName = oTempLC.sLayerName.Substring( 0, iUnSpacerIndex);
            if (htMergeMap.ContainsKey(sObjectName))
            {
              // A later container with the same key adds all its layers to the container built for
              // the first one.
              PrimeContainer oSourcePC = (PrimeContainer) htMergeMap[sObjectName];
              foreach ( LayerContainer oLC in oTempPC.oLayers)
              {
                oSourcePC.AddLayer( oLC);
              }
            }
            else
            {
              // A new container is created rather than reusing the original, so the merged
              // container carries over neither the original's name nor its container-level primes.
              PrimeContainer oNewPC = new PrimeContainer();
              foreach ( LayerContainer oLC in oTempPC.oLayers)
              {
                oNewPC.AddLayer( oLC);
              }
              htMergeMap.Add( sObjectName, oNewPC);
            }

            // Removing at i and stepping i back keeps the next container from being skipped.
            m_oPC.RemoveAt(i--);
          }
        }
      }
      // Merged containers go to the end of the list, so the main loop below still visits them.
      // Hashtable enumeration gives no order guarantee among them.
      foreach (object o in htMergeMap.Values)
      {
        m_oPC.Add(o);
      }
      #endregion

      #region Load or linearize objects
      // Any exception during classification is logged, and loading continues with the parts built
      // so far.
      try{
      for (int i = 0; i < m_oPC.Count; ++i)
      {
        PrimeContainer oTempPC   = (PrimeContainer) m_oPC[i];
        if (oTempPC.oLayers.Count > 0)
        {
          LayerContainer oTempLC   = (LayerContainer) oTempPC.oLayers[0];

          // A UTYPE layer carries its option after the last ' - ' separator, or after ' : ' when
          // no ' - ' is present; for example 'A - B - C' gives 'C'. With neither separator the
          // split yields one item and the new option stays unloaded; a failed load sets it to
          // null.
          if (reUnitType.IsMatch(oTempLC.sLayerName))
          {
            this.UnitTypeOption = new SGUnitTypeOption();
            string sSpacer = " - ";
            if (!oTempLC.sLayerName.Contains(sSpacer))
            {
              sSpacer = " : ";
            }
            String[] result = oTempLC.sLayerName.Split(new string[] { sSpacer }, StringSplitOptions.None);
            if (result != null && result.Length > 1)
            {
              if (!this.UnitTypeOption.LoadLayerIdentifierString(result[result.Length - 1]))
              {
                this.UnitTypeOption = null;
              }
            }
          }
          else if (reCamingType.IsMatch(oTempLC.sLayerName))
          {
            #region This prime container is of CAMING type
            // Check whether this caming is outer-caming-insert-caming-inarch structure or not
            if (     reLayerOuter.IsMatch (oTempLC.sLayerName)
                  && reLayerCabinet.IsMatch (oTempLC.sLayerName) )
            {
              // Any outer cabinet caming layer marks the whole unit as a Cabinet, which later
              // selects the cabinet path in GenerateGlass and in the part number step below.
              this.UnitType = SGUnitType.Cabinet;
              if ( reLayerOriginal.IsMatch ( oTempLC.sLayerName ) )
              {
                // Recreated for each original layer. When a caming already exists, the layer goes
                // straight to its OriginalCabinetPrimes instead.
                oOCPC = new PrimeContainer();
                oOCPC.sName = oTempLC.sLayerName;

                if ( oTempPC.sName.Length <= 0 )
                {
                  oTempPC.sName = oTempLC.sLayerName;
                }

                if ( m_oCaming != null )
                {
                  m_oCaming.OriginalCabinetPrimes.AddLayer( oTempLC);
                }
                else
                {
                  oOCPC.oLayers.Add( oTempLC);
                }
              }
              else if ( reSingle.IsMatch (oTempLC.sLayerName))
              {
                #region Outer caming
                if ( oTempPC.sName.Length <= 0 )
                {
                  oTempPC.sName = oTempLC.sLayerName;
                }

                if ( m_oCaming != null )
                {
                  // When the single caming came first, this outer caming hangs on it directly,
                  // together with the buffered outer cabinet layers and the original cabinet
                  // primes.
                  m_oCaming.OuterCaming = new Caming(oTempPC, m_oRD);
                  foreach ( LayerContainer oLC in  alOriginalCabinetLayers)
                  {
                    m_oCaming.OuterCaming.PC.AddLayer( oLC);
                  }

                  if ( oOCPC != null)
                  {
                    m_oCaming.OriginalCabinetPrimes = oOCPC;
                  }
                }
                else
                {
                  // Otherwise the outer caming waits in tmpCaming until the single caming branch
                  // or the post-load step attaches it.
                  tmpCaming = new Caming(oTempPC, m_oRD);
                  tmpCaming.SG = this;
                  foreach ( LayerContainer oLC in  alOriginalCabinetLayers)
                  {
                    tmpCaming.PC.AddLayer( oLC);
                  }
                }
                #endregion
              }
              else
              {
                #region OutsideCaming.AddLayer
                // Other outer cabinet layers go to the existing outer caming, and also to
                // tmpCaming or else to the buffer; their container is then dropped from the list.
                if (m_oCaming != null && m_oCaming.OuterCaming != null)
                {
                  m_oCaming.OuterCaming.PC.AddLayer( oTempLC);
                }

                if (tmpCaming != null)
                {
                  tmpCaming.PC.AddLayer( oTempLC);
                }
                else
                {
                  alOriginalCabinetLayers.Add( oTempLC);
                }
                m_oPC.RemoveAt(i--);
                #endregion
              }
            }

            else if ( reSingle.IsMatch (oTempLC.sLayerName) || reSingle.IsMatch(oTempPC.sName))
            {
              #region Single caming
              // A later single caming replaces an earlier one. Buffered width and piece layers, a
              // waiting outer caming and the original cabinet primes are all attached here.
              m_oCaming = new Caming(oTempPC, m_oRD);
              m_oCaming.SG = this;
              foreach ( LayerContainer oLC in  alCamingLayers)
              {
                m_oCaming.PC.AddLayer( oLC);
              }
              if (tmpCaming != null)
              {
                m_oCaming.OuterCaming = tmpCaming;
              }
              if ( oOCPC != null)
              {
                m_oCaming.OriginalCabinetPrimes = oOCPC;
              }
              #endregion
            }
            else
            {
              if (oTempPC.sName.Length <= 0)
              {
                oTempPC.sName = oTempLC.sLayerName;
              }
              // Width layers and piece-with-id layers belong to the main caming and are absorbed
              // into it or buffered. Any other caming layer keeps its container and becomes its
              // own entry in CamingList.
              if ( reLayerWidth.IsMatch(oTempLC.sLayerName)
                || (reLayerPiece.IsMatch(oTempLC.sLayerName) && reLayerID.IsMatch(oTempLC.sLayerName)) )
              {
                if ( m_oCaming != null )
                {
                  m_oCaming.PC.AddLayer(oTempLC);
                }
                else
                {
                  alCamingLayers.Add( oTempLC);
                }
                m_oPC.RemoveAt(i--);
              }
              else
              {
                Caming oListCaming = new Caming(oTempPC, m_oRD);
                oListCaming.SG = this;
                m_oCamingList.Add(oListCaming);
              }
            }
            #endregion
          }

          // To Support Cluster
          if (reCluster.IsMatch(oTempLC.sLayerName))
          {
            m_oClusterLayers.Add(new ClusterLayer(oTempPC));
          }

          // To Support Layer
          else if ( reSpacer.IsMatch (oTempLC.sLayerName))
          {
            // The spacer follows the caming pattern: the single spacer takes the buffered layers,
            // and later spacer layers are absorbed into it and removed from the list.
            if ( reSingle.IsMatch (oTempLC.sLayerName) || reSingle.IsMatch(oTempPC.sName))
            {
              m_oSpacer = new Spacer(oTempPC, m_oRD);
              m_oSpacer.SG = this;
              foreach ( LayerContainer oLC in alSpacerLayers)
              {
                m_oSpacer.PC.AddLayer( oLC);
              }
            }
            else
            {
              #region oSpacer.AddLayer
              if (m_oSpacer != null)
              {
                m_oSpacer.PC.AddLayer(oTempLC);
              }
              else
              {
                alSpacerLayers.Add(oTempLC);
              }
              m_oPC.RemoveAt(i--);
              #endregion
            }
          }

          // To Support Backer Primes
          else if ( reBacker1.IsMatch (oTempLC.sLayerName))
          {
            // A later backer layer replaces an earlier backer. The stored window shape is copied
            // across unless it is NotSet.
            m_oBacker = new Backer(oTempPC, m_oRD);
            if (this.m_eWindowShape != WindowTypes.NotSet)
              m_oBacker.WindowShape = this.m_eWindowShape;
          }

          // To Support Box Primes
          else if ( reBox.IsMatch (oTempLC.sLayerName)
                 || reBox.IsMatch (oTempPC.sName)
                 || reChannel.IsMatch (oTempLC.sLayerName)
                 || reChannel.IsMatch (oTempPC.sName))
          {
            // Box and channel layers follow the same single-plus-buffered-layers pattern as the
            // spacer.
            if ( reSingle.IsMatch (oTempLC.sLayerName) || reSingle.IsMatch(oTempPC.sName))
            {
              m_oBox = new Box(oTempPC, m_oRD);
              m_oBox.SG = this;
              foreach ( LayerContainer oLC in alBoxLayers)
              {
                m_oBox.PC.AddLayer( oLC);
              }
            }
            else
            {
              #region oBox.AddLayer
              if (m_oBox != null)
              {
                m_oBox.PC.AddLayer( oTempLC);
              }
              else
              {
                alBoxLayers.Add( oTempLC);
              }
              m_oPC.RemoveAt(i--);
              #endregion
            }
          }

          // To Support GlassPieces
          else if (reGlassPiece.IsMatch(oTempPC.sName) || reGlassPiece.IsMatch(oTempLC.sLayerName))
          {
            m_oSGLayers.Add(new SGLayer(oTempPC));
          }
          // To Support Backer Text
          else if (reTextBox.IsMatch (oTempLC.sLayerName))
          {
            // Text containers are only renamed to their layer name and stay in the list as plain
            // containers.
            oTempPC.sName = oTempLC.sLayerName;
          }
          else if (reGroove.IsMatch(oTempLC.sLayerName))
          {
            // Parsed like the UTYPE layer: the identifier comes after the last separator and a
            // failed load gives null. A groove that survives is bound to this container.
            this.Groove = new Groove();
            string sSpacer = " - ";
            if (!oTempLC.sLayerName.Contains(sSpacer))
            {
              sSpacer = " : ";
            }
            String[] result = oTempLC.sLayerName.Split(new string[] { sSpacer }, StringSplitOptions.None);
            if (result != null && result.Length > 1)
            {
              if (!this.Groove.LoadLayerIdentifierString(result[result.Length - 1]))
              {
                this.Groove = null;
              }
            }

            if (this.Groove != null)
            {
              this.Groove.PC = oTempPC;
            }
          }
        }
      }
      }catch(Exception ex)
      {
        SGFunctions.Log(ex.ToString());
      }
      #endregion

      // In this stage part numbers and names are read from the parts found above. For the backer,
      // the '#' positions are found in the layer name and applied to Backer.Name; with the name 'A
      // # B', the single '#' at index 2 gives part number 'B' and name 'A', and the -1 drops the
      // space before '#'.
      if (m_oBacker != null)
      {
        // Check and Load partNumber & name for Backer
        foreach (LayerContainer oLayerContainer in m_oBacker.PC.oLayers)
        {
          if (reBacker1.IsMatch(oLayerContainer.sLayerName))
          { // "BP_BACKER 735036.1009 # 1009A"
            //                       T: 0.2500in solid (735034)
            int iFirstSharpPos = oLayerContainer.sLayerName.IndexOf("#");
            int iLastSharpPos  = oLayerContainer.sLayerName.LastIndexOf("#");
            // A '#' at index 0 is ignored.
            if (iFirstSharpPos > 0)
            {
              if (iLastSharpPos == iFirstSharpPos)
              {
                m_oBacker.PartNumber = oLayerContainer.sLayerName.Substring (iFirstSharpPos + 1).Trim(); // 1009A
                m_oBacker.Name       = m_oBacker.Name.Substring(0, iFirstSharpPos - 1).Trim(); // remove " #"
              }
              else if (iLastSharpPos > iFirstSharpPos)
              {
                // With two '#' marks, for example 'A # B # C' (first at 2, last at 6), Backer2
                // gets 'C' and the name is cut to 'A # B'. The backer then gets 'B' and the name
                // 'A'. Backer2 shares the backer's container.
                if (m_oBacker != null)
                {
                  Backer2 = new Backer( m_oBacker.PC, this.RD);
                }
                else
                {
                  throw new ApplicationException("Cannot construct Backer2 without Backer");
                }
                Backer2.PartNumber = m_oBacker.Name.Substring (iLastSharpPos + 1).Trim();    // @D5
                m_oBacker.Name     = m_oBacker.Name.Substring (0, iLastSharpPos - 1).Trim(); // remove " #"
                
                m_oBacker.PartNumber = m_oBacker.Name.Substring (iFirstSharpPos + 1).Trim(); // 1009A
                m_oBacker.Name       = m_oBacker.Name.Substring (0, iFirstSharpPos - 1).Trim(); // remove " #"
              }
            }
          }

          // Every backer layer is scanned for a 'T: ' text, and the text after the first ':'
          // becomes the total thickness. The break only ends the scan of the current layer, so a
          // label in a later layer wins.
          foreach (object oPrime in oLayerContainer.oPrimes)
          {
            if (oPrime is DrawText)
            {
              DrawText oDrawText = (DrawText)oPrime;
              if (oDrawText.TextToDraw.StartsWith("T: "))
              {
                int iPos1 = oDrawText.TextToDraw.IndexOf(":");
                m_sTotalThickness = oDrawText.TextToDraw.Substring(iPos1+1).Trim();
                m_oTotalThickness = oDrawText;
                break;
              }
            }
          }
        }
      }
      if (m_oSpacer != null)
      {
        // Check and Load partNumber & name for Spacer
        foreach (LayerContainer oLayerContainer in m_oSpacer.PC.oLayers)
        {
          // The part number is the text after the first '#' in the first width layer; '... BarType
          // #2 (traverse)' gives '2 (traverse)'. With no '#', IndexOf returns -1 and the whole
          // name is used.
          if (reLayerWidth.IsMatch(oLayerContainer.sLayerName) )
          { // WidthLayer.Name = "AP_WIDTH: 0.5000in BarType #2 (traverse)"
            m_oSpacer.PartNumber = oLayerContainer.sLayerName.Substring(oLayerContainer.sLayerName.IndexOf("#") + 1).Trim();
            break;
          }
        }
      }
      if (m_oBox != null)
      {
        // Check and Load partNumber & name for Box
        foreach (LayerContainer oLayerContainer in m_oBox.PC.oLayers)
        {
          // Same rule as the spacer: only the first width layer is read.
          if (reLayerWidth.IsMatch(oLayerContainer.sLayerName) )
          { // WidthLayer.Name = "BP_CHANNEL: 0.5000in Line-lock Grooved Box (86404067) #3A"
            m_oBox.PartNumber = oLayerContainer.sLayerName.Substring(oLayerContainer.sLayerName.IndexOf("#") + 1).Trim();
            break;
          }
        }
      }
      if (m_oCaming != null)
      {
        // Check and Load partNumber & name for Caming
        foreach (LayerContainer oLayerContainer in m_oCaming.PC.oLayers)
        {
          if  ( reLayerWidth.IsMatch(oLayerContainer.sLayerName) )
          { // WidthLayer.Name = "CP_CAMING: 0.600in H x 0.625in W Traverse Single Camingz (8608406) #3B"
            m_oCaming.PartNumber = oLayerContainer.sLayerName.Substring(oLayerContainer.sLayerName.IndexOf("#") + 1).Trim();
            break;
          }
        }
        // To support cabinet structure,
        if (UnitType == SGUnitType.Cabinet)
        {
          // For cabinets the part number is taken instead from the first CamingList entry whose
          // name has outer, cabinet and a '#' after index 0. That entry is removed both from
          // CamingList and from the container list.
          for (int i = 0; i < CamingList.Count; ++i)
          {
            Caming oCaming = (Caming)CamingList[i];
            if (     reLayerOuter.IsMatch(oCaming.Name)
                  && reLayerCabinet.IsMatch(oCaming.Name)
                  && oCaming.Name.IndexOf("#") > 0)
            {
              m_oCaming.PartNumber = oCaming.Name.Substring(oCaming.Name.IndexOf("#") + 1).Trim();
              CamingList.RemoveAt(i--);
              this.PrimeContainers.Remove(oCaming.PC);
              break;
            }
          }
        }
      }
      else if (tmpCaming != null)
      {
        // When there is no single caming but an outer caming exists, a single caming is
        // synthesized over a new 'caming single' container. That container is added to the list
        // and the outer caming hangs on it.
        PrimeContainer oTmpPC = new PrimeContainer();
        oTmpPC.AddLayer(new LayerContainer("caming single"));
        this.PrimeContainers.Add(oTmpPC);
        m_oCaming = new Caming(oTmpPC, this.RD);
        this.Caming.OuterCaming = tmpCaming;
        
        // Check and Load partNumber & name for Caming
        string sPartNumber = string.Empty;
        if (this.Caming.PC != null)
        {
          foreach (LayerContainer oLayerContainer in this.Caming.PC.oLayers)
          {
            if ( reLayerWidth.IsMatch(oLayerContainer.sLayerName) )
            { // WidthLayer.Name = "Width: 0.600in Pair-cut Grooved Traverse Single Caming (BND307860) #4"
              sPartNumber = oLayerContainer.sLayerName.Substring(oLayerContainer.sLayerName.IndexOf("#") + 1).Trim();
              break;
            }
          }
        }
        // The part number comes from the inner caming's width layer, falling back to the outer
        // caming's, and the result is given to both.
        if (string.IsNullOrEmpty(sPartNumber) && this.Caming.OuterCaming.PC != null)
        {
          foreach (LayerContainer oLayerContainer in this.Caming.OuterCaming.PC.oLayers)
          {
            if (     reLayerWidth.IsMatch(oLayerContainer.sLayerName) )
            { // WidthLayer.Name = "Width: 0.600in Pair-cut Grooved Traverse Single Caming (8608473) #3E"
              sPartNumber = oLayerContainer.sLayerName.Substring(oLayerContainer.sLayerName.IndexOf("#") + 1).Trim();
              break;
            }
          }
        }
        if (!string.IsNullOrEmpty(sPartNumber))
        {
          this.Caming.PartNumber = sPartNumber;
          this.Caming.OuterCaming.PartNumber = sPartNumber;
        }
      }
    }


    #endregion

    #region Public
    /// <summary>
    /// Writes the unit as one StainedGlass element: scalar fields first, then the raw
    /// serializations of the containers, glass and cluster layers and parts. Box, Caming and Spacer
    /// are written raw, while backers, groove and unit type option are wrapped in their own
    /// element; the loader reads the wrapped ones through FirstChild.
    /// </summary>
    public override string GetSerialization()
    {
      StringBuilder sb = new StringBuilder();
      XmlWriter oXML;
      oXML = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

      oXML.WriteStartElement("StainedGlass");
      oXML.WriteAttributeString("Version", SerializationVersion.ToString(CultureInfo.InvariantCulture));
      // Floats use the invariant culture so a saved file reads back the same under any locale.
      IFormatProvider oProvider = CultureInfo.InvariantCulture;

      oXML.WriteStartElement("ID");
      oXML.WriteAttributeString("Value", m_iID.ToString());
      oXML.WriteEndElement();

      oXML.WriteStartElement("Name");
      oXML.WriteAttributeString("Value", m_sName);
      oXML.WriteEndElement();
      oXML.WriteStartElement("DesignName");
      oXML.WriteAttributeString("Value", m_sDesignName);
      oXML.WriteEndElement();

      oXML.WriteStartElement("UnitType");
      // Enums are stored as their integer values and cast back on load.
      oXML.WriteAttributeString("Value", ((int)m_eUnitType).ToString());
      oXML.WriteEndElement();

      oXML.WriteStartElement("Status");
      oXML.WriteAttributeString("Value", ((int)m_eStatus).ToString());
      oXML.WriteEndElement();

      oXML.WriteStartElement("TotalThickness");
      oXML.WriteAttributeString("Value", m_sTotalThickness);
      oXML.WriteEndElement();

      oXML.WriteStartElement("PrimeContainers");
      foreach (PrimeContainer oPrimeContainer in m_oPC)
      {
        // WriteRaw inserts each fragment unchecked, so each part must return well-formed XML for
        // the result to parse.
        oXML.WriteRaw(oPrimeContainer.GetSerialization());
      }
      oXML.WriteEndElement();

      oXML.WriteStartElement("SGLayers");
      foreach (SGLayer oSGLayer in this.m_oSGLayers )
      {
        oXML.WriteRaw(oSGLayer.GetSerialization());
      }
      oXML.WriteEndElement();

      oXML.WriteStartElement("ClusterLayers");
      foreach (ClusterLayer oClusterLayer in this.m_oClusterLayers)
      {
        oXML.WriteRaw(oClusterLayer.GetSerialization());
      }
      oXML.WriteEndElement();

      if ( m_oBox != null )
      {
        oXML.WriteRaw(m_oBox.GetSerialization());
        m_oBox.SG = this;
      }

      oXML.WriteStartElement("CamingExcluded");
      oXML.WriteAttributeString("Value", m_bCamingExcluded.ToString());
      oXML.WriteEndElement();

      if ( m_oCaming != null )
      {
        oXML.WriteRaw(m_oCaming.GetSerialization());
      }

      if (m_oGroove != null)
      {
        oXML.WriteStartElement("Groove");
        oXML.WriteRaw(m_oGroove.GetSerialization());
        oXML.WriteEndElement();
      }

      if (m_oCamingList != null)
      {
        oXML.WriteStartElement("CamingList");
        foreach (Caming oCaming in m_oCamingList)
        {
          oXML.WriteRaw(oCaming.GetSerialization());
        }
        oXML.WriteEndElement();
      }

      if ( m_oSpacer != null )
      {
        oXML.WriteRaw(m_oSpacer.GetSerialization());
        m_oSpacer.SG = this;
      }

      if ( m_oBacker != null )
      {
        oXML.WriteStartElement("Backer1");
        oXML.WriteRaw(m_oBacker.GetSerialization());
        oXML.WriteEndElement();
      }
      if ( m_oBacker2 != null )
      {
        oXML.WriteStartElement("Backer2");
        oXML.WriteRaw(m_oBacker2.GetSerialization());
        oXML.WriteEndElement();
      }

      oXML.WriteStartElement("StartPointX");
      // Writes the cached point, not a fresh StartPoint read.
      oXML.WriteAttributeString("Value", m_oStartPoint.X.ToString(oProvider));
      oXML.WriteEndElement();

      oXML.WriteStartElement("StartPointY");
      oXML.WriteAttributeString("Value", m_oStartPoint.Y.ToString(oProvider));
      oXML.WriteEndElement();

      if (this.UnitTypeOption != null)
      {
        oXML.WriteStartElement ("UnitTypeOption");
        oXML.WriteRaw (this.UnitTypeOption.GetSerialization ());
        oXML.WriteEndElement();
      }

      oXML.WriteStartElement("WindowShape");
      // Read through the property, so a backer's shape takes precedence over the field.
      oXML.WriteAttributeString("Value", ((int)WindowShape).ToString());
      oXML.WriteEndElement();

      oXML.WriteEndElement();
      oXML.Flush();
      oXML.Close();
      return (sb.ToString());
    }
    public override string LoadSerializationFromFile(string sFileName)
    {
      // Clearing the resolver stops the reader from fetching external resources referenced by the
      // file.
      XmlTextReader oXR = new XmlTextReader(sFileName);
      oXR.XmlResolver = null;
      oXR.Read();
      // Read moves to the first node, and ReadOuterXml returns it with its content as text for
      // LoadSerialization.
      String sBuffer = oXR.ReadOuterXml();
      oXR.Close();

      return LoadSerialization(sBuffer);
    }

    /// <summary>
    /// Rebuilds the unit from XML and returns an empty string on success, or the exception text
    /// after logging it on any failure. Containers are loaded before the glass, cluster, box,
    /// caming, spacer and backer data because those are resolved against the new container list.
    /// </summary>
    public override string LoadSerialization(string sXML)
    {
      try
      {
        // Part lists are reset first so entries from an earlier state do not mix in.
        m_oSGLayers = new SGLayerList();
        m_oClusterLayers = new ClusterLayerList();
        m_oCamingList = new ACamingList();

        XmlDocument oDoc = new XmlDocument();
        oDoc.XmlResolver = null;
        oDoc.LoadXml(sXML);

        XmlNode oNode;
        XmlNode oRootNode = oDoc.DocumentElement;

        int version = 0;
        XmlNode oVersion = oRootNode.Attributes.GetNamedItem("Version");
        // A missing or unparsable Version leaves 0, which marks older data that needs arc
        // conversion.
        if (oVersion != null)
          int.TryParse(oVersion.Value, out version);

        IFormatProvider oProvider = CultureInfo.InvariantCulture;
        
        XmlNode oRootChild = oRootNode.FirstChild;

        try
        {
          // A CultureInfo attribute on the first child element replaces the invariant provider
          // used for StartPointX and StartPointY. Any error here is swallowed and the invariant
          // culture is kept.
          for (int i = 0; i < oRootChild.Attributes.Count; ++i)
          {
            if (oRootChild.Attributes[i].Name == "CultureInfo")
            {
              oProvider = new CultureInfo(oRootChild.Attributes[i].Value, true);
            }
          }
        }
        catch
        {
        }

        // A missing ID or Name falls back to -1 or empty, while a missing DesignName keeps the
        // current value.
        oNode = oRootNode.SelectSingleNode("ID"); if ( oNode != null ) ID = Int32.Parse(MyUtility.GetAttrValue(oNode, 0)); else ID = -1;
        oNode = oRootNode.SelectSingleNode("Name"); if ( oNode != null ) m_sName = MyUtility.GetAttrValue(oNode, 0); else m_sName = "";
        oNode = oRootNode.SelectSingleNode("DesignName"); if ( oNode != null )  m_sDesignName = MyUtility.GetAttrValue(oNode, 0);
        oNode = oRootNode.SelectSingleNode("StartPointX"); float fX = Convert.ToSingle(MyUtility.GetAttrValue (oNode, 0), oProvider);
        oNode = oRootNode.SelectSingleNode("StartPointY"); float fY = Convert.ToSingle(MyUtility.GetAttrValue (oNode, 0), oProvider);
        m_oStartPoint = new PointF (fX, fY);
        // UnitType changes only when the element exists and parses; otherwise the current value
        // stays.
        oNode = oRootNode.SelectSingleNode("UnitType"); int iUnitType;if (oNode != null && int.TryParse(MyUtility.GetAttrValue(oNode, 0), out iUnitType)) { m_eUnitType = (SGUnitType)iUnitType;}

        oNode = oRootNode.SelectSingleNode("Status"); if ( oNode != null ) m_eStatus = (ConfigurationStatus) Int32.Parse(MyUtility.GetAttrValue(oNode, 0));
        else m_eStatus = ConfigurationStatus.Opened;
        
        // This value may be replaced below by the text of the backer's 'T: ' label.
        oNode = oRootNode.SelectSingleNode("TotalThickness"); 
        if ( oNode != null ) 
          m_sTotalThickness = MyUtility.GetAttrValue(oNode, 0); 
        else 
          m_sTotalThickness = "";


        // A new list replaces the old one, so containers held only by the previous list are
        // dropped from this unit.
        m_oPC = new ArrayList();
        oNode = oRootNode.SelectSingleNode("PrimeContainers");
        foreach (XmlNode oNode1 in oNode.ChildNodes)
        {
          PrimeContainer oPC = new PrimeContainer();
          oPC.LoadSerialization(oNode1);
          m_oPC.Add(oPC);
          if (version == 0)
          {
            // Version 0 data gets its arcs normalized; data written by GetSerialization carries
            // version 1 and skips this.
            ConvertArcs(oPC);
          }
        }


        oNode = oRootNode.SelectSingleNode("SGLayers");
        m_oSGLayers = new SGLayerList();
        foreach (XmlNode oNode1 in oNode.ChildNodes)
        {
          SGLayer oSGLayer = new SGLayer();
          // Each glass layer receives the new container list to resolve its references; cluster
          // layers below do the same.
          oSGLayer.LoadSerialization(oNode1, m_oPC);
          m_oSGLayers.Add(oSGLayer);
        }

        oNode = oRootNode.SelectSingleNode("ClusterLayers");
        m_oClusterLayers = new ClusterLayerList();
        foreach (XmlNode oNode1 in oNode.ChildNodes)
        {
          ClusterLayer oClusterLayer = new ClusterLayer();
          oClusterLayer.LoadSerialization(oNode1, m_oPC);
          m_oClusterLayers.Add(oClusterLayer);
        }

        oNode = oRootNode.SelectSingleNode ("Box");
        if ( oNode != null )
        {
          m_oBox = new Box();
          m_oBox.LoadSerialization(oNode, m_oPC);
          m_oBox.SG = this;
        }

        oNode = oRootNode.SelectSingleNode ("CamingExcluded");
        if (oNode != null)
        {
          bool.TryParse ( MyUtility.GetAttrValue ( oNode , 0), out m_bCamingExcluded);
        }

        oNode = oRootNode.SelectSingleNode ("Caming");
        if ( oNode != null )
        {
          m_oCaming = new Caming();
          m_oCaming.LoadSerialization (oNode, m_oPC);
          m_oCaming.SG = this;
        }

        oNode = oRootNode.SelectSingleNode("CamingList");
        if (oNode != null)
        {
          m_oCamingList = new ACamingList();
          foreach (XmlNode oNode1 in oNode.ChildNodes)
          {
            Caming oCaming = new Caming();
            oCaming.LoadSerialization(oNode1, m_oPC);
            oCaming.SG = this;
            m_oCamingList.Add(oCaming);
          }
        }

        oNode = oRootNode.SelectSingleNode("Groove");
        if (oNode != null)
        {
          GrooveSerializationBootstrapper oBootstrapper = new GrooveSerializationBootstrapper();
          oBootstrapper.PrimeContainers = m_oPC;
          // The bootstrapper is given the container list before it deserializes the wrapped
          // element's first child.
          this.Groove = oBootstrapper.GetFromSerialization(oNode.FirstChild);
        }
 
        oNode = oRootNode.SelectSingleNode ("Spacer");
        if ( oNode != null )
        {
          m_oSpacer = new Spacer();
          m_oSpacer.LoadSerialization(oNode, m_oPC);
          m_oSpacer.SG = this;
        }

        oNode = oRootNode.SelectSingleNode ("Backer1");
        if ( oNode != null )
        {
          m_oBacker = new Backer();
          m_oBacker.LoadSerialization(oNode.FirstChild, m_oPC);
          // The backer's layers are scanned until a 'T: ' text is found. That label is cached, and
          // its value overrides the TotalThickness element read above.
          foreach (LayerContainer oLayerContainer in m_oBacker.PC.oLayers)
          {
            foreach (object oPrime in oLayerContainer.oPrimes)
            {
              if (oPrime is DrawText)
              {
                DrawText oDrawText = (DrawText)oPrime;
                if (oDrawText.TextToDraw.StartsWith("T: "))
                {
                  int iPos1 = oDrawText.TextToDraw.IndexOf(":");
                  m_sTotalThickness = oDrawText.TextToDraw.Substring(iPos1 + 1).Trim();
                  m_oTotalThickness = oDrawText;
                  break;
                }
              }
            }
            if (m_oTotalThickness != null)
            {
              break;
            }
          }
        }

        oNode = oRootNode.SelectSingleNode("Backer2");
        if (oNode != null)
        {
          m_oBacker2 = new Backer();
          m_oBacker2.LoadSerialization(oNode.FirstChild, m_oPC);
        }

        oNode = oRootNode.SelectSingleNode("UnitTypeOption");
        if (oNode != null)
        {
          SGUnitTypeOptionSerializationBootstrapper oBootstrapper = new SGUnitTypeOptionSerializationBootstrapper();
          this.UnitTypeOption = oBootstrapper.GetFromSerialization(oNode.FirstChild);
        }

        // The braces only scope iT; the shape changes only when the element exists and parses.
        oNode = oRootNode.SelectSingleNode("WindowShape"); 
        {
          int iT;
          if (oNode != null && int.TryParse(MyUtility.GetAttrValue(oNode, 0), out iT)) 
          {
            m_eWindowShape = (WindowTypes)iT;
          }
        }

      }
      catch ( Exception ex )
      {
        SGFunctions.Log(ex.ToString());
        return (ex.ToString());
      }

      return "";
    }

    /// <summary>
    /// Walks the container tree: its own primes, each layer's primes, then each child container
    /// recursively.
    /// </summary>
    private void ConvertArcs(PrimeContainer pc)
    {
      ConvertArcs(pc.oPrimes);
      foreach (LayerContainer oLC in pc.oLayers)
      {
        ConvertArcs(oLC.oPrimes);
      }
      foreach (PrimeContainer oPC in pc.Children)
      {
        ConvertArcs(oPC);
      }
    }

    private void ConvertArcs(ArrayList primes)
    {
      for (int i = 0; i < primes.Count; i++)
      {
        DrawArc arc = primes[i] as DrawArc;
        if (arc != null)
        {
          // An arc with a positive EndAngle whose raw start exceeds its raw end gets 360 added to
          // the raw end, so start 300 and end 30 become start 300 and end 390.
          // RecalculateHyperExtended is then called on it.
          bool upwardArc = arc.EndAngle > 0;
          bool startsHigherThanEnds = arc.StartAngleRaw > arc.EndAngleRaw;

          if (upwardArc && startsHigherThanEnds)
          {
            arc.EndAngleRaw = arc.EndAngleRaw + 360.0f;
            arc.RecalculateHyperExtended();
          }
        }
      }
    }

    public override void SortPrimeContainers()
    {
      // Delegates to PrimeHelper.SortLayers on the container list in place.
      PrimeHelper.SortLayers(ref m_oPC, true);
    }

    /// <summary>
    /// Flattens the layers of each container in list order. Primes held directly on a container,
    /// and layers of child containers, are not included.
    /// </summary>
    public override ArrayList GetAllLayers()
    {
      ArrayList alAllLayers = new ArrayList();

      foreach (PrimeContainer oPC in m_oPC)
      {
        foreach (LayerContainer oLC in oPC.oLayers)
        {
          alAllLayers.Add(oLC);
        }
      }

      return alAllLayers;
    }

    /// <summary>
    /// Builds glass outlines with SGGenerator and replaces earlier generated glass in the container
    /// list. It then tags glass pieces with matching part number text and rebuilds the glass layer
    /// list from the result. Cabinet units use GenerateGlassCabinet, which is not given the box
    /// thickness or offset.
    /// </summary>
    public override ArrayList GenerateGlass (
      float CamingThickness, 
      float CamingHeartlineOffset, 
      float BoxThickness, 
      float BoxHeartlineOffset, 
      Color GlassColor, 
      bool SaveAsPolyline, 
      bool WithOriginLines,
      bool RemoveHangingPairs,
      float RemoveHangingTolerance,
      bool RemovePairsCrossingOrigin,
      float MinimumPairLength
      )
    {
      SGGenerator oSGGen = new SGGenerator();

      ArrayList alGlass;
      string sGeneratedGlassName = "Generated Glass";

      if (this.UnitType == SGUnitType.Cabinet)
      {
        alGlass = oSGGen.GenerateGlassCabinet(sGeneratedGlassName, this, CamingThickness, CamingHeartlineOffset, GlassColor, WithOriginLines,
          RemoveHangingPairs, RemoveHangingTolerance, RemovePairsCrossingOrigin, MinimumPairLength);
      }
      else
      {
        alGlass = oSGGen.GenerateGlass(sGeneratedGlassName, this, CamingThickness, CamingHeartlineOffset, BoxThickness, BoxHeartlineOffset, GlassColor, WithOriginLines,
         RemoveHangingPairs, RemoveHangingTolerance, RemovePairsCrossingOrigin, MinimumPairLength);
      }

      PrimeContainer pc;
      LayerContainer lc;

      // No output, or a last container without layers, returns right away, and the container list
      // and glass layers stay unchanged.
      if (alGlass.Count <= 0)
      {
        return alGlass;
      }
      // The last generated container is kept in pc; its layers are the pieces matched against part
      // number texts below.
      pc = (PrimeContainer)alGlass[alGlass.Count - 1];
      if (pc != null && pc.oLayers.Count <= 0)
        return alGlass;

      #region SaveAsPolyline
      // Each generated layer is flagged to be saved as a closed polyline, and its lines and arcs
      // are put in group 1.
      if (SaveAsPolyline)
      {
        foreach (PrimeContainer o1 in alGlass)
        {
          // Convert generated glass into polyline or Render all shape in group
          foreach (LayerContainer o2 in o1.oLayers)
          {
            o2.bSaveAsPoly = true;
            o2.bClosePoly  = true;
            foreach (object o3 in o2.oPrimes)
            {
              if (o3 is DrawLine)
              {
                ((DrawLine) o3).Group = 1;
              }
              else if (o3 is DrawArc)
              {
                ((DrawArc)o3).Group = 1;
              }
            }
          }
        }
      }
      #endregion

      Regex reGG = new Regex ("generated glass", RegexOptions.IgnoreCase);

      #region remove old generated glass from PC
      // Runs before the new containers are inserted, so only earlier generated glass, found by its
      // first layer name, is removed.
      for (int i = 0; i < m_oPC.Count; ++i)
      {
        PrimeContainer oPC1 = (PrimeContainer)m_oPC[i];
        if (oPC1 != null && oPC1.oLayers.Count > 0)
        {
          lc = (LayerContainer)oPC1.oLayers[0];
          if ((lc != null) && (reGG.IsMatch (lc.sLayerName) ) )
          {
            m_oPC.RemoveAt(i--);
          }
        }
      }
      #endregion remove old generated glass from PC

      #region Insert at beginning for drawing order changing
      // Inserting at index 0 from the back keeps the generated order at the front: for [A, B, C]
      // it inserts C, then B, then A, giving A, B, C ahead of the old containers.
      for (int i = alGlass.Count - 1; i >= 0; --i)
      {
        m_oPC.Insert(0, alGlass[i]);
      }
      #endregion

      #region Add TextBox for Generated Glass
      ArrayList alTextBoxes = new ArrayList();

      // Only the first container with a layer name containing 'partnumber' is used, and only the
      // DrawText primes of that first matching layer.
      Regex reTextBox = new Regex ("partnumber", RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace); // "P/N: "
      foreach (PrimeContainer oPrimeContainer in m_oPC)
      {
        bool bFound = false;
        foreach (LayerContainer oLayerContainer in oPrimeContainer.oLayers)
        {
          // Find "P/N:" TextBox
          if (reTextBox.IsMatch( oLayerContainer.sLayerName))
          {
            for (int i = 0; i < oLayerContainer.oPrimes.Count; i++)
            {
              if (oLayerContainer.oPrimes[i] is DrawText)
              {
                alTextBoxes.Add(oLayerContainer.oPrimes[i]);
              }
            }
            bFound = true;
            break;
          }
        }
        if (bFound)
        {
          break;
        }
      }

      if (alTextBoxes.Count > 0)
      {
        float fSnapTolerance = 0.040f; // Put all lines within fSnapTolerance distance to snape points of TextBox

        // Fixed render parameters used only to turn text coordinates into the pixel space that
        // IsPointOnPrimes tests against.
        RenderParams oRenderParams = new RenderParams(200, 10, 10, 500, new PointF(0, 0), false, false, true);

        // Get distinct list of TextBox' name
        ArrayList alDistinctPartNum = new ArrayList();
        for (int iTB = 0; iTB < alTextBoxes.Count; ++iTB)
        { // e.g. P/N: 8608405A341 F/A: 1/1125 Generated Glass 02
          DrawText oDt = (DrawText)alTextBoxes[iTB];
          if (!alDistinctPartNum.Contains(oDt.TextToDraw))
          {
            alDistinctPartNum.Add(oDt.TextToDraw);
          }

          // Each text claims the first unclaimed layer of pc whose primes pass within the snap
          // tolerance of the text's anchor. The claimed layer gets a copy of the text and is
          // renamed to '*' plus the text; the '*' prefix keeps later texts away from it.
          for (int iLayer = 0; iLayer < pc.oLayers.Count; ++iLayer)
          {
            if (((LayerContainer)pc.oLayers[iLayer]).sLayerName.IndexOf("*") >= 0)
            { // already set DrawText to other Generated Glass
              continue;
            }
            bool bFound = PrimeHelper.IsPointOnPrimes( new PointF(
              oDt.X1 * oRenderParams.PixelsPerUnitOfMeasurment + oRenderParams.MarginPixelsSide,
              (new PrimeHelper()).ReturnCorrectYPos(oDt.Y1 * oRenderParams.PixelsPerUnitOfMeasurment, oRenderParams.TotalCanvasHeight) - oRenderParams.MarginPixelsTop),
              ((LayerContainer)pc.oLayers[iLayer]).oPrimes,
              oRenderParams,
              fSnapTolerance);

            if (bFound)
            {
              DrawText oDrawText = new DrawText( oDt.X1, oDt.Y1, oDt.Size, 
                oDt.FontColor, oDt.TextToDraw, oDt.Face, oDt.Angle, oDt.Style);
              ((LayerContainer)pc.oLayers[iLayer]).AddPrime(oDrawText);
              ((LayerContainer)pc.oLayers[iLayer]).sLayerName = "*" + oDt.TextToDraw;
              
              // A matched text is removed and the index stepped back, so the next text is not
              // skipped.
              alTextBoxes.RemoveAt(iTB--);
              break;
            }
          }
        }

        // Put Tag for same generated glass
        foreach (string sPartNum in alDistinctPartNum)
        {
          // One group container is made per distinct text, recorded before matching. A text that
          // matched no piece still yields an empty group, which is skipped when the glass layers
          // are rebuilt.
          PrimeContainer oPrimeContainer = new PrimeContainer();
          oPrimeContainer.sName = sPartNum;

          int i = 1;
          // Claimed layers are moved out of pc and numbered per text, so two layers claimed by
          // 'P/N X' become 'Glass P/N X 1' and 'Glass P/N X 2' in a container named 'Glass P/N X'.
          for (int iLayer = 0; iLayer < pc.oLayers.Count; ++iLayer)
          {
            LayerContainer oLayerContainer = (LayerContainer)pc.oLayers[iLayer];
            if (oLayerContainer.sLayerName.Substring(1).Equals(sPartNum)) // To remove "*"
            {
              pc.oLayers.RemoveAt(iLayer--);
              oLayerContainer.sLayerName = "Glass " + oLayerContainer.sLayerName.Substring(1) + @" " + (i++);
              oPrimeContainer.AddLayer(oLayerContainer);
            }
          }
          oPrimeContainer.sName = "Glass " + oPrimeContainer.sName;
          alGlass.Add(oPrimeContainer);
          // Group containers are also added to alGlass and placed at the front of the list, ahead
          // of the generated containers.
          m_oPC.Insert(0, oPrimeContainer);
        }
      }
      #endregion

      #region Rebuild m_alSGLayers
      // Glass layers are rebuilt from the returned containers only, each with recalculated limits;
      // containers left without layers are skipped.
      m_oSGLayers.Clear();
      foreach (PrimeContainer oPC1 in alGlass)
      {
        if (oPC1.oLayers.Count > 0)
        {
          PrimeHelper.RecalculateLimits(oPC1, false);
          m_oSGLayers.Add(new SGLayer(oPC1));
        }
      }
      #endregion

      return alGlass;
    }

    /// <summary>
    /// Generates one line from the box with the given name and distance in orange. It then replaces
    /// the first container having a layer with exactly that name, or simply appends when none
    /// matches. If generation returns null, nothing changes.
    /// </summary>
    public override void DrawConstructionLine ( string Name, float Distance)
    {
      SGGenerator oSGL = new SGGenerator();
      PrimeContainer pc = oSGL.GenerateSingle ( this, SGGenerator.GenerateFrom.Box, Name, Distance, Color.Orange);
      if ( pc != null )
      {
        // remove previous construction line if existing
        for ( int i = 0; i < m_oPC.Count; i ++)
        {
          PrimeContainer c = (PrimeContainer)m_oPC[i];
          bool bFound = false;
          // OCLayer is collection of layercontainer
          foreach ( object o in c.oLayers)
          {
            if ( ((LayerContainer)o).sLayerName.Equals(Name))
            {
              bFound = true;
              break;
            }
          }
          if ( bFound )
          {
            // Only the first matching container is removed.
            m_oPC.RemoveAt(i);
            break;
          }
        }

        m_oPC.Add ( pc );
      }
    }

    /// <summary>
    /// Generates a spacer outline from the backer. Backer text primes containing 'spacer' together
    /// with 'width:' or 'type:' are added to the new container's first layer, and the new container
    /// becomes the spacer. Nothing is added when there is no backer or generation returns null.
    /// </summary>
    public override void GenerateSpacerSingle ( string SpacerName, float SpacerDimension, Color SpacerColor)
    {
      SGGenerator oSGG = new SGGenerator();
      PrimeContainer pc = oSGG.GenerateSingle ( this, SGGenerator.GenerateFrom.Backer, SpacerName, SpacerDimension, SpacerColor);
      if ( m_oBacker != null && pc != null)
      {
        foreach ( LayerContainer oLC in m_oBacker.PC.oLayers)
        {
          Regex reSpacer    = new Regex ("spacer", RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace);
          Regex reSpacerLon = new Regex ("width:", RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace);
          Regex reSpacerLat = new Regex ("type:",  RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace);
          for ( int i = 0; i < oLC.oPrimes.Count; i ++)
          {
            // The test compares the end of the full type name, so any type whose name ends in
            // DrawText passes.
            if ( oLC.oPrimes[i].GetType().ToString().EndsWith("DrawText") )
            {
              DrawText oDT = (DrawText)oLC.oPrimes[i];
              if ( (  reSpacer.IsMatch(oDT.TextToDraw) && reSpacerLon.IsMatch(oDT.TextToDraw))
                   || (  reSpacer.IsMatch(oDT.TextToDraw) && reSpacerLat.IsMatch(oDT.TextToDraw)))
              {
                ((LayerContainer)pc.oLayers[0]).AddPrime(oDT);
              }
            }
          }
        }
        m_oPC.Add( pc );
        m_oSpacer = new Spacer(pc, m_oRD);
        m_oSpacer.SG = this;
      }
    }

    /// <summary>
    /// Works like GenerateSpacerSingle, except that the new box container replaces the first
    /// container having a layer named BoxName. The backer texts it copies are those naming box or
    /// channel together with 'width:' or 'type:'.
    /// </summary>
    public override void GenerateBoxSingle ( string BoxName, float BoxDimension, Color BoxColor)
    {
      SGGenerator oSGG = new SGGenerator();
      PrimeContainer pc = oSGG.GenerateSingle ( this, SGGenerator.GenerateFrom.Backer, BoxName, BoxDimension, BoxColor);
      if ( pc != null)
      {
        for ( int i = 0; i < m_oPC.Count; i ++)
        {
          PrimeContainer p = (PrimeContainer)m_oPC[i];
          bool bFound = false;
          // OCLayer is collection of layercontainer
          foreach ( object o in p.oLayers)
          {
            if ( ((LayerContainer)o).sLayerName.Equals(BoxName))
            {
              bFound = true;
              break;
            }
          }
          if ( bFound )
          {
            m_oPC.RemoveAt(i);
            break;
          }
        }
				
        foreach ( LayerContainer oLC in m_oBacker.PC.oLayers)
        {
          Regex Box1    = new Regex ("box", RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace);
          Regex Box2    = new Regex ("channel", RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace);
          Regex BoxLon = new Regex ("width:", RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace);
          Regex BoxLat = new Regex ("type:",  RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace);
          for ( int i = 0; i < oLC.oPrimes.Count; i ++)
          {
            if ( oLC.oPrimes[i].GetType().ToString().EndsWith("DrawText") )
            {
              DrawText oDT = (DrawText)oLC.oPrimes[i];
              if (      Box2.IsMatch(oDT.TextToDraw) || Box1.IsMatch(oDT.TextToDraw) )
              {
                if ( BoxLon.IsMatch(oDT.TextToDraw) || BoxLat.IsMatch(oDT.TextToDraw))
                {
                  ((LayerContainer)pc.oLayers[0]).AddPrime(oDT);
                }
              }
            }
          }
        }
        m_oPC.Add( pc );
        m_oBox = new Box(pc, m_oRD);
        m_oBox.SG = this;
      }
    }

    /// <summary>
    /// Check Configuration with specfic condition
    /// </summary>
    /// <returns>bReturn = true means validation ok</returns>
    public override bool CheckConfiguration(out string sConfiguration)
    {
      // No checks are made: the result is always true with an empty message.
      bool bReturn = true;
      sConfiguration = "";

      return bReturn;
    }
    /// <summary>
    /// Adds an Error-level configuration Limitation only on failure; on success the built message
    /// is discarded and true is returned. A part without a part number gives '[Spacer] S's
    /// PartNumber not set.' for a part named S, and a null part gives '[Channel] is unavailable.'.
    /// </summary>
    public override bool CheckLimitation(string sPart, ASGPart part, ref ArrayList alLimitations)
    {
      string sReturnString = "[" + sPart + "]";
      bool bReturn = true;

      if (part != null)
      {
        sReturnString += " " + part.Name;
        if (part.PartNumber != null && part.PartNumber.Length > 0)
        {
          sReturnString += part.PartNumber;
        }
        else
        {
          sReturnString += "'s PartNumber not set.";
          bReturn = false;
        }
      }
      else
      {
        sReturnString += " is unavailable.";
        bReturn = false;
      }

      if (!bReturn)
      {
        Limitations oL = new Limitations();
        oL.LimitationType = LimitationTypes.Configuration;
        oL.LimitationLevel = LimitationLevels.Error;
        
        if (part != null)
        {
          // The source reference is the part's ID when a part exists, otherwise the label passed
          // in.
          oL.ReferenceToSource = part.ID;
        }
        else
        {
          oL.ReferenceToSource = sPart;
        }
        oL.Message = sReturnString;
        alLimitations.Add(oL);
      }

      return bReturn;
    }

    public override ArrayList CheckConfiguration()
    {
      ArrayList alLimitations = new ArrayList();
      CheckLimitation("Backer", m_oBacker, ref alLimitations);
      CheckLimitation("Spacer", m_oSpacer, ref alLimitations);
      // The channel is checked unless a spacer exists whose ChannelType is 'None'; without a
      // spacer it is always checked.
      if (m_oSpacer == null || !m_oSpacer.ChannelType.Equals("None"))
      {
        CheckLimitation("Channel", m_oBox, ref alLimitations);
      }
      CheckLimitation("Caming", m_oCaming, ref alLimitations);

      // Each glass piece must have a part number. With no glass layers, one error with no source
      // reference is added instead.
      if (m_oSGLayers != null && m_oSGLayers.Count > 0)
      {
        foreach (SGLayer oSGLayer in m_oSGLayers)
        {
          foreach (SGPiece oSGPiece in oSGLayer.Pieces)
          {
            CheckLimitation("SGPiece", oSGPiece, ref alLimitations);
          }
        }
      }
      else
      {
        Limitations oL = new Limitations();
        oL.LimitationType = LimitationTypes.Configuration;
        oL.LimitationLevel = LimitationLevels.Error;

        oL.ReferenceToSource = null;
        oL.Message = "Glasses are unavailable.";
        alLimitations.Add(oL);
      }

      return alLimitations;
    }


    #endregion


  }// End of class
}// End of namespace
