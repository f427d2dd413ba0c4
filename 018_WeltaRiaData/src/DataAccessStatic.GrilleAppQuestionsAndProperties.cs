/*
 * Reads the questions linked to one grille app, each with its answers, and picks a product-group
 * filter type for every question and answer. It also collects translated display names of all
 * grille app and grille pattern questions, and copies shared context onto window, grille app,
 * grille pattern, parametric, window set, engine, common, window group and wrapping objects.
 * Question loading runs in a fixed order: the question query builds the list, an optional query
 * marks DefinesStandard questions, and the answer query attaches answers to questions found by ID.
 * Most Fill methods read values from the library returned by the data access object's GetLibrary
 * call. The static GetLibrary creates that library once and caches it on the data access object.
 */
namespace WeltaRia.Data
{
	internal partial class DataAccessStatic
	{
		/// <summary>
		/// Returns an empty list when no question rows match GAI; the DefinesStandard query and the
		/// answer query then do not run. A WID below zero skips only the DefinesStandard step. The
		/// product group key is reused for every lookup, and each lookup first overwrites its data.
		/// </summary>
		internal static QuestionList GetGrilleAppQuestions(int GAI, int WID, int WSID, bool bUseProductGroups, ZALDETIA.CommonLibrary.ProductGroups.ProductGroupKey oProductGroupKey, System.Data.IDbConnection Connection, IInternalDataAccess DataAccess, ZALDETIA.CommonLibrary.ProductGroups.FilteringTypes GrilleFilterType)
		{
			string SQLCommand = string.Empty;
			System.Data.IDbCommand Command;
			string AnswerSQLCommand;
			System.Data.IDbCommand AnswerCommand;
			System.Data.IDataReader Reader;
			System.Data.IDataReader AnswerReader;
			Question Question;
			Answer Answer;
			QuestionList Questions;
			bool bUseGrilleAppAnswerFilterTypes, bUseGrilleAppFilterTypes;
			bool bUseCentralizedProductFilterRules;

			Questions = new();

			// Question-level product-group lookups run only when product groups are on and the
			// matching link flag is among the used filter types. The first flag covers the window
			// set, window, grille and question link. The second covers the plain question link.
			bUseGrilleAppFilterTypes = (bUseProductGroups && ZALDETIA.CommonLibrary.ProductGroups.LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(ZALDETIA.CommonLibrary.ProductGroups.LinkedObjectsForProductGroupsFlags.WSIDtoWIDtoGAtoGAQuestion, DataAccess.UsedProductGroupObjectFilterTypes));
			bUseGrilleAppAnswerFilterTypes = (bUseProductGroups && ZALDETIA.CommonLibrary.ProductGroups.LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(ZALDETIA.CommonLibrary.ProductGroups.LinkedObjectsForProductGroupsFlags.Question, DataAccess.UsedProductGroupObjectFilterTypes));
			 
			// Centralized rules apply only when a non-empty rule set exists and it uses question
			// filtering. In that case the key goes by ref through BuildProductFilterRulesHash
			// before any row is read.
			bUseCentralizedProductFilterRules = (DataAccess.CPFRs != null && DataAccess.CPFRs.Count > 0 && ZALDETIA.CommonLibrary.ProductGroups.LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(ZALDETIA.CommonLibrary.ProductGroups.LinkedObjectsForProductGroupsFlags.Question, DataAccess.CPFRs.UsedFilterTypes));

			if (bUseCentralizedProductFilterRules)
            {
				BuildProductFilterRulesHash(DataAccess.CPFRs, ref oProductGroupKey);
            }

			ZALDETIA.CommonLibrary.ProductGroups.FilteringTypes objFilterType;
			// SQLite gets a flat join chain, and other providers get the nested, parenthesized
			// form of the same joins. Both share the WHERE and ORDER BY appended below, so
			// questions arrive sorted by question order.
			if (DataAccess.LocalDataProviderType.HasValue && DataAccess.LocalDataProviderType == ZALDETIA.CommonLibrary.DataProviderType.SQLite)
            {
				//non DGID/Question specific query (returns all possible questions for grille) - sqlite
				SQLCommand = "SELECT GrilleAppQuestion.*";
				SQLCommand = SQLCommand + " FROM " + "GrilleApp INNER JOIN GrilleAppToQuestion ON GrilleApp.GAI = GrilleAppToQuestion.GAI INNER JOIN GrilleAppQuestion ON GrilleAppQuestion.QuestionID = GrilleAppToQuestion.QuestionID";
			}
			else
            {
				//non DGID/Question specific query (returns all possible questions for grille)
				SQLCommand = "SELECT GrilleAppQuestion.*";
				SQLCommand = SQLCommand + " FROM " + "GrilleApp ";
				SQLCommand = SQLCommand + "INNER JOIN (GrilleAppQuestion INNER JOIN GrilleAppToQuestion " +
					"ON GrilleAppQuestion.QuestionID = GrilleAppToQuestion.QuestionID) ON GrilleApp.GAI = GrilleAppToQuestion.GAI ";
			}
			SQLCommand = SQLCommand + " WHERE GrilleAppToQuestion.GAI = @GAI ORDER BY questionorder";

			Command = Connection.CreateCommand();
			using (Command)
			{
				Command.CommandType = System.Data.CommandType.Text;
				Command.CommandText = SQLCommand;
				ZALDETIA.LocalDataAccess.DBFactory.AddParameterInt32(Command, "@GAI", GAI);

				Reader = Command.ExecuteReader();
				using (Reader)
				{
					while (Reader.Read())
					{
						Question = new();
						// QuestionID is parsed from the column's string form, so a value that is
						// not a valid GUID string throws and ends the whole load.
						Question.QuestionID = new System.Guid(Reader["QuestionID"].ToString());
						Question.QuestionType = (QuestionTypes)System.Convert.ToInt32(Reader["QuestionType"]);
						// Integer flags become booleans through ToInt32 and then ToBoolean: 0
						// gives false, and any other value, such as 1 or -1, gives true.
						Question.UOMConversion = System.Convert.ToBoolean(System.Convert.ToInt32(Reader["uomConversion"]));
						// The question ID and the column name serve as the translation lookup
						// keys; every translated text in this method follows the same pattern.
						Question.DisplayName = Translate(Reader["DisplayName"].ToString(), TranslationTables.GrilleAppQuestion, Question.QuestionID.ToString(), "DisplayName", DataAccess.EnableTranslator, DataAccess.Translator);
						objFilterType = ZALDETIA.CommonLibrary.ProductGroups.FilteringTypes.NotFiltered;
						Question.ActiveProductGroup = null;
						// Product-group lookup order: the grille/window/question link is tried
						// first, and the plain question link only when the first lookup gives
						// NotFiltered. The same key object is reused, so SetData must run before
						// each lookup.
						if (bUseGrilleAppFilterTypes)
						{
							oProductGroupKey.SetData(ZALDETIA.CommonLibrary.ProductGroups.LinkedObjectsForProductGroups.WSIDtoWIDtoGAtoGAQuestion, WSID, WID, GAI, Question.QuestionID);
							objFilterType = GetObjectFilterType(DataAccess, oProductGroupKey, Question);
						}
						if (bUseGrilleAppAnswerFilterTypes && objFilterType == ZALDETIA.CommonLibrary.ProductGroups.FilteringTypes.NotFiltered)
						{
							oProductGroupKey.SetData(ZALDETIA.CommonLibrary.ProductGroups.LinkedObjectsForProductGroups.Question, Question.QuestionID);
							objFilterType = GetObjectFilterType(DataAccess, oProductGroupKey, Question);
						}
						// When the grille is unfiltered or shown by centralized rules, and rules
						// apply, the centralized rule result replaces any result from the
						// product-group lookups above.
						if ((GrilleFilterType == ZALDETIA.CommonLibrary.ProductGroups.FilteringTypes.ShowedByCentralizedProductRules || GrilleFilterType == ZALDETIA.CommonLibrary.ProductGroups.FilteringTypes.NotFiltered) && bUseCentralizedProductFilterRules)
						{
							oProductGroupKey.SetData(ZALDETIA.CommonLibrary.ProductGroups.LinkedObjectsForProductGroups.Question, Question.QuestionID, null, null, null);
							objFilterType = DataAccess.CPFRs.DetermineObjectRuleFilterType(oProductGroupKey);
						}
						Question.FilterType = objFilterType;

						// Visible and DefaultVisible both start from the stored flag.
						var blnValue = System.Convert.ToBoolean(System.Convert.ToInt32(Reader["Visible"]));
						Question.Visible = blnValue;
						Question.DefaultVisible = blnValue;

						// BackendName is cast directly, so a DBNull value here throws
						// InvalidCastException.
						Question.BackendName = (string)Reader["BackendName"];
						// A null QuestionOrder leaves the property unset rather than assigning
						// zero.
						if (Reader["QuestionOrder"] != System.DBNull.Value)
						{
							Question.QuestionOrder = System.Convert.ToInt32(Reader["QuestionOrder"]);
						}

						// Each schema version threshold guards reads of columns this code only
						// reads at or above that version. The thresholds are 3 for
						// IncludeInAttributeDisplay, 33 for the consistency pair, 66 for
						// AllowDrawingPreview and 94 for the info link text.
						if ((int)DataAccess.CurrentSchemaVersion >= 3)
							if (Reader["IncludeInAttributeDisplay"] != System.DBNull.Value)
								Question.IncludeInAttributeDisplay = System.Convert.ToBoolean(System.Convert.ToInt32(Reader["IncludeInAttributeDisplay"]));

						if ((int)DataAccess.CurrentSchemaVersion >= 33)
						{
							if (Reader["ConsistencyCheck"] != System.DBNull.Value) {Question.CheckConsistency = System.Convert.ToBoolean(System.Convert.ToInt32(Reader["ConsistencyCheck"]));}
							if (Reader["ConsistencyCheckLockedForExternal"] != System.DBNull.Value){Question.InconsistencyCheckLocked = System.Convert.ToBoolean(System.Convert.ToInt32(Reader["ConsistencyCheckLockedForExternal"]));}
						}

						// These two columns are read without a version check. Any exception while
						// reading or converting them is ignored, and the property keeps the value
						// the new Question started with.
						try
						{
							if (Reader["ExcludeFromHash"] != System.DBNull.Value) 
								Question.ExcludeFromHash = System.Convert.ToBoolean(System.Convert.ToInt32(Reader["ExcludeFromHash"]));
						}
						catch
						{
						}

						try
						{
							if (Reader["UnansweredStopType"] != System.DBNull.Value)
								Question.UnansweredStopType = (ZALDETIA.CommonLibrary.StopTypeEnum)System.Convert.ToInt32(Reader["UnansweredStopType"]);
						}
						catch
						{
						}

						if ((int)DataAccess.CurrentSchemaVersion >= 66 && Reader["AllowDrawingPreview"] != System.DBNull.Value)
						{
							// Unlike the other flags, AllowDrawingPreview goes straight through
							// ToBoolean, without the ToInt32 step.
							Question.AllowDrawingPreview = System.Convert.ToBoolean(Reader["AllowDrawingPreview"]);
						}

						if ((int)DataAccess.CurrentSchemaVersion >= 94)
						{
							// A DBNull info link text becomes an empty string before translation,
							// so MarketingText is set on every row at schema 94 or above.
							System.Object result = Reader["InfoLinkToolTipMessage"];
							string text = string.Empty;
							if (result != System.DBNull.Value)
							{
								text = result.ToString();
							}
					
							Question.MarketingText = Translate(text, TranslationTables.GrilleAppQuestion, Question.QuestionID.ToString(),
								"InfoLinkToolTipMessage", DataAccess.EnableTranslator, DataAccess.Translator);
						}

						Questions.Add(Question);
					}
				}
			}

			// Both follow-up queries run only when at least one question was loaded.
			if (Questions.Count > 0)
			{
				if (WID > -1)
				{
					// Any failure in the DefinesStandard query is ignored, and the questions keep
					// DefinesStandard as it was when they were created.
					try
					{
						// Now mark the Defines DGIDs
						SQLCommand = "SELECT QuestionID FROM GrilleAppToQuestionWindow ";
						SQLCommand = SQLCommand + "where WindowID = @WindowID and GAI = @GAI and DefinesStandard = 1";

						Command = Connection.CreateCommand();
						using (Command)
						{
							Command.CommandText = SQLCommand;
							Command.CommandType = System.Data.CommandType.Text;
							ZALDETIA.LocalDataAccess.DBFactory.AddParameterInt32(Command, "@WindowID", WID);
							ZALDETIA.LocalDataAccess.DBFactory.AddParameterInt32(Command, "@GAI", GAI);

							Reader = Command.ExecuteReader();
							using (Reader)
							{
								while (Reader.Read())
								{
									// GetGUID converts the raw column according to the local
									// provider type. Rows whose ID the Questions indexer does not
									// resolve are skipped by the null check.
									var questionID = ZALDETIA.LocalDataAccess.DBFactory.GetGUID(DataAccess.LocalDataProviderType, Reader[0]);
									Question = Questions[questionID];

									if (Question != null)
										Question.DefinesStandard = true;
								}
							}
						}
					}
					catch
					{
					}
				}

				//  Second query to get answers for the DGIDs retrieved in the first query
				//' Answers will then get added to parent DGIDs in correct order

				System.Text.StringBuilder AnswerQuery = new();
				// HasAnswerHoverText gates three places that must agree: the extra Text column,
				// the LEFT OUTER JOIN that supplies it, and the read of Text below. The outer join
				// keeps answers that have no hover row; for those answers Text is DBNull.
				AnswerQuery.AppendLine("SELECT GrilleAppQuestionToAnswer.QuestionID, GrilleAppAnswer.* " + (HasAnswerHoverText(DataAccess.CurrentSchemaVersion) ? ", GAAHD.Text " : ""));
				AnswerQuery.AppendLine("FROM (( ");
				AnswerQuery.AppendLine("    ( ");
				AnswerQuery.AppendLine("        GrilleAppQuestion ");
				AnswerQuery.AppendLine("        INNER JOIN GrilleAppQuestionToAnswer ON GrilleAppQuestion.QuestionID = GrilleAppQuestionToAnswer.QuestionID ");
				AnswerQuery.AppendLine("        ) INNER JOIN GrilleApp ON GrilleAppQuestionToAnswer.GAI = GrilleApp.GAI ");
				AnswerQuery.AppendLine("    ) ");
				AnswerQuery.AppendLine("INNER JOIN GrilleAppAnswer ON GrilleAppQuestionToAnswer.AnswerID = GrilleAppAnswer.AnswerID) ");

				if (HasAnswerHoverText(DataAccess.CurrentSchemaVersion))
				{
					AnswerQuery.AppendLine("LEFT OUTER JOIN GrilleAppAnswerHoverData GAAHD ON GrilleAppAnswer.AnswerID = GAAHD.AnswerID ");
				}

				AnswerQuery.AppendLine("WHERE GrilleAppQuestionToAnswer.GAI = @GrilleAppID ");
				// Ordering by question ID and then AnswerOrder fills each question's Answers list
				// in answer order.
				AnswerQuery.AppendLine("ORDER BY GrilleAppQuestionToAnswer.QuestionID, GrilleAppAnswer.AnswerOrder ");

				AnswerSQLCommand = AnswerQuery.ToString();
				AnswerCommand = Connection.CreateCommand();
				using (AnswerCommand)
				{
					AnswerCommand.CommandText = AnswerSQLCommand;
					AnswerCommand.CommandType = System.Data.CommandType.Text;
					ZALDETIA.LocalDataAccess.DBFactory.AddParameterInt32(AnswerCommand, "@GrilleAppID", GAI);

					//Filter Types for QuestionToAnswer 
					//Set Filterable flag
					bUseGrilleAppAnswerFilterTypes = (bUseProductGroups && ZALDETIA.CommonLibrary.ProductGroups.LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(ZALDETIA.CommonLibrary.ProductGroups.LinkedObjectsForProductGroupsFlags.WSIDtoWIDtoGAtoGAQuestiontoGAAnswer, DataAccess.UsedProductGroupObjectFilterTypes));
					bUseGrilleAppFilterTypes = (bUseProductGroups && ZALDETIA.CommonLibrary.ProductGroups.LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(ZALDETIA.CommonLibrary.ProductGroups.LinkedObjectsForProductGroupsFlags.Answer, DataAccess.UsedProductGroupObjectFilterTypes));
				 
					// Centralized rules are checked again, this time for question-to-answer
					// filtering. When they apply, the hash is rebuilt into the key.
					bUseCentralizedProductFilterRules = (DataAccess.CPFRs != null && DataAccess.CPFRs.Count > 0 && ZALDETIA.CommonLibrary.ProductGroups.LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(ZALDETIA.CommonLibrary.ProductGroups.LinkedObjectsForProductGroupsFlags.QuestionToAnswer, DataAccess.CPFRs.UsedFilterTypes));

					if (bUseCentralizedProductFilterRules)
					{
						BuildProductFilterRulesHash(DataAccess.CPFRs, ref oProductGroupKey);
					}

					AnswerReader = AnswerCommand.ExecuteReader();
					using (AnswerReader)
					{
						while (AnswerReader.Read())
						{
							// For each DGID in this query...
							var questionID = ZALDETIA.LocalDataAccess.DBFactory.GetGUID(DataAccess.LocalDataProviderType, AnswerReader["QuestionID"]);
							Question = Questions[questionID];
							if (Question != null)
							{
								Answer = new();
								Answer.ID = new System.Guid(AnswerReader["AnswerID"].ToString());
								Answer.DisplayName = Translate(AnswerReader["DisplayName"].ToString(), TranslationTables.GrilleAppAnswer, Answer.ID.ToString(), "DisplayName", DataAccess.EnableTranslator, DataAccess.Translator);
								if (AnswerReader["HelpImage"] != System.DBNull.Value)
								{
									Answer.HelpImage = ((string)AnswerReader["HelpImage"]).Trim();
									// Every answer with a non-null HelpImage reassigns HasHelp, so
									// the last such answer decides it. For example, answer 1 with
									// "a.png" sets it true, then answer 2 with a blank image sets
									// it back to false. Answers with a null HelpImage leave it
									// untouched.
									Question.HasHelp = ((string)AnswerReader["HelpImage"]).Trim() != "";
								}
								if (AnswerReader["HelpDescription"] != System.DBNull.Value) Answer.HelpDescription = Translate(AnswerReader["HelpDescription"].ToString(), TranslationTables.GrilleAppAnswer, Answer.ID.ToString(), "HelpDescription", DataAccess.EnableTranslator, DataAccess.Translator).Trim();
								if (AnswerReader["BackendName"] != System.DBNull.Value)
								{
									Answer.BackendName = (string)AnswerReader["BackendName"];
								}
								else
								{
									// When BackendName is DBNull, the raw DisplayName column is
									// used rather than the translated Answer.DisplayName.
									Answer.BackendName = (string)AnswerReader["DisplayName"];
								}

								// Any failure reading CustomReportValue is ignored, and the value
								// stays unset.
								try
								{
									if (AnswerReader["CustomReportValue"] != System.DBNull.Value)
										Answer.CustomReportValue = (string)AnswerReader["CustomReportValue"];
								}
								catch
								{ }

								// AnswerOrder must not be null, because Convert.ToInt32 throws on
								// DBNull.
								Answer.Order = System.Convert.ToInt32(AnswerReader["AnswerOrder"]);
								//Set float value for answer
								if (AnswerReader["FloatValue"] != System.DBNull.Value)
								{
									// The value is read as a double and narrowed to float, so
									// digits beyond float precision are lost.
									Answer.FloatValue = (float)System.Convert.ToDouble(AnswerReader["FloatValue"]);
								}
								// Translate receives null for a DBNull StringValue.
								// Answer.StringValue is assigned only when Translate's result is
								// non-null.
								string resultString = AnswerReader["StringValue"] != System.DBNull.Value ? AnswerReader["StringValue"].ToString() : null;
								resultString = Translate(resultString, TranslationTables.GrilleAppAnswer, Answer.ID.ToString(), "StringValue", DataAccess.EnableTranslator, DataAccess.Translator);
								if (resultString != null)
								{
									Answer.StringValue = resultString;
								}

								objFilterType = ZALDETIA.CommonLibrary.ProductGroups.FilteringTypes.NotFiltered;
								Answer.ActiveProductGroup = null;
								if (bUseGrilleAppAnswerFilterTypes)
								{
									oProductGroupKey.SetData(ZALDETIA.CommonLibrary.ProductGroups.LinkedObjectsForProductGroups.WSIDtoWIDtoGAtoGAQuestiontoGAAnswer, WSID, WID, GAI, Question.QuestionID, Answer.ID);
									objFilterType = GetObjectFilterType(DataAccess, oProductGroupKey, Answer);
								}
								if (bUseGrilleAppFilterTypes && objFilterType == ZALDETIA.CommonLibrary.ProductGroups.FilteringTypes.NotFiltered)
								{
									oProductGroupKey.SetData(ZALDETIA.CommonLibrary.ProductGroups.LinkedObjectsForProductGroups.Answer, Answer.ID);
									objFilterType = GetObjectFilterType(DataAccess, oProductGroupKey, Answer);
								}
								// For answers, the centralized rule check depends on the owning
								// question's final FilterType, not on GrilleFilterType. When the
								// check applies, its result replaces the product-group result for
								// the answer.
								if ((Question.FilterType == ZALDETIA.CommonLibrary.ProductGroups.FilteringTypes.ShowedByCentralizedProductRules || Question.FilterType == ZALDETIA.CommonLibrary.ProductGroups.FilteringTypes.NotFiltered) && bUseCentralizedProductFilterRules)
								{
									oProductGroupKey.SetData(ZALDETIA.CommonLibrary.ProductGroups.LinkedObjectsForProductGroups.QuestionToAnswer, Question.QuestionID, Answer.ID, null, null);
									objFilterType = DataAccess.CPFRs.DetermineObjectRuleFilterType(oProductGroupKey);
								}
								Answer.FilterType = objFilterType;

								var blnValue = System.Convert.ToBoolean(System.Convert.ToInt32(AnswerReader["Visible"]));
								Answer.Visible = blnValue;
								Answer.DefaultVisible = blnValue;

								if (HasAnswerHoverText(DataAccess.CurrentSchemaVersion) && AnswerReader["Text"] != System.DBNull.Value)
								{
									Answer.HoverText = Translate(AnswerReader["Text"].ToString(), TranslationTables.GrilleAppAnswer, Answer.ID.ToString(), "Text", DataAccess.EnableTranslator, DataAccess.Translator);
								}

								Question.Answers.Add(Answer);
							}
						}
					}
				}
			}
			return Questions;
		}

		/// <summary>
		/// Fills the given lists with translated display names of every grille app and grille
		/// pattern question. It only does so for PKDataMethods.DBDriven. A null list skips its
		/// table. If a query fails, the method returns quietly; in that case the pattern list stays
		/// unfilled even when it was requested.
		/// </summary>
		internal static void GetAllGrilleAppAndGrillePatternQuestionDisplayNames(System.Collections.Generic.List<string> AllGrilleAppQuestions, System.Collections.Generic.List<string> AllGrillePatternQuestions, System.Data.IDbConnection Connection, bool EnableTranslator, Translator Translator, bool RemoteMode, PKDataMethods PKDataMethod)
        {
			if (PKDataMethod != PKDataMethods.DBDriven)
				return;

			System.Data.IDbCommand Command;
			string SQLCommand;
			System.Data.IDataReader Reader;

			Command = Connection.CreateCommand();
			// One command object runs both queries in turn; only CommandText changes between them.
			using (Command)
			{
				Command.CommandType = System.Data.CommandType.Text;

				if (AllGrilleAppQuestions != null)
				{
					SQLCommand = "SELECT QuestionID,DisplayName FROM GrilleAppQuestion";

					Command.CommandText = SQLCommand;

					try
					{
						Reader = Command.ExecuteReader();
					}
					catch
					{
						return;
					}

					try
					{
						while (Reader.Read())
						{
							AllGrilleAppQuestions.Add(
								Translate(Reader["DisplayName"].ToString(), TranslationTables.GrilleAppQuestion, Reader["QuestionID"].ToString(), "DisplayName", EnableTranslator, Translator));
						}
					}
					finally
					{
						// The reader is disposed before the command is reused for the pattern
						// query. The using block disposes the command itself.
						Reader?.Dispose();
					}
				}

				if (AllGrillePatternQuestions != null)
				{
					SQLCommand = "SELECT QuestionID,DisplayName FROM GrillePatternQuestion";

					Command.CommandText = SQLCommand;

					try
					{
						Reader = Command.ExecuteReader();
					}
					catch
					{
						// By this point AllGrilleAppQuestions is already filled, so a failure here
						// keeps those names.
						return;
					}

					try
					{
						while (Reader.Read())
						{
							AllGrillePatternQuestions.Add(
								Translate(Reader["DisplayName"].ToString(), TranslationTables.GrillePatternQuestion, Reader["QuestionID"].ToString(), "DisplayName", EnableTranslator, Translator));
						}
					}
					finally
					{
						Reader?.Dispose();
					}
				}
			}
		}

		/// <summary>
		/// Copies the data access context and library settings onto the window. It then applies
		/// FillGrilleAppProperties and FillGrillePatternProperties to every grille app and pattern
		/// in the window's lists, and to its single current app and pattern. An object that is both
		/// in a list and current is filled twice with the same values.
		/// </summary>
		internal static void FillWindowProperties(WeltaRia.AWindow window, IAppDataAccess dataAccess)
		{
			window.DataAccess = dataAccess;
			window.LibraryObject = (MIREVELLibrary)dataAccess.GetLibrary();
			window.ConfigNameValues = dataAccess.ConfigNameValues;
			window.UserSecurityXML = dataAccess.UserSecurityXML;
			window.UserObject = dataAccess.UserObject;

			// LibraryObject must be assigned before these reads, because these values come from
			// the library rather than from dataAccess.
			window.clientInfo = window.LibraryObject.clientInfo;
			window.paradigmPerformanceList = window.LibraryObject.paradigmPerformanceList;
			window.PropertyBag = window.LibraryObject.PropertyBag;
			window.DebugMode = window.LibraryObject.DebugMode;
			window.RemoteMode = window.LibraryObject.RemoteMode;

			if (window.AllGrilleApps != null)
			{
				// AllGrilleApps must be an ArrayList whose items are AGrilleApp. Any other
				// collection type fails the cast, and any other item type fails the foreach
				// conversion.
				foreach (AGrilleApp tempGrilleApp in (System.Collections.ArrayList)window.AllGrilleApps)
				{
					FillGrilleAppProperties(tempGrilleApp, dataAccess);
				}
			}
			if (window.Grilleapp != null)
			{
				FillGrilleAppProperties(window.Grilleapp, dataAccess);
			}

			if (window.AllGrillePatterns != null)
			{
				foreach (AGrillePattern tempGrillePattern in (System.Collections.ArrayList)window.AllGrillePatterns)
				{
					FillGrillePatternProperties(tempGrillePattern, dataAccess);
				}
			}

			if (window.Grillepattern != null)
			{
				FillGrillePatternProperties(window.Grillepattern, dataAccess);
			}
		}

		/// <summary>
		/// Sets the data access object and copies settings from its library, including the untyped
		/// ParadigmPlusAppConfig.
		/// </summary>
		internal static void FillGrilleAppProperties(AGrilleApp grilleapp, IAppDataAccess dataAccess)
		{
			grilleapp.DataAccess = dataAccess;
			grilleapp.LibraryObject = (MIREVELLibrary)dataAccess.GetLibrary();
			grilleapp.DebugMode = grilleapp.LibraryObject.DebugMode;
			grilleapp.RemoteMode = grilleapp.LibraryObject.RemoteMode;
			grilleapp.ConfigNameValues = dataAccess.ConfigNameValues;
			grilleapp.UserSecurityXML = dataAccess.UserSecurityXML;
			grilleapp.UserObject = dataAccess.UserObject;
			grilleapp.clientInfo = grilleapp.LibraryObject.clientInfo;
			grilleapp.paradigmPerformanceList = grilleapp.LibraryObject.paradigmPerformanceList;
			grilleapp.PropertyBag = grilleapp.LibraryObject.PropertyBag;
			grilleapp.ParadigmPlusAppConfig = grilleapp.LibraryObject.ParadigmPlusAppConfig;
		}

		/// <summary>
		/// Makes the same assignments as FillGrilleAppProperties, applied to a grille pattern.
		/// </summary>
		internal static void FillGrillePatternProperties(AGrillePattern grillepattern, IAppDataAccess dataAccess)
		{
			grillepattern.DataAccess = dataAccess;
			grillepattern.LibraryObject = (MIREVELLibrary)dataAccess.GetLibrary();
			grillepattern.DebugMode = grillepattern.LibraryObject.DebugMode;
			grillepattern.RemoteMode = grillepattern.LibraryObject.RemoteMode;
			grillepattern.ConfigNameValues = dataAccess.ConfigNameValues;
			grillepattern.UserSecurityXML = dataAccess.UserSecurityXML;
			grillepattern.UserObject = dataAccess.UserObject;
			grillepattern.clientInfo = grillepattern.LibraryObject.clientInfo;
			grillepattern.paradigmPerformanceList = grillepattern.LibraryObject.paradigmPerformanceList;
			grillepattern.PropertyBag = grillepattern.LibraryObject.PropertyBag;
			grillepattern.ParadigmPlusAppConfig = grillepattern.LibraryObject.ParadigmPlusAppConfig;
		}

		/// <summary>
		/// Parametric objects get a reduced set here: no DataAccess, UserSecurityXML or
		/// PropertyBag.
		/// </summary>
		internal static void FillParametricProperties(AParametric parametric, IAppDataAccess dataAccess)
		{
			parametric.LibraryObject = (MIREVELLibrary)dataAccess.GetLibrary();
			parametric.RemoteMode = parametric.LibraryObject.RemoteMode;
			parametric.DebugMode = parametric.LibraryObject.DebugMode;
			parametric.ConfigNameValues = dataAccess.ConfigNameValues;
			parametric.UserObject = dataAccess.UserObject;
			parametric.clientInfo = parametric.LibraryObject.clientInfo;
			parametric.ParadigmPlusAppConfig = parametric.LibraryObject.ParadigmPlusAppConfig;
			parametric.paradigmPerformanceList = parametric.LibraryObject.paradigmPerformanceList;
		}

		internal static void FillWindowSetProperties(AWindowset windowset, IAppDataAccess dataAccess)
		{
			windowset.DataAccess = dataAccess;
			windowset.LibraryObject = (MIREVELLibrary)dataAccess.GetLibrary();
			windowset.RemoteMode = windowset.LibraryObject.RemoteMode;
			windowset.DebugMode = windowset.LibraryObject.DebugMode;
			windowset.ConfigNameValues = dataAccess.ConfigNameValues;
			windowset.UserSecurityXML = dataAccess.UserSecurityXML;
			windowset.UserObject = dataAccess.UserObject;
			windowset.clientInfo = windowset.LibraryObject.clientInfo;
			windowset.paradigmPerformanceList = windowset.LibraryObject.paradigmPerformanceList;
			windowset.PropertyBag = windowset.LibraryObject.PropertyBag;
			// Window sets take ParadigmPlusAppConfigTyped, not the ParadigmPlusAppConfig used for
			// grille apps and patterns.
			windowset.ParadigmPlusAppConfig = windowset.LibraryObject.ParadigmPlusAppConfigTyped;

		}

		/// <summary>
		/// Works like FillWindowSetProperties, including the typed config, except that DataAccess
		/// is not assigned.
		/// </summary>
		internal static void FillGrilleEngineProperties(AGrilleEngine grilleEngine, IAppDataAccess dataAccess)
        {
			grilleEngine.LibraryObject = (MIREVELLibrary)dataAccess.GetLibrary();
			grilleEngine.RemoteMode = grilleEngine.LibraryObject.RemoteMode;
			grilleEngine.DebugMode = grilleEngine.LibraryObject.DebugMode;
			grilleEngine.ConfigNameValues = dataAccess.ConfigNameValues;
			grilleEngine.UserSecurityXML = dataAccess.UserSecurityXML;
			grilleEngine.UserObject = dataAccess.UserObject;
			grilleEngine.clientInfo = grilleEngine.LibraryObject.clientInfo;
			grilleEngine.paradigmPerformanceList = grilleEngine.LibraryObject.paradigmPerformanceList;
			grilleEngine.PropertyBag = grilleEngine.LibraryObject.PropertyBag;
			grilleEngine.ParadigmPlusAppConfig = grilleEngine.LibraryObject.ParadigmPlusAppConfigTyped;
		}

		internal static void FillCommonProperties(MIREVELCommon common, IAppDataAccess dataAccess)
        {
			common.DataAccess = dataAccess;
			common.LibraryObject = (MIREVELLibrary)dataAccess.GetLibrary();
			common.RemoteMode = common.LibraryObject.RemoteMode;
			common.DebugMode = common.LibraryObject.DebugMode;
			common.ConfigNameValues = dataAccess.ConfigNameValues;
			common.UserSecurityXML = dataAccess.UserSecurityXML;
			common.UserObject = dataAccess.UserObject;
			common.clientInfo = common.LibraryObject.clientInfo;
			common.paradigmPerformanceList = common.LibraryObject.paradigmPerformanceList;
			common.PropertyBag = common.LibraryObject.PropertyBag;
			common.ParadigmPlusAppConfig = common.LibraryObject.ParadigmPlusAppConfig;
			// Of the Fill methods here, only this one copies MarkupDate.
			common.MarkupDate = dataAccess.MarkupDate;

			// The comment room field is reset to the typed config's default and marked unedited
			// only when a typed config exists. Otherwise both keep their previous values.
			if (common.LibraryObject.ParadigmPlusAppConfigTyped != null)
			{
				common.CommentRoomField = common.LibraryObject.ParadigmPlusAppConfigTyped.CommentDefaultValue;
				common.CommentRoomFieldEdited = false;
			}
		}

		/// <summary>
		/// Each call assigns a fresh GUID, so filling the same group twice changes its ID.
		/// LibraryObject comes from the common object returned by GetCommonObject, not from
		/// GetLibrary.
		/// </summary>
		internal static void FillMullWindowGroupProperties(AMullWindowGroup m, int wrapID, IInternalDataAccess dataAccess)
		{
				m.ID = System.Guid.NewGuid();
				m.WrapID = wrapID;
				m.DataAccess = dataAccess;
				m.CommonDLL = (MIREVELCommon)dataAccess.GetCommonObject();
				m.ConfigNameValues = dataAccess.ConfigNameValues;
				m.UserObject = dataAccess.UserObject;
				m.UserSecurityXML = dataAccess.UserSecurityXML;
				m.LibraryObject = m.CommonDLL.LibraryObject;
		}

		/// <summary>
		/// Unlike the other Fill methods, this one copies settings straight from dataAccess rather
		/// than from its library, and clientInfo comes from SourceClient. The library is fetched
		/// last.
		/// </summary>
		internal static void FillWrappingProperties(MIREVELWrapping w, int wrapID, IInternalDataAccess dataAccess)
        {
			w.ParadigmPlusAppConfig = dataAccess.ParadigmPlusAppConfig;
			w.RemoteMode = dataAccess.RemoteMode;
			w.DebugMode = dataAccess.DebugMode;
			w.DataAccess = dataAccess;
			w.ConfigNameValues = dataAccess.ConfigNameValues;
			w.UserSecurityXML = dataAccess.UserSecurityXML;
			w.UserObject = dataAccess.UserObject;
			w.clientInfo = dataAccess.SourceClient;
			w.paradigmPerformanceList = dataAccess.ParadigmPerformanceList;
			w.PropertyBag = dataAccess.PropertyBag;
			w.WrapID = wrapID;
			w.LibraryObject = (MIREVELLibrary)dataAccess.GetLibrary();
        }

		/// <summary>
		/// Creates the library on first use and caches it on dataAccess.LibraryObject, so later
		/// calls return the same instance. With NoPkDLLs a VSALibrary is built directly. Otherwise
		/// the class factory builds it for the current brand, and the cast throws if the factory
		/// returns another type.
		/// </summary>
		internal static MIREVELLibrary GetLibrary(IInternalDataAccess dataAccess)
		{
			if (dataAccess.LibraryObject == null)
			{
				MIREVELLibrary library;

				if (dataAccess.NoPkDLLs)
				{
					library = new VSALibrary();
				}
				else
				{
					library = (MIREVELLibrary)dataAccess.ClassFactory.GetObject("library", dataAccess.CurrentBrandID);
				}

				if (library != null)
				{

					library.ParadigmPlusAppConfig = dataAccess.ParadigmPlusAppConfig;
					library.DebugMode = dataAccess.DebugMode;
					library.RemoteMode = dataAccess.RemoteMode;
					library.clientInfo = dataAccess.SourceClient;
					// The library keeps a reference to the same data access object that caches it.
					library.DataAccess = dataAccess;
					library.UserObject = dataAccess.UserObject;
					library.paradigmPerformanceList = dataAccess.ParadigmPerformanceList;
					library.PropertyBag = dataAccess.PropertyBag;
					library.Quote = dataAccess.Quote;
					library.InSunRoomConfigurator = dataAccess.InSunRoomConfigurator;
				}

				// A null from the factory is stored as well. Because the check above tests for
				// null, the next call asks the factory again.
				dataAccess.LibraryObject = library;
			}
			return dataAccess.LibraryObject;
		}
	}
}
