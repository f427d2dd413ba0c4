using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;

namespace WeltaRia.DoorModels
{
    public class DoorModel
    {
        public int ID { get; set; }
        public string BackendName { get; set; }
        public string DisplayName { get; set; }
        public DoorModelPresetList Presets { get; set; }
    }

    /// <summary>
    /// Corresponds to an entry in the DOOR_MODEL_PRESET table
    /// </summary>
    public class Preset
    {
        /// <summary>
        /// This property is here effectively for the reference field on the
        /// DOOR_MODEL_PRESET table, because without this there is no way to link inherited
        /// common questions to subunits when the Preset is an instance of Preset instead of
        /// a DoorModelPreset.
        /// 
        /// Note that only the PLUs of common questions to subunits will contain IDs with
        /// which to populate this property; common questions to the unit (at any level) will
        /// not have this ID.
        /// </summary>
        public int ID { get; set; }

        public PresetQuestionLevels Level { get; set; }

        /// <summary>
        /// Only set this property when the Level is NOT GrilleType.
        /// </summary>
        public string QuestionGroupBackendName { get; set; }

        /// <summary>
        /// Ignored if Level is GrilleType
        /// </summary>
        public string QuestionBackendName { get; set; }

        public string AnswerValue { get; set; }

        public string[] SubUnitPath { get; set; }

        public int SortOrder { get; set; }

        public Preset() { }

        /// <summary>
        /// Copy constructor
        /// </summary>
        public Preset( Preset original )
        {
            if( original == null )
                throw new ArgumentNullException( "original" );

            AnswerValue = original.AnswerValue;
            Level = original.Level;
            QuestionBackendName = original.QuestionBackendName;
            QuestionGroupBackendName = original.QuestionGroupBackendName;
            SortOrder = original.SortOrder;
            IsCommonQuestion = original.IsCommonQuestion;
            // The array reference is shared, not copied, so changing an element of SubUnitPath on
            // the copy also changes the original.
            SubUnitPath = original.SubUnitPath;
            ID = original.ID;
        }

        /// <summary>
        /// Wraps the AnswerValue property
        /// </summary>
        public float AnswerFloatValue
        {
            // Unparseable or null text yields NaN rather than throwing, so callers must check
            // float.IsNaN before comparing.
            get =>
                float.TryParse(AnswerValue, NumberStyles.Any, CultureInfo.InvariantCulture, out var result)
                    ? result
                    : float.NaN;

            // The round-trip format keeps every bit of the float, so reading AnswerFloatValue back
            // returns the same value, e.g. 0.1f stays 0.1f rather than a shortened form.
            set => AnswerValue = value.ToString( "R", CultureInfo.InvariantCulture );
        }

        public bool IsCommonQuestion { get; set; }

        /// <summary>
        /// Questions match on level and on both backend names, ignoring case; answer, sort order
        /// and sub-unit path are not compared, and a null on either side is never a match.
        /// </summary>
        public static bool SameCommonQuestion( Preset left, Preset right )
        {
            if (left == null || right == null)
                return false;

            if (left.Level != right.Level)
                return false;

            if (!string.Equals(left.QuestionBackendName, right.QuestionBackendName, StringComparison.OrdinalIgnoreCase))
                return false;

            if (!string.Equals(left.QuestionGroupBackendName, right.QuestionGroupBackendName, StringComparison.OrdinalIgnoreCase))
                return false;

            return true;
        }

        public static bool SameQuestionInstance( Preset left, Preset right )
        {
            if (!SameCommonQuestion(left, right))
                return false;

            if (left.IsCommonQuestion != right.IsCommonQuestion)
                return false;

            // Reached only when both are non-null, since SameCommonQuestion already returned false
            // for nulls.
            return SameSubUnitPath(left, right);
        }

        public static bool SameSubUnitPath( Preset left, Preset right )
        {
            // Two null paths count as equal, a null and an empty array do not; non-null paths must
            // match element by element in order with default string equality.
            if (left.SubUnitPath == null)
                return right.SubUnitPath == null;

            if (right.SubUnitPath == null)
                return false;
            
            return left.SubUnitPath.SequenceEqual(right.SubUnitPath);
        }

        public bool SameCommonQuestion( Preset right ) => SameCommonQuestion(this, right);

        public bool SameQuestionInstance( Preset right ) => SameQuestionInstance(this, right);

        /// <summary>
        /// Throws NullReferenceException when right is null, unlike the static SameCommonQuestion
        /// which returns false.
        /// </summary>
        public bool SameSubUnitPath( Preset right )
        {
            if (SubUnitPath == null)
                return right.SubUnitPath == null;

            if (right.SubUnitPath == null)
                return false;

            return SubUnitPath.SequenceEqual(right.SubUnitPath);
        }

        /// <summary>
        /// Wraps static method UsesQuestionGroups( PresetQuestionLevels )
        /// </summary>
        public bool UsesQuestionGroups() => UsesQuestionGroups(Level);

        /// <summary>
        /// Indicator of whether the specified preset level uses question groups
        /// </summary>
        public static bool UsesQuestionGroups( PresetQuestionLevels level )
        {
            switch (level)
            {
                case PresetQuestionLevels.NotSet:
                    // Unset levels throw rather than answer, so a Preset must have Level assigned
                    // before question-group handling is asked about.
                    throw new InvalidOperationException("Preset level is not set.");

                case PresetQuestionLevels.GrilleType: return false;

                case PresetQuestionLevels.GrilleAppQuestion: return false;

                case PresetQuestionLevels.GrillePattern: return false;

                case PresetQuestionLevels.WindowDimension: return false;

                case PresetQuestionLevels.WindowQuestion: return true;

                default:
                    // Adding a PresetQuestionLevels member requires a case here, otherwise callers
                    // get NotImplementedException at run time.
                    throw new NotImplementedException(
                        $"Preset level {level.ToString()} has not been implemented.");
            }
        }
    }

    public class PresetList : List<Preset>
    {
        public PresetList() { }

        public PresetList( int capacity ) : base(capacity) { }

        public PresetList( IEnumerable<Preset> collection ) : base(collection) { }

        /// <summary>
        /// Each Preset is rebuilt through the copy constructor, so list entries are new objects but
        /// their SubUnitPath arrays are still shared.
        /// </summary>
        public PresetList DeepClone() => new PresetList(this.Select(item => new Preset(item)));
    }

    public class DoorModelPreset : Preset
    {
        public DoorModelPreset() { }

        public DoorModelPreset( DoorModelPreset original ) : base(original)
        {
            // SizeRanges stays null when the original has none, so callers must handle a null list
            // rather than an empty one.
            if (original.SizeRanges != null)
                SizeRanges = original.SizeRanges.DeepClone();
        }

        /// <summary>
        /// Built from a plain Preset, the new object has no SizeRanges and it stays null.
        /// </summary>
        public DoorModelPreset( Preset original ) : base(original) { }

        public DoorModelPresetRangeList SizeRanges { get; set; }
    }

    public class DoorModelPresetList : List<DoorModelPreset>
    {
        public DoorModelPresetList() { }

        public DoorModelPresetList( int capacity ) : base(capacity) { }

        public DoorModelPresetList( IEnumerable<DoorModelPreset> collection ) : base(collection) { }

        public DoorModelPresetList DeepClone() => new DoorModelPresetList(this.Select(item => new DoorModelPreset(item)));
    }

    /// <summary>
    /// Corresponds to an entry in the DOOR_MODEL_PRESET_RANGE table
    /// </summary>
    public class DoorModelPresetRange
    {
        public float LowerBound { get; set; }

        public float UpperBound { get; set; }

        /// <summary>
        /// These flags decide whether a dimension equal to LowerBound or UpperBound falls inside
        /// the range.
        /// </summary>
        public bool IncludeLowerBound { get; set; }

        public bool IncludeUpperBound { get; set; }

        public DoorModelDimensions Dimension { get; set; }

        public DoorModelAnswerCalculations AnswerCalculation { get; set; }

        public float AnswerOffset { get; set; }

        public string AnswerFixedValue { get; set; }

        public DoorModelPresetRange() { }

        public DoorModelPresetRange( DoorModelPresetRange original )
        {
            if( original == null )
                throw new ArgumentNullException( "original" );

            AnswerCalculation = original.AnswerCalculation;
            AnswerOffset = original.AnswerOffset;
            AnswerFixedValue = original.AnswerFixedValue;
            Dimension = original.Dimension;
            IncludeLowerBound = original.IncludeLowerBound;
            IncludeUpperBound = original.IncludeUpperBound;
            LowerBound = original.LowerBound;
            UpperBound = original.UpperBound;
        }
    }

    public class DoorModelPresetRangeList : List<DoorModelPresetRange>
    {
        public DoorModelPresetRangeList() { }

        public DoorModelPresetRangeList( int capacity ) : base(capacity) { }

        public DoorModelPresetRangeList( IEnumerable<DoorModelPresetRange> collection ) : base(collection) { }

        /// <summary>
        /// Ranges contain only value types and strings, so copying each one field by field leaves
        /// the clone fully independent of the source list.
        /// </summary>
        public DoorModelPresetRangeList DeepClone() => new DoorModelPresetRangeList(this.Select(item => new DoorModelPresetRange(item)));
    }
}
