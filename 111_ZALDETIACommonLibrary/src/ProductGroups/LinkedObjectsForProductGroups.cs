using System;

namespace ZALDETIA.CommonLibrary.ProductGroups
{
	/// <summary>
	/// Sequential index of the object types linked to product groups. The member order here matches
	/// LinkedObjectsForProductGroupsFlags, so a new type has to be added to both in the same
	/// position.
	/// </summary>
	public enum LinkedObjectsForProductGroups
	{
		None,
		WindowSet,
		GrillePattern,
		GrilleApp,
		Question,
		Answer,
		Dimension,
		DimensionAnswer,
		GrillePatternQuestion,
		GrillePatternAnswer,
		GrilleAppQuestion,
		GrilleAppAnswer,
		WrappingQuestion,
		WrappingAnswer,
		WindowDimension,
		WindowDimensionAnswer,
		LayoutQuestion,
		LayoutAnswer,
		WSIDtoWID,
		WSIDtoDim,
		WSIDtoDimtoDimAns,
		WSIDtoLayoutQ,
		WSIDtoLayoutQtoLayoutA,
		WSIDtoWIDtoWDim,
		WSIDtoWIDtoWDimtoWDimA,
		WSIDtoWIDtoQ,
		WSIDtoWIDtoQtoA,
		WSIDtoWIDtoWrapping,
		WSIDtoWIDtoWrappingtoWrapQ,
		WSIDtoWIDtoWrappingtoWrapQtoWrapA,
		WSIDtoWIDtoGA,
		WSIDtoWIDtoGAtoGAQuestion,
		WSIDtoWIDtoGAtoGAQuestiontoGAAnswer,
		WSIDtoWIDtoGP,
		WSIDtoWIDtoGPtoGPQuestion,
		WSIDtoWIDtoGPtoGPQuestiontoGPAnswer,
		WSIDToMullH,
		WSIDToMullV,
		WSIDToMull,
		TreeNode,
		MullQuestion,
		MullAnswer,
		WindowSetIDToMull,
		MullOption,
		RoomQuestion,
		RoomAnswer,
		QuestionToAnswer,
		Series,
		WrappingQuestionToAnswer,
		WindowsetQuestion,
		WindowsetQuestionToAnswer,
		GrilleAppQuestionToAnswer,
		MullType,
		MullTypeAnswer,
		MullValueH,
		MullValueAnswerH,
		MullOptionAnswerH,
		MullQuestionToAnswer,
		WindowsetDimension,
		WindowsetDimensionAnswer,
		GrilleType,
		MullValueV,
		MullValueAnswerV,
		MullOptionAnswerV,
		MullOptionH,
		MullOptionV
	}

	/// <summary>
	/// Bit mask version of LinkedObjectsForProductGroups, where each link type is one bit of a
	/// long. Bits 0 to 62 are used by shifts. Bit 63 is the sign bit, so shifting one more time
	/// would make the value negative.
	/// </summary>
	[Flags]
	public enum LinkedObjectsForProductGroupsFlags : long
	{
		/// <summary>
		/// Zero means no link types. With Flags, HasFlag(None) is always true, so test against None
		/// with equality instead.
		/// </summary>
		None                                                = 0L,
		WindowSet                                           = 1L << 00,
		GrillePattern                                       = 1L << 01,
		GrilleApp                                           = 1L << 02,
		Question                                            = 1L << 03,
		Answer                                              = 1L << 04,
		Dimension                                           = 1L << 05,
		DimensionAnswer                                     = 1L << 06,
		GrillePatternQuestion                               = 1L << 07,
		GrillePatternAnswer                                 = 1L << 08,
		GrilleAppQuestion                                   = 1L << 09,
		GrilleAppAnswer                                     = 1L << 10,
		WrappingQuestion                                    = 1L << 11,
		WrappingAnswer                                      = 1L << 12,
		WindowDimension                                     = 1L << 13,
		WindowDimensionAnswer                               = 1L << 14,
		LayoutQuestion                                      = 1L << 15,
		LayoutAnswer                                        = 1L << 16,
		WSIDtoWID                                           = 1L << 17,
		WSIDtoDim                                           = 1L << 18,
		WSIDtoDimtoDimAns                                   = 1L << 19,
		WSIDtoLayoutQ                                       = 1L << 20,
		WSIDtoLayoutQtoLayoutA                              = 1L << 21,
		WSIDtoWIDtoWDim                                     = 1L << 22,
		WSIDtoWIDtoWDimtoWDimA                              = 1L << 23,
		WSIDtoWIDtoQ                                        = 1L << 24,
		WSIDtoWIDtoQtoA                                     = 1L << 25,
		WSIDtoWIDtoWrapping                                 = 1L << 26,
		WSIDtoWIDtoWrappingtoWrapQ                          = 1L << 27,
		WSIDtoWIDtoWrappingtoWrapQtoWrapA                   = 1L << 28,
		WSIDtoWIDtoGA                                       = 1L << 29,
		WSIDtoWIDtoGAtoGAQuestion                           = 1L << 30,
		WSIDtoWIDtoGAtoGAQuestiontoGAAnswer                 = 1L << 31,
		WSIDtoWIDtoGP                                       = 1L << 32,
		WSIDtoWIDtoGPtoGPQuestion                           = 1L << 33,
		WSIDtoWIDtoGPtoGPQuestiontoGPAnswer                 = 1L << 34,
		WSIDToMullH                                         = 1L << 35,
		WSIDToMullV                                         = 1L << 36,
		WSIDToMull                                          = 1L << 37,
		TreeNode                                            = 1L << 38,
		MullQuestion                                        = 1L << 39,
		MullAnswer                                          = 1L << 40,
		WindowSetIDToMull                                   = 1L << 41,
		MullOption                                          = 1L << 42,
		RoomQuestion                                        = 1L << 43,
		RoomAnswer                                          = 1L << 44,
		QuestionToAnswer                                    = 1L << 45,
		Series                                              = 1L << 46,
		WrappingQuestionToAnswer                            = 1L << 47,
		WindowsetQuestion                                   = 1L << 48,
		WindowsetQuestionToAnswer                           = 1L << 49,
		GrilleAppQuestionToAnswer                           = 1L << 50,
		MullType                                            = 1L << 51,
		MullTypeAnswer                                      = 1L << 52,
		MullValueH                                          = 1L << 53,
		MullValueAnswerH                                    = 1L << 54,
		MullOptionAnswerH                                   = 1L << 55,
		MullQuestionToAnswer                                = 1L << 56,
		WindowsetDimension                                  = 1L << 57,
		WindowsetDimensionAnswer                            = 1L << 58,
		GrilleType                                          = 1L << 59,
		MullValueV                                          = 1L << 60,
		MullValueAnswerV                                    = 1L << 61,
		MullOptionAnswerV                                   = 1L << 62,
		/// <summary>
		/// These two members are written as literal values rather than single-bit shifts. Check
		/// which bits they share with other members before combining or testing them.
		/// </summary>
		MullOptionH											= 4683743612465315840L,
		MullOptionV											= 4755801206503243776L
	}

}
