/*
 * Loads the answers for window questions and layout questions from the database, reads tree-hiding
 * rules from a security XML string, and applies saved preferences to window groups, window sets,
 * windows and their sub-units. LoadWindowQuestionAnswers builds a query whose column list depends
 * on the schema version, translates each row's text and attaches the answer to its question,
 * keeping unmatched answers as detached answers on the window. GetLayoutQuestionAnswers reads one
 * layout question's answers by column name into a list. The preference overloads go from group to
 * window set to window, and the window overload runs ApplyPreferencesHelper twice around the
 * grille step. The usage counters are passed by ref, so they add up across the whole recursion.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Text;
using System.Drawing;
using System.Xml;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.ConfiguratorAndEditor;

namespace WeltaRia.Data
{
	internal partial class DataAccessStatic
	{
		#region Load of questions and answers per window
		/// <summary>
		/// Loads the window questions and answers.
		/// </summary>
		/// <param name="window">The window.</param>
		/// <param name="Connection">The connection.</param>
		private static void LoadWindowQuestionAnswers(AWindow window, IDbConnection Connection, DBSchemaVersions SchemaVersion, bool EnableTranslator, Translator Translator, bool RemoteMode)
		{
            // At or after the AttributeEffectiveDates schema, the columns are listed explicitly
            // and read by position. Older schemas select A.* and read each column by name.
            bool useOrdinals = SchemaVersion >= DBSchemaVersions.AttributeEffectiveDates;

            string sqlString = "SELECT ";

            // In ordinal mode the reads below must follow this select order exactly. For example,
            // with the marketing-text and hover-text schemas, positions 0-9 are the answer
            // columns, 10-12 the info links, 13 leadtime, 14 QuestionID, 15 GroupID and 16 the
            // hover Text.
            if (useOrdinals)
            {
                //I've preserve the pre-Schema 2.0 order here
                //Not using modify data method because I need to know what order the data comes in
                //Ordinal positions have been hard coded in this block.  Changing the ordinal 
                //positions of columns in the DB can cause this load to break if they are changed.
                sqlString += "A.AnswerID,A.Visible,A.DisplayName,A.StringValue,A.FloatValue,A.AnswerOrder,A.BackendName,A.HelpImage,A.HelpDescription,A.CustomReportValue";
                if (SchemaVersion >= DBSchemaVersions.GrilleQuestionMarketingText)
                {
                    sqlString += ",A.InfoLinkURL,A.InfoLinkIconURL,A.InfoLinkToolTipMessage";
                }
            }
            else
            {
                sqlString += "A.*";
            }

            // These three columns come after the answer columns in both modes. In name mode they
            // are read as LeadTime, QuestionID and GroupID.
            sqlString += ", WQTA.leadtime, Q.QuestionID, Q.GroupID ";
            // The hover column and its join are added under the same check, so the select list and
            // the FROM clause stay consistent.
            if (HasAnswerHoverText(SchemaVersion))
            {
                sqlString += ", AHD.Text";
            }
            StringBuilder SQLStringBuilder = new StringBuilder();
            SQLStringBuilder.AppendLine(sqlString);
            // Each answer row is joined to its window-question link and then to the question,
            // which supplies the group ID used to place the answer.
            SQLStringBuilder.AppendLine("FROM ( ");
            SQLStringBuilder.AppendLine("    ( ");
            SQLStringBuilder.AppendLine("        Answers AS A ");
            SQLStringBuilder.AppendLine("        INNER JOIN WindowQuestionsToAnswers AS WQTA ON A.AnswerID = WQTA.AnswerID ");
            SQLStringBuilder.AppendLine("        ) INNER JOIN Questions AS q ON Q.QuestionID = WQTA.QuestionID ");
            SQLStringBuilder.AppendLine("    ) ");

            if (HasAnswerHoverText(SchemaVersion))
            {
                // A left outer join keeps answers that have no hover row. For those answers, Text
                // comes back as DBNull and is skipped below.
                SQLStringBuilder.AppendLine("LEFT OUTER JOIN AnswersHoverData AHD ON A.AnswerID = AHD.AnswerID ");
            }

            // Sorting by group, question and answer order keeps each question's rows together. The
            // cached group and question below then change only at boundaries, and answers are
            // appended in display order.
            SQLStringBuilder.AppendLine("WHERE WQTA.WindowID = @WindowID ");
            SQLStringBuilder.AppendLine("ORDER BY Q.GroupID, Q.QuestionID, A.AnswerOrder ");

            sqlString = SQLStringBuilder.ToString();
			using(IDbCommand objCommand = Connection.CreateCommand())
			{
				objCommand.CommandText = sqlString;
				objCommand.CommandType = CommandType.Text;

                IDbDataParameter objCommandParam = objCommand.CreateParameter();
				objCommandParam.ParameterName = "@WindowID";
				objCommandParam.DbType = DbType.Int32;
				objCommandParam.Value= window.WID;
				objCommand.Parameters.Add(objCommandParam);

				QuestionGroup questionGroup = null;
				Question question = null;
				// Collects answers whose group or question cannot be found in the window, along
				// with the IDs they were meant for.
				DetachedAnswerList detachedAnswers = new DetachedAnswerList();

				using(IDataReader objReader = objCommand.ExecuteReader())
				{
					while(objReader.Read())
					{
						// The position is reset for each row and advanced by every positional
						// read, so the order of the reads is what maps them to columns.
						int ordinal = 0;

						Answer answer = new Answer();
						// The ID is parsed from ToString, so this works whether the provider
						// returns a Guid or a string.
						answer.ID = new Guid((useOrdinals?objReader[ordinal++]:objReader["AnswerID"]).ToString());
						// Converting through Int32 maps 0 to false and any nonzero value to true.
						// DefaultVisible keeps the loaded state alongside the current one.
						bool visible = Convert.ToBoolean(Convert.ToInt32(useOrdinals?objReader[ordinal++]:objReader["Visible"]));
						answer.Visible = visible;
						answer.DefaultVisible = visible;
						// The untranslated display name is kept separately because it is also the
						// fallback for BackendName.
						String displayName = (useOrdinals?objReader[ordinal++]:objReader["DisplayName"]).ToString();
						answer.DisplayName = Translate(displayName, TranslationTables.Answers,
							answer.ID.ToString(), QuestionsAndAnswersXMLInfo.DisplayName_ATTRIBUTE_NAME, EnableTranslator, Translator);
						object oValue = useOrdinals?objReader[ordinal++]:objReader["StringValue"];
						// DBNull becomes null and is still passed through Translate. StringValue
						// is assigned only when the result is non-null, so otherwise the Answer's
						// default value stays.
						String StringValue = oValue != System.DBNull.Value ? oValue.ToString() : null;
						StringValue = Translate(StringValue, TranslationTables.Answers,
							answer.ID.ToString(), QuestionsAndAnswersXMLInfo.StringValue_ELEMENT_NAME, EnableTranslator, Translator);
						if (StringValue != null)
							answer.StringValue = StringValue;

						oValue = useOrdinals?objReader[ordinal++]:objReader["FloatValue"];
						// A null FloatValue leaves the default. Other values go through double and
						// are narrowed to float.
						if(oValue != System.DBNull.Value)
							answer.FloatValue  = (float)Convert.ToDouble(oValue);

						// AnswerOrder is not null-checked here, so a DBNull in this column fails
						// the conversion.
						answer.Order = Convert.ToInt32(useOrdinals?objReader[ordinal++]:objReader["AnswerOrder"]);

						oValue = useOrdinals?objReader[ordinal++]:objReader["BackendName"];
						if(oValue != System.DBNull.Value)
						{
							answer.BackendName = (string)oValue;
						}
						else
						{
							// With no BackendName, the untranslated display name is used instead
							// of the translated one.
							answer.BackendName = displayName;
						}
	
						oValue = useOrdinals?objReader[ordinal++]:objReader["HelpImage"];
						if(oValue != System.DBNull.Value)
						{
							answer.HelpImage = ((string)oValue).Trim();
						}

						oValue = useOrdinals?objReader[ordinal++]:objReader["HelpDescription"];
						if(oValue != DBNull.Value)
						{
							answer.HelpDescription = Translate(oValue.ToString(), TranslationTables.Answers,
								answer.ID.ToString(), QuestionsAndAnswersXMLInfo.HelpDescription_ELEMENT_NAME, EnableTranslator, Translator).Trim();
						}

                        // Only the positional read is taken with schema 2.0 and later. With A.*,
                        // the by-name lookup is wrapped in try so that a missing column just
                        // leaves CustomReportValue unset.
                        if (useOrdinals)
                        {
                            oValue = objReader[ordinal++];
                            if (oValue != DBNull.Value)
                            {
                                answer.CustomReportValue = (string)oValue;
                            }
                        }
                        else
                        {
                            //ordinals only used in >= V2.0 schema since ADO 'select *' has poor performance
                            try
                            {
                                oValue = objReader["CustomReportValue"];
                                if (oValue != DBNull.Value)
                                {
                                    answer.CustomReportValue = (string)oValue;
                                }
                            }
                            catch { }
                        }

                        // The three info-link columns are read by position and each one is
                        // translated under its own element name. A DBNull value leaves that
                        // property unset.
                        if (SchemaVersion >= DBSchemaVersions.GrilleQuestionMarketingText)
                        {
                            oValue = objReader[ordinal++];
                            if (oValue != System.DBNull.Value)
                            {
                                answer.InfoLinkURL = Translate(oValue.ToString(), TranslationTables.Answers,
                                answer.ID.ToString(), InfoLinkConfiguration.InfoLinkURL_ELEMENT_NAME, EnableTranslator, Translator);
                            }

                            oValue = objReader[ordinal++];
                            if (oValue != System.DBNull.Value)
                            {
                                answer.InfoLinkIconURL = Translate(oValue.ToString(), TranslationTables.Answers,
                                answer.ID.ToString(), InfoLinkConfiguration.InfoLinkIconURL_ELEMENT_NAME, EnableTranslator, Translator);
                            }

                            oValue = objReader[ordinal++];
                            if (oValue != System.DBNull.Value)
                            {
                                answer.InfoLinkToolTipMessage = Translate(oValue.ToString(), TranslationTables.Answers,
                                answer.ID.ToString(), InfoLinkConfiguration.InfoLinkToolTipMessage_ELEMENT_NAME, EnableTranslator, Translator);
                            }
                        }

                        // The lead time must be non-null. In ordinal mode it is read right after
                        // the optional info-link columns.
                        answer.LeadTime = Convert.ToInt32(useOrdinals?objReader[ordinal++]:objReader["LeadTime"]);

						Guid questionID = new Guid((useOrdinals?objReader[ordinal++]:objReader["QuestionID"]).ToString());
						Guid groupID = new Guid((useOrdinals?objReader[ordinal++]:objReader["GroupID"]).ToString());

						//Assign the answer to the right question so we don't have to go throu' that check
						//If the question in the window, add it
						if(questionGroup==null || questionGroup.ID!=groupID)
						{
							questionGroup =	window.QuestionGroups[groupID];
							question = null;
						}

						if(questionGroup!=null)
						{
							// The question is looked up again only when its ID changes. Because
							// the rows are sorted, each run of rows for one question costs a
							// single lookup.
							if(question == null || question.QuestionID != questionID) 
							{
								question = questionGroup.Questions[questionID];
							}
						}
                        //Keep track of Answer Hover Text
                        if (HasAnswerHoverText(SchemaVersion))
                        {
                            // The hover text is read last, matching its place as the final column
                            // in the select list.
                            oValue = useOrdinals ? objReader[ordinal++] : objReader["Text"];
                            if (oValue != System.DBNull.Value)
                            {
                                answer.HoverText = Translate(oValue.ToString(), TranslationTables.AnswersHoverData,
                                    answer.ID.ToString(), "Text", EnableTranslator, Translator);
                            }
                        }


						if(question != null)
						{
							// HasHelp is OR-accumulated, so a single answer with help marks the
							// whole question as having help.
							question.Answers.Add(answer);
							question.HasHelp = question.HasHelp || answer.HasHelp;
						}
						else
						{
							// Answers with no matching question are kept with their question and
							// group IDs rather than being dropped.
							detachedAnswers.Add(new DetachedAnswer(answer,questionID,groupID));
						}
					}
				}
				// DetachedAnswers is assigned only when something was detached. Otherwise,
				// whatever the window already held is left unchanged.
				if(detachedAnswers.Count > 0)
				{
					window.DetachedAnswers = detachedAnswers;
				}
			}
		}
		#endregion Load of questions and answers per window

		#region GetLayoutQuestionAnswers - Loads Answers for a Layout question
		/// <summary>
		/// Gets the layout question answers.
		/// </summary>
		/// <param name="WSID">The WSID.</param>
		/// <param name="Question">The question.</param>
		/// <param name="Connection">The connection.</param>
		private static AnswerList GetLayoutQuestionAnswers(int WSID, Question Question, IDbConnection Connection, bool IsRemote, DataProviderType? LocalDataProviderType, bool EnableTranslator, Translator Translator, DBSchemaVersions SchemaVersion)
		{
			// Reads every answer linked to one question within one window set, in answer order.
			// Each column is read by name.
			AnswerList answerList = new AnswerList();

			StringBuilder SQLStringBuilder = new StringBuilder();

			SQLStringBuilder.AppendLine("SELECT LayoutAnswers.AnswerID,LayoutAnswers.Visible,LayoutAnswers.DisplayName,LayoutAnswers.StringValue,LayoutAnswers.FloatValue,LayoutAnswers.BackendName,LayoutAnswers.HelpImage,LayoutAnswers.HelpDescription,LayoutAnswers.answerorder ");
            if (SchemaVersion >= DBSchemaVersions.GrilleQuestionMarketingText)
            {
                // Adds the info-link columns for the LayoutAnswers alias. AddInfoLinks below reads
                // them from the same alias.
                SQLStringBuilder.AppendLine(AddInfoLinksSelect("LayoutAnswers"));
            }
			if (HasAnswerHoverText(SchemaVersion))
			{
				SQLStringBuilder.AppendLine(" ,LAHD.Text ");
			}
			// The link table is inner-joined to the answers, so only answers linked to this
			// question and window set are returned.
			SQLStringBuilder.AppendLine(" FROM (LayoutQuestionsToAnswers ");
			SQLStringBuilder.AppendLine(" INNER JOIN LayoutAnswers ON LayoutQuestionsToAnswers.AnswerID = LayoutAnswers.AnswerID)");
			if (HasAnswerHoverText(SchemaVersion))
			{
				SQLStringBuilder.AppendLine(" LEFT OUTER JOIN LayoutAnswersHoverData LAHD ON LayoutAnswers.AnswerID = LAHD.AnswerID ");
			}
			SQLStringBuilder.AppendLine(" WHERE (LayoutQuestionsToAnswers.WindowSetID = @WSID AND LayoutQuestionsToAnswers.QuestionID = @QuestionID) ");
			SQLStringBuilder.AppendLine(" ORDER BY LayoutAnswers.answerorder");

			string sqlString = SQLStringBuilder.ToString();

			using(IDbCommand objCommand = Connection.CreateCommand())
			{
				objCommand.CommandType = CommandType.Text;
				objCommand.CommandText = sqlString;

				IDbDataParameter objCommandParam = objCommand.CreateParameter();
				objCommandParam.DbType = DbType.Int32;
				objCommandParam.ParameterName = "@WSID";
				objCommandParam.Value = WSID;
				objCommand.Parameters.Add(objCommandParam);

				objCommandParam = objCommand.CreateParameter();
				objCommandParam.ParameterName = "@QuestionID";
				// When no provider type is given, or it is SqlServer, the question ID is bound as
				// a Guid. Other providers get it as fixed-length text of size 38, taken from
				// QuestionID.ToString().
				if (!LocalDataProviderType.HasValue || LocalDataProviderType.Value == DataProviderType.SqlServer)
				{
					objCommandParam.DbType = DbType.Guid;
					objCommandParam.Value = Question.QuestionID;
				}
				else
				{
					objCommandParam.DbType = DbType.StringFixedLength;
					objCommandParam.Size = 38;
					objCommandParam.Value = Question.QuestionID.ToString();
				}
				objCommand.Parameters.Add(objCommandParam);

				using(IDataReader objReader = objCommand.ExecuteReader())
				{
					while(objReader.Read())
					{
						Answer answer = new Answer();

						answer.ID = new Guid(objReader["AnswerID"].ToString());
						String displayName = objReader["DisplayName"].ToString();
						answer.DisplayName =
							Translate(displayName, TranslationTables.LayoutAnswers,
							answer.ID.ToString(),QuestionsAndAnswersXMLInfo.DisplayName_ATTRIBUTE_NAME,
							EnableTranslator, Translator);
						// A null AnswerOrder leaves the default order. The list still follows the
						// query's ORDER BY.
						if (objReader["AnswerOrder"] != System.DBNull.Value)
							answer.Order = Convert.ToInt32(objReader["AnswerOrder"]);
						if(objReader["HelpImage"] != System.DBNull.Value)
						{
							answer.HelpImage = ((string)objReader["HelpImage"]).Trim();
							// Only a non-empty trimmed help image sets Question.HasHelp in this
							// method. A help description alone does not set it here.
							if (!string.IsNullOrEmpty(answer.HelpImage))
							{
								Question.HasHelp = true;
							}
						}
						if(objReader["HelpDescription"] != System.DBNull.Value)
						{
							answer.HelpDescription = 
								Translate(objReader["HelpDescription"].ToString(),TranslationTables.LayoutAnswers,answer.ID.ToString(),QuestionsAndAnswersXMLInfo.HelpDescription_ELEMENT_NAME,EnableTranslator,Translator).Trim();
						}
						object oBackendName = objReader["BackendName"];
						// As in window answers, a null BackendName falls back to the untranslated
						// display name.
						answer.BackendName = (oBackendName != DBNull.Value) ? oBackendName.ToString() : displayName;
						if(objReader["FloatValue"] != DBNull.Value)
							answer.FloatValue = (float)Convert.ToDouble(objReader["FloatValue"]);

                        if (SchemaVersion >= DBSchemaVersions.GrilleQuestionMarketingText)
                        {
                            AddInfoLinks("LayoutAnswers", answer, objReader, TranslationTables.LayoutAnswers, 
                                answer.ID.ToString(), EnableTranslator, Translator);
                        }

						// A null StringValue is still passed through Translate. It is stored only
						// when the translated result is non-null.
						String StringValue = null;
						if(objReader["StringValue"] != DBNull.Value)
							StringValue = objReader["StringValue"].ToString();
						StringValue = Translate(StringValue, TranslationTables.LayoutAnswers,
							answer.ID.ToString(), QuestionsAndAnswersXMLInfo.StringValue_ELEMENT_NAME, 
							EnableTranslator, Translator);
						if (StringValue != null)
							answer.StringValue = StringValue;
						// Visible is converted through Int32, so 0 means hidden and any other
						// number means visible. The same value is recorded as DefaultVisible.
						bool Visible = Convert.ToBoolean(Convert.ToInt32(objReader["Visible"]));
						answer.Visible = Visible;
						answer.DefaultVisible = Visible;

						if (HasAnswerHoverText(SchemaVersion))
						{
							if(objReader["Text"] != System.DBNull.Value)
							{
								answer.HoverText = Translate(objReader["Text"].ToString(),TranslationTables.LayoutAnswersHoverData,answer.ID.ToString(),"Text",EnableTranslator,Translator);
							}
						}

						// Every row becomes an answer in the returned list. An empty result gives
						// an empty list, not null.
						answerList.Add(answer);
					}
				}
			}

			return answerList;
		}
		#endregion GetLayoutQuestionAnswers

		#region Tree plugin
		// performs a security check to see if the tree node should be hidden
		private static void GetHiddenTreeInformation(string securityXML, out TreeTagList hiddenNodes, out HashSet<int> hiddenTreeIDs, out HashSet<string> hiddenTreeNames)
		{
			// All three outputs are always created, so callers get empty sets when the XML is
			// null, empty or lacks the expected elements. Tree names are compared
			// case-insensitively.
			hiddenNodes = new TreeTagList();
			hiddenTreeIDs = new HashSet<int>();
			hiddenTreeNames = new HashSet<string>(StringComparer.InvariantCultureIgnoreCase);

			if (!string.IsNullOrEmpty(securityXML))
			{
				XmlDocument doc = new XmlDocument();
				// With no resolver set, no external resources are fetched while loading the XML.
				doc.XmlResolver = null;
				doc.LoadXml(securityXML);

				// Only a Configurators element directly under the root is searched.
				XmlNode securityNode = doc.DocumentElement.SelectSingleNode("Configurators");

				if (securityNode != null)
				{
					foreach (XmlNode configuratorNode in securityNode.ChildNodes)
					{
						// The first attribute's value, whatever its name, must equal ParadigmPlus
						// exactly, case included.
						if (GetAttrValue(configuratorNode, 0) == "ParadigmPlus")
						{
							XmlNode treeNode = configuratorNode.SelectSingleNode("Tree");

							if (treeNode != null)
							{
								XmlNode node = null;

								// Under Tree, a TreeTags child holds the hidden tags, and every
								// other child adds its first attribute value as a hidden tree
								// name. If there are several TreeTags children, the last one is
								// used.
								foreach (XmlNode child in treeNode.ChildNodes)
								{
									if (child.Name == "TreeTags")
									{
										node = child;
									}
									else
									{
										hiddenTreeNames.Add(GetAttrValue(child, 0));
									}
								}

								if (node != null)
								{
									foreach (XmlNode tagNode in node.ChildNodes)
									{
										TreeTag tag = new TreeTag();
										// Each tag element must have Name and Value children. If
										// either is missing, SelectSingleNode returns null and
										// reading InnerText throws.
										tag.Name = tagNode.SelectSingleNode("Name").InnerText;
										tag.Value = tagNode.SelectSingleNode("Value").InnerText;

										hiddenNodes.Add(tag);
									}
								}
							}

							// Under TreeID, each child's first attribute is parsed as an integer
							// ID. Values that are not numeric are skipped.
							treeNode = configuratorNode.SelectSingleNode("TreeID");

							if (treeNode != null)
							{
								foreach (XmlNode child in treeNode.ChildNodes)
								{
									try
									{
										int action;
										if (int.TryParse(GetAttrValue(child, 0), out action))
											hiddenTreeIDs.Add(action);
									}
									catch { }
								}
							}
						}
					}
				}
			}
		}

		/// <summary>
		/// Parses the serialized tag string and returns true as soon as any of its tags equals a
		/// hidden tag on both Name and Value. The comparison is case-sensitive. An empty hidden
		/// list or an empty tag string gives false.
		/// </summary>
		private static bool HideThisTagNode(TreeTagList alHiddenTags, string treeTag)
		{
			bool hideThisTag = false;

			TreeTagList alTreeTag = new TreeTagList();
			alTreeTag.LoadSerialization(treeTag);


			foreach (TreeTag checkingTag in alHiddenTags)
			{
				foreach (TreeTag removingTag in alTreeTag)
				{
					if (removingTag.Name == checkingTag.Name && removingTag.Value == checkingTag.Value)
					{
						hideThisTag = true;
						break;
					}
				}
				// The inner break leaves only the inner loop, so this check stops the outer loop
				// at the first match.
				if (hideThisTag)
					break;
			}

			return hideThisTag;
		}

		/// <summary>
		/// Selects an attribute by its position, not by its name, so the attribute order in the XML
		/// matters to every caller above.
		/// </summary>
		private static string GetAttrValue(XmlNode node, int Count)
		{
			XmlNamedNodeMap nodeMap = node.Attributes;

			// Attributes is null only for non-element nodes. An element with too few attributes
			// also returns an empty string.
			if (nodeMap != null && nodeMap.Count > Count)
				return nodeMap.Item(Count).Value;
			else
				return "";
		}

		/// <summary>
		/// Sorts each level of children in place with the comparer, then recurses depth-first. A
		/// node with null Children is treated as a leaf.
		/// </summary>
		private static void SortTreeChildren(NormalTreeNode TreeNode, TreeNodeComparer TreeNodeComparer)
		{
			if (TreeNode.Children != null)
			{
				TreeNode.Children.Sort(TreeNodeComparer);
				foreach (NormalTreeNode childTreeNode in TreeNode.Children)
				{
					//Sort child's children
					SortTreeChildren(childTreeNode, TreeNodeComparer);
				}

			}
		}

		/// <summary>
		/// Removes the node's ID and every descendant's ID from the lookup. Removing an ID that is
		/// not present does nothing. The Children lists themselves are left unchanged.
		/// </summary>
		private static void RemoveTreeNodeAndChildren(NormalTreeNode TreeNode, Dictionary<int, TreeNodeWithParent> AllTreeNodes)
		{
			AllTreeNodes.Remove(TreeNode.ID);
			if (TreeNode.Children != null)
			{
				foreach (NormalTreeNode childTreeNode in TreeNode.Children)
				{
					RemoveTreeNodeAndChildren(childTreeNode, AllTreeNodes);
				}
			}
		}
		#endregion

		/// <summary>
		/// Routes to the group or window overload by runtime type. Any other object, or null, is
		/// ignored.
		/// </summary>
		internal static void ApplyWindowAndGrillePreference(clsPreferencesList preferences,
			object windowOrWindowGroup, ref int WindowPrefsUsed, ref int GrillePrefsUsed,
			ManufacturerMeasurementTypes UserType, int GrilleQuestionGroupOrder, bool IsRemote, bool setPreferenceForStacking)
		{
			if (windowOrWindowGroup is AWindow)
			{
				ApplyWindowAndGrillePreference(preferences, windowOrWindowGroup as AWindow, ref WindowPrefsUsed,
					ref GrillePrefsUsed, UserType, GrilleQuestionGroupOrder, IsRemote, setPreferenceForStacking);
			}
			else if (windowOrWindowGroup is AWindowGroup)
			{
				ApplyWindowAndGrillePreference(preferences, windowOrWindowGroup as AWindowGroup, ref WindowPrefsUsed,
					ref GrillePrefsUsed, UserType, GrilleQuestionGroupOrder, IsRemote, setPreferenceForStacking);
			}
		}

		/// <summary>
		/// Applies WindowSet Dimension preferences in two places: first to the group's own
		/// dimensions, then to each window set's dimensions. Each window is then redrawn and given
		/// its question and grille preferences. A dimension matches a preference when it is visible
		/// and their names agree after trimming and upper-casing.
		/// </summary>
		internal static void ApplyWindowAndGrillePreference(clsPreferencesList preferences, AWindowGroup windowGroup,
			ref int WindowPrefsUsed, ref int GrillePrefsUsed, ManufacturerMeasurementTypes UserType,
			int GrilleQuestionGroupOrder, bool IsRemote, bool setPreferenceForStacking)
		{
			clsPreferencesList windowSetPreferences = preferences.GetByHeaderName("WindowSet Dimension");
			if (windowSetPreferences != null)
			{
				Answer PreferredAnswer = null;
				string PreferredStringValue = null;
				float PreferredFloatValue = 0;

				foreach (Dimension objLayoutQuestion in windowGroup.Dimensions)
				{
					foreach (clsPreferences curPreference in windowSetPreferences)
					{
						if (objLayoutQuestion.Visible && objLayoutQuestion.DisplayName.Trim().ToUpper() == curPreference.Name.Trim().ToUpper())
						{
							// There is no break after a match, so every matching preference is
							// applied in turn and the last one that resolves decides the final
							// answer.
							objLayoutQuestion.PreferredAnswer = curPreference.AnswerName;
							objLayoutQuestion.PreferredAnswerValue = curPreference.AnswerValue;
							bool prefExists = objLayoutQuestion.GetPreferredAnswer(out PreferredAnswer, out PreferredStringValue, out PreferredFloatValue);
							if (prefExists)
							{
								switch (objLayoutQuestion.QuestionType)
								{
									case QuestionTypes.FreeNumeric:
									case QuestionTypes.MultiChoiceNumeric:
										// Numeric and numeric-list dimensions take the float
										// value; choice dimensions take the answer object. Any
										// other type still gets AnsweredBy set, but no change is
										// tracked and no count is added.
										windowGroup.TrackDimensionChange(objLayoutQuestion, PreferredFloatValue, AnsweredBy.Preferences);
										WindowPrefsUsed++;
										break;

									case QuestionTypes.MultiChoiceText:
									case QuestionTypes.OptionBox:
										windowGroup.TrackDimensionChange(objLayoutQuestion, PreferredAnswer, AnsweredBy.Preferences);
										WindowPrefsUsed++;
										break;
								} // end switch
								// AnsweredBy is set whenever a preference resolves, even for
								// dimension types the switch does not handle.
								objLayoutQuestion.AnsweredBy = AnsweredBy.Preferences;
							}
						} // end if
					} // end foreach
				} // end foreach
			} // end if

			Answer SetPreferredAnswer = null;
			string SetPreferredStringValue = null;
			float SetPreferredFloatValue = 0;

			foreach (AWindowset objWindowSet in windowGroup.WindowSets)
			{
				// When there are no WindowSet Dimension preferences, the dimension step is
				// skipped, but the windows below are still redrawn and processed.
				if (windowSetPreferences != null)
				{
					foreach (Dimension objLayoutQuestion in objWindowSet.Dimensions)
					{
						foreach (clsPreferences curPreference in windowSetPreferences)
						{
							if (objLayoutQuestion.Visible && objLayoutQuestion.DisplayName.Trim().ToUpper() == curPreference.Name.Trim().ToUpper())
							{
								objLayoutQuestion.PreferredAnswer = curPreference.AnswerName;
								objLayoutQuestion.PreferredAnswerValue = curPreference.AnswerValue;
								bool prefExists = objLayoutQuestion.GetPreferredAnswer(out SetPreferredAnswer, out SetPreferredStringValue, out SetPreferredFloatValue);
								if (prefExists)
								{
									switch (objLayoutQuestion.QuestionType)
									{
										case QuestionTypes.FreeNumeric:
										case QuestionTypes.MultiChoiceNumeric:
											objWindowSet.TrackDimensionChange(objLayoutQuestion, SetPreferredFloatValue, AnsweredBy.Preferences);
											WindowPrefsUsed++;
											break;

										case QuestionTypes.MultiChoiceText:
										case QuestionTypes.OptionBox:
											objWindowSet.TrackDimensionChange(objLayoutQuestion, SetPreferredAnswer, AnsweredBy.Preferences);
											WindowPrefsUsed++;
											break;
									} // end switch
									objLayoutQuestion.AnsweredBy = AnsweredBy.Preferences;
								}
							} // end if
						} // end foreach
					} // end foreach
				} // end if

				foreach (AWindow objWindowLoop in objWindowSet.Windows)
				{
					// Each window is redrawn before its preferences are applied.
					objWindowLoop.DrawMe();
					ApplyWindowAndGrillePreference(preferences, objWindowLoop, ref WindowPrefsUsed, ref GrillePrefsUsed,
						UserType, GrilleQuestionGroupOrder, IsRemote, setPreferenceForStacking);
				} // end foreach
			} // end foreach
		}

		internal static void ApplyWindowAndGrillePreference(clsPreferencesList preferences, AWindow oWindow, ref int WindowPrefsUsed, ref int GrillePrefsUsed, ManufacturerMeasurementTypes UserType, int GrilleQuestionGroupOrder, bool IsRemote, bool setPreferenceForStacking)
        {
			// An order of 0 means no grille group. With int.MaxValue, the first pass covers every
			// group order and the second pass covers none. With 5, for example, pass one takes
			// orders below 5, the grille step follows, and pass two takes orders above 5. A group
			// with order exactly 5 is excluded from both passes.
			if (GrilleQuestionGroupOrder == 0)
				GrilleQuestionGroupOrder = int.MaxValue;

			ApplyPreferencesHelper(preferences, oWindow, ref WindowPrefsUsed, int.MinValue, GrilleQuestionGroupOrder, setPreferenceForStacking);
			ApplyGrillePreferences(preferences, oWindow, ref GrillePrefsUsed, IsRemote, UserType);
			ApplyPreferencesHelper(preferences, oWindow, ref WindowPrefsUsed, GrilleQuestionGroupOrder, int.MaxValue, setPreferenceForStacking);
		}

		/// <summary>
		/// Applies preferences to every question whose group order lies strictly between the two
		/// bounds, then repeats for each sub-unit with the same bounds. Matching requires the
		/// window to have a parent window set, because the preference's group name is checked
		/// against that set.
		/// </summary>
		private static void ApplyPreferencesHelper(clsPreferencesList preferences, AWindow window, ref int WindowPrefsUsed, int iGreaterThanValue, int iLessThanValue, bool setPreferenceForStacking)
		{
			// An empty but non-null list, together with the stacking flag, falls back to the
			// quote's configurator preferences. A null list applies nothing, but the recursion
			// into sub-units still happens.
			if (preferences != null && preferences.Count == 0)
			{
				if (setPreferenceForStacking)
				{
					if (window.ParentWindowset != null && window.ParentWindowset.ParentWindowGroup != null)
					{
						clsQuotation objQuotation = window.ParentWindowset.ParentWindowGroup.Quote;
						if (objQuotation != null)
						{
							preferences = objQuotation.ConfiguratorPreferences;
						}
					}
				}
			}

			if (preferences != null && preferences.Count > 0)
			{
				if (window.ParentWindowset != null)
				{
					Answer PreferredAnswer = null;
					string PreferredStringValue = null;
					float PreferredFloatValue = 0;

					foreach (QuestionGroup curQGroup in window.QuestionGroups)
					{
						if (curQGroup.GroupOrder > iGreaterThanValue && curQGroup.GroupOrder < iLessThanValue)
						{
							foreach (Question objQuestion in curQGroup.Questions)
							{
								foreach (clsPreferences curPreference in preferences)
								{
									if (
										curPreference.GroupNameMatches(window.ParentWindowset.GroupName)
										&& objQuestion.DisplayName.Trim().ToUpper() == curPreference.Name.Trim().ToUpper()
										)
									{
										objQuestion.PreferredAnswer = curPreference.AnswerName;
										objQuestion.PreferredAnswerValue = curPreference.AnswerValue;
										bool prefExists = objQuestion.GetPreferredAnswer(out PreferredAnswer, out PreferredStringValue, out PreferredFloatValue);
										// If the preference does not resolve to an answer, the
										// search stops for this question, and later preferences
										// with the same name are not tried.
										if (!prefExists)
										{
											break;
										}
										switch (objQuestion.QuestionType)
										{
											case QuestionTypes.FreeNumeric:
												window.TrackQuestionChange(objQuestion, PreferredFloatValue, AnsweredBy.Preferences);
												WindowPrefsUsed++;
												break;
											case QuestionTypes.MultiChoiceNumeric:
												// Numeric-list questions are given the string value,
												// while FreeNumeric questions are given the float value.
												window.TrackQuestionChange(objQuestion, PreferredStringValue, AnsweredBy.Preferences);
												WindowPrefsUsed++;
												break;
											case QuestionTypes.MultiChoiceText:
											case QuestionTypes.OptionBox:
												window.TrackQuestionChange(objQuestion, PreferredAnswer, AnsweredBy.Preferences);
												WindowPrefsUsed++;
												break;
										} // end switch
										objQuestion.AnsweredBy = AnsweredBy.Preferences;
										// Only the first matching preference is applied to each
										// question, unlike the dimension loops above.
										break;
									} // end if
								} // end foreach
							} // end foreach
						}
					} // end foreach
				} // end if
			} // end if

			// Sub-units receive the possibly replaced preference list, so they use the same
			// fallback as their parent.
			foreach (AWindow objSubUnit in window.SubUnits)
			{
				ApplyPreferencesHelper(preferences, objSubUnit, ref WindowPrefsUsed, iGreaterThanValue, iLessThanValue, setPreferenceForStacking);
			}
		}
	}
}
