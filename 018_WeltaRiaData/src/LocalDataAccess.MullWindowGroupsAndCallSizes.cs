/*
 * Builds wrapping question groups, limitation values, call-size answers and drawing offsets from
 * the database, and caches the results for later calls. GetMullWindowGroup takes its wrapping from
 * the PK cache or GetMullWindowGroupClass. When the wrapping did not come from that cache, its
 * questions come either from GetWrappingQuestions or from PK-generated data. GetWrappingQuestions
 * calls LoadWrapAnswers once per question row. Every public lookup except the delegating ones
 * holds m_oLocker while it reads and fills its own cache. The lookups that take a schema gate
 * check it before locking and return a fresh empty list when the schema is older.
 */
using System;
using System.Data;
using System.Data.Common;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.ProductGroups;
using ZALDETIA.User;

using DBFactory = ZALDETIA.LocalDataAccess.DBFactory;


namespace WeltaRia.Data
{
	/// <summary>
	/// Provides all of the database access functionality for Paradigm+.
	/// </summary>
	public partial class LocalDataAccess : IInternalDataAccess
	{
		/// <summary>
		/// Returns an AMullWindowGroup whose wrapping, questions and product groups are filled for
		/// WrapID. WID and WSID are used only to filter the wrapping's product groups.
		/// </summary>
		public object GetMullWindowGroup(int WrapID, int WID, int WSID)
		{
			// The whole build runs under the shared lock, so the PK cache lookup, the
			// m_WrapQACache check-then-add and the database reads cannot interleave with another
			// caller.
			lock (m_oLocker)
			{
				DataAccessTraceHelper.AddDebugTrace(m_oAppConfig, m_cTracePrefix, @"GetMullWindowGroup");

				bool bUsingCachedData = false;
				// Tracks whether the wrapping came from the PK cache. A cloned cached wrapping
				// already carries its questions, so the question loading below is skipped for it.
				AMullWindowGroup oMullWindowGroup = (AMullWindowGroup)GetMullWindowGroupObject();

				// A PK cache hit needs three things: a cache exists for the current brand, the
				// cache is not being built right now, and it holds this WrapID. While
				// CreatingPKCache is set, wrappings are always built fresh.
				PKCachedData oCache = DataAccessStatic.GetPKDataCache(m_oPKDataCache, m_iCurrentBrandID);
				if (!CreatingPKCache && oCache != null
					&& oCache.WrappingCacheClass.ContainsKey(WrapID))
				{
					// The cached wrapping is cloned with this data access, so the group does not
					// share the cached instance.
					oMullWindowGroup.WrappingDLL = (MIREVELWrapping)oCache.WrappingCacheClass[WrapID].Clone(this);
					bUsingCachedData = true;

					DataAccessStatic.LogPKCacheHitOrMiss(PKDLLTypes.Wrap, WrapID.ToString(), true, oMullWindowGroup.WrappingDLL, m_oAppConfig, CreatingPKCache, m_iCurrentBrandID, m_oPKDataCache.PKCacheUsedExclusions);
				}
				else
				{
					// A miss builds the wrapping through GetMullWindowGroupClass. It is logged as
					// a miss only when a brand cache exists at all.
					oMullWindowGroup.WrappingDLL = (MIREVELWrapping)GetMullWindowGroupClass(WrapID);
					if (oCache != null)
						DataAccessStatic.LogPKCacheHitOrMiss(PKDLLTypes.Wrap, WrapID.ToString(), false, oMullWindowGroup.WrappingDLL, m_oAppConfig, CreatingPKCache, m_iCurrentBrandID, m_oPKDataCache.PKCacheUsedExclusions);
				}

				// Group properties are filled after the wrapping is chosen, whichever path
				// supplied it.
				DataAccessStatic.FillMullWindowGroupProperties(oMullWindowGroup, WrapID, this);

				if (!bUsingCachedData)
				{
					// In DB-driven mode the question groups for each WrapID are read once and kept
					// in m_WrapQACache, which is created on first use.
					if (ePKDataMethod == PKDataMethods.DBDriven)
					{
						if (m_WrapQACache == null)
							m_WrapQACache = new ZALDETIACacheGeneric<int, QuestionGroupList>();

						// A null result means this WrapID has not been read yet. The list from
						// GetWrappingQuestions is stored even when it is empty, so it is not null
						// on later lookups.
						QuestionGroupList listWrapQAs = m_WrapQACache.GetData(WrapID);

						if (listWrapQAs == null)
						{
							listWrapQAs = GetWrappingQuestions(WrapID);
							m_WrapQACache.AddData(listWrapQAs, WrapID);
						}

						// The group gets a clone of the cached list rather than the cached
						// instance itself, and later groups for the same WrapID are cloned from
						// that same cached list.
						oMullWindowGroup.WrappingDLL.QuestionGroups = (QuestionGroupList)listWrapQAs.Clone();
					}
					else if (ePKDataMethod == PKDataMethods.FromPK)
					{
						// In FromPK mode the questions come from PK-generated data, and
						// m_WrapQACache is not used.
						DataAccessStatic.LoadWrappingPKGeneratedQA(oMullWindowGroup.WrappingDLL, m_oAppConfig);
					}
					else
					{
						// Any data method other than DBDriven or FromPK has no loader, so this
						// fails instead of returning a group with no questions.
						throw new Exception("ERROR - no DB method? " + ePKDataMethod.ToString());
					}
				}

				// CommonDLL is given the wrapping's question groups after all three paths have set
				// them.
				oMullWindowGroup.CommonDLL.WrappingQuestionGroups = oMullWindowGroup.WrappingDLL.QuestionGroups;

				// Product groups are loaded last. Date filtering is requested only when an app
				// config exists and has UseProductGroupDates set.
				DataAccessStatic.LoadWrappingProductGroups(WSID, WID, oMullWindowGroup.WrappingDLL, (m_oAppConfig != null && m_oAppConfig.UseProductGroupDates), UsedProductGroupObjectFilterTypes, m_oProductGroupHelper, ProductGroups, m_gClientID, m_sBizSegmentCode, CentralizedProductFilterRules);
						
				DataAccessTraceHelper.EndDebugTrace(m_oAppConfig);

				return oMullWindowGroup;
			}
		}

		// changed this to private since we don't want interfaces to use it anymore
		private QuestionGroupList GetWrappingQuestions(int WrapID)  
		{
			// Reads every wrapping question linked to WrapID through WrapToQuestions and groups
			// the questions by consecutive group name. Each question's answers come from
			// LoadWrapAnswers. The caller in this file holds m_oLocker.
			DataAccessTraceHelper.AddDebugTrace(m_oAppConfig, m_cTracePrefix, @"GetWrappingQuestions");
			string sPconnREQ = @"" +
				"SELECT WrappingQuestions.*, WrappingQuestionGroups.groupname, WrappingQuestionGroups.backendname as groupbackendname, WrappingQuestionGroups.GroupOrder, DefaultAnswer ";
			// Each optional column is appended only when the schema version has it. Reading those
			// columns later is guarded by the same version checks.
			if (m_eCurrentSchemaVersion >= DBSchemaVersions.DefaultExpandedState)
				sPconnREQ += @", WrappingQuestionGroups.DefaultExpandedState ";
			if (m_eCurrentSchemaVersion >= DBSchemaVersions.ShortSideAndRadiusDimensionFiltering)
				sPconnREQ += DataAccessStatic.AddInfoLinksSelect(@"WrappingQuestionGroups");
			if (m_eCurrentSchemaVersion >= DBSchemaVersions.ShortSideAndRadiusDimensionFiltering)
				sPconnREQ += DataAccessStatic.AddInfoLinksSelect(@"WrappingQuestions");
			sPconnREQ += @"FROM (WrappingQuestionGroups INNER JOIN WrappingQuestions ON WrappingQuestionGroups.GroupID = WrappingQuestions.GroupID) INNER JOIN WrapToQuestions ON WrappingQuestions.QuestionID = WrapToQuestions.QuestionID ";
			// BRID 13211 Add Ability to order questions
			sPconnREQ = sPconnREQ + @"where WrapToQuestions.WrapID = " + WrapID.ToString();
			// The ordering keeps each group's rows together, so the group-name change test below
			// can split the rows into groups. Questions inside a group come out in QuestionOrder.
			sPconnREQ += @" order by GroupOrder,  WrappingQuestions.GroupID, QuestionOrder";

			QuestionGroupList QGs = null;
			string sGroupName;
			QuestionGroup QG = null;
			Question oQuestion;

			// When no row matches, this empty list is what SetDefaultAnswer receives and what is
			// returned.
			QGs = new QuestionGroupList();

			using (IDbCommand readerCommand = DBFactory.GetCommand(m_ProviderType, sPconnREQ, pplusConn))
			{
				readerCommand.CommandType = CommandType.Text;
				using (DbDataAdapter readerAdapter = DBFactory.GetDataAdapter(m_ProviderType, readerCommand))
				{
					DataSet ModelSet = new DataSet();
					// Fill reads every row before the loop starts. The nested answer queries in
					// LoadWrapAnswers therefore run on pplusConn with no outer reader still open
					// on it.
					readerAdapter.Fill(ModelSet);

					if (ModelSet.Tables[0].Rows.Count > 0)
					{
						sGroupName = "";
						// A new QuestionGroup starts whenever GroupName differs from the previous
						// row's. Two adjacent groups with the same name merge into one, and a name
						// that comes back after another group starts a second group. A DBNull
						// GroupName fails the string cast.
						foreach (DataRow DR in ModelSet.Tables[0].Rows)
						{
							// Is this a new group of wrapping questions?
							if (sGroupName != (string)DR["GroupName"])
							{
								if (QG != null)	//if code is passing for first time, QG is null and cause error to store null object into Array list
								{
									QGs.Add(QG);
								}

								// Each group is created in the same row that adds its first
								// question, so every group added to QGs has at least one question.
								QG = new QuestionGroup();
								QG.BackendName = (string)DR["groupbackendname"];

								// group order can be null.
								if (!DR.IsNull("GroupOrder"))
									QG.GroupOrder = Convert.ToInt32(DR["GroupOrder"]);

								QG.ID = new System.Guid(DR["GroupID"].ToString());

								// The name is translated, but sGroupName keeps the untranslated
								// value, so grouping does not depend on the translator.
								QG.Name = DataAccessStatic.Translate(DR["GroupName"].ToString(),
									TranslationTables.WrappingQuestionGroups, QG.ID.ToString(), @"GroupName",
									m_bEnableTranslator, m_oTranslator);

								sGroupName = (string)DR["GroupName"];
							
								// Added Default state to Question Group
								if (m_eCurrentSchemaVersion >= DBSchemaVersions.DefaultExpandedState)
									QG.CurrentState = (ExpandedState)(DR["DefaultExpandedState"] == DBNull.Value ? 0 : Convert.ToInt32(DR["DefaultExpandedState"]));
						
								// Added Questions and Answers multiple localized documents links
								if (m_eCurrentSchemaVersion >= DBSchemaVersions.ShortSideAndRadiusDimensionFiltering)
									DataAccessStatic.AddInfoLinks(@"WrappingQuestionGroups", QG, DR, TranslationTables.WrappingQuestionGroups, QG.ID.ToString(), m_bEnableTranslator, m_oTranslator);
							}

							// populate the individual question
							oQuestion = new Question();
							// The flag columns are read as integers, and any non-zero value
							// becomes true.
							oQuestion.CausesRedraw = Convert.ToBoolean(Convert.ToInt32(DR["CausesRedraw"]));
							oQuestion.QuestionID = new System.Guid(DR["QuestionID"].ToString());
							oQuestion.QuestionType = (QuestionTypes)Convert.ToInt32(DR["QuestionType"]);
							oQuestion.UOMConversion = Convert.ToBoolean(Convert.ToInt32(DR["uomConversion"]));
						
							// Touch Enabling, moved ToUpper to DisplayName for touch
							oQuestion.DisplayName = DataAccessStatic.Translate(DR["DisplayName"].ToString(),
								TranslationTables.WrappingQuestions, oQuestion.QuestionID.ToString(), @"DisplayName",
								m_bEnableTranslator, m_oTranslator);

							// Visible and DefaultVisible both start from the database value, so
							// DefaultVisible keeps the starting state even if Visible changes
							// later.
							bool bV = Convert.ToBoolean(Convert.ToInt32(DR["Visible"]));
							oQuestion.Visible = bV; //BRID 33075
							oQuestion.DefaultVisible = bV;

							oQuestion.BackendName = (string)DR["BackendName"];
							//BRID 13210 Add Attribute display indicator to wrapping questions
							if (m_eCurrentSchemaVersion >= DBSchemaVersions.IncludeInAttributeDisplay && !DR.IsNull("IncludeInAttributeDisplay"))
								oQuestion.IncludeInAttributeDisplay = Convert.ToBoolean(DR["IncludeInAttributeDisplay"]);

							// Added ConsistencyChecks
							if (m_eCurrentSchemaVersion >= DBSchemaVersions.ConsistencyChecks)
							{
								if (!DR.IsNull("ConsistencyCheck"))
									oQuestion.CheckConsistency = Convert.ToBoolean(DR["ConsistencyCheck"]);

								if (!DR.IsNull("ConsistencyCheckLockedForExternal"))
									oQuestion.InconsistencyCheckLocked = Convert.ToBoolean(DR["ConsistencyCheckLockedForExternal"]);
							}

							// Default from table or else 0
							if (!DR.IsNull("QuestionOrder"))
								oQuestion.QuestionOrder = Convert.ToInt32(DR["QuestionOrder"]);

							// If reading this column fails for any reason, including the column
							// not being in the result, the exception is swallowed and the property
							// keeps its default.
							try
							{
								if (!DR.IsNull("ExcludeFromHash"))
									oQuestion.ExcludeFromHash = Convert.ToBoolean(Convert.ToInt32(DR["ExcludeFromHash"]));
							}
							catch { }

							// Same pattern as above: any failure leaves UnansweredStopType at its
							// default.
							try
							{
								if (!DR.IsNull("UnansweredStopType"))
									oQuestion.UnansweredStopType = (StopTypeEnum)Convert.ToInt32(DR["UnansweredStopType"]);
							}
							catch { }

							// AllowDrawingPreview is only selected by WrappingQuestions.* and is
							// read only from schema 66 onward.
							if (m_eCurrentSchemaVersion >= DBSchemaVersions.ShortSideAndRadiusDimensionFiltering && !(DR["AllowDrawingPreview"] == DBNull.Value))
								oQuestion.AllowDrawingPreview = Convert.ToBoolean(DR["AllowDrawingPreview"]);

							// note - right now, we have no DB mechanism to determine which wrapping questions
							// are considered "common logic" questions.  Also, they are "stop" types.  For now,
							// We'll default to this value of "Normal"
							oQuestion.CommonLogicValue = CommonLogicValues.Normal;

							// Added Questions and Answers multiple localized documents links
							if (m_eCurrentSchemaVersion >= DBSchemaVersions.ShortSideAndRadiusDimensionFiltering)
								DataAccessStatic.AddInfoLinks(@"WrappingQuestions", oQuestion, DR, TranslationTables.WrappingQuestions, oQuestion.QuestionID.ToString(), m_bEnableTranslator, m_oTranslator);

							// Answers are loaded with one query per question and filtered by this
							// WrapID. The same question can therefore carry different answers
							// under different wraps.
							LoadWrapAnswers(oQuestion, WrapID);

							// Default Answer support
							if (!DR.IsNull("DefaultAnswer"))
								oQuestion.DefaultAnswer = (string)DR["DefaultAnswer"];

							// QG is never null here, because the first row always differs from the
							// empty starting name and creates a group.
							QG.Questions.Add(oQuestion);
						}

						// The last group is never added inside the loop, because no later row
						// changes the name, so it is added here.
						if (QG != null && QG.Questions.Count > 0)
						{
							QGs.Add(QG);
						}
					}
				}
			}

			// Default answers are applied to the whole list only after every group and answer has
			// been loaded.
			DataAccessStatic.SetDefaultAnswer(QGs, m_oAppConfig);

			DataAccessTraceHelper.EndDebugTrace(m_oAppConfig);
			return QGs;
		}

		/// <summary>
		/// Appends to question.Answers every answer linked to this question under WrapID, in
		/// AnswerOrder. It also sets question.HasHelp when any answer has a non-blank help image.
		/// </summary>
		private void LoadWrapAnswers(Question question, int WrapID)
		{
			DataAccessTraceHelper.AddDebugTrace(m_oAppConfig, m_cTracePrefix, @"LoadWrapAnswers");

			string sSelectClause = "SELECT WrappingAnswers.* ";

			if (m_eCurrentSchemaVersion >= DBSchemaVersions.ShortSideAndRadiusDimensionFiltering)
				sSelectClause += DataAccessStatic.AddInfoLinksSelect(@"WrappingAnswers");

			// The hover-text column and its LEFT OUTER JOIN are gated by the same check, so the
			// WAHD alias is selected only when it is joined.
			if (DataAccessStatic.HasAnswerHoverText(m_eCurrentSchemaVersion))
				sSelectClause += @", WAHD.Text ";

			string sPconnREQ = sSelectClause +
				"FROM ((WrappingAnswers INNER JOIN WrapQuestionsToAnswers ON WrappingAnswers.AnswerID = WrapQuestionsToAnswers.AnswerID) INNER JOIN WrappingQuestions ON WrapQuestionsToAnswers.QuestionID = WrappingQuestions.QuestionID) ";

			if (DataAccessStatic.HasAnswerHoverText(m_eCurrentSchemaVersion))
				sPconnREQ += @"LEFT OUTER JOIN WrappingAnswersHoverData WAHD ON WrappingAnswers.AnswerID = WAHD.AnswerID ";

			// The question's Guid is written in the provider's own syntax by
			// DBFactory.GetGuidSyntax.
			sPconnREQ = sPconnREQ +
				"WHERE (((WrapQuestionsToAnswers.WrapID)=" + WrapID.ToString() +
				") AND ((WrapQuestionsToAnswers.QuestionID) = " + DBFactory.GetGuidSyntax(m_ProviderType, question.QuestionID) + ")) ";

			// Requirement to have answers returned in the order specified
			sPconnREQ = sPconnREQ + @"ORDER BY WrappingAnswers.AnswerOrder ";

			using (IDbCommand readerCommand = DBFactory.GetCommand(m_ProviderType, sPconnREQ, pplusConn))
			{
				readerCommand.CommandType = CommandType.Text;
				using (DbDataAdapter readerAdapter = DBFactory.GetDataAdapter(m_ProviderType, readerCommand))
				{

					DataSet ModelSet = new DataSet();

					readerAdapter.Fill(ModelSet);

					if (ModelSet.Tables[0].Rows.Count > 0)
					{
						Answer answer;
						// The outer join leaves Text as DBNull for answers that have no hover row.
						// Those answers get no HoverText.
						foreach (DataRow DR in ModelSet.Tables[0].Rows)
						{
							answer = new Answer();
							answer.ID = new System.Guid(DR["AnswerID"].ToString());

							if (!DR.IsNull("HelpImage"))
							{
								// The image name is trimmed first, so an image made only of spaces
								// does not mark the question as having help.
								answer.HelpImage = ((string)DR["HelpImage"]).Trim();
								if (answer.HelpImage.Length > 0)
									question.HasHelp = true;
							}

							// Touch Enabling, moved ToUpper to HelpDescription for touch
							if (!DR.IsNull("HelpDescription"))
								answer.HelpDescription = DataAccessStatic.Translate(DR["HelpDescription"].ToString(),
									TranslationTables.WrappingAnswers, answer.ID.ToString(), @"HelpDescription",
									m_bEnableTranslator, m_oTranslator).Trim();	

							// Touch Enabling, moved ToUpper to DisplayName for touch
							answer.DisplayName = DataAccessStatic.Translate(DR["DisplayName"].ToString(),
								TranslationTables.WrappingAnswers, answer.ID.ToString(), @"DisplayName",
								m_bEnableTranslator, m_oTranslator);

							// Added Questions and Answers multiple localized documents links
							if (m_eCurrentSchemaVersion >= DBSchemaVersions.ShortSideAndRadiusDimensionFiltering)
								DataAccessStatic.AddInfoLinks(@"WrappingAnswers", answer, DR, TranslationTables.WrappingAnswers, answer.ID.ToString(), m_bEnableTranslator, m_oTranslator);

							// When BackendName is null, the untranslated DisplayName from the row
							// is used, not the translated one set above.
							if (!DR.IsNull("BackendName"))
								answer.BackendName = (string)DR["BackendName"];
							else
								answer.BackendName = (string)DR["DisplayName"];

							// BRID 14334 Need to provide default values for customer display purposes.
							try
							{
								if (!DR.IsNull("CustomReportValue"))
									answer.CustomReportValue = (string)DR["CustomReportValue"];
							}
							catch { }

							// The value is read as a double and narrowed to float. Precision
							// beyond float is lost.
							if (!DR.IsNull("FloatValue"))
							{
								double dF = Convert.ToDouble(DR["FloatValue"]);
								answer.FloatValue = (float)dF;
							}

							// Touch Enabling, if the translator is on, and people create sTringValues, then they
							// clearly intend for those to be "multilingual", so we should use them. we had this commented
							// out before for QuoteWERKS, but that product doesn't use stringvalue for answers. 
							string sStringValue = DR["StringValue"] != DBNull.Value ? DR["StringValue"].ToString() : null;
							// A DBNull StringValue is passed to Translate as null. StringValue is
							// set only when Translate returns non-null, so otherwise the answer
							// keeps its default.
							sStringValue = DataAccessStatic.Translate(sStringValue, TranslationTables.WrappingAnswers, answer.ID.ToString(), @"StringValue", m_bEnableTranslator, m_oTranslator);
							if (sStringValue != null)
								answer.StringValue = sStringValue;

							// As with questions, the database Visible value also sets
							// DefaultVisible.
							bool bV = Convert.ToBoolean(Convert.ToInt32(DR["Visible"]));
							answer.Visible = bV; //BRID 33075
							answer.DefaultVisible = bV;

							// Added HoverText functionality for SchemaVersion_ 3_0
							if (DataAccessStatic.HasAnswerHoverText(m_eCurrentSchemaVersion) && !DR.IsNull("Text"))
								answer.HoverText = DataAccessStatic.Translate(DR["Text"].ToString(), TranslationTables.WrappingAnswersHoverData, answer.ID.ToString(), @"Text", m_bEnableTranslator, m_oTranslator);

							question.Answers.Add(answer);
						}
					}
				}
			}
			DataAccessTraceHelper.EndDebugTrace(m_oAppConfig);
			return;
		}

		/// <summary>
		/// Builds the wrapping object for WrapID without using any cache. GetMullWindowGroup calls
		/// this on a PK cache miss.
		/// </summary>
		public object GetMullWindowGroupClass(int WrapID)
		{
			return DataAccessStatic.GetWrappingClass(WrapID, this);
		}

		/// <summary>
		/// Works out whether the caller counts as an internal user, then delegates. Internal means
		/// a user is set, this is not a PK vendor database, and the user is a Manufacturer.
		/// </summary>
		public LimitationValueList GetLimitationValues(int SeriesID, ProductTypes PType, WindowTypes Shape, ProductTypes BasePType, ProductConfigurations PConf)
		{
			// With no user, or on a PK vendor database, the external limitation set is always
			// used.
			bool bInternalUser = oUser != null && !IsPKVendorDatabase && oUser.Manufacturer;
			return GetLimitationValues(SeriesID, PType, Shape, BasePType, PConf, bInternalUser);
		}

		/// <summary>
		/// Returns the limitation values whose series, product type, shape, configuration and base
		/// type each equal the given value or that field's "any" value, filtered by user type. The
		/// result is cached per argument combination.
		/// </summary>
		public LimitationValueList GetLimitationValues(int SeriesID, ProductTypes PType, WindowTypes Shape, ProductTypes BasePType, ProductConfigurations PConf, bool InternalUser)
		{
			// Schemas before 6 have no limitation tables. An empty list is returned and nothing
			// is cached.
			if (m_eCurrentSchemaVersion < DBSchemaVersions.AutoPK1)
			{
				return new LimitationValueList();
			}
			// The schema check runs before the lock, so an old schema returns immediately without
			// waiting for the lock.
			lock (m_oLocker)
			{
				// Enums are keyed by their integer values, and the user flag by its bool text. For
				// example, SeriesID 12 with the casts giving 3, 5, 3 and 0 and an internal user
				// gives "12|3|5|3|0|True".
				string szKey = SeriesID.ToString() + @"|" + Convert.ToInt32(PType).ToString() + @"|" +
					Convert.ToInt32(Shape).ToString() + @"|" + Convert.ToInt32(BasePType).ToString() +
					@"|" + Convert.ToInt32(PConf).ToString() + @"|" + InternalUser.ToString();

				LimitationValueList LimitationValueList = m_LimValCache.GetData(szKey);

				// An empty result is still cached below, so a combination with no rows is queried
				// only once.
				if (LimitationValueList == null)
				{
					LimitationValueList = new LimitationValueList();

					string szSeries = SeriesID.ToString();
					string szPType = ((int)PType).ToString();
					string szShape = ((int)Shape).ToString();
					string szPConf = ((int)PConf).ToString();
					string szBasePType = ((int)BasePType).ToString();
					string szAnySeries = ((int)ProductSeries.AnySeries).ToString();
					string szAnyPType = ((int)ProductTypes.AnyProductType).ToString();
					string szAnyShape = ((int)WindowTypes.NotSet).ToString();
					string szAnyPConf = ((int)ProductConfigurations.NotSpecified).ToString();

					// Each dimension matches either the exact value or its wildcard, so the list
					// can hold both specific and generic rows for one limitation. This method does
					// not choose between them. BaseProductTypeID uses the same "any product type"
					// value as ProductTypeID.
					string szSQL = @"SELECT lv.*, lim.BackendName, lim.LimitationType " +
						@"FROM LimitationValues as lv " +
						@"INNER JOIN Limitations as lim on lv.LimitationID = lim.ID " +
						@"WHERE " +
						@" (SeriesID = " + szSeries + @" OR SeriesID = " + szAnySeries + @")" +
						@" AND (ProductTypeID = " + szPType + @" OR ProductTypeID = " + szAnyPType + @")" +
						@" AND (ShapeID = " + szShape + @" OR ShapeID = " + szAnyShape + @")" +
						@" AND (ProductConfigurationID = " + szPConf + @" OR ProductConfigurationID = " + szAnyPConf + @")" +
						@" AND (BaseProductTypeID = " + szBasePType + @" OR BaseProductTypeID = " + szAnyPType + @")" +
						@" AND lim.UserType = " + (InternalUser ? @"1" : @"0");

					using (IDbCommand dbCommand = DBFactory.GetCommand(m_ProviderType, szSQL, pplusConn))
					{
						using (IDataReader dr = dbCommand.ExecuteReader())
						{
							while (dr.Read())
							{
								// BackendName and LimitationValue are cast to string directly, so
								// a DBNull in either column throws here.
								LimitationValue limval = new LimitationValue(
									Convert.ToInt32(dr["ID"]), Convert.ToInt32(dr["LimitationID"]), (string)dr["BackendName"])
								{
									SeriesID = Convert.ToInt32(dr["SeriesID"]),
									Shape = (WindowTypes)Convert.ToInt32(dr["ShapeID"]),
									ProductType = (ProductTypes)Convert.ToInt32(dr["ProductTypeID"]),
									BaseProductType = (ProductTypes)Convert.ToInt32(dr["BaseProductTypeID"]),
									ProductConfiguration = (ProductConfigurations)Convert.ToInt32(dr["ProductConfigurationID"]),
									Value = (string)dr["LimitationValue"],
									LimitationType = (LimitationTypes)Convert.ToInt32(dr["LimitationType"])
								};

								LimitationValueList.Add(limval);
							}
						}

						// The list goes into the cache only after the reader has finished without
						// throwing. A failure part way through leaves nothing cached for the key.
						m_LimValCache.AddData(LimitationValueList, szKey);
					}
				}
				return LimitationValueList;
			}
		}

		/// <summary>
		/// Returns the height/width answer-ID pairs stored for ShortDescription, cached per
		/// description. MeetsEgress is read only when the schema has that column.
		/// </summary>
		public CallWidthToCallHeightList GetWindowCallSizeAnswers(string ShortDescription)
		{
			if (m_eCurrentSchemaVersion < DBSchemaVersions.AutoPK1)
			{
				return new CallWidthToCallHeightList();
			}
			lock (m_oLocker)
			{
				// The cache key is ShortDescription as given. The query parameter is sent as an
				// empty string when the description is null.
				var callSizeAnswersList = m_CallSizeCache.GetData(ShortDescription);

				if (callSizeAnswersList == null)
				{
					callSizeAnswersList = new CallWidthToCallHeightList();
					var isEgressEnabled = m_eCurrentSchemaVersion >= DBSchemaVersions.WindowCallSizeMeetsEgress; // BRID75234

					// Columns are read by position, so index 0 must stay CallHeightAnswerID, 1
					// CallWidthAnswerID and 2 MeetsEgress.
					string sSQL = "SELECT CallHeightAnswerID, CallWidthAnswerID" +
								  (isEgressEnabled ? ", MeetsEgress" : string.Empty) +
								  " FROM WindowCallSizeAnswers";
					sSQL += " WHERE ShortDescription = @ShortDescription";

					using (IDbCommand dbCommand = DBFactory.GetCommand(m_ProviderType, sSQL, pplusConn))
					{
						AddShortDescriptionParameter(dbCommand, ShortDescription);

						using (IDataReader dr = dbCommand.ExecuteReader())
						{
							while (dr.Read())
							{
								var callWidthToCallHeight = new CallWidthToCallHeight
								{
									HeightAnswerID = new System.Guid(dr[0].ToString()),
									WidthAnswerID = new System.Guid(dr[1].ToString())
								};

								// The && short-circuit means index 2 is never touched when the
								// column was not selected. A DBNull leaves MeetsEgress at its
								// default.
								if (isEgressEnabled && !(dr[2] is DBNull))
									callWidthToCallHeight.MeetsEgress = Convert.ToBoolean(dr[2]);

								callSizeAnswersList.Add(callWidthToCallHeight);
							}
						}

						m_CallSizeCache.AddData(callSizeAnswersList, ShortDescription);
					}
				}
				return callSizeAnswersList;
			}
		}

		/// <summary>
		/// Windowset counterpart of GetWindowCallSizeAnswers. It uses its own schema gate, table
		/// and cache, and has no MeetsEgress column.
		/// </summary>
		public WeltaRia.CallWidthToCallHeightList GetWindowsetCallSizeAnswers(string ShortDescription)
		{
			if (m_eCurrentSchemaVersion < DBSchemaVersions.WindowsetCallSizes)
			{
				return new WeltaRia.CallWidthToCallHeightList();
			}
			lock (m_oLocker)
			{
				WeltaRia.CallWidthToCallHeightList Answers = m_WindowsetCallSizeCache.GetData(ShortDescription);

				if (Answers == null)
				{
					Answers = new WeltaRia.CallWidthToCallHeightList();

					// Column order again drives the reads below: index 0 is height, 1 is width.
					string sSQL = @"SELECT CallHeightAnswerID, CallWidthAnswerID FROM WindowsetCallSizeAnswers";

					sSQL = sSQL + " WHERE ShortDescription = @ShortDescription";

					using (IDbCommand dbCommand = DBFactory.GetCommand(m_ProviderType, sSQL, pplusConn))
					{
						AddShortDescriptionParameter(dbCommand, ShortDescription);

						using (IDataReader dr = dbCommand.ExecuteReader())
						{
							while (dr.Read())
							{
								WeltaRia.CallWidthToCallHeight CWTCH = new WeltaRia.CallWidthToCallHeight();

								CWTCH.HeightAnswerID = new System.Guid(dr[0].ToString());
								CWTCH.WidthAnswerID = new System.Guid(dr[1].ToString());

								Answers.Add(CWTCH);
							}
						}
						m_WindowsetCallSizeCache.AddData(Answers, ShortDescription);
					}
				}

				return Answers;
			}
		}

		/// <summary>
		/// Returns the answer IDs and target float values that apply to one dimension kind for a
		/// description. The cache key combines the two.
		/// </summary>
		public DimensionAnswerTargetValueList GetWindowExtraDimensionCallSizeAnswers(string ShortDescription, MeasurementTypes TargetDimensionKind)
		{
			if (m_eCurrentSchemaVersion < DBSchemaVersions.ShortSideAndRadiusDimensionFiltering)
			{
				return new DimensionAnswerTargetValueList();
			}

			lock (m_oLocker)
			{
				// The key joins the description and the enum's name with a colon, so each kind of
				// one description is cached separately.
				string szKey = ShortDescription + @":" + TargetDimensionKind.ToString();

				DimensionAnswerTargetValueList Answers = m_ExtraCallSizeCache.GetData(szKey);

				if (Answers == null)
				{
					Answers = new DimensionAnswerTargetValueList();

					string sSQL = @"SELECT AnswerID, TargetDimensionFloatValue FROM WindowDimensionAnswersToTargetDimensionValue";

					// The description is bound as a parameter. The dimension kind is appended as
					// its integer value.
					sSQL = sSQL + " WHERE ShortDescription = @ShortDescription"
						+ " AND TargetDimensionKind = " + ((int)TargetDimensionKind).ToString();

					using (IDbCommand dbCommand = DBFactory.GetCommand(m_ProviderType, sSQL, pplusConn))
					{
						AddShortDescriptionParameter(dbCommand, ShortDescription);

						using (IDataReader dr = dbCommand.ExecuteReader())
						{
							while (dr.Read())
							{
								DimensionAnswerTargetValue DATV = new DimensionAnswerTargetValue();

								DATV.AnswerID = new System.Guid(dr[0].ToString());

								// A DBNull target value leaves TargetValue at its default.
								if (dr[1] != DBNull.Value)
									DATV.TargetValue = Convert.ToSingle(dr[1]);

								Answers.Add(DATV);
							}
						}
						m_ExtraCallSizeCache.AddData(Answers, szKey);
					}
				}

				return Answers;
			}
		}

		private static void AddShortDescriptionParameter(IDbCommand dbCommand, string ShortDescription)
		{
			IDbDataParameter oParam = dbCommand.CreateParameter();
			oParam.ParameterName = "@ShortDescription";
			oParam.Value = ShortDescription ?? string.Empty;
			dbCommand.Parameters.Add(oParam);
		}

		/// <summary>
		/// True when at least one extra-dimension answer exists. On older schemas this is always
		/// false, because the lookup returns an empty list.
		/// </summary>
		public bool HasWindowExtraDimensionCallSizeAnswers(string ShortDescription, MeasurementTypes TargetDimensionKind)
		{
			bool bRetVal = false;

			// Goes through the cached lookup, so the first check also fills the cache that later
			// GetWindowExtraDimensionCallSizeAnswers calls read.
			DimensionAnswerTargetValueList Answers = GetWindowExtraDimensionCallSizeAnswers(ShortDescription, TargetDimensionKind);

			if (Answers.Count > 0)
				bRetVal = true;

			return bRetVal;
		}

		/// <summary>
		/// Works like GetLimitationValues with the same five wildcard dimensions, but has no
		/// user-type filter. The result is cached per combination in m_OffsetCache.
		/// </summary>
		public DrawingOffsetList GetDrawingOffsets(int SeriesID, ProductTypes PType, WindowTypes Shape, ProductTypes BasePType, ProductConfigurations PConf)
		{
			if (m_eCurrentSchemaVersion < DBSchemaVersions.DrawingOffsets)
			{
				return new DrawingOffsetList();
			}

			lock (m_oLocker)
			{
				// The key has no user flag, because offsets do not vary by user. For example,
				// SeriesID 12 with casts 3, 5, 3 and 0 gives "12|3|5|3|0".
				string szKey = SeriesID.ToString() + @"|" + ((int)PType).ToString() + @"|" +
					((int)Shape).ToString() + @"|" + ((int)BasePType).ToString() + @"|" + ((int)PConf).ToString();

				DrawingOffsetList DrawingOffsetList = m_OffsetCache.GetData(szKey);

				if (DrawingOffsetList == null)
				{
					DrawingOffsetList = new DrawingOffsetList();

					string szSeries = SeriesID.ToString();
					string szPType = ((int)PType).ToString();
					string szShape = ((int)Shape).ToString();
					string szPConf = ((int)PConf).ToString();
					string szBasePType = ((int)BasePType).ToString();
					string szAnySeries = ((int)ProductSeries.AnySeries).ToString();
					string szAnyPType = ((int)ProductTypes.AnyProductType).ToString();
					string szAnyShape = ((int)WindowTypes.NotSet).ToString();
					string szAnyPConf = ((int)ProductConfigurations.NotSpecified).ToString();

					string szSQL = @"SELECT dof.*, doft.BackendName " +
						@"FROM DrawingOffsets as dof " +
						@"INNER JOIN DrawingOffsetTypes as doft on dof.OffsetTypeID = doft.ID " +
						@"WHERE " +
						@" (SeriesID = " + szSeries + @" OR SeriesID = " + szAnySeries + @")" +
						@" AND (ProductTypeID = " + szPType + @" OR ProductTypeID = " + szAnyPType + @")" +
						@" AND (ShapeID = " + szShape + @" OR ShapeID = " + szAnyShape + @")" +
						@" AND (ProductConfigurationID = " + szPConf + @" OR ProductConfigurationID = " + szAnyPConf + @")" +
						@" AND (BaseProductTypeID = " + szBasePType + @" OR BaseProductTypeID = " + szAnyPType + @")";

					using (IDbCommand dbCommand = DBFactory.GetCommand(m_ProviderType, szSQL, pplusConn))
					{
						using (IDataReader dr = dbCommand.ExecuteReader())
						{
							while (dr.Read())
							{
								// A DBNull OffsetValue or BackendName throws in its conversion, so
								// no partial list is cached.
								DrawingOffset DrawingOffset = new DrawingOffset(
									Convert.ToInt32(dr["OffsetTypeID"]), (string)dr["BackendName"])
								{
									SeriesID = Convert.ToInt32(dr["SeriesID"]),
									Shape = (WindowTypes)Convert.ToInt32(dr["ShapeID"]),
									ProductType = (ProductTypes)Convert.ToInt32(dr["ProductTypeID"]),
									BaseProductType = (ProductTypes)Convert.ToInt32(dr["BaseProductTypeID"]),
									ProductConfiguration = (ProductConfigurations)Convert.ToInt32(dr["ProductConfigurationID"]),
									Value = Convert.ToSingle(dr["OffsetValue"])
								};

								DrawingOffsetList.Add(DrawingOffset);
							}
						}

						// As with limitations, an empty list is cached too, so the next call for
						// the same key skips the query.
						m_OffsetCache.AddData(DrawingOffsetList, szKey);
					}
				}
				return DrawingOffsetList;
			}
		}

		// new requirement for WorkStations
		[Obsolete]
		public object GetAllWorkStations(int type)
		{
			// This method always throws, whatever type is passed.
			throw new NotImplementedException("GetAllWorkStations is not implemented in local data access");
		}

		/// <summary>
		/// Delegates to DataAccessStatic, passing this instance as the data access to use.
		/// </summary>
		public object GetLibrary()
		{
			return DataAccessStatic.GetLibrary(this);
		}

		/// <summary>
		/// Delegates with the same ID and class name, and passes this instance for any further
		/// lookups.
		/// </summary>
		public object GetPKLibrary(int ID, string ClassName)
		{
			return DataAccessStatic.GetPKLibrary(ID, ClassName, this);
		}
	}
}
