/*
 * Translates single product-group link kinds into their bit-flag counterparts and tests whether a
 * flag is contained in a combined set of flags. ConvertToFlags turns one
 * LinkedObjectsForProductGroups value into the same-named LinkedObjectsForProductGroupsFlags
 * member. LinkedObjectFilterTypeIsUsed then checks such a flag against a mask built by OR-ing
 * several of them together. Both methods are static and keep no state, so they can be called in
 * any order. The typical path is to convert each link kind a caller cares about, combine the
 * results into one mask, and query that mask with the second method.
 */
namespace ZALDETIA.CommonLibrary.ProductGroups
{
	public class LinkedObjectsForProductGroupStatic
	{
		/// <summary>
		/// Maps by member name rather than by numeric value, so the two enums may number their
		/// members differently. The result is a single flag, ready to be OR-ed into a mask for
		/// LinkedObjectFilterTypeIsUsed. Any member added to LinkedObjectsForProductGroups needs a
		/// matching case here; without one it converts to None.
		/// </summary>
		public static LinkedObjectsForProductGroupsFlags ConvertToFlags(LinkedObjectsForProductGroups Value)
		{
			// Each case returns immediately, so there is no fall-through and the order of the
			// cases does not affect the result; every listed input has exactly one output.
			switch (Value)
			{
				case LinkedObjectsForProductGroups.WindowSet:
					return LinkedObjectsForProductGroupsFlags.WindowSet;
				case LinkedObjectsForProductGroups.GrillePattern:
					return LinkedObjectsForProductGroupsFlags.GrillePattern;
				case LinkedObjectsForProductGroups.GrilleApp:
					return LinkedObjectsForProductGroupsFlags.GrilleApp;
				case LinkedObjectsForProductGroups.Question:
					return LinkedObjectsForProductGroupsFlags.Question;
				case LinkedObjectsForProductGroups.Answer:
					return LinkedObjectsForProductGroupsFlags.Answer;
				case LinkedObjectsForProductGroups.Dimension:
					return LinkedObjectsForProductGroupsFlags.Dimension;
				case LinkedObjectsForProductGroups.DimensionAnswer:
					return LinkedObjectsForProductGroupsFlags.DimensionAnswer;
				case LinkedObjectsForProductGroups.GrillePatternQuestion:
					return LinkedObjectsForProductGroupsFlags.GrillePatternQuestion;
				case LinkedObjectsForProductGroups.GrillePatternAnswer:
					return LinkedObjectsForProductGroupsFlags.GrillePatternAnswer;
				case LinkedObjectsForProductGroups.GrilleAppQuestion:
					return LinkedObjectsForProductGroupsFlags.GrilleAppQuestion;
				case LinkedObjectsForProductGroups.GrilleAppAnswer:
					return LinkedObjectsForProductGroupsFlags.GrilleAppAnswer;
				case LinkedObjectsForProductGroups.WrappingQuestion:
					return LinkedObjectsForProductGroupsFlags.WrappingQuestion;
				case LinkedObjectsForProductGroups.WrappingAnswer:
					return LinkedObjectsForProductGroupsFlags.WrappingAnswer;
				case LinkedObjectsForProductGroups.WindowDimension:
					return LinkedObjectsForProductGroupsFlags.WindowDimension;
				case LinkedObjectsForProductGroups.WindowDimensionAnswer:
					return LinkedObjectsForProductGroupsFlags.WindowDimensionAnswer;
				case LinkedObjectsForProductGroups.LayoutQuestion:
					return LinkedObjectsForProductGroupsFlags.LayoutQuestion;
				case LinkedObjectsForProductGroups.LayoutAnswer:
					return LinkedObjectsForProductGroupsFlags.LayoutAnswer;
				// The chained path names from here down to WSIDToMull map one to one to flags of
				// the same spelling, including the differing capitalisation of "to" and "To".
				case LinkedObjectsForProductGroups.WSIDtoWID:
					return LinkedObjectsForProductGroupsFlags.WSIDtoWID;
				case LinkedObjectsForProductGroups.WSIDtoDim:
					return LinkedObjectsForProductGroupsFlags.WSIDtoDim;
				case LinkedObjectsForProductGroups.WSIDtoDimtoDimAns:
					return LinkedObjectsForProductGroupsFlags.WSIDtoDimtoDimAns;
				case LinkedObjectsForProductGroups.WSIDtoLayoutQ:
					return LinkedObjectsForProductGroupsFlags.WSIDtoLayoutQ;
				case LinkedObjectsForProductGroups.WSIDtoLayoutQtoLayoutA:
					return LinkedObjectsForProductGroupsFlags.WSIDtoLayoutQtoLayoutA;
				case LinkedObjectsForProductGroups.WSIDtoWIDtoWDim:
					return LinkedObjectsForProductGroupsFlags.WSIDtoWIDtoWDim;
				case LinkedObjectsForProductGroups.WSIDtoWIDtoWDimtoWDimA:
					return LinkedObjectsForProductGroupsFlags.WSIDtoWIDtoWDimtoWDimA;
				case LinkedObjectsForProductGroups.WSIDtoWIDtoQ:
					return LinkedObjectsForProductGroupsFlags.WSIDtoWIDtoQ;
				case LinkedObjectsForProductGroups.WSIDtoWIDtoQtoA:
					return LinkedObjectsForProductGroupsFlags.WSIDtoWIDtoQtoA;
				case LinkedObjectsForProductGroups.WSIDtoWIDtoWrapping:
					return LinkedObjectsForProductGroupsFlags.WSIDtoWIDtoWrapping;
				case LinkedObjectsForProductGroups.WSIDtoWIDtoWrappingtoWrapQ:
					return LinkedObjectsForProductGroupsFlags.WSIDtoWIDtoWrappingtoWrapQ;
				case LinkedObjectsForProductGroups.WSIDtoWIDtoWrappingtoWrapQtoWrapA:
					return LinkedObjectsForProductGroupsFlags.WSIDtoWIDtoWrappingtoWrapQtoWrapA;
				case LinkedObjectsForProductGroups.WSIDtoWIDtoGA:
					return LinkedObjectsForProductGroupsFlags.WSIDtoWIDtoGA;
				case LinkedObjectsForProductGroups.WSIDtoWIDtoGAtoGAQuestion:
					return LinkedObjectsForProductGroupsFlags.WSIDtoWIDtoGAtoGAQuestion;
				case LinkedObjectsForProductGroups.WSIDtoWIDtoGAtoGAQuestiontoGAAnswer:
					return LinkedObjectsForProductGroupsFlags.WSIDtoWIDtoGAtoGAQuestiontoGAAnswer;
				case LinkedObjectsForProductGroups.WSIDtoWIDtoGP:
					return LinkedObjectsForProductGroupsFlags.WSIDtoWIDtoGP;
				case LinkedObjectsForProductGroups.WSIDtoWIDtoGPtoGPQuestion:
					return LinkedObjectsForProductGroupsFlags.WSIDtoWIDtoGPtoGPQuestion;
				case LinkedObjectsForProductGroups.WSIDtoWIDtoGPtoGPQuestiontoGPAnswer:
					return LinkedObjectsForProductGroupsFlags.WSIDtoWIDtoGPtoGPQuestiontoGPAnswer;
				case LinkedObjectsForProductGroups.WSIDToMullH:
					return LinkedObjectsForProductGroupsFlags.WSIDToMullH;
				case LinkedObjectsForProductGroups.WSIDToMullV:
					return LinkedObjectsForProductGroupsFlags.WSIDToMullV;
				case LinkedObjectsForProductGroups.WSIDToMull:
					return LinkedObjectsForProductGroupsFlags.WSIDToMull;
				case LinkedObjectsForProductGroups.TreeNode:
					return LinkedObjectsForProductGroupsFlags.TreeNode;
				case LinkedObjectsForProductGroups.MullQuestion:
					return LinkedObjectsForProductGroupsFlags.MullQuestion;
				case LinkedObjectsForProductGroups.MullAnswer:
					return LinkedObjectsForProductGroupsFlags.MullAnswer;
				case LinkedObjectsForProductGroups.WindowSetIDToMull:
					return LinkedObjectsForProductGroupsFlags.WindowSetIDToMull;
				case LinkedObjectsForProductGroups.MullOption:
					return LinkedObjectsForProductGroupsFlags.MullOption;
				case LinkedObjectsForProductGroups.RoomQuestion:
					return LinkedObjectsForProductGroupsFlags.RoomQuestion;
				case LinkedObjectsForProductGroups.RoomAnswer:
					return LinkedObjectsForProductGroupsFlags.RoomAnswer;
				// This and the other ToAnswer members each convert to the flag of the same name.
				// How that flag relates to the separate Question and Answer flags is set by the
				// flags enum, not here.
				case LinkedObjectsForProductGroups.QuestionToAnswer:
					return LinkedObjectsForProductGroupsFlags.QuestionToAnswer;
				case LinkedObjectsForProductGroups.Series:
					return LinkedObjectsForProductGroupsFlags.Series;
				case LinkedObjectsForProductGroups.WrappingQuestionToAnswer:
					return LinkedObjectsForProductGroupsFlags.WrappingQuestionToAnswer;
				case LinkedObjectsForProductGroups.WindowsetQuestion:
					return LinkedObjectsForProductGroupsFlags.WindowsetQuestion;
				case LinkedObjectsForProductGroups.WindowsetQuestionToAnswer:
					return LinkedObjectsForProductGroupsFlags.WindowsetQuestionToAnswer;
				case LinkedObjectsForProductGroups.GrilleAppQuestionToAnswer:
					return LinkedObjectsForProductGroupsFlags.GrilleAppQuestionToAnswer;
				case LinkedObjectsForProductGroups.MullType:
					return LinkedObjectsForProductGroupsFlags.MullType;
				case LinkedObjectsForProductGroups.MullTypeAnswer:
					return LinkedObjectsForProductGroupsFlags.MullTypeAnswer;
				case LinkedObjectsForProductGroups.MullValueH:
					return LinkedObjectsForProductGroupsFlags.MullValueH;
				case LinkedObjectsForProductGroups.MullValueAnswerH:
					return LinkedObjectsForProductGroupsFlags.MullValueAnswerH;
				case LinkedObjectsForProductGroups.MullValueV:
					return LinkedObjectsForProductGroupsFlags.MullValueV;
				case LinkedObjectsForProductGroups.MullValueAnswerV:
					return LinkedObjectsForProductGroupsFlags.MullValueAnswerV;
				case LinkedObjectsForProductGroups.MullOptionH:
					return LinkedObjectsForProductGroupsFlags.MullOptionH;
				case LinkedObjectsForProductGroups.MullOptionAnswerH:
					return LinkedObjectsForProductGroupsFlags.MullOptionAnswerH;
				case LinkedObjectsForProductGroups.MullOptionV:
					return LinkedObjectsForProductGroupsFlags.MullOptionV;
				case LinkedObjectsForProductGroups.MullOptionAnswerV:
					return LinkedObjectsForProductGroupsFlags.MullOptionAnswerV;
				case LinkedObjectsForProductGroups.MullQuestionToAnswer:
					return LinkedObjectsForProductGroupsFlags.MullQuestionToAnswer;
				case LinkedObjectsForProductGroups.WindowsetDimension:
					return LinkedObjectsForProductGroupsFlags.WindowsetDimension;
				case LinkedObjectsForProductGroups.WindowsetDimensionAnswer:
					return LinkedObjectsForProductGroupsFlags.WindowsetDimensionAnswer;
				case LinkedObjectsForProductGroups.GrilleType:
					return LinkedObjectsForProductGroupsFlags.GrilleType;

				// Reached for any value without a case, including an integer cast to the enum that
				// names no member. Such input yields None, so a None result does not show which
				// input was given.
				default:
					return LinkedObjectsForProductGroupsFlags.None;
			}
		}

		/// <summary>
		/// Tests whether every bit of FilterTypeToCheck is present in UsedFilterTypes. For a
		/// composite FilterTypeToCheck all of its bits must be set, not just one of them.
		/// </summary>
		public static bool LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags FilterTypeToCheck, LinkedObjectsForProductGroupsFlags UsedFilterTypes)
		{
			// Example, if WindowSet, Question and Answer occupy separate bits, with
			// UsedFilterTypes = WindowSet | Question. Checking Question gives (WindowSet |
			// Question) & Question = Question, so true. Checking Answer gives 0, which differs
			// from Answer, so false. Checking Question | Answer gives Question, so false. A
			// FilterTypeToCheck whose value is zero passes against any mask, since x & 0 == 0.
			return ((UsedFilterTypes & FilterTypeToCheck) == FilterTypeToCheck);
		}
	}
}
