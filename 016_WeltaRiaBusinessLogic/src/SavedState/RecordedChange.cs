/*
 * Records one user action in a configuration session as a compact entry that can be serialized and
 * turned into a log line. Static factory methods set the action code and its arguments. They
 * convert live objects such as questions, answers, units and mulling sites into positions within
 * the lists given when the change is recorded. When a position cannot be found, the entry is
 * marked DisallowRestore. GetBinarySerialization and LoadBinarySerialization write and read all
 * fields in one fixed order, and LoadRecordedChangeInfo formats an entry by action for logging.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;

using ZALDETIA.CommonLibrary;
using WeltaRia.WebCommon;

namespace WeltaRia.BusinessLogic.SavedState
{
	/// <summary>
	/// Instances come only from the static factories or from LoadBinarySerialization, because the
	/// constructor is private and most setters are private.
	/// </summary>
	public class RecordedChange : WELLERIAWebServicesCommonBinarySerialization
	{
		/// <summary>
		/// GetBinarySerialization writes the literal 4, so that value and this constant must change
		/// together. LoadBinarySerialization accepts only this exact version.
		/// </summary>
		protected const short _binarySerializeVersion = 4;

		/// <summary>
		/// Set when an argument could not be mapped to an index at record time, or when the caller
		/// asks for it through Custom. FinishAndNext always sets it.
		/// </summary>
		public bool DisallowRestore { get; private set; }

		public RecordedActions Action { get; private set; }

		/// <summary>
		/// Position of the applied answer within the availableAnswers sequence given to
		/// ApplyMultichoiceAnswer. It stays 0 when no match was found.
		/// </summary>
		public Int32 AnswerIndex { get; private set; }

		public String AnswerFreeText { get; private set; }

		/// <summary>
		/// Position of the question in the flattened question order of all sections, or -1 when the
		/// question could not be found.
		/// </summary>
		public Int32 QuestionIndex { get; private set; }

		/// <summary>
		/// 0 for a question that is not a differs breakout, otherwise the breakout index plus one,
		/// as computed by GetQuestionBreakoutIndex.
		/// </summary>
		public Int32 QuestionDiffersBreakout { get; private set; }

		/// <summary>
		/// Null is kept apart from false through the HasBreakoutMode flag in the serialized bits.
		/// </summary>
		public Boolean? BreakoutMode { get;  private set; }

		public int UnitIndex { get; private set; }

		/// <summary>
		/// Positions of the selected mulling sites, or, for FinishMullingSubsession, the stacking
		/// point indexes passed in.
		/// </summary>
		public int[] MullingSiteIndexes { get; private set; }

		public int WindowSetId { get; private set; }

		public int BrandId { get; private set; }

		/// <summary>
		/// Free-form text whose meaning depends on Action. It may hold a boolean string, a numeric
		/// enum value, a pipe-separated option list or a serialized change list.
		/// </summary>
		public String CustomChange { get; private set; }

		public ProductListSelectionParameters ProductListSelection { get; private set; }

		public String QuestionText { get; set; }

		public String AnswerText { get; set; }
		
		/// <summary>
		/// Set only by ConvertFavoriteToWindowGroup, and serialized behind a presence flag.
		/// </summary>
		public int? FavoriteId{ get; set; }

		private RecordedChange()
		{
		}

		/// <summary>
		/// Locates the question with SetQuestion, then finds the applied answer by comparing web
		/// GUID identifiers in enumeration order. For example, if the answers have identifiers A, B
		/// and C and the applied answer has B, AnswerIndex becomes 1.
		/// </summary>
		public static RecordedChange ApplyMultichoiceAnswer(List<QuestionSectionInformation> availableSections,
															QuestionInformation changedQuestion,
															IEnumerable<AnswerTag> availableAnswers,
															AnswerTag appliedAnswer)
		{

			RecordedChange change = new RecordedChange()
			{
				Action = RecordedActions.ApplyMultichoiceAnswer,
				AnswerText = appliedAnswer.AnswerText, // For testing. The string is not used in RestoreChangeToCurrentSession
				QuestionText = changedQuestion.QuestionText // For testing. The string is not used in RestoreChangeToCurrentSession
			};

			SetQuestion(change, availableSections, changedQuestion);

			Boolean foundMatch = false;
			Int32 intcounter = 0;
			foreach (AnswerTag answer in availableAnswers)
			{
				Guid availableWebGuidId = answer.GetWebGuidIdentifier();
				Guid appliedWebGuidId = appliedAnswer.GetWebGuidIdentifier();
				
				// Match up the answers using Web GUIDS which will always get the correct match.
				if (availableWebGuidId != Guid.Empty && appliedWebGuidId != Guid.Empty && availableWebGuidId == appliedWebGuidId)
				{
					change.AnswerIndex = intcounter;
					foundMatch = true;
				}
				intcounter++;
			}

			// With no match, AnswerIndex keeps its default of 0, so DisallowRestore is the only
			// sign that the index means nothing.
			if (foundMatch == false)
			{
				change.DisallowRestore = true;
			}

			return change;
		}


		/// <summary>
		/// Keeps the text in AnswerFreeText, which is serialized and printed by
		/// LoadRecordedChangeInfo, and locates the question the same way as the other question
		/// factories.
		/// </summary>
		public static RecordedChange ApplyTextAnswer(List<QuestionSectionInformation> availableSections,
											QuestionInformation changedQuestion,
											String appliedAnswer)
		{

			RecordedChange change = new RecordedChange()
			{
				Action = RecordedActions.ApplyTextAnswer,
				AnswerText = appliedAnswer, // For testing. The string is not used in RestoreChangeToCurrentSession
				AnswerFreeText = appliedAnswer,
				QuestionText = changedQuestion.QuestionText // For testing. The string is not used in RestoreChangeToCurrentSession
			};

			SetQuestion(change, availableSections, changedQuestion);

			return change;
		}

		
		public static RecordedChange SetQuestionBreakoutMode(List<QuestionSectionInformation> availableSections,
										QuestionInformation changedQuestion,
										Boolean? breakoutMode)
		{

			RecordedChange change = new RecordedChange()
			{
				Action = RecordedActions.SetQuestionBreakoutMode,
				BreakoutMode = breakoutMode,
				QuestionText = changedQuestion.QuestionText // For testing. The string is not used in RestoreChangeToCurrentSession
			};

			SetQuestion(change, availableSections, changedQuestion);
			return change;
		}

		/// <summary>
		/// Stores the caller's text unchanged, and the caller decides whether the entry may be
		/// restored.
		/// </summary>
		public static RecordedChange Custom(String customData, Boolean disallowRestore)
		{
			return new RecordedChange()
				{
					Action = RecordedActions.Custom,
					CustomChange = customData,
					DisallowRestore = disallowRestore
				};
		}

		/// <summary>
		/// The new line item master ID is kept as text in AnswerFreeText, in the GUID's default
		/// string form.
		/// </summary>
		public static RecordedChange FinishAndCopy(Guid lineItemMasterID)
		{
			return new RecordedChange()
			{
				Action = RecordedActions.FinishAndCopy,
				AnswerFreeText = lineItemMasterID.ToString(),
				DisallowRestore = false
			};
		}

		public static RecordedChange FinishAndNew()
		{
			return new RecordedChange()
			{
				Action = RecordedActions.FinishAndNew,
				DisallowRestore = false
			};
		}

		public static RecordedChange FinishAndNext()
		{
			return new RecordedChange()
			{
				Action = RecordedActions.FinishAndNext,
				DisallowRestore = true
			};
		}

		/// <summary>
		/// The "R" round-trip format with the invariant culture gives text that parses back to the
		/// same Single under any locale. For example, 2.5 becomes "2.5".
		/// </summary>
		public static RecordedChange TrySetQuantity(Single quantity)
		{
			return new RecordedChange()
			{
				Action = RecordedActions.ChangeQty,
				AnswerFreeText = quantity.ToString("R",CultureInfo.InvariantCulture),
				DisallowRestore = false
			};
		}

		public static RecordedChange StartProductSelectionForMullUnit(List<MullingSite> availableMullingSites, List<MullingSite> selectedSites)
		{
			RecordedChange change = new RecordedChange()
			{
				Action = RecordedActions.StartProductSelectionForMullUnit
			};

			SetMullingSites(change, availableMullingSites, selectedSites);
			return change;
		}

		/// <summary>
		/// The flag is stored as "True" or "False" in CustomChange. A null list of stacking points
		/// gives null MullingSiteIndexes.
		/// </summary>
		public static RecordedChange FinishMullingSubsession(Boolean autoSelectNewlyAddedUnits, List<int> stackingPointIndexes)
		{
			return new RecordedChange()
			{
				Action = RecordedActions.FinishMullingSubsession,
				CustomChange = autoSelectNewlyAddedUnits.ToString(),
				MullingSiteIndexes = stackingPointIndexes == null ? null : stackingPointIndexes.ToArray()
			};
		}

		public static RecordedChange CancelMullingSubsession()
		{
			return new RecordedChange()
			{
				Action = RecordedActions.CancelMullingSubsession
			};
		}

		/// <summary>
		/// Records both the mulling sites and the unit to copy, and if either lookup fails,
		/// DisallowRestore is set.
		/// </summary>
		public static RecordedChange CopyAndMullUnit(AWindowGroup windowGroup, AWindowset windowsetToCopy, List<MullingSite> availableMullingSites, List<MullingSite> selectedSites, Boolean autoSelectNewlyAddedUnits)
		{
			RecordedChange change = new RecordedChange()
			{
				Action = RecordedActions.CopyAndMullUnit
			};

			SetMullingSites(change, availableMullingSites, selectedSites);
			SetUnit(change, windowGroup, windowsetToCopy);
			change.CustomChange = autoSelectNewlyAddedUnits.ToString();

			return change;
		}

		public static RecordedChange DeleteUnit(AWindowGroup windowGroup, AWindowset windowsetToDelete)
		{
			RecordedChange change = new RecordedChange()
			{
				Action = RecordedActions.DeleteUnit
			};
			SetUnit(change, windowGroup, windowsetToDelete);
			return change;
		}

		/// <summary>
		/// The selection change type is stored as its numeric value in text, and
		/// LoadRecordedChangeInfo converts it back to a name.
		/// </summary>
		public static RecordedChange ChangeUnitSelection(Int32 unitIndex, SelectionChangeType changeType)
		{
			RecordedChange recordedChange = new RecordedChange()
			{
				Action = RecordedActions.ChangeUnitSelection,
				UnitIndex = unitIndex,
				CustomChange = Convert.ToInt32(changeType).ToString()
			};
			return recordedChange;
		}

		public static RecordedChange TryInitiateSessionFromWindowSetID(int brandId, int windowSetId, InitiateSessionFromWindowSetWhenToEnterConfigurationMode whenToEnterConfigurationMode, Boolean autoDefaultLayoutQuestions, Int32? numberWide)
		{
			var change = new RecordedChange();
			change.Action = RecordedActions.TryInitiateSessionFromWindowSetID;
			change.BrandId = brandId;
			change.WindowSetId  = windowSetId;
			// Builds "mode|numberWide|autoDefault". For an enum value of 1, a width of 3 and true
			// this gives "1|3|True", and without a width it gives "1||True".
			change.CustomChange = 
				Convert.ToInt32(whenToEnterConfigurationMode).ToString()
				+ "|" + 
				(numberWide.HasValue ? numberWide.Value.ToString() : string.Empty)
				+ "|" + 
				autoDefaultLayoutQuestions.ToString()
				;
			return change;
		}

		public static RecordedChange ApplyNewProductListTile(ProductListSelectionParameters selectionParameters)
		{
			var change = new RecordedChange();
			change.Action = RecordedActions.ApplyNewProductListTile;
			change.ProductListSelection = selectionParameters;
			return change;
		}

		public static RecordedChange ConvertFavoriteToWindowGroup(Int32 favoriteId)
		{
			var change = new RecordedChange();
			change.Action = RecordedActions.ConvertFavoriteToWindowGroup;
			change.FavoriteId = favoriteId;

			return change;
		}

		/// <summary>
		/// Throws on null because the whole preference list is stored as its serialized text in
		/// CustomChange.
		/// </summary>
		public static RecordedChange ApplyWebPreferences(GlobalChangeList preferences)
		{
			if (preferences == null)
			{
				throw new ArgumentNullException("preferences");
			}

			var change = new RecordedChange();
			change.Action = RecordedActions.ApplyWebPreferences;
			change.CustomChange = preferences.GetSerialization();

			return change;
		}

		public static RecordedChange ApplySecondLineDefaults(GlobalChangeList defaults)
		{
			if (defaults == null)
			{
				throw new ArgumentNullException("defaults");
			}

			var change = new RecordedChange();
			change.Action = RecordedActions.ApplySecondLineDefaults;
			change.CustomChange = defaults.GetSerialization();

			return change;
		}

		/// <summary>
		/// Formats an entry as one line of log text, choosing the fields by action. Actions without
		/// their own case, such as FinishAndNew, FinishAndNext and CancelMullingSubsession, print
		/// only the action name.
		/// </summary>
		public static String LoadRecordedChangeInfo(RecordedChange recordEntry)
		{
			String logEntry;

			String changedMullingSites = null;
			if (recordEntry.MullingSiteIndexes != null)
			{
				// Joins the indexes with commas, so {0, 2} gives "0,2". Null indexes leave that
				// placeholder empty.
				changedMullingSites = String.Join(",", recordEntry.MullingSiteIndexes);
			}

			switch (recordEntry.Action)
			{
				case RecordedActions.ApplyMultichoiceAnswer:
					logEntry = String.Format(" Action: {0}, Question: {1}, Question Index: {2}.{3}, Answer: {4}, AnswerIndex: {5} ", recordEntry.Action.ToString(), recordEntry.QuestionText, recordEntry.QuestionIndex, recordEntry.QuestionDiffersBreakout, recordEntry.AnswerText, recordEntry.AnswerIndex);
					break;
				case RecordedActions.ApplyTextAnswer:
					logEntry = String.Format(" Action: {0}, Question: {1}, Question Index: {2}.{3}, Answer: {4} ", recordEntry.Action.ToString(), recordEntry.QuestionText, recordEntry.QuestionIndex, recordEntry.QuestionDiffersBreakout, recordEntry.AnswerFreeText);
					break;
				case RecordedActions.SetQuestionBreakoutMode:
					logEntry = String.Format(" Action: {0}, Question: {1}, Question Index: {2}.{3}, BreakoutMode: {4} ", recordEntry.Action.ToString(), recordEntry.QuestionText, recordEntry.QuestionIndex, recordEntry.QuestionDiffersBreakout, recordEntry.BreakoutMode);
					break;
				case RecordedActions.StartProductSelectionForMullUnit:
					logEntry = String.Format(" Action: {0}, MullingSiteIndexes: {1} ", recordEntry.Action.ToString(), changedMullingSites);
					break;
				case RecordedActions.TryInitiateSessionFromWindowSetID:
					logEntry = String.Format(" Action: {0}, BrandId: {1}, WindowSetId: {2}, LayoutOptions: {3} ", recordEntry.Action.ToString(), recordEntry.BrandId, recordEntry.WindowSetId, recordEntry.CustomChange);
					break;
				case RecordedActions.FinishMullingSubsession:
					logEntry = String.Format(" Action: {0}, AutoSelectNewlyAddedUnits: {1}, StackingPointIndexes: {2} ", recordEntry.Action.ToString(), recordEntry.CustomChange, changedMullingSites);
					break;
				case RecordedActions.Custom:
					logEntry = String.Format(" Action: {0}, CustomChange: {1} ", recordEntry.Action.ToString(), recordEntry.CustomChange);
					break;
				case RecordedActions.ChangeQty:
					logEntry = String.Format(" Action: {0}, Quantity: {1} ", recordEntry.Action.ToString(), recordEntry.AnswerFreeText);
					break;
				case RecordedActions.FinishAndCopy:
					logEntry = String.Format(" Action: {0}, New LineItemMasterId: {1} ", recordEntry.Action.ToString(), recordEntry.AnswerFreeText);
					break;
				case RecordedActions.ApplyNewProductListTile:
					// The null-conditional call prints nothing when no product list selection was
					// recorded.
					logEntry = String.Format(" Action: {0}, ProductListSelections: {1}", recordEntry.Action.ToString(), recordEntry.ProductListSelection?.GetSerialization(new PKSerializationParams()));
					break;
				case RecordedActions.CopyAndMullUnit:
					logEntry = String.Format(" Action: {0}, UnitIndex: {1}, AutoSelectNewlyAddedUnits: {2}, MullingSiteIndexes: {3} ", recordEntry.Action.ToString(), recordEntry.UnitIndex, recordEntry.CustomChange, changedMullingSites);
					break;
				case RecordedActions.DeleteUnit:
					logEntry = String.Format(" Action: {0}, UnitIndex: {1} ", recordEntry.Action.ToString(), recordEntry.UnitIndex);
					break;
				case RecordedActions.ChangeUnitSelection:
					string sSelectionChangeType = recordEntry.CustomChange;
					// If the stored text cannot be converted, the exception is swallowed and the
					// raw text is printed instead.
					try
					{
						sSelectionChangeType = ((SelectionChangeType)Convert.ToInt32(sSelectionChangeType)).ToString();
					}
					catch
					{};
					logEntry = String.Format(" Action: {0}, UnitIndex: {1}, SelectionChangeType: {2} ", recordEntry.Action.ToString(), recordEntry.UnitIndex, sSelectionChangeType);
					break;
				case RecordedActions.ConvertFavoriteToWindowGroup:
					logEntry = String.Format(" Action: {0}, FavoriteId: {1} ", recordEntry.Action.ToString(), recordEntry.FavoriteId);
					break;
				case RecordedActions.ApplyWebPreferences:
					logEntry = String.Format(" Action: {0}, Preferences: {1} ", recordEntry.Action.ToString(), recordEntry.CustomChange);
					break;
				case RecordedActions.ApplySecondLineDefaults:
					logEntry = String.Format(" Action: {0}, Defaults: {1} ", recordEntry.Action.ToString(), recordEntry.CustomChange);
					break;
				default:
					logEntry = String.Format(" Action: {0}", recordEntry.Action.ToString());
					break;
			}

			return logEntry;
		}

		#region Private methods to implement static factory methods

		/// <summary>
		/// Stores the windowset's position within the group's WindowSets. If it is not in the list,
		/// DisallowRestore is set and UnitIndex stays 0.
		/// </summary>
		private static void SetUnit(RecordedChange change, AWindowGroup windowGroup, AWindowset chosenWindowset)
		{
			Int32 index = windowGroup.WindowSets.IndexOf(chosenWindowset);
			if (index < 0)
			{
				change.DisallowRestore = true;
			}
			else
			{
				change.UnitIndex = index;
			}
		}

		/// <summary>
		/// Maps each selected site to its position in availableMullingSites. Sites that are not
		/// found are left out and mark the change as not restorable. For example, available sites
		/// A, B, C and selected C, X give the indexes {2}, with DisallowRestore set.
		/// </summary>
		private static void SetMullingSites(RecordedChange change, List<MullingSite> availableMullingSites, List<MullingSite> selectedSites)
		{
			List<int> changedMullingSites = new List<int>(selectedSites.Count);
			foreach (MullingSite mullingSite in selectedSites)
			{
				int selectedIndex = availableMullingSites.IndexOf(mullingSite);

				if (selectedIndex < 0)
				{
					change.DisallowRestore = true;
				}
				else
				{
					changedMullingSites.Add(selectedIndex);
				}
			}
			change.MullingSiteIndexes = changedMullingSites.ToArray();
		}

		private static void SetQuestion(RecordedChange change, List<QuestionSectionInformation> availableSections, QuestionInformation changedQuestion)
		{
			// These classes are marked not restorable up front, but the search below still runs
			// and fills QuestionIndex.
			switch (changedQuestion.QuestionClass)
			{
				// These question classes are not handled by any contents in RestoreChangeToCurrentSession so all undo,redo actions will be ignored
				case QuestionClass.NotSet:
				case QuestionClass.WindowGrilleConnectionPoints:
				case QuestionClass.WindowAppliedImage:
				case QuestionClass.MyFavorite:
				case QuestionClass.ProductMatches:
					change.DisallowRestore = true;
					break;
			}

			change.QuestionDiffersBreakout = GetQuestionBreakoutIndex(changedQuestion);

			change.QuestionIndex = -1;

			int intcounter = 0;
			// A question matches only if its identifier, class, breakout index and breakout flag
			// all agree, and the first match ends the search. The counter runs across all sections
			// in their enumeration order.
			foreach (QuestionInformation currentQuestion in QuestionSectionInformation.EnumerateQuestions(availableSections))
			{
				if (currentQuestion.UniqueIdentifier == changedQuestion.UniqueIdentifier
					&& currentQuestion.QuestionClass == changedQuestion.QuestionClass
					&& currentQuestion.DiffersBreakoutIndex == changedQuestion.DiffersBreakoutIndex
					&& currentQuestion.IsDiffersBreakoutQuestion == changedQuestion.IsDiffersBreakoutQuestion)
				{
					change.QuestionIndex = intcounter;
					break;
				}
				intcounter++;
			}

			if (change.QuestionIndex < 0)
			{
				change.DisallowRestore = true;
			}
		}

		/// <summary>
		/// A breakout question with DiffersBreakoutIndex 0 gives 1, index 1 gives 2, and a question
		/// that is not a breakout gives 0.
		/// </summary>
		public static int GetQuestionBreakoutIndex(QuestionInformation question)
		{
			// Only supporting two groups of differs at this time
			return question.IsDiffersBreakoutQuestion
				? (question.DiffersBreakoutIndex + 1)
				: 0;
		}

		#endregion


		/// <summary>
		/// Writes the version, then the packed boolean flags, then every field in a fixed order.
		/// LoadBinarySerialization reads in exactly this order, so a new field must be added at the
		/// end on both sides.
		/// </summary>
		protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
		{
			short version = 4;

			//version
			writer.WriteOptimized(version);

			// The bit container is built from the same name list in both directions, so the order
			// of the flags comes from CreateFENMEROBitContainerCollection.
			var boolSerializer = CreateFENMEROBitContainerCollection(version);
			boolSerializer["DisallowRestore"] = DisallowRestore;
			// Two flags encode the nullable value. Null gives HasBreakoutMode false, while false
			// and true give HasBreakoutMode true, with BreakoutMode false or true.
			boolSerializer["HasBreakoutMode"] = BreakoutMode.HasValue;
			boolSerializer["BreakoutMode"] = BreakoutMode.HasValue && BreakoutMode.Value;
			boolSerializer.GetBinarySerialization(writer);

			writer.WriteOptimized((Int32)Action);
			writer.WriteOptimized(AnswerIndex);
			writer.WriteOptimized(AnswerFreeText);

			writer.WriteOptimized(QuestionIndex);
			writer.WriteOptimized(QuestionDiffersBreakout);

			writer.WriteOptimized(UnitIndex);
			writer.Write(MullingSiteIndexes);
			writer.WriteOptimized(WindowSetId);
			writer.WriteOptimized(BrandId);
			writer.WriteOptimized(CustomChange);

			// new at version 2
			if (ProductListSelection != null)
			{
				// A leading boolean tells the reader whether a nested ProductListSelection
				// follows.
				writer.Write(true);
				ProductListSelection.GetBinarySerialization(writer);
			}
			else
			{
				writer.Write(false);
			}

			// new at version 3
			if (FavoriteId.HasValue)
			{
				// A leading boolean tells the reader whether a FavoriteId follows.
				writer.Write(true);
				writer.WriteOptimized(FavoriteId.Value);
			}
			else
			{
				writer.Write(false);
			}

			// New at version 4
			writer.WriteOptimized(this.AnswerText);
			writer.WriteOptimized(this.QuestionText);

			return SerializationWriter.ReturnData(writer, CalledFromParent);
		}
		/// <summary>
		/// Restores the fields in the order GetBinarySerialization wrote them, and rejects any
		/// stream whose version is not exactly 4.
		/// </summary>
		protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
		{
			short version = reader.ReadOptimizedInt16();

			//version checking
			if (version > _binarySerializeVersion)
			{
				throw new ApplicationException(SerializationReader.GetVersionMismatchMessage());
			}
			// Two way version compat required
			if (version < _binarySerializeVersion)
			{
				throw new ApplicationException(SerializationReader.GetVersionMismatchMessage());
			}

			var boolSerializer = CreateFENMEROBitContainerCollection(version);
			boolSerializer.LoadBinarySerialization(reader);
			DisallowRestore = boolSerializer["DisallowRestore"];
			// BreakoutMode stays null unless the presence flag was set.
			if (boolSerializer["HasBreakoutMode"])
			{
				BreakoutMode = boolSerializer["BreakoutMode"];
			}

			Action = (RecordedActions)reader.ReadOptimizedInt32();
			AnswerIndex = reader.ReadOptimizedInt32();
			AnswerFreeText = reader.ReadOptimizedString();
			QuestionIndex = reader.ReadOptimizedInt32();
			QuestionDiffersBreakout = reader.ReadOptimizedInt32();
			UnitIndex = reader.ReadOptimizedInt32();
			MullingSiteIndexes = reader.ReadInt32Array();
			WindowSetId = reader.ReadOptimizedInt32();
			BrandId = reader.ReadOptimizedInt32();
			CustomChange = reader.ReadOptimizedString();

			// new at version 2
			if (version >= 2 && reader.ReadBoolean())
			{
				// The nested parameters are read only when the presence flag was true. Otherwise
				// ProductListSelection stays null.
				ProductListSelection = new ProductListSelectionParameters();
				ProductListSelection.LoadBinarySerialization(reader);
			}

			// new at version 3
			if (version >= 3 && reader.ReadBoolean() )
			{
				FavoriteId = reader.ReadOptimizedInt32();
			}

			// New at version 4
			if (version >= 4)
			{
				this.AnswerText = reader.ReadOptimizedString();
				this.QuestionText = reader.ReadOptimizedString();
			}

			// Only the top-level call closes the reader, so a parent that nests this object can
			// keep reading after it.
			if (!CalledFromParent)
			{
				reader.Close();
			}
		}

		/// <summary>
		/// The flag names and their order must stay as written, because both directions of
		/// serialization rely on this list.
		/// </summary>
		private FENMEROBitContainerCollection CreateFENMEROBitContainerCollection(short version)
		{
			var currentItemList = new List<string>() { "DisallowRestore", "HasBreakoutMode", "BreakoutMode" };
			return new FENMEROBitContainerCollection(currentItemList);
		}
	}
}
