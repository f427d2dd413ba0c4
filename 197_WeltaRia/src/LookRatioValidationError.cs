/*
 * Defines a fixed set of fourteen standard validation errors for choosing ratios on looks and base
 * looks. Each error carries an id, a message format and the number of format arguments it needs.
 * The static constructor builds the standard entries with ids 1 to 14, while the public
 * constructor lets callers add their own errors with ids of 1000 or more. ErrorMessage turns any
 * entry into prefixed text, filling in missing arguments first.
 */
using System;
using System.Linq;
using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
    public class LookRatioValidationError : AEnumeration
    {
        /// <summary>
        /// Prefix and Separator wrap every formatted message, so each result starts with "Error: "
        /// followed by the filled-in format.
        /// </summary>
        private const string Prefix = "Error:";
        private const string Separator = " ";
        private const string InvalidSpecifyCenterSize = "The center size must be specified when using the SpecifyCenter Ratio Type";
        private const string InvalidSpecifyFlankersSize = "The flanker size must be specified when using the SpecifyFlankers Ratio Type";
        private const string InvalidSpecifyFirstSize = "The left or bottom size must be specified when using the SpecifyLeftOrBottom Ratio Type";
        private const string InvalidSpecifyLastSize = "The right or top size must be specified when using the SpecifyRightOrTop Ratio Type";
        /// <summary>
        /// The count fragments have no subject of their own; the static constructor joins each one
        /// to LookWindowCount or BaseLookWindowCount with Separator, giving formats like "Window
        /// count for LookID: {0} must be 3 for the SpecifyCenter Ratio Type to be valid".
        /// </summary>
        private const string InvalidSpecifyCenterCount = "must be 3 for the SpecifyCenter Ratio Type to be valid";
        private const string InvalidSpecifyFlankersCount = "must be greater than 2 for the SpecifyFlankers Ratio Type to be valid";
        private const string InvalidSpecifyFirstCount = "must be greater than 1 for the SpecifyLeftOrBottom Ratio Type to be valid";
        private const string InvalidSpecifyLastCount = "must be greater than 1 for the SpecifyRightOrTop Ratio Type to be valid";
        private const string LookWindowCount = "Window count for LookID: {0}";
        private const string BaseLookWindowCount = "Window count for BaseLook: {0}";
        private const string LookNoRatio = "Look, LookID: {0} does not have a ratio selected";
        private const string BaseLookNoRatio = "BaseLook: {0} does not have a ratio selected";
        /// <summary>
        /// Ids below this value belong to the standard entries and ids at or above it belong to
        /// custom entries; the private constructor enforces both sides of this boundary.
        /// </summary>
        private const int MinimumCustomId = 1000;

        public static readonly LookRatioValidationError SpecifyCenterInvalidCenterSize;
        public static readonly LookRatioValidationError SpecifyFlankersInvalidFlankerSize;
        public static readonly LookRatioValidationError SpecifyFirstInvalidSize;
        public static readonly LookRatioValidationError SpecifyLastInvalidSize;
        public static readonly LookRatioValidationError LookNoRatioSelected;
        public static readonly LookRatioValidationError LookSpecifyCenterInvalidCount;
        public static readonly LookRatioValidationError LookSpecifyFlankersInvalidCount;
        public static readonly LookRatioValidationError LookSpecifyFirstInvalidCount;
        public static readonly LookRatioValidationError LookSpecifyLastInvalidCount;
        public static readonly LookRatioValidationError BaseLookNoRatioSelected;
        public static readonly LookRatioValidationError BaseLookSpecifyCenterInvalidCount;
        public static readonly LookRatioValidationError BaseLookSpecifyFlankersInvalidCount;
        public static readonly LookRatioValidationError BaseLookSpecifyFirstInvalidCount;
        public static readonly LookRatioValidationError BaseLookSpecifyLastInvalidCount;

        /// <summary>
        /// Public entry point for custom errors; it always passes standard as false, so any id
        /// below 1000 throws.
        /// </summary>
        public LookRatioValidationError(int id, string name, string messageFormat, int inputCount)
            : this(id, name, messageFormat, inputCount, false)
        {
        }

        private LookRatioValidationError(int id, string name, string messageFormat, int inputCount, bool standard)
            : base(id, name)
        {
            // Standard ids must stay below 1000 and custom ids must be at least 1000, so the two
            // ranges never overlap; for example, id 14 is accepted as standard but rejected as
            // custom, and id 1000 is the reverse.
            if(standard)
            {
                if(id >= MinimumCustomId)
                {
                    throw new Exception("Standard Id is not valid.");
                }
            }
            else if(id < MinimumCustomId)
            {
                throw new Exception(string.Concat("Minimum ID is ", MinimumCustomId, ". ID's less than this are reserved for standard."));
            }

            this.RequiredMessageInputCount = inputCount;
            this.MessageFormat = messageFormat;
        }

        /// <summary>
        /// Number of format arguments the message expects; ErrorMessage pads its input up to this
        /// count.
        /// </summary>
        public int RequiredMessageInputCount
        {
            get;
            private set;
        }

        public string MessageFormat
        {
            get;
            private set;
        }

        /// <summary>
        /// Pads the arguments with "&lt;Not Specified&gt;" until there are
        /// RequiredMessageInputCount of them, so string.Format never meets a {0} placeholder
        /// without an argument, while extra arguments are ignored by string.Format. For example,
        /// LookNoRatioSelected.ErrorMessage() with no values yields "Error: Look, LookID: &lt;Not
        /// Specified&gt; does not have a ratio selected".
        /// </summary>
        public string ErrorMessage(params string[] values)
        {
            if (values.Length < RequiredMessageInputCount)
            {
                // Padding works on a copy made by ToList, so the caller's array is left unchanged.
                var list = values.ToList();
                for (int i = list.Count; i < RequiredMessageInputCount; i++)
                {
                    list.Add("<Not Specified>");
                }
                values = list.ToArray();
            }
            return string.Join
            (
                 Separator
                ,new[]
                    {
                         Prefix
                        ,string.Format(this.MessageFormat, values)
                    }
            );
        }

        /// <summary>
        /// Builds the standard entries through the private constructor with standard set to true,
        /// ids 1 to 14 and null names. The four size errors take no arguments, and the no-ratio and
        /// window-count errors take one each.
        /// </summary>
        static LookRatioValidationError()
        {
            SpecifyCenterInvalidCenterSize = new LookRatioValidationError(1, null, InvalidSpecifyCenterSize, 0, true);
            SpecifyFlankersInvalidFlankerSize = new LookRatioValidationError(2, null, InvalidSpecifyFlankersSize, 0, true);
            SpecifyFirstInvalidSize = new LookRatioValidationError(3, null, InvalidSpecifyFirstSize, 0, true);
            SpecifyLastInvalidSize = new LookRatioValidationError(4, null, InvalidSpecifyLastSize, 0, true);
            LookNoRatioSelected = new LookRatioValidationError(5, null, LookNoRatio, 1, true);
            LookSpecifyCenterInvalidCount = new LookRatioValidationError(6, null, string.Join(Separator, new[] { LookWindowCount, InvalidSpecifyCenterCount }), 1, true);
            LookSpecifyFlankersInvalidCount = new LookRatioValidationError(7, null, string.Join(Separator, new[] { LookWindowCount, InvalidSpecifyFlankersCount }), 1, true);
            LookSpecifyFirstInvalidCount = new LookRatioValidationError(8, null, string.Join(Separator, new[] { LookWindowCount, InvalidSpecifyFirstCount }), 1, true);
            LookSpecifyLastInvalidCount = new LookRatioValidationError(9, null, string.Join(Separator, new[] { LookWindowCount, InvalidSpecifyLastCount }), 1, true);
            BaseLookNoRatioSelected = new LookRatioValidationError(10, null, BaseLookNoRatio, 1, true);
            BaseLookSpecifyCenterInvalidCount = new LookRatioValidationError(11, null, string.Join(Separator, new[] { BaseLookWindowCount, InvalidSpecifyCenterCount }), 1, true);
            BaseLookSpecifyFlankersInvalidCount = new LookRatioValidationError(12, null, string.Join(Separator, new[] { BaseLookWindowCount, InvalidSpecifyFlankersCount }), 1, true);
            BaseLookSpecifyFirstInvalidCount = new LookRatioValidationError(13, null, string.Join(Separator, new[] { BaseLookWindowCount, InvalidSpecifyFirstCount }), 1, true);
            BaseLookSpecifyLastInvalidCount = new LookRatioValidationError(14, null, string.Join(Separator, new[] { BaseLookWindowCount, InvalidSpecifyLastCount }), 1, true);
            // Called only after all fourteen standard fields have been assigned.
            SetNamesToMatchFieldNames<LookRatioValidationError>();
        }
    }
}
