/*
 * Keeps one Mull consistent with its window group. It works out which types, options and standard
 * answers are allowed, repairs the mull when its current choices fall outside them, and applies
 * user changes to type, option and value. Most changes clone the mull, mutate it, and then call a
 * LibraryObject Before... hook with the old and new copies and a windowset, so the library sees
 * each step separately. Changes can be pushed to mirrored mulls, which are found transitively
 * through containing windowsets, and the affected windowsets are then refilled. It also picks an
 * old mull for a new segment to inherit from, and merges or splits segments while relinking
 * neighbouring windows and windowsets.
 */
using System.Collections;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
  /// <summary>
  /// Wraps one Mull and its AWindowGroup. The containing-windowset list and the settings windowset
  /// are cached on first use and never refreshed, so a helper made before a layout change keeps the
  /// old answers; create a new one after such changes.
  /// </summary>
  public class MullHelper
  {
    /// <summary>
    /// Tolerance for value matching, answer lookups and range checks. Some comparisons below, such
    /// as the change test in TrackMullValueChange, are exact instead.
    /// </summary>
    private float m_fMullValueTolerance;
    private Mull m_oMull;
    private AWindowGroup m_oWG;
    /// <summary>
    /// Null means not looked up yet; an empty list means the mull sits in no windowset.
    /// </summary>
    private WindowSetList m_lContainingWS;
    /// <summary>
    /// Stays null, and is recomputed on every call, while no fallback windowset exists.
    /// </summary>
    private AWindowset m_oWSForSettings;
    /// <summary>
    /// Optional windowset from the caller, used for library calls and settings while the mull is in
    /// no windowset.
    /// </summary>
    private AWindowset m_oNewWS;
    /// <summary>
    /// When set, mull options exist and the selected option limits which value answers are allowed.
    /// </summary>
    private bool m_bUseExtended;

    /// <summary>
    /// Overload for a mull already placed in windowsets; without NewWS, library hooks get null when
    /// the mull is in none.
    /// </summary>
    public MullHelper(Mull Mull, AWindowGroup WG) : this(Mull, WG, (AWindowset) null)
    {
    }

    public MullHelper(Mull Mull, AWindowGroup WG, AWindowset NewWS)
    {
      this.m_oMull = Mull;
      this.m_oWG = WG;
      this.m_oNewWS = NewWS;
      this.m_bUseExtended = this.m_oWG.ParadigmPlusAppConfig.UseExtendedMullDatabaseStructure;
      // Imperial backends get 0.01, so 24.005 and 24.0 compare equal; otherwise 1E-05 is used,
      // under which they differ.
      if (this.m_oWG != null && this.m_oWG.DataAccess.BackendMeasurementType == ManufacturerMeasurementTypes.Imperial)
        this.m_fMullValueTolerance = 0.01f;
      else
        this.m_fMullValueTolerance = 1E-05f;
    }

    public Mull Mull => this.m_oMull;

    /// <summary>
    /// Looks the windowsets up once and returns the same list instance afterwards, so callers that
    /// add entries copy it first, as GetWindowSetsForFillWindows does.
    /// </summary>
    public WindowSetList GetContainingWSets()
    {
      if (this.m_lContainingWS == null)
        this.m_lContainingWS = this.m_oWG.GetWindowsetsContainingMull(this.m_oMull);
      return this.m_lContainingWS;
    }

    /// <summary>
    /// Windowset passed to LibraryObject hooks: the first containing windowset, else the
    /// constructor's NewWS, which may be null.
    /// </summary>
    private AWindowset GetWindowsetForLibraryCalls()
    {
      if (this.m_lContainingWS == null)
        this.m_lContainingWS = this.m_oWG.GetWindowsetsContainingMull(this.m_oMull);
      return this.m_lContainingWS.Count != 0 ? this.m_lContainingWS[0] : this.m_oNewWS;
    }

    /// <summary>
    /// Fallback order is first containing windowset, then NewWS, then the group's last windowset;
    /// null only when the group has no windowsets. GetAllowedMullTypes reads its Hide...Mull flags
    /// from this windowset.
    /// </summary>
    public AWindowset GetWindowsetForSettings()
    {
      if (this.m_oWSForSettings != null)
        return this.m_oWSForSettings;
      WindowSetList containingWsets = this.GetContainingWSets();
      if (containingWsets.Count != 0)
        this.m_oWSForSettings = containingWsets[0];
      else if (this.m_oNewWS != null)
        this.m_oWSForSettings = this.m_oNewWS;
      else if (this.m_oWG.WindowSets.Count != 0)
        this.m_oWSForSettings = this.m_oWG.WindowSets[this.m_oWG.WindowSets.Count - 1];
      return this.m_oWSForSettings;
    }

    /// <summary>
    /// Visible answers whose mullType equals the mull's current type. With the extended structure,
    /// an answer must also be in the selected option's MullValueIDs, so having no option selected
    /// gives an empty list. The list is empty whenever standard values are not allowed.
    /// </summary>
    public AnswerList GetAllowedValueAnswers()
    {
      AnswerList allowedValueAnswers = new AnswerList(this.m_oMull.Answers.Count);
      if (this.m_oMull.AllowsStandardValue)
      {
        foreach (MullAnswer answer in this.m_oMull.Answers)
        {
          if (((Answer) answer).Visible && answer.mullType == this.m_oMull.MullType)
          {
            bool flag = true;
            if (this.m_bUseExtended)
              flag = this.m_oMull.SelectedMullOption != null && this.m_oMull.SelectedMullOption.MullValueIDs.Contains(((Answer) answer).ID);
            if (flag)
              allowedValueAnswers.Add((Answer) answer);
          }
        }
      }
      return allowedValueAnswers;
    }

    /// <summary>
    /// Same filtering as GetAllowedValueAnswers minus the option check, giving the current type's
    /// answers across all options.
    /// </summary>
    public AnswerList GetAllowedValueAnswersAnyOption()
    {
      AnswerList answersAnyOption = new AnswerList(this.m_oMull.Answers.Count);
      if (this.m_oMull.AllowsStandardValue)
      {
        foreach (MullAnswer answer in this.m_oMull.Answers)
        {
          if (((Answer) answer).Visible && answer.mullType == this.m_oMull.MullType)
            answersAnyOption.Add((Answer) answer);
        }
      }
      return answersAnyOption;
    }

    /// <summary>
    /// The mull's own Locked flag always locks it. Unless IgnoreStacking is set, a vertical mull is
    /// also locked when the group has more than one windowset, the first windowset lacks custom
    /// mulling, and the config does not unlock vertical mulls when stacked. Example: two such
    /// stacked windowsets lock vertical mulls, while horizontal ones stay editable.
    /// </summary>
    public static bool IsMullLocked(Mull Mull, AWindowGroup WindowGroup, bool IgnoreStacking)
    {
      return Mull.Locked || !IgnoreStacking && Mull.MullOrientation == MullOrientations.Vertical && (WindowGroup.WindowSets.Count > 1 && !WindowGroup.WindowSets[0].CustomMulling) && !WindowGroup.ParadigmPlusAppConfig.UnlockVertMullsWhenStacked;
    }

    public bool IsMullLocked(bool IgnoreStacking) => MullHelper.IsMullLocked(this.m_oMull, this.m_oWG, IgnoreStacking);

    /// <summary>
    /// An explicit AllowedMullTypes set on the mull decides alone. Otherwise each type starts from
    /// a config flag and may be narrowed by the settings windowset, with factory and field hides
    /// depending on orientation. For Classic questions, factory, field and common-frame types also
    /// need a visible answer of that type; aligned-with needs none.
    /// </summary>
    public MullTypeList GetAllowedMullTypes()
    {
      if (this.m_oMull.AllowedMullTypesSet)
        return new MullTypeList((IEnumerable<MullTypes>) this.m_oMull.AllowedMullTypes);
      bool flag1 = !this.m_oWG.ParadigmPlusAppConfig.HideFactoryMull;
      bool flag2 = this.m_oWG.ParadigmPlusAppConfig.ShowFieldMull;
      bool flag3 = this.m_oWG.ParadigmPlusAppConfig.ShowCommonMull;
      bool flag4 = this.m_oWG.ParadigmPlusAppConfig.ShowAlignedWithMull;
      // With no settings windowset, only the config flags apply.
      AWindowset windowsetForSettings = this.GetWindowsetForSettings();
      if (windowsetForSettings != null)
      {
        flag3 = flag3 && !windowsetForSettings.HideCommonFrameMull;
        flag4 = flag4 && !windowsetForSettings.HideAlignedWithMull;
        switch (this.m_oMull.MullOrientation)
        {
          case MullOrientations.Vertical:
            flag1 = flag1 && !windowsetForSettings.HideVerticalFactoryMull;
            flag2 = flag2 && !windowsetForSettings.HideVerticalFieldMull;
            break;
          case MullOrientations.Horizontal:
            flag1 = flag1 && !windowsetForSettings.HideHorizontalFactoryMull;
            flag2 = flag2 && !windowsetForSettings.HideHorizontalFieldMull;
            break;
        }
      }
      // Classic questions keep a type only if some answer can back it. For example, a config that
      // shows field mulls still drops that type when every FieldMull answer is invisible.
      if (this.m_oMull.QuestionType == MullQuestionTypes.Classic)
      {
        if (flag1)
        {
          flag1 = false;
          foreach (MullAnswer answer in this.m_oMull.Answers)
          {
            if (answer.mullType == MullTypes.FactoryMull && ((Answer) answer).Visible)
            {
              flag1 = true;
              break;
            }
          }
        }
        if (flag2)
        {
          flag2 = false;
          foreach (MullAnswer answer in this.m_oMull.Answers)
          {
            if (answer.mullType == MullTypes.FieldMull && ((Answer) answer).Visible)
            {
              flag2 = true;
              break;
            }
          }
        }
        if (flag3)
        {
          flag3 = false;
          foreach (MullAnswer answer in this.m_oMull.Answers)
          {
            if (answer.mullType == MullTypes.CommonFrame && ((Answer) answer).Visible)
            {
              flag3 = true;
              break;
            }
          }
        }
      }
      // The list order is Factory, CommonFrame, AlignedWith, Field. FillInSegment falls back to
      // the first entry, while EnsureValidType uses its own priority.
      MullTypeList allowedMullTypes = new MullTypeList(4);
      if (flag1)
        allowedMullTypes.Add(MullTypes.FactoryMull);
      if (flag3)
        allowedMullTypes.Add(MullTypes.CommonFrame);
      if (flag4)
        allowedMullTypes.Add(MullTypes.AlignedWith);
      if (flag2)
        allowedMullTypes.Add(MullTypes.FieldMull);
      return allowedMullTypes;
    }

    /// <summary>
    /// Empty for aligned-with mulls, which carry no option. Otherwise it holds every viewable
    /// option in the mull's order; the first one is the default taken by EnsureValidOption and
    /// FillInSegment.
    /// </summary>
    public List<MullOption> GetAllowedMullOptions()
    {
      List<MullOption> allowedMullOptions = new List<MullOption>(this.m_oMull.MullOptions.Count);
      if (this.m_oMull.MullType != MullTypes.AlignedWith)
      {
        foreach (MullOption mullOption in this.m_oMull.MullOptions)
        {
          if (mullOption.IsViewable())
            allowedMullOptions.Add(mullOption);
        }
      }
      return allowedMullOptions;
    }

    /// <summary>
    /// Only windowsets that hold a mirrored counterpart for this MullID count; with none, both
    /// outputs and the result are false. AlwaysMirror is set if any such windowset has windows and
    /// mirrors always, either itself or through its first window. Visible is set if any shows
    /// mirror mulls. The return is forced true by AlwaysMirror, else follows the mull's answer,
    /// where UserChooses defers to any windowset defaulting to Always.
    /// </summary>
    public bool GetMirrorSettings(out bool AlwaysMirror, out bool Visible)
    {
      ArrayList arrayList = (ArrayList) this.GetContainingWSets();
      WindowSetList windowSetList = new WindowSetList(arrayList.Count);
      foreach (AWindowset windowset in arrayList)
      {
        if (windowset.GetMirroredMull(this.m_oMull.MullID) != null)
          windowSetList.Add(windowset);
      }
      if (windowSetList.Count == 0)
      {
        AlwaysMirror = false;
        Visible = false;
        return false;
      }
      AlwaysMirror = false;
      foreach (AWindowset windowset in (ArrayList) windowSetList)
      {
        if (windowset.WindowsGrid.Windows.Count != 0 && (windowset.AlwaysMirrorMulls || windowset.WindowsGrid.Windows[0].AllwaysMirror))
        {
          AlwaysMirror = true;
          break;
        }
      }
      Visible = false;
      foreach (AWindowset windowset in (ArrayList) windowSetList)
      {
        if (windowset.MirrorMullsVisible)
        {
          Visible = true;
          break;
        }
      }
      bool flag = AlwaysMirror;
      if (!flag)
      {
        if (this.m_oMull.MirrorUserAnswer == MirrorMullTypes.UserChooses)
        {
          foreach (AWindowset windowset in (ArrayList) windowSetList)
          {
            if (windowset.DefaultMirrorMullType == MirrorMullTypes.Always)
            {
              flag = true;
              break;
            }
          }
        }
        else
          flag = this.m_oMull.MirrorUserAnswer == MirrorMullTypes.Always;
      }
      return flag;
    }

    /// <summary>
    /// Check only: it stops at the first failing part and changes nothing, whereas EnsureValid
    /// repairs.
    /// </summary>
    public bool IsValid()
    {
      return this.SelectedTypeIsValid() && this.SelectedOptionIsValid() && this.CurrentValueIsValid();
    }

    public bool EnsureValid(bool SkipLibraryCalls) => this.EnsureValid(SkipLibraryCalls, AnsweredBy.System);

    /// <summary>
    /// SkipLibraryCalls chooses whether repairs are reported to the LibraryObject hooks. The result
    /// is true only when nothing had to change.
    /// </summary>
    public bool EnsureValid(bool SkipLibraryCalls, AnsweredBy answeredBy)
    {
      return SkipLibraryCalls ? this.EnsureValidWithoutChangeEvents() : this.EnsureValidWithChangeEvents(answeredBy);
    }

    /// <summary>
    /// Repairs type, then option, then value, because allowed options depend on the type and
    /// allowed answers on the option. A clone taken before each step lets each hook see only its
    /// own step's change. The windowset for the hooks is looked up once, at the first failure.
    /// </summary>
    private bool EnsureValidWithChangeEvents(AnsweredBy answeredBy)
    {
      bool valid = true;
      AWindowset forLibraryCalls = (AWindowset) null;
      Mull obj1 = (Mull) this.m_oMull.Clone();
      if (!this.EnsureValidType())
      {
        valid = false;
        if (forLibraryCalls == null)
          forLibraryCalls = this.GetWindowsetForLibraryCalls();
        this.m_oMull.AnsweredBy = answeredBy;
        this.m_oWG.LibraryObject.BeforeChangeMullType(obj1, this.m_oMull, this.m_oWG, forLibraryCalls);
        // Re-snapshot so the option hook compares against the state after the type fix, not the
        // original.
        obj1 = (Mull) this.m_oMull.Clone();
      }
      if (!this.EnsureValidOption())
      {
        valid = false;
        if (forLibraryCalls == null)
          forLibraryCalls = this.GetWindowsetForLibraryCalls();
        this.m_oMull.AnsweredBy = answeredBy;
        this.m_oWG.LibraryObject.BeforeChangeMullOption(obj1, this.m_oMull, this.m_oWG, forLibraryCalls);
        obj1 = (Mull) this.m_oMull.Clone();
      }
      if (!this.EnsureValidValue(false))
      {
        valid = false;
        if (forLibraryCalls == null)
          forLibraryCalls = this.GetWindowsetForLibraryCalls();
        this.m_oMull.AnsweredBy = answeredBy;
        this.m_oWG.LibraryObject.BeforeChangeMullWidth(obj1, this.m_oMull, this.m_oWG, forLibraryCalls);
      }
      return valid;
    }

    /// <summary>
    /// The non-short-circuit &amp; makes all three repairs run even when an earlier one fails.
    /// </summary>
    private bool EnsureValidWithoutChangeEvents()
    {
      bool flag1 = this.EnsureValidType();
      bool flag2 = this.EnsureValidOption();
      bool flag3 = this.EnsureValidValue(false);
      bool valid = flag1 & flag2 & flag3;
      // A mull whose values came from mirroring is marked Default once repairs have altered it.
      if (!valid && this.m_oMull.AnsweredBy == AnsweredBy.Mirroring)
        this.m_oMull.AnsweredBy = AnsweredBy.Default;
      return valid;
    }

    /// <summary>
    /// The type was just set, so only option and value are checked. Passing true lets even a custom
    /// value snap to a matching standard answer.
    /// </summary>
    public bool EnsureValidAfterTypeChange()
    {
      bool flag1 = this.EnsureValidOption();
      bool flag2 = this.EnsureValidValue(true);
      return flag1 & flag2;
    }

    /// <summary>
    /// After an option change only the value can fall out of line, since allowed answers depend on
    /// the option.
    /// </summary>
    public bool EnsureValidAfterOptionChange() => this.EnsureValidValue(true);

    public bool SelectedTypeIsValid()
    {
      // Goes through the full allowed-type rules, so an explicit AllowedMullTypes on the mull
      // decides alone.
      return this.GetAllowedMullTypes().Contains(this.m_oMull.MullType);
    }

    /// <summary>
    /// With no allowed type at all, the type is left alone and reported valid. Otherwise the
    /// replacement priority is Factory, Field, AlignedWith, CommonFrame. Example: allowed
    /// {CommonFrame, FieldMull} with current AlignedWith gives FieldMull and marks the type as
    /// answered by System.
    /// </summary>
    private bool EnsureValidType()
    {
      bool flag = true;
      MullTypeList allowedMullTypes = this.GetAllowedMullTypes();
      if (allowedMullTypes.Count != 0 && !allowedMullTypes.Contains(this.m_oMull.MullType))
      {
        MullTypes mullTypes;
        if (allowedMullTypes.Contains(MullTypes.FactoryMull))
          mullTypes = MullTypes.FactoryMull;
        else if (allowedMullTypes.Contains(MullTypes.FieldMull))
          mullTypes = MullTypes.FieldMull;
        else if (allowedMullTypes.Contains(MullTypes.AlignedWith))
          mullTypes = MullTypes.AlignedWith;
        else
          mullTypes = MullTypes.CommonFrame;
        this.m_oMull.MullType = mullTypes;
        this.m_oMull.MullTypeAnsweredBy = AnsweredBy.System;
        flag = false;
      }
      return flag;
    }

    /// <summary>
    /// Without the extended structure, or for aligned-with mulls, any option state passes;
    /// otherwise a viewable option must be selected.
    /// </summary>
    public bool SelectedOptionIsValid()
    {
      bool flag = true;
      if (this.m_bUseExtended && this.m_oMull.MullType != MullTypes.AlignedWith)
        flag = this.m_oMull.SelectedMullOption != null && this.m_oMull.SelectedMullOption.IsViewable();
      return flag;
    }

    /// <summary>
    /// Aligned-with mulls must have no option. Other mulls under the extended structure need a
    /// viewable option, defaulting to the first allowed one, or none when none is allowed. Without
    /// the extended structure the option is cleared, and that clearing leaves the result true.
    /// </summary>
    private bool EnsureValidOption()
    {
      bool flag = true;
      if (this.m_bUseExtended)
      {
        if (this.m_oMull.MullType == MullTypes.AlignedWith)
        {
          if (this.m_oMull.SelectedMullOption != null)
          {
            this.m_oMull.SelectedMullOption = (MullOption) null;
            this.m_oMull.MullOptionAnsweredBy = AnsweredBy.Mirroring;
            flag = false;
          }
        }
        else if (this.m_oMull.SelectedMullOption == null || !this.m_oMull.SelectedMullOption.IsViewable())
        {
          List<MullOption> allowedMullOptions = this.GetAllowedMullOptions();
          if (allowedMullOptions.Count == 0)
          {
            if (this.m_oMull.SelectedMullOption != null)
            {
              flag = false;
              this.m_oMull.SelectedMullOption = (MullOption) null;
              this.m_oMull.MullOptionAnsweredBy = AnsweredBy.Mirroring;
            }
          }
          else
          {
            flag = false;
            this.m_oMull.SelectedMullOption = allowedMullOptions[0];
            this.m_oMull.MullOptionAnsweredBy = AnsweredBy.Default;
          }
        }
      }
      else if (this.m_oMull.SelectedMullOption != null)
      {
        this.m_oMull.SelectedMullOption = (MullOption) null;
        this.m_oMull.MullOptionAnsweredBy = AnsweredBy.Mirroring;
      }
      return flag;
    }

    /// <summary>
    /// With no answer or the custom flag set, the mull is valid only if custom values are allowed
    /// and, except for aligned-with, Value lies in MinValue..MaxValue within tolerance. A standard
    /// answer must be found by ID among GetAllowedValueAnswers.
    /// </summary>
    public bool CurrentValueIsValid()
    {
      bool valid;
      if (this.m_oMull.CurrentAnswer == null || this.m_oMull.IsCustom)
      {
        valid = this.m_oMull.AllowsCustomValue;
        if (valid && this.m_oMull.MullType != MullTypes.AlignedWith)
        {
          valid = valid && GeneralMath.GreaterThanOrEqualWithinTolerance(this.m_oMull.Value, this.m_oMull.MinValue, this.m_fMullValueTolerance);
          valid = valid && GeneralMath.LessThanOrEqualWithinTolerance(this.m_oMull.Value, this.m_oMull.MaxValue, this.m_fMullValueTolerance);
        }
      }
      else
      {
        valid = this.m_oMull.AllowsStandardValue;
        if (valid)
          valid = this.GetAllowedValueAnswers()[this.m_oMull.CurrentAnswer.ID] != null;
      }
      return valid;
    }

    /// <summary>
    /// Returns false whenever it changed the mull. Steps: snap an answerless value to a matching
    /// standard answer, replace a value of a kind that is not allowed, then clamp a custom value
    /// into range.
    /// </summary>
    private bool EnsureValidValue(bool OnTypeOptionChange)
    {
      AnswerList allowedValueAnswers = this.GetAllowedValueAnswers();
      // Unless the type or option just changed, a mull flagged custom is not snapped to a standard
      // answer here.
      bool flag1 = OnTypeOptionChange || !this.m_oMull.IsCustom;
      bool valid;
      // When a match is found the method returns false at once, skipping the replacement and range
      // steps below.
      if (this.m_oMull.AllowsStandardValue && this.m_oMull.CurrentAnswer == null && flag1)
      {
        Answer byFloatValue = allowedValueAnswers.FindByFloatValue(this.m_oMull.Value, this.m_fMullValueTolerance);
        if (byFloatValue != null)
        {
          this.m_oMull.CurrentAnswer = byFloatValue;
          this.m_oMull.MullValueAnsweredBy = AnsweredBy.System;
          return false;
        }
      }
      valid = true;
      bool flag2 = false;
      // flag3 means the mull holds a custom value (custom flag or no answer); flag2 marks that a
      // standard answer must be chosen.
      bool flag3 = this.m_oMull.IsCustom || this.m_oMull.CurrentAnswer == null;
      if (flag3)
      {
        if (!this.m_oMull.AllowsCustomValue)
        {
          valid = false;
          flag2 = true;
        }
      }
      else if (!this.m_oMull.AllowsStandardValue)
      {
        // A standard answer on a mull that no longer allows standard values becomes custom,
        // keeping the current Value.
        valid = false;
        this.m_oMull.CurrentAnswer = (Answer) null;
        this.m_oMull.MullValueAnsweredBy = AnsweredBy.Mirroring;
        this.m_oMull.IsCustom = true;
      }
      else if (valid && allowedValueAnswers[this.m_oMull.CurrentAnswer.ID] == null)
      {
        // The answer exists but is not allowed for the current type and option, e.g. after an
        // option change whose MullValueIDs drop it.
        valid = false;
        flag2 = true;
      }
      if (flag2)
      {
        // With nothing to fall back on, a custom value is kept and counted valid even though
        // custom values are disallowed, and a disallowed standard answer becomes a custom value.
        if (allowedValueAnswers.Count == 0)
        {
          if (flag3)
          {
            valid = true;
          }
          else
          {
            this.m_oMull.CurrentAnswer = (Answer) null;
            this.m_oMull.MullValueAnsweredBy = AnsweredBy.Mirroring;
            this.m_oMull.IsCustom = true;
          }
        }
        else
        {
          // Takes the allowed answer matching Value within tolerance, else the first allowed one.
          // Example with answers 24 and 36 in that order: Value 36 picks 36, Value 30 picks 24.
          Answer byFloatValue = allowedValueAnswers.FindByFloatValue(this.m_oMull.Value, this.m_fMullValueTolerance);
          if (byFloatValue == null)
            byFloatValue = allowedValueAnswers[0];
          this.m_oMull.CurrentAnswer = byFloatValue;
          this.m_oMull.MullValueAnsweredBy = AnsweredBy.System;
        }
      }
      // Clamping still runs after the replacements above, and the clamped value is matched against
      // allowed answers. Example: Value 50 with MaxValue 48 becomes 48 and takes a standard 48
      // answer if one exists.
      if (!this.EnsureCustomValueInBounds())
      {
        Answer byFloatValue = allowedValueAnswers.FindByFloatValue(this.m_oMull.Value, this.m_fMullValueTolerance);
        if (byFloatValue != null)
        {
          this.m_oMull.CurrentAnswer = byFloatValue;
          this.m_oMull.MullValueAnsweredBy = AnsweredBy.System;
        }
        valid = false;
      }
      return valid;
    }

    /// <summary>
    /// Clamps Value into MinValue..MaxValue for custom or answerless mulls other than aligned-with.
    /// It uses strict comparisons, unlike the tolerant ones in CurrentValueIsValid, and returns
    /// false when it clamped.
    /// </summary>
    private bool EnsureCustomValueInBounds()
    {
      bool valid = true;
      if ((this.m_oMull.CurrentAnswer == null || this.m_oMull.IsCustom) && this.m_oMull.MullType != MullTypes.AlignedWith)
      {
        if (this.m_oMull.Value > this.m_oMull.MaxValue)
        {
          this.m_oMull.Value = this.m_oMull.MaxValue;
          valid = false;
        }
        else if (this.m_oMull.Value < this.m_oMull.MinValue)
        {
          this.m_oMull.Value = this.m_oMull.MinValue;
          valid = false;
        }
      }
      return valid;
    }

    /// <summary>
    /// Copies mirror-relevant state from From to To and returns whether type, option, value, custom
    /// flag or answer changed. The five AnsweredBy fields are always copied but never count as a
    /// change. The Include flags let CopyTypeOptionAnswer copy in stages.
    /// </summary>
    private bool CopyForMirror(Mull From, Mull To, bool IncludeType, bool IncludeOption, bool IncludeValue)
    {
      bool flag = false;
      To.AnsweredBy = From.AnsweredBy;
      To.MullMirrorAnsweredBy = From.MullMirrorAnsweredBy;
      To.MullOptionAnsweredBy = From.MullOptionAnsweredBy;
      To.MullTypeAnsweredBy = From.MullTypeAnsweredBy;
      To.MullValueAnsweredBy = From.MullValueAnsweredBy;
      if (IncludeType && From.MullType != To.MullType)
      {
        To.MullType = From.MullType;
        flag = true;
      }
      if (IncludeOption)
      {
        if (From.SelectedMullOption == null)
        {
          if (To.SelectedMullOption != null)
          {
            To.SelectedMullOption = (MullOption) null;
            flag = true;
          }
        }
        else
        {
          // The option is looked up by ID in To's own options; a missing match clears To's option.
          // IDs are compared with 0 standing for no option.
          MullOption mullOption = To.FindOptionByID(From.SelectedMullOption.MullID);
          int num1 = To.SelectedMullOption == null ? 0 : To.SelectedMullOption.MullID;
          int num2 = mullOption == null ? 0 : mullOption.MullID;
          if (num1 != num2)
          {
            To.SelectedMullOption = mullOption;
            flag = true;
          }
        }
      }
      if (IncludeValue)
      {
        if (!GeneralMath.EqualWithinTolerance(From.Value, To.Value, this.m_fMullValueTolerance))
        {
          To.Value = From.Value;
          flag = true;
        }
        if (From.IsCustom != To.IsCustom)
        {
          To.IsCustom = From.IsCustom;
          flag = true;
        }
        if (From.CurrentAnswer == null)
        {
          if (To.CurrentAnswer != null)
          {
            To.CurrentAnswer = (Answer) null;
            flag = true;
          }
        }
        else
        {
          // Matched by backend name under To's type, else by the first of To's answers of that
          // type whose value equals To.Value, already updated above, within tolerance. The result
          // may be null.
          Answer currentAnswer = To.Answers.FindByMullTypeBackendName(To.MullType, From.CurrentAnswer.BackendName);
          if (currentAnswer == null)
          {
            foreach (MullAnswer answer in To.Answers.FindAllByFloatValue(To.Value, this.m_fMullValueTolerance))
            {
              if (answer.mullType == To.MullType)
              {
                currentAnswer = (Answer) answer;
                break;
              }
            }
          }
          if (currentAnswer != To.CurrentAnswer)
          {
            To.CurrentAnswer = currentAnswer;
            flag = true;
          }
        }
      }
      return flag;
    }

    [System.Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter")]
    public void TrackMullQuestionChange(
      ExtensibleMullQuestion question,
      ExtensibleMullAnswer answer)
    {
      // These older overloads default the answerer to System.
      this.TrackMullQuestionChange(question, answer, AnsweredBy.System);
    }

    /// <summary>
    /// Routes to the window group when mulls are held at group level, otherwise to the first
    /// containing windowset, falling back to the group when there is none. The string and float
    /// overloads route the same way.
    /// </summary>
    public void TrackMullQuestionChange(
      ExtensibleMullQuestion question,
      ExtensibleMullAnswer answer,
      AnsweredBy answeredBy)
    {
      if (this.m_oWG.WSMullsInWindowGroup)
      {
        this.m_oWG.TrackMullQuestionChange(question, answer, this.m_oMull, answeredBy);
      }
      else
      {
        WindowSetList containingWsets = this.GetContainingWSets();
        if (containingWsets.Count != 0)
          containingWsets[0].TrackMullQuestionChange(question, answer, this.m_oMull, answeredBy);
        else
          this.m_oWG.TrackMullQuestionChange(question, answer, this.m_oMull, answeredBy);
      }
    }

    [System.Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter")]
    public void TrackMullQuestionChange(ExtensibleMullQuestion question, string answer)
    {
      this.TrackMullQuestionChange(question, answer, AnsweredBy.System);
    }

    public void TrackMullQuestionChange(
      ExtensibleMullQuestion question,
      string answer,
      AnsweredBy answeredBy)
    {
      if (this.m_oWG.WSMullsInWindowGroup)
      {
        this.m_oWG.TrackMullQuestionChange(question, answer, this.m_oMull, answeredBy);
      }
      else
      {
        WindowSetList containingWsets = this.GetContainingWSets();
        if (containingWsets.Count != 0)
          containingWsets[0].TrackMullQuestionChange(question, answer, this.m_oMull, answeredBy);
        else
          this.m_oWG.TrackMullQuestionChange(question, answer, this.m_oMull, answeredBy);
      }
    }

    [System.Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter")]
    public void TrackMullQuestionChange(ExtensibleMullQuestion question, float answer)
    {
      this.TrackMullQuestionChange(question, answer, AnsweredBy.System);
    }

    public void TrackMullQuestionChange(
      ExtensibleMullQuestion question,
      float answer,
      AnsweredBy answeredBy)
    {
      if (this.m_oWG.WSMullsInWindowGroup)
      {
        this.m_oWG.TrackMullQuestionChange(question, answer, this.m_oMull, answeredBy);
      }
      else
      {
        WindowSetList containingWsets = this.GetContainingWSets();
        if (containingWsets.Count != 0)
          containingWsets[0].TrackMullQuestionChange(question, answer, this.m_oMull, answeredBy);
        else
          this.m_oWG.TrackMullQuestionChange(question, answer, this.m_oMull, answeredBy);
      }
    }

    /// <summary>
    /// Applies the type only if it differs, then optionally copies the result to mirrored mulls.
    /// Mirroring is told to skip refilling, so windowsets are refilled once here, only if something
    /// changed and the caller did not skip it. DoMirroring also widens the refill to the mirrored
    /// mulls' windowsets.
    /// </summary>
    public void TrackMullTypeChange(
      MullTypes NewType,
      bool DoMirroring,
      bool SkipFillWindows,
      AnsweredBy AnsBy)
    {
      bool flag = false;
      if (this.m_oMull.MullType != NewType)
      {
        this.ApplyMullType(NewType, AnsBy);
        flag = true;
      }
      // ApplyMirroring runs even when the type was unchanged, so mirrored mulls that differ are
      // still brought in line.
      if (DoMirroring)
        flag = this.ApplyMirroring(true) | flag;
      if (!flag || SkipFillWindows)
        return;
      this.CallFillWindowsAfterChange(DoMirroring);
    }

    /// <summary>
    /// Does nothing without the extended structure, since options only exist there. It otherwise
    /// follows the same apply, mirror and refill pattern as TrackMullTypeChange.
    /// </summary>
    public void TrackMullOptionChange(
      int NewMullOptionID,
      bool DoMirroring,
      bool SkipFillWindows,
      AnsweredBy AnsBy)
    {
      if (!this.m_bUseExtended)
        return;
      bool flag = false;
      if (this.m_oMull.SelectedMullOption == null || this.m_oMull.SelectedMullOption.MullID != NewMullOptionID)
      {
        this.ApplyMullOption(NewMullOptionID, AnsBy);
        flag = true;
      }
      if (DoMirroring)
        flag = this.ApplyMirroring(true) | flag;
      if (!flag || SkipFillWindows)
        return;
      this.CallFillWindowsAfterChange(DoMirroring);
    }

    /// <summary>
    /// Applies when the value differs exactly or the mull currently holds a standard answer. If an
    /// allowed standard answer matches within tolerance it is used instead of a custom value.
    /// Example: with tolerance 0.01, entering 24.005 when a 24 answer exists selects that answer.
    /// </summary>
    public void TrackMullValueChange(
      float NewCustomValue,
      bool DoMirroring,
      bool SkipFillWindows,
      AnsweredBy AnsBy)
    {
      bool flag = false;
      if (this.m_oMull.Value != (double) NewCustomValue || !this.m_oMull.IsCustom)
      {
        if (this.m_oMull.AllowsStandardValue)
        {
          Answer byFloatValue = this.GetAllowedValueAnswers().FindByFloatValue(NewCustomValue, this.m_fMullValueTolerance);
          if (byFloatValue != null)
          {
            this.ApplyMullValue(byFloatValue, AnsBy);
            flag = true;
          }
        }
        if (!flag)
        {
          this.ApplyMullValue(NewCustomValue, AnsBy);
          flag = true;
        }
      }
      if (DoMirroring)
        flag = this.ApplyMirroring(true) | flag;
      if (!flag || SkipFillWindows)
        return;
      this.CallFillWindowsAfterChange(DoMirroring);
    }

    /// <summary>
    /// NewAnswer may belong to another mull's list, so it is mapped to this mull's answer by ID,
    /// then by type and backend name. If neither matches, the call returns with no change and no
    /// mirroring. Null selects a custom value.
    /// </summary>
    public void TrackMullValueChange(
      MullAnswer NewAnswer,
      bool DoMirroring,
      bool SkipFillWindows,
      AnsweredBy AnsBy)
    {
      Answer answer = (Answer) NewAnswer;
      if (NewAnswer != null && !this.m_oMull.Answers.Contains(NewAnswer))
      {
        answer = (Answer) this.m_oMull.Answers[NewAnswer.ID];
        if (answer == null)
          answer = (Answer) this.m_oMull.Answers.FindByMullTypeBackendName(NewAnswer.mullType, NewAnswer.BackendName);
        if (answer == null)
          return;
      }
      bool flag1 = answer == null;
      bool flag2 = false;
      // Reference comparison: a different answer object, or a switch between standard and custom,
      // counts as a change.
      if (this.m_oMull.CurrentAnswer != answer || this.m_oMull.IsCustom != flag1)
      {
        this.ApplyMullValue(answer, AnsBy);
        flag2 = true;
      }
      if (DoMirroring)
        flag2 = this.ApplyMirroring(true) | flag2;
      if (!flag2 || SkipFillWindows)
        return;
      this.CallFillWindowsAfterChange(DoMirroring);
    }

    private void CallFillWindowsAfterChange(bool DidMirroring)
    {
      foreach (AWindowset windowset in (ArrayList) this.GetWindowSetsForFillWindows(DidMirroring))
        windowset.FillWindowsWrap();
    }

    /// <summary>
    /// Normally returns the windowsets containing the mull. A mull in no windowset, when the
    /// group's CalculateStartYsVersion is None, refreshes every group windowset instead. With
    /// IncludeMirrored, each mirrored mull's windowsets are appended through a new helper called
    /// with false, so this does not recurse.
    /// </summary>
    public WindowSetList GetWindowSetsForFillWindows(bool IncludeMirrored)
    {
      // A copy, so the windowsets added below do not go into the cached containing list.
      WindowSetList containingWsets = new WindowSetList((ICollection) this.GetContainingWSets());
      if (containingWsets.Count == 0 && this.m_oWG.CalculateStartYsVersion == CalculateStartYsVersions.None)
      {
        foreach (AWindowset windowSet in (ArrayList) this.m_oWG.WindowSets)
          containingWsets.Add(windowSet);
      }
      else if (IncludeMirrored)
      {
        foreach (Mull mirroredMull in (ArrayList) this.GetMirroredMulls())
        {
          MullHelper mullHelper = new MullHelper(mirroredMull, this.m_oWG);
          containingWsets.AddRange((ICollection) mullHelper.GetWindowSetsForFillWindows(false));
        }
      }
      return containingWsets;
    }

    /// <summary>
    /// The type is set and option and value are repaired before BeforeChangeMullType, so the hook
    /// compares the first clone with a consistent new state. Validation then runs again. If that
    /// changes the selected option (compared by reference), an option hook fires against a fresh
    /// snapshot; any remaining invalid value ends with a width hook.
    /// </summary>
    private void ApplyMullType(MullTypes NewType, AnsweredBy AnsBy)
    {
      AWindowset forLibraryCalls = this.GetWindowsetForLibraryCalls();
      Mull obj1 = (Mull) this.m_oMull.Clone();
      this.m_oMull.MullType = NewType;
      this.m_oMull.AnsweredBy = AnsBy;
      this.m_oMull.MullTypeAnsweredBy = AnsBy;
      this.EnsureValidAfterTypeChange();
      this.m_oWG.LibraryObject.BeforeChangeMullType(obj1, this.m_oMull, this.m_oWG, forLibraryCalls);
      Mull obj2 = (Mull) this.m_oMull.Clone();
      bool flag = this.EnsureValidAfterTypeChange();
      if (!flag && (object) obj2.SelectedMullOption != (object) this.m_oMull.SelectedMullOption)
      {
        this.m_oWG.LibraryObject.BeforeChangeMullOption(obj2, this.m_oMull, this.m_oWG, forLibraryCalls);
        obj2 = (Mull) this.m_oMull.Clone();
        flag = this.EnsureValidAfterOptionChange();
      }
      if (flag)
        return;
      this.m_oWG.LibraryObject.BeforeChangeMullWidth(obj2, this.m_oMull, this.m_oWG, forLibraryCalls);
    }

    /// <summary>
    /// Sets only the type and fires the type hook, leaving option and value for the FillInSegment
    /// search to settle. AnsweredBy is set before the clone, so the hook's old copy already carries
    /// the new answerer.
    /// </summary>
    private void ApplyMullTypeNoValidation(MullTypes NewType, AnsweredBy AnsBy)
    {
      this.m_oMull.AnsweredBy = AnsBy;
      this.m_oMull.MullTypeAnsweredBy = AnsBy;
      AWindowset forLibraryCalls = this.GetWindowsetForLibraryCalls();
      Mull obj = (Mull) this.m_oMull.Clone();
      this.m_oMull.MullType = NewType;
      this.m_oWG.LibraryObject.BeforeChangeMullType(obj, this.m_oMull, this.m_oWG, forLibraryCalls);
    }

    /// <summary>
    /// The value is repaired before the option hook fires, then checked again; a width hook follows
    /// only if that second check changed it.
    /// </summary>
    private void ApplyMullOption(int NewMullOptionID, AnsweredBy AnsBy)
    {
      this.m_oMull.AnsweredBy = AnsBy;
      this.m_oMull.MullOptionAnsweredBy = AnsBy;
      AWindowset forLibraryCalls = this.GetWindowsetForLibraryCalls();
      Mull obj1 = (Mull) this.m_oMull.Clone();
      this.m_oMull.SelectedMullOption = this.m_oMull.FindOptionByID(NewMullOptionID);
      this.EnsureValidAfterOptionChange();
      this.m_oWG.LibraryObject.BeforeChangeMullOption(obj1, this.m_oMull, this.m_oWG, forLibraryCalls);
      Mull obj2 = (Mull) this.m_oMull.Clone();
      if (this.EnsureValidAfterOptionChange())
        return;
      this.m_oWG.LibraryObject.BeforeChangeMullWidth(obj2, this.m_oMull, this.m_oWG, forLibraryCalls);
    }

    /// <summary>
    /// Option counterpart of ApplyMullTypeNoValidation: no repair of the value follows.
    /// </summary>
    private void ApplyMullOptionNoValidation(MullOption NewOption, AnsweredBy AnsBy)
    {
      this.m_oMull.AnsweredBy = AnsBy;
      this.m_oMull.MullOptionAnsweredBy = AnsBy;
      AWindowset forLibraryCalls = this.GetWindowsetForLibraryCalls();
      Mull obj = (Mull) this.m_oMull.Clone();
      this.m_oMull.SelectedMullOption = NewOption;
      this.m_oWG.LibraryObject.BeforeChangeMullOption(obj, this.m_oMull, this.m_oWG, forLibraryCalls);
    }

    /// <summary>
    /// A null NewAnswer switches the mull to a custom value while keeping its current Value.
    /// </summary>
    private void ApplyMullValue(Answer NewAnswer, AnsweredBy AnsBy)
    {
      this.m_oMull.AnsweredBy = AnsBy;
      this.m_oMull.MullValueAnsweredBy = AnsBy;
      AWindowset forLibraryCalls = this.GetWindowsetForLibraryCalls();
      Mull obj = (Mull) this.m_oMull.Clone();
      this.m_oMull.CurrentAnswer = NewAnswer;
      this.m_oMull.IsCustom = NewAnswer == null;
      this.m_oWG.LibraryObject.BeforeChangeMullWidth(obj, this.m_oMull, this.m_oWG, forLibraryCalls);
    }

    /// <summary>
    /// Clearing the answer makes the new Value the one the width hook sees, marked custom.
    /// </summary>
    private void ApplyMullValue(float NewCustomValue, AnsweredBy AnsBy)
    {
      this.m_oMull.AnsweredBy = AnsBy;
      this.m_oMull.MullValueAnsweredBy = AnsBy;
      AWindowset forLibraryCalls = this.GetWindowsetForLibraryCalls();
      Mull obj = (Mull) this.m_oMull.Clone();
      this.m_oMull.CurrentAnswer = (Answer) null;
      this.m_oMull.Value = NewCustomValue;
      this.m_oMull.IsCustom = true;
      this.m_oWG.LibraryObject.BeforeChangeMullWidth(obj, this.m_oMull, this.m_oWG, forLibraryCalls);
    }

    [System.Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter")]
    public bool ApplyMirrorUserAnswer(MirrorMullTypes UserChoice)
    {
      return this.ApplyMirrorUserAnswer(UserChoice, AnsweredBy.System);
    }

    /// <summary>
    /// Sets the choice on this mull and every mirrored mull, stamping AnsweredBy only on those that
    /// actually changed. Returns whether any did; no hook or refill happens here.
    /// </summary>
    public bool ApplyMirrorUserAnswer(MirrorMullTypes UserChoice, AnsweredBy answeredBy)
    {
      bool flag = false;
      if (this.m_oMull.MirrorUserAnswer != UserChoice)
      {
        this.m_oMull.MirrorUserAnswer = UserChoice;
        this.m_oMull.AnsweredBy = answeredBy;
        this.m_oMull.MullMirrorAnsweredBy = answeredBy;
        flag = true;
      }
      foreach (Mull mirroredMull in (ArrayList) this.GetMirroredMulls())
      {
        if (mirroredMull.MirrorUserAnswer != UserChoice)
        {
          mirroredMull.MirrorUserAnswer = UserChoice;
          mirroredMull.AnsweredBy = answeredBy;
          mirroredMull.MullMirrorAnsweredBy = answeredBy;
          flag = true;
        }
      }
      return flag;
    }

    /// <summary>
    /// Seeding with this mull keeps the walk from adding it back through a cycle; it is removed
    /// before returning. Example: A mirrored by B in one windowset and B by C in another gives [B,
    /// C] for A.
    /// </summary>
    public MullList GetMirroredMulls()
    {
      MullList mirroredMulls = new MullList();
      mirroredMulls.Add(this.m_oMull);
      this.AddMirroredMulls(mirroredMulls);
      mirroredMulls.Remove(this.m_oMull);
      return mirroredMulls;
    }

    /// <summary>
    /// Depth-first walk in which a null lookup by MullID means unseen, which also stops cycles. A
    /// new helper per step makes each mirrored mull search its own windowsets.
    /// </summary>
    private void AddMirroredMulls(MullList AlreadyFound)
    {
      foreach (AWindowset windowset in (ArrayList) this.GetContainingWSets())
      {
        Mull mirroredMull = windowset.GetMirroredMull(this.m_oMull.MullID);
        if (mirroredMull != null && AlreadyFound[mirroredMull.MullID] == null)
        {
          ((ArrayList) AlreadyFound).Add((object) mirroredMull);
          new MullHelper(mirroredMull, this.m_oWG).AddMirroredMulls(AlreadyFound);
        }
      }
    }

    /// <summary>
    /// Pushes this mull's type, option and value onto each mirrored mull through its own helper, so
    /// hooks use that mull's windowset. Refills windowsets, mirrored ones included, only when
    /// something changed and the caller did not skip it.
    /// </summary>
    public bool ApplyMirroring(bool SkipFillWindows)
    {
      bool flag = false;
      foreach (Mull mirroredMull in (ArrayList) this.GetMirroredMulls())
        flag = new MullHelper(mirroredMull, this.m_oWG).CopyTypeOptionAnswer(this.m_oMull) | flag;
      if (flag && !SkipFillWindows)
        this.CallFillWindowsAfterChange(true);
      return flag;
    }

    public bool CopyTypeOptionAnswer(Mull CopyFrom)
    {
      return this.CopyTypeOptionAnswer(CopyFrom, this.GetWindowsetForLibraryCalls());
    }

    /// <summary>
    /// Copies in stages so each hook sees one kind of change. Everything is copied first; if the
    /// type changed, the type hook fires, a new snapshot is taken, and the copy is repeated without
    /// type, so later hooks fire only if that repeat changes something. The option stage works the
    /// same way. Returns whether any hook fired.
    /// </summary>
    private bool CopyTypeOptionAnswer(Mull CopyFrom, AWindowset WSForLibCalls)
    {
      Mull obj = (Mull) this.m_oMull.Clone();
      bool flag1 = this.CopyForMirror(CopyFrom, this.m_oMull, true, true, true);
      bool flag2 = false;
      if (flag1 && obj.MullType != this.m_oMull.MullType)
      {
        this.m_oWG.LibraryObject.BeforeChangeMullType(obj, this.m_oMull, this.m_oWG, WSForLibCalls);
        flag2 = true;
        obj = (Mull) this.m_oMull.Clone();
        flag1 = this.CopyForMirror(CopyFrom, this.m_oMull, false, true, true);
      }
      if (flag1 && !obj.SameSelectedOption(this.m_oMull))
      {
        this.m_oWG.LibraryObject.BeforeChangeMullOption(obj, this.m_oMull, this.m_oWG, WSForLibCalls);
        flag2 = true;
        obj = (Mull) this.m_oMull.Clone();
        flag1 = this.CopyForMirror(CopyFrom, this.m_oMull, false, false, true);
      }
      if (flag1 && (!obj.SameCurrentAnswer(this.m_oMull) || (double) obj.Value != (double) this.m_oMull.Value))
      {
        this.m_oWG.LibraryObject.BeforeChangeMullWidth(obj, this.m_oMull, this.m_oWG, WSForLibCalls);
        flag2 = true;
      }
      return flag2;
    }

    /// <summary>
    /// Picks the old mull this one should inherit from, most specific match first: same window
    /// pair, then same bottom or left windows, top or right windows, then the same windowsets on
    /// each side, then a same-orientation mull at this position. Returns null when nothing matches.
    /// </summary>
    public Mull ChooseMullToCopyFrom(MullList OldMulls)
    {
      Mull mullToCopyFrom = (Mull) null;
      if (this.m_oMull.MullOrientation == MullOrientations.Horizontal)
      {
        MullList byWindowSetIds = OldMulls.FindHMullsForWindowPairs(this.m_oMull.BottomWindows, this.m_oMull.TopWindows);
        if (byWindowSetIds.Count == 0)
        {
          byWindowSetIds = OldMulls.FindHMullsForBottomWindows(this.m_oMull.BottomWindows);
          if (byWindowSetIds.Count == 0)
          {
            byWindowSetIds = OldMulls.FindHMullsForTopWindows(this.m_oMull.TopWindows);
            if (byWindowSetIds.Count == 0)
            {
              byWindowSetIds = OldMulls.FindHMullsForBottomWindowSets(this.m_oMull.BottomWindowSets);
              if (byWindowSetIds.Count == 0)
              {
                byWindowSetIds = OldMulls.FindHMullsForTopWindowSets(this.m_oMull.TopWindowSets);
                if (byWindowSetIds.Count == 0)
                {
                  // Position fallback: an old horizontal mull starting at this StartY, else one
                  // ending there.
                  MullList mullList = OldMulls.FilterByOrientation(MullOrientations.Horizontal);
                  byWindowSetIds = mullList.FindByStartY(this.m_oMull.StartY);
                  if (byWindowSetIds.Count == 0)
                    byWindowSetIds = mullList.FindByEndY(this.m_oMull.StartY);
                }
              }
            }
          }
        }
        // Ties go to the closest Value, then the nearest StartX. Example: three candidates, two
        // equally close in Value, resolved by StartX.
        if (byWindowSetIds.Count != 0)
        {
          mullToCopyFrom = byWindowSetIds[0];
          if (byWindowSetIds.Count > 1)
          {
            byWindowSetIds = byWindowSetIds.FindClosestValue(this.m_oMull.Value);
            if (byWindowSetIds.Count != 0)
            {
              mullToCopyFrom = byWindowSetIds[0];
              if (byWindowSetIds.Count > 1)
              {
                byWindowSetIds = byWindowSetIds.FindClosestStartX(this.m_oMull.StartX);
                if (byWindowSetIds.Count != 0)
                  mullToCopyFrom = byWindowSetIds[0];
              }
            }
          }
        }
      }
      else
      {
        // Mirror of the horizontal search using left and right windows and StartX, with remaining
        // ties broken by the nearest StartY.
        MullList byWindowSetIds = OldMulls.FindVMullsForWindowPairs(this.m_oMull.LeftWindows, this.m_oMull.RightWindows);
        if (byWindowSetIds.Count == 0)
        {
          byWindowSetIds = OldMulls.FindVMullsForLeftWindows(this.m_oMull.LeftWindows);
          if (byWindowSetIds.Count == 0)
          {
            byWindowSetIds = OldMulls.FindVMullsForRightWindows(this.m_oMull.RightWindows);
            if (byWindowSetIds.Count == 0)
            {
              byWindowSetIds = OldMulls.FindVMullsForLeftWindowSets(this.m_oMull.LeftWindowSets);
              if (byWindowSetIds.Count == 0)
              {
                byWindowSetIds = OldMulls.FindVMullsForRightWindowSets(this.m_oMull.RightWindowSets);
                if (byWindowSetIds.Count == 0)
                {
                  MullList mullList = OldMulls.FilterByOrientation(MullOrientations.Vertical);
                  byWindowSetIds = mullList.FindByStartX(this.m_oMull.StartX);
                  if (byWindowSetIds.Count == 0)
                    byWindowSetIds = mullList.FindByEndX(this.m_oMull.StartX);
                }
              }
            }
          }
        }
        if (byWindowSetIds.Count != 0)
        {
          mullToCopyFrom = byWindowSetIds[0];
          if (byWindowSetIds.Count > 1)
          {
            byWindowSetIds = byWindowSetIds.FindClosestValue(this.m_oMull.Value);
            if (byWindowSetIds.Count != 0)
            {
              mullToCopyFrom = byWindowSetIds[0];
              if (byWindowSetIds.Count > 1)
              {
                byWindowSetIds = byWindowSetIds.FindClosestStartY(this.m_oMull.StartY);
                if (byWindowSetIds.Count != 0)
                  mullToCopyFrom = byWindowSetIds[0];
              }
            }
          }
        }
      }
      return mullToCopyFrom;
    }

    /// <summary>
    /// Gives a new segment a setup for its current Value, preferring the old mull's choices. The
    /// old type is tried first; aligned-with is tried only if a user chose it. If the result has
    /// the same answer, option and value as the old mull, its answered-by markers, mirror answer
    /// and question answers are copied. Otherwise other types are tried, and as a last resort a
    /// setup is forced.
    /// </summary>
    public void FillInSegment(Mull OldMull)
    {
      // Captured first because every setup attempt rewrites Value.
      float num1 = this.m_oMull.Value;
      bool flag = false;
      MullTypeList allowedMullTypes = this.GetAllowedMullTypes();
      // flag takes the setup result inside the condition, so a setup found with the old type stops
      // later attempts even if the sameness checks then fail; only the copying below is skipped.
      if (OldMull != null && allowedMullTypes.Contains(OldMull.MullType) && (OldMull.MullType != MullTypes.AlignedWith || OldMull.AnsweredBy == AnsweredBy.User) && (flag = this.TryFindValidSetup(num1, OldMull.MullType, OldMull)) && this.m_oMull.SameCurrentAnswer(OldMull) && (this.m_oMull.SameSelectedOption(OldMull) && GeneralMath.EqualWithinTolerance(this.m_oMull.Value, OldMull.Value, this.m_fMullValueTolerance)))
      {
        this.m_oMull.AnsweredBy = OldMull.AnsweredBy;
        this.m_oMull.MullMirrorAnsweredBy = OldMull.MullMirrorAnsweredBy;
        this.m_oMull.MullOptionAnsweredBy = OldMull.MullOptionAnsweredBy;
        this.m_oMull.MullTypeAnsweredBy = OldMull.MullTypeAnsweredBy;
        this.m_oMull.MullValueAnsweredBy = OldMull.MullValueAnsweredBy;
        this.m_oMull.MirrorUserAnswer = OldMull.MirrorUserAnswer;
        if (this.m_oMull.Questions != null && OldMull.Questions != null)
          this.m_oMull.Questions.ApplyAnswersByBackendname(OldMull.QuestionsForSelectedOption);
      }
      // Order Factory, Field, CommonFrame, AlignedWith; each type is skipped if it equals the old
      // mull's type.
      if (!flag && allowedMullTypes.Contains(MullTypes.FactoryMull) && (OldMull == null || OldMull.MullType != MullTypes.FactoryMull))
        flag = this.TryFindValidSetup(num1, MullTypes.FactoryMull, OldMull);
      if (!flag && allowedMullTypes.Contains(MullTypes.FieldMull) && (OldMull == null || OldMull.MullType != MullTypes.FieldMull))
        flag = this.TryFindValidSetup(num1, MullTypes.FieldMull, OldMull);
      if (!flag && allowedMullTypes.Contains(MullTypes.CommonFrame) && (OldMull == null || OldMull.MullType != MullTypes.CommonFrame))
        flag = this.TryFindValidSetup(num1, MullTypes.CommonFrame, OldMull);
      if (!flag && allowedMullTypes.Contains(MullTypes.AlignedWith) && (OldMull == null || OldMull.MullType != MullTypes.AlignedWith))
        flag = this.TryFindValidSetup(num1, MullTypes.AlignedWith, OldMull);
      // Forced setup: the old type if allowed, else the first allowed type, else AlignedWith. The
      // option is the old one by backend name if still allowed, else the first allowed. The
      // captured value is then set as custom and forced back if Value ended up different.
      if (!flag)
      {
        MullTypes mullTypes = MullTypes.AlignedWith;
        if (allowedMullTypes.Count != 0)
          mullTypes = OldMull == null || !allowedMullTypes.Contains(OldMull.MullType) ? allowedMullTypes[0] : OldMull.MullType;
        this.ApplyMullTypeNoValidation(mullTypes, AnsweredBy.System);
        MullOption newOption = (MullOption) null;
        List<MullOption> allowedMullOptions = this.GetAllowedMullOptions();
        if (OldMull != null && OldMull.SelectedMullOption != null)
        {
          newOption = this.m_oMull.FindOptionByBackendName(OldMull.SelectedMullOption.BackendName);
          if (!allowedMullOptions.Contains(newOption))
            newOption = (MullOption) null;
        }
        if (newOption == null && allowedMullOptions.Count != 0)
          newOption = allowedMullOptions[0];
        if (newOption == null || !this.m_bUseExtended)
        {
          this.m_oMull.SelectedMullOption = (MullOption) null;
          this.m_oMull.MullOptionAnsweredBy = AnsweredBy.Mirroring;
        }
        else
          this.ApplyMullOptionNoValidation(newOption, AnsweredBy.System);
        this.ApplyMullValue(num1, AnsweredBy.System);
        if (!GeneralMath.EqualWithinTolerance(num1, this.m_oMull.Value, this.m_fMullValueTolerance))
        {
          this.m_oMull.Value = num1;
          this.m_oMull.CurrentAnswer = (Answer) null;
          this.m_oMull.MullValueAnsweredBy = AnsweredBy.System;
          this.m_oMull.IsCustom = true;
          this.m_oMull.AnsweredBy = AnsweredBy.System;
        }
      }
    }

    /// <summary>
    /// Sets the type without validation, then tries options until one gives the target value. The
    /// option whose backend name matches the old option goes first, then the rest in order.
    /// Aligned-with, or the non-extended structure, tries only "no option".
    /// </summary>
    private bool TryFindValidSetup(float TargetValue, MullTypes TypeToTry, Mull OldMull)
    {
      bool flag = false;
      this.ApplyMullTypeNoValidation(TypeToTry, AnsweredBy.System);
      if (this.m_bUseExtended && this.m_oMull.MullType != MullTypes.AlignedWith)
      {
        List<MullOption> allowedMullOptions = this.GetAllowedMullOptions();
        MullOption mullOption = (MullOption) null;
        if (OldMull != null && OldMull.SelectedMullOption != null)
        {
          foreach (MullOption mullOption1 in allowedMullOptions)
          {
            if (mullOption1.BackendName == OldMull.SelectedMullOption.BackendName)
            {
              mullOption = mullOption1;
              break;
            }
          }
          if (mullOption != null)
            flag = this.TryFindValidSetup(TargetValue, mullOption, OldMull);
        }
        // Loop ends at the first success; the old-name option is skipped as already tried.
        for (int index = 0; !flag && index < allowedMullOptions.Count; ++index)
        {
          MullOption NewOption = allowedMullOptions[index];
          if (NewOption != mullOption)
            flag = this.TryFindValidSetup(TargetValue, NewOption, OldMull);
        }
      }
      else
      {
        MullOption NewOption = (MullOption) null;
        flag = this.TryFindValidSetup(TargetValue, NewOption, OldMull);
      }
      return flag;
    }

    /// <summary>
    /// Success means Value ends equal to TargetValue within tolerance. A standard answer is tried
    /// first, preferring the old answer's backend name among value matches, then a custom value if
    /// allowed. With the extended structure and both kinds allowed, an old custom value equal to
    /// the target stays custom: old custom 30 with target 30 skips a standard 30.
    /// </summary>
    private bool TryFindValidSetup(float TargetValue, MullOption OptionToTry, Mull OldMull)
    {
      if (OptionToTry == null)
      {
        this.m_oMull.SelectedMullOption = (MullOption) null;
        this.m_oMull.MullOptionAnsweredBy = AnsweredBy.Mirroring;
      }
      else
        this.ApplyMullOptionNoValidation(OptionToTry, AnsweredBy.System);
      bool flag = false;
      bool TryStandard = true;
      if (this.m_bUseExtended && this.m_oMull.AllowsStandardValue && (this.m_oMull.AllowsCustomValue && OldMull != null && OldMull.IsCustom) && GeneralMath.EqualWithinTolerance(OldMull.Value, TargetValue, this.m_fMullValueTolerance))
        TryStandard = false;
      if (TryStandard && this.m_oMull.AllowsStandardValue)
      {
        AnswerList answerList = this.GetAllowedValueAnswers().FindAllByFloatValue(TargetValue, this.m_fMullValueTolerance);
        if (answerList.Count != 0)
        {
          Answer NewAnswer = (Answer) null;
          if (OldMull != null && OldMull.CurrentAnswer != null)
            NewAnswer = answerList[OldMull.CurrentAnswer.BackendName];
          if (NewAnswer == null)
            NewAnswer = answerList[0];
          this.ApplyMullValue(NewAnswer, AnsweredBy.System);
          flag = GeneralMath.EqualWithinTolerance(TargetValue, this.m_oMull.Value, this.m_fMullValueTolerance);
        }
      }
      if (!flag && this.m_oMull.AllowsCustomValue)
      {
        this.ApplyMullValue(TargetValue, AnsweredBy.System);
        flag = GeneralMath.EqualWithinTolerance(TargetValue, this.m_oMull.Value, this.m_fMullValueTolerance);
      }
      return flag;
    }

    /// <summary>
    /// Folds MullToDiscard into this mull. Each windowset gets this mull in the discarded one's
    /// slot, or just loses the discarded one if this mull is already listed. The group list drops
    /// it, the extents are joined along the mull's axis, and neighbour links move over.
    /// </summary>
    public void MergeSegmentPair(Mull MullToDiscard)
    {
      foreach (AWindowset windowSet in (ArrayList) this.m_oWG.WindowSets)
      {
        int index = windowSet.mulls.IndexOf(MullToDiscard);
        if (index >= 0)
        {
          windowSet.mulls.RemoveAt(index);
          if (!windowSet.mulls.Contains(this.m_oMull))
            windowSet.mulls.Insert(index, this.m_oMull);
        }
      }
      this.m_oWG.mulls.Remove(MullToDiscard);
      if (this.m_oMull.MullOrientation == MullOrientations.Vertical)
      {
        Mull mull1 = this.m_oMull;
        Mull mull2 = MullToDiscard;
        if ((double) this.m_oMull.StartY > MullToDiscard.StartY)
        {
          mull1 = MullToDiscard;
          mull2 = this.m_oMull;
        }
        // Spans from the earlier-starting segment's start to the other's end, computed before
        // StartY moves. Example: this 0..30 and discard 30..70 give StartY 0 and Height 70.
        this.m_oMull.Height = mull2.EndY - mull1.StartY;
        this.m_oMull.StartY = mull1.StartY;
        // AddUnique keeps links single where both segments already touched the same window.
        foreach (AWindow rightWindow in (List<IMulled>) MullToDiscard.RightWindows)
        {
          rightWindow.LeftMulls.Remove(MullToDiscard);
          rightWindow.LeftMulls.AddUnique(this.m_oMull);
          this.m_oMull.RightWindows.AddUnique((IMulled) rightWindow);
        }
        foreach (AWindow leftWindow in (List<IMulled>) MullToDiscard.LeftWindows)
        {
          leftWindow.RightMulls.Remove(MullToDiscard);
          leftWindow.RightMulls.AddUnique(this.m_oMull);
          this.m_oMull.LeftWindows.AddUnique((IMulled) leftWindow);
        }
        foreach (AWindowset rightWindowSet in (List<IMulled>) MullToDiscard.RightWindowSets)
        {
          rightWindowSet.LeftMulls.Remove(MullToDiscard);
          rightWindowSet.LeftMulls.AddUnique(this.m_oMull);
          this.m_oMull.RightWindowSets.AddUnique((IMulled) rightWindowSet);
        }
        foreach (AWindowset leftWindowSet in (List<IMulled>) MullToDiscard.LeftWindowSets)
        {
          leftWindowSet.RightMulls.Remove(MullToDiscard);
          leftWindowSet.RightMulls.AddUnique(this.m_oMull);
          this.m_oMull.LeftWindowSets.AddUnique((IMulled) leftWindowSet);
        }
      }
      else
      {
        Mull mull1 = this.m_oMull;
        Mull mull2 = MullToDiscard;
        if ((double) this.m_oMull.StartX > MullToDiscard.StartX)
        {
          mull1 = MullToDiscard;
          mull2 = this.m_oMull;
        }
        this.m_oMull.Width = mull2.EndX - mull1.StartX;
        this.m_oMull.StartX = mull1.StartX;
        foreach (AWindow topWindow in (List<IMulled>) MullToDiscard.TopWindows)
        {
          topWindow.BottomMulls.Remove(MullToDiscard);
          topWindow.BottomMulls.AddUnique(this.m_oMull);
          this.m_oMull.TopWindows.AddUnique((IMulled) topWindow);
        }
        foreach (AWindow bottomWindow in (List<IMulled>) MullToDiscard.BottomWindows)
        {
          bottomWindow.TopMulls.Remove(MullToDiscard);
          bottomWindow.TopMulls.AddUnique(this.m_oMull);
          this.m_oMull.BottomWindows.AddUnique((IMulled) bottomWindow);
        }
        // Only this mull's own windowset lists are extended here.
        foreach (AWindowset topWindowSet in (List<IMulled>) MullToDiscard.TopWindowSets)
          this.m_oMull.TopWindowSets.AddUnique((IMulled) topWindowSet);
        foreach (AWindowset bottomWindowSet in (List<IMulled>) MullToDiscard.BottomWindowSets)
          this.m_oMull.BottomWindowSets.AddUnique((IMulled) bottomWindowSet);
      }
    }

    /// <summary>
    /// Cuts GapStartY..GapEndY out of this vertical mull. A gap over the start moves the start to
    /// GapEndY, and a gap over the end shortens the height; both return null. A gap inside splits
    /// off a clone from GapEndY to the old end, inserted after this mull in the group list and
    /// returned. Example: 0..100 with gap 40..60 leaves 0..40 and returns 60..100.
    /// </summary>
    public Mull SplitVMull(float GapStartY, float GapEndY)
    {
      Mull splitVmull = (Mull) null;
      float height1 = GapStartY - this.m_oMull.StartY;
      float height2 = this.m_oMull.EndY - GapEndY;
      float num = GapEndY;
      if ((double) height1 <= 0.0)
      {
        this.m_oMull.StartY = num;
        this.m_oMull.Height = height2;
      }
      else if ((double) height2 <= 0.0)
      {
        this.m_oMull.Height = height1;
      }
      else
      {
        splitVmull = (Mull) this.m_oMull.Clone();
        this.m_oMull.Height = height1;
        splitVmull.Height = height2;
        splitVmull.StartY = num;
        int index = this.m_oWG.mulls.IndexOf(this.m_oMull);
        if (index >= 0)
          this.m_oWG.mulls.Insert(index + 1, (object) splitVmull);
      }
      WindowSetList containingWsets = this.GetContainingWSets();
      this.FixLeftRightAfterSplit(this.m_oMull);
      if (splitVmull != null)
        this.FixLeftRightAfterSplit(splitVmull);
      // In each windowset listing this mull, the mull is dropped if no window there still touches
      // it. The clone goes right after that position when some window touches it; the index drops
      // after a removal so the clone takes the freed slot.
      foreach (AWindowset windowset in (ArrayList) containingWsets)
      {
        int index = windowset.mulls.IndexOf(this.m_oMull);
        if (index >= 0)
        {
          bool flag1 = false;
          bool flag2 = splitVmull == null;
          foreach (AWindow window in (ArrayList) windowset.Windows)
          {
            flag1 = flag1 || window.LeftMulls.Contains(this.m_oMull) || window.RightMulls.Contains(this.m_oMull);
            flag2 = flag2 || window.LeftMulls.Contains(splitVmull) || window.RightMulls.Contains(splitVmull);
          }
          if (!flag1)
          {
            windowset.mulls.RemoveAt(index);
            --index;
          }
          if (flag2 && splitVmull != null)
            windowset.mulls.Insert(index + 1, (object) splitVmull);
        }
      }
      return splitVmull;
    }

    /// <summary>
    /// Horizontal counterpart along X. Example: mull 0..80 with gap 0..20 becomes StartX 20, Width
    /// 60, and null is returned.
    /// </summary>
    public Mull SplitHMull(float GapStartX, float GapEndX)
    {
      Mull splitHmull = (Mull) null;
      float width1 = GapStartX - this.m_oMull.StartX;
      float width2 = this.m_oMull.EndX - GapEndX;
      float num = GapEndX;
      if ((double) width1 <= 0.0)
      {
        this.m_oMull.StartX = num;
        this.m_oMull.Width = width2;
      }
      else if ((double) width2 <= 0.0)
      {
        this.m_oMull.Width = width1;
      }
      else
      {
        splitHmull = (Mull) this.m_oMull.Clone();
        this.m_oMull.Width = width1;
        splitHmull.Width = width2;
        splitHmull.StartX = num;
        int index = this.m_oWG.mulls.IndexOf(this.m_oMull);
        if (index >= 0)
          this.m_oWG.mulls.Insert(index + 1, (object) splitHmull);
      }
      WindowSetList containingWsets = this.GetContainingWSets();
      this.FixTopBottomAfterSplit(this.m_oMull);
      if (splitHmull != null)
        this.FixTopBottomAfterSplit(splitHmull);
      foreach (AWindowset windowset in (ArrayList) containingWsets)
      {
        int index = windowset.mulls.IndexOf(this.m_oMull);
        if (index >= 0)
        {
          bool flag1 = false;
          bool flag2 = splitHmull == null;
          foreach (AWindow window in (ArrayList) windowset.Windows)
          {
            flag1 = flag1 || window.TopMulls.Contains(this.m_oMull) || window.BottomMulls.Contains(this.m_oMull);
            flag2 = flag2 || window.TopMulls.Contains(splitHmull) || window.BottomMulls.Contains(splitHmull);
          }
          if (!flag1)
          {
            windowset.mulls.RemoveAt(index);
            --index;
          }
          if (flag2 && splitHmull != null)
            windowset.mulls.Insert(index + 1, (object) splitHmull);
        }
      }
      return splitHmull;
    }

    /// <summary>
    /// Drops neighbours that no longer overlap the segment's X range and links overlapping windows
    /// back to it, which gives a fresh clone its back-links. Loops run backwards so RemoveAt keeps
    /// earlier indices valid. Windowsets are only pruned from the mull's lists, while windows are
    /// also unlinked on their side.
    /// </summary>
    private void FixTopBottomAfterSplit(Mull SplitMull)
    {
      float startX = SplitMull.StartX;
      float endX = SplitMull.EndX;
      for (int index = SplitMull.BottomWindowSets.Count - 1; index >= 0; --index)
      {
        if (!SplitMull.BottomWindowSets[index].OverlapsX(startX, endX))
          SplitMull.BottomWindowSets.RemoveAt(index);
      }
      for (int index = SplitMull.TopWindowSets.Count - 1; index >= 0; --index)
      {
        if (!SplitMull.TopWindowSets[index].OverlapsX(startX, endX))
          SplitMull.TopWindowSets.RemoveAt(index);
      }
      for (int index = SplitMull.BottomWindows.Count - 1; index >= 0; --index)
      {
        IMulled bottomWindow = SplitMull.BottomWindows[index];
        if (!bottomWindow.OverlapsX(startX, endX))
        {
          SplitMull.BottomWindows.RemoveAt(index);
          bottomWindow.TopMulls.Remove(SplitMull);
        }
        else
          bottomWindow.TopMulls.AddUnique(SplitMull);
      }
      for (int index = SplitMull.TopWindows.Count - 1; index >= 0; --index)
      {
        IMulled topWindow = SplitMull.TopWindows[index];
        if (!topWindow.OverlapsX(startX, endX))
        {
          SplitMull.TopWindows.RemoveAt(index);
          topWindow.BottomMulls.Remove(SplitMull);
        }
        else
          topWindow.BottomMulls.AddUnique(SplitMull);
      }
    }

    /// <summary>
    /// Counterpart over the Y range; here windowsets, like windows, are linked and unlinked on both
    /// sides.
    /// </summary>
    private void FixLeftRightAfterSplit(Mull SplitMull)
    {
      float startY = SplitMull.StartY;
      float endY = SplitMull.EndY;
      for (int index = SplitMull.LeftWindowSets.Count - 1; index >= 0; --index)
      {
        IMulled leftWindowSet = SplitMull.LeftWindowSets[index];
        if (!leftWindowSet.OverlapsY(startY, endY))
        {
          SplitMull.LeftWindowSets.RemoveAt(index);
          leftWindowSet.RightMulls.Remove(SplitMull);
        }
        else
          leftWindowSet.RightMulls.AddUnique(SplitMull);
      }
      for (int index = SplitMull.RightWindowSets.Count - 1; index >= 0; --index)
      {
        IMulled rightWindowSet = SplitMull.RightWindowSets[index];
        if (!rightWindowSet.OverlapsY(startY, endY))
        {
          SplitMull.RightWindowSets.RemoveAt(index);
          rightWindowSet.LeftMulls.Remove(SplitMull);
        }
        else
          rightWindowSet.LeftMulls.AddUnique(SplitMull);
      }
      for (int index = SplitMull.LeftWindows.Count - 1; index >= 0; --index)
      {
        IMulled leftWindow = SplitMull.LeftWindows[index];
        if (!leftWindow.OverlapsY(startY, endY))
        {
          SplitMull.LeftWindows.RemoveAt(index);
          leftWindow.RightMulls.Remove(SplitMull);
        }
        else
          leftWindow.RightMulls.AddUnique(SplitMull);
      }
      for (int index = SplitMull.RightWindows.Count - 1; index >= 0; --index)
      {
        IMulled rightWindow = SplitMull.RightWindows[index];
        if (!rightWindow.OverlapsY(startY, endY))
        {
          SplitMull.RightWindows.RemoveAt(index);
          rightWindow.LeftMulls.Remove(SplitMull);
        }
        else
          rightWindow.LeftMulls.AddUnique(SplitMull);
      }
    }
  }
}
