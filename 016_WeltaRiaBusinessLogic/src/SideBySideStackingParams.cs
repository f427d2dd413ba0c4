/*
 * Collects the state used when stacking a new windowset beside others in a window group: the
 * group, the new, replaced and copied windowsets, the mulling sites, per-side lists of new mulls,
 * and flags for which sides have sites. The parameterless constructor clears the flags.
 * Initialize, which the second constructor runs after those defaults, stores the inputs and
 * creates five new mull lists.
 */
using System;
using System.Linq;
using ZALDETIA.CommonLibrary;

namespace WeltaRia.BusinessLogic {
  /// <summary>
  /// holds data relevant to side by side stacking
  /// </summary>
  public class SideBySideStackingParams {
    /// <summary>
    /// a default constructor
    /// </summary>
    public SideBySideStackingParams() {
      // Explicit false matches the bool default. The mull lists stay null here until Initialize
      // runs.
      HasBottomSite = false;
      HasLeftSite = false;
      HasRightSite = false;
      HasTopSite = false;
      DidCustomAlignment = false;
    }

    /// <summary>
    /// a parameterized constructor
    /// </summary>
    /// <param name="windowGroup"></param>
    /// <param name="newWindowset"></param>
    /// <param name="mullingSites"></param>
    /// <param name="changeUnit"></param>
    public SideBySideStackingParams(AWindowGroup windowGroup, AWindowset newWindowset, MullingSiteList mullingSites, bool changeUnit) : this() {
      Initialize(windowGroup, newWindowset, mullingSites, changeUnit);
    }

    public void Initialize(AWindowGroup windowGroup, AWindowset newWindowset, MullingSiteList mullingSites, bool changeUnit) {
      ChangeUnit = changeUnit;
      WindowGroup = windowGroup;
      NewWindowset = newWindowset;
      MullingSites = mullingSites;
      // Each list is created from mullingSites.Count, so a null mullingSites fails here after the
      // first four assignments have already taken effect. Calling Initialize again replaces all
      // five lists with new ones.
      NewBottomMulls = new MullList(mullingSites.Count);
      NewTopMulls = new MullList(mullingSites.Count);
      NewLeftMulls = new MullList(mullingSites.Count);
      NewRightMulls = new MullList(mullingSites.Count);
      AllNewMulls = new MullList(mullingSites.Count);
    }

    public BeforeStackingRulesDisplayedParameters BeforeStackingRulesDisplayed { get; set; }
    public AWindowGroup WindowGroup { get; set; }
    public AWindowset NewWindowset { get; set; }
    public AWindowset ReplacedWindowset { get; set; }
    public AWindowset CopiedWindowset { get; set; }
    public int IndexOfReplacedWindowset { get; set; }
    public bool ChangeUnit { get; set; }
    public bool DidCustomAlignment { get; set; }
    public MullingSiteList MullingSites { get; set; }
    public MullList NewBottomMulls { get; set; }
    public MullList NewTopMulls { get; set; }
    public MullList NewLeftMulls { get; set; }
    public MullList NewRightMulls { get; set; }
    public MullList AllNewMulls { get; set; }
    public bool HasTopSite { get; set; }
    public bool HasBottomSite { get; set; }
    public bool HasLeftSite { get; set; }
    public bool HasRightSite { get; set; }
    public bool ChooseNumberWideBeforeStackingType { get; set; }
    public bool AllowCustomAlignmentAnswer { get; set; }
  }
}
