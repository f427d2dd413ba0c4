/*
 * Overrides a remote data-access class with SQL Server reads and saves for dealer vendors, project
 * configuration questions, sales reps, pay terms, remoting log details, PKTest groups and PKTest
 * templates. Each method passes a lambda to ExecuteFunction or ExecuteAction. That helper supplies
 * an open connection, and for the save methods also a transaction. Readers take columns by ordinal
 * position, so each procedure's column order is part of the contract. The template save writes the
 * template row first, then uses the ID it gets back to reconcile the template's conformance-rule
 * links in the same transaction.
 */
using ZALDETIA.User;
using System;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.DealerVendor;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;
using System.Data.SqlClient ;
using System.Collections.Generic;
using System.Data ;
using System.Linq;
using WELLERIA = WeltaRia.WebCommon;
using System.Data.OleDb;
using System.Runtime.Caching;

namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
    {
        #region GetDealerVendorList
        /// <summary>
        /// Runs GetDealerVendors and maps one definition per row. Columns 0 and 1 are read with
        /// typed getters, which throw on NULL. Columns 2 to 5 are optional, and a DBNull leaves
        /// that property at its default.
        /// </summary>
        protected override DealerVendorDefinitionList GetDealerVendorList(SettingParameters mySP)
        {
            return ExecuteFunction<DealerVendorDefinitionList>((conn) =>
            {
                DealerVendorDefinitionList oDten = new DealerVendorDefinitionList();
                using (SqlCommand myDealerVendorEntriesCommmand = new SqlCommand("GetDealerVendors", conn))
                {
                    myDealerVendorEntriesCommmand.CommandType = CommandType.StoredProcedure;
                    using (SqlDataReader myDataReader = myDealerVendorEntriesCommmand.ExecuteReader())
                    {
                        while (myDataReader.Read())
                        {
                            DealerVendorDefinition oDef = new DealerVendorDefinition();
                            oDef.ID = myDataReader.GetInt32(0);
                            oDef.Name = myDataReader.GetString(1);
                            if (!myDataReader.IsDBNull(2))
                            {
                                // Convert.ToInt16 accepts any numeric column type before the enum
                                // cast, as long as the value fits in Int16.
                                oDef.Status = (DealerVendorStatus)(Convert.ToInt16(myDataReader[2]));
                            }
                            if (!myDataReader.IsDBNull(3))
                            {
                                oDef.Type = (DealerVendorType)(Convert.ToInt16(myDataReader[3]));
                            }
                            if (!myDataReader.IsDBNull(4))
                            {
                                // The direct cast requires column 4 to be a binary column.
                                oDef.IconComp = (byte[])(myDataReader[4]);
                            }
                            if (!myDataReader.IsDBNull(5))
                            {
                                oDef.LoginRemotely = Convert.ToBoolean(myDataReader[5]);
                            }
                            oDten.Add(oDef);
                        }
                    }
                }
                return oDten;
            }
            ); 
        }
        #endregion

        #region GetProjectConfigQuestions
        /// <summary>
        /// Loads all questions first, then all answers, and attaches each answer to its question.
        /// The first reader is disposed before the second command runs. Without that, the second
        /// command could not execute on the same connection while a reader is still open.
        /// </summary>
        protected override ProjectConfigQuestionList GetProjectConfigQuestions(SettingParameters mySP)
        {
            return ExecuteFunction<ProjectConfigQuestionList>((conn) =>
            {
                ProjectConfigQuestionList result = new ProjectConfigQuestionList();
                using (SqlDataReader myDataReader = new SqlCommand("LoadProjectConfigQuestions", conn) { CommandType = CommandType.StoredProcedure, CommandTimeout = CommandTimeOut }.ExecuteReader())
                {
                    int fieldOrdering;
                    while (myDataReader.Read())
                    {
                        // The counter resets for each row, and every pre-increment moves to the
                        // next column. The order is ID 0, DisplayOrder 1, Display 2, ReadOnly 3,
                        // QuestionType 4, BusinessSegment 5, Required 6 and Deleted 7.
                        fieldOrdering = 0; 

                        ProjectConfigQuestion question = new ProjectConfigQuestion();
                        if (myDataReader[fieldOrdering] != DBNull.Value)
                            question.ID = myDataReader.GetInt32(fieldOrdering);
                        if (myDataReader[++fieldOrdering] != DBNull.Value)
                            question.DisplayOrder = myDataReader.GetInt32(fieldOrdering);
                        if (myDataReader[++fieldOrdering] != DBNull.Value)
                            question.Display = myDataReader.GetString(fieldOrdering);
                        if (myDataReader[++fieldOrdering] != DBNull.Value)
                            question.ReadOnly = myDataReader.GetBoolean(fieldOrdering);
                        if (myDataReader[++fieldOrdering] != DBNull.Value)
                            question.QuestionType = (ProjectQuestionType)myDataReader.GetByte(fieldOrdering);
                        if (myDataReader[++fieldOrdering] != DBNull.Value)
                            question.BusinessSegment = myDataReader.GetInt32(fieldOrdering);
                        if (myDataReader[++fieldOrdering] != DBNull.Value)
                            question.Required = myDataReader.GetBoolean(fieldOrdering);
                        if (myDataReader[++fieldOrdering] != DBNull.Value)
                            question.Deleted = myDataReader.GetBoolean(fieldOrdering);

                        result.Add(question);
                    }
                }

                using (SqlDataReader myDataReader = new SqlCommand("LoadProjectConfigAnswers", conn) { CommandType = CommandType.StoredProcedure, CommandTimeout = CommandTimeOut }.ExecuteReader())
                {
                    while (myDataReader.Read())
                    {
                        bool questionFound=false;
                        ProjectConfigQuestion questionToAddto = null;
                        // Answer columns are QuestionID 0, AnswerID 1, AnswerValue 2 and Deleted
                        // 3. A NULL QuestionID leaves it at 0, so that answer only matches a
                        // question whose ID is 0.
                        int fieldOrdering = 0;
                        ProjectConfigAnswer answer = new ProjectConfigAnswer();
                        if (myDataReader[fieldOrdering] != DBNull.Value)
                            answer.QuestionID = myDataReader.GetInt32(fieldOrdering);
                        if (myDataReader[++fieldOrdering] != DBNull.Value)
                            answer.AnswerID = myDataReader.GetInt32(fieldOrdering);
                        if (myDataReader[++fieldOrdering] != DBNull.Value)
                            answer.AnswerValue = myDataReader.GetString(fieldOrdering);
                        if (myDataReader[++fieldOrdering] != DBNull.Value)
                            answer.Deleted = myDataReader.GetBoolean(fieldOrdering);

                        // Does a linear search for the first question with a matching ID, so the
                        // cost grows with questions times answers.
                        foreach (ProjectConfigQuestion question in result)
                        {
                            if (question.ID == answer.QuestionID)
                            {
                                questionFound = true;
                                questionToAddto = question;
                                break;
                            }
                        }
                        // An answer is dropped if no question matches it, or if its question is of
                        // Text type. For example, an answer for question 7 is discarded when
                        // question 7 is Text. questionFound also guards against questionToAddto
                        // being null.
                        if (questionFound && questionToAddto.QuestionType != ProjectQuestionType.Text)
                        {
                            questionToAddto.AvailableAnswers.Add(answer);
                        }
                    }
                }
                return result;
            }
            );
        }
        #endregion

        #region GetSalesReps

        /// <summary>
        /// SalesRep.GetSalesReps loads the reps on the supplied connection. Each rep is mapped to a
        /// GUID/name pair, SalesRepID to ID and RepName to Name, keeping the list's order.
        /// </summary>
        protected override ZALDETIA.CommonLibrary.NameValue.GuidNameList GetSalesReps(SettingParameters mySP)
        {
            return ExecuteFunction<ZALDETIA.CommonLibrary.NameValue.GuidNameList>((conn) =>
            {
                List<SalesRep> sList = SalesRep.GetSalesReps(conn);
                return new NameValue.GuidNameList(sList.ConvertAll(s => new NameValue.NameGUID {  ID = s.SalesRepID, Name = s.RepName}));
            }
            );
        }
        #endregion

        #region GetPayTermsCodes

        protected override NameValue.GuidNameList GetPayTermsCodes(SettingParameters mySP)
        {
            return ExecuteFunction<NameValue.GuidNameList>((conn) =>
            {
                List<PayTerms> sList = ZALDETIA.CommonLibrary.PayTerms.GetPayTerms(conn);
                // Only pay terms flagged IsClientAssociated are kept. Each one maps PayTermsID to
                // ID and PayTermsCode to Name.
                return new NameValue.GuidNameList(sList.Where(x=>x.IsClientAssociated).ToList().ConvertAll(x => new NameValue.NameGUID() { ID = x.PayTermsID, Name = x.PayTermsCode }));
            });
        }
        #endregion

        #region ProcessBaseRemoteMsgLogDetailDisplay - This method is called from Base Remote Access
        protected override BaseRemotingMessageLogDetailDisplayList ProcessBaseRemoteMsgLogDetailDisplay(SettingParameters mySP, int ID)
        {
            return ExecuteFunction<BaseRemotingMessageLogDetailDisplayList>((conn) =>
                {
                    BaseRemotingMessageLogDetailDisplayList result = new BaseRemotingMessageLogDetailDisplayList();
                using (SqlCommand myDetailCommand = new SqlCommand("GetRemotingMessageLogDetailForDisplay", conn))
                    {
                        myDetailCommand.CommandType = CommandType.StoredProcedure;
                    myDetailCommand.Parameters.AddWithValue("@RemoteSQLAccessFunctionAuditID", ID);
                        using (SqlDataReader myDataReader = myDetailCommand.ExecuteReader())
                        {
                        BaseRemotingMessageLogDetailDisplay entry;
                            while (myDataReader.Read())
                            {
                                entry = new BaseRemotingMessageLogDetailDisplay();
                                entry.RemotingMessageLogType = (RemotingMessageLogTypes)(Convert.ToInt16(myDataReader[0]));
                                if (!myDataReader.IsDBNull(1))
                                {
                                    entry.EntryTime = (DateTime)(myDataReader.GetDateTime(1));
                                }
                                if (!myDataReader.IsDBNull(2))
                                {
                                    // Column 2 holds a binary blob, which is loaded into the
                                    // entry's DetailData through its own binary deserialization.
                                    entry.DetailData.LoadBinarySerialization((byte[])(myDataReader[2]));
                                }
                            result.Add(entry);
                            }
                        }
                    }
                return result;
                }
            );
        }

        #endregion

        #region  Save PKTestGroup
        /// <summary>
        /// Upserts one PKTestGroup row through a data adapter. The SELECT by ID returns either the
        /// row to update or nothing, in which case a new row is inserted. The method returns the
        /// existing ID after an update, or the identity read back after an insert.
        /// </summary>
        protected override int SavePKTestGroupData(SettingParameters mySP, PKTestGroup Group)
        {
            return ExecuteFunction<int>((conn, trans) =>
                {
                int currentID = 0;


                String cmdString = "SELECT PKTestGroup.* FROM PKTestGroup where PKTestGroupID = @PKTestGroupID";
                using (SqlCommand cmd = new SqlCommand(cmdString, conn, trans))
                {
                    cmd.CommandType = CommandType.Text;
                    cmd.CommandTimeout = CommandTimeOut;
                    cmd.Parameters.AddWithValue("@PKTestGroupID", Group.PKTestGroupID);
                    SqlDataAdapter mySqlDataAdapter = new SqlDataAdapter(cmd);
                    // The command builder generates the INSERT and UPDATE statements from this
                    // SELECT, which needs key information from the table.
                    SqlCommandBuilder mySqlCommandBuilder = new SqlCommandBuilder(mySqlDataAdapter);
                    // Set before Fill, so the primary key schema is loaded along with the data for
                    // the builder and row tracking.
                    mySqlDataAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;

                    DataSet dsData = new DataSet();
                    mySqlDataAdapter.Fill(dsData, "PKTestGroup");


                    DataRow myDataRow;
                    bool bUpdate;
                    if (dsData.Tables[0].Rows.Count > 0)
                    {
                        myDataRow = dsData.Tables[0].Rows[0];
                        bUpdate = true;
                    }
                    else
                    {
                        myDataRow = dsData.Tables[0].NewRow();
                        bUpdate = false;
                    }

                    // PKTestGroupID is never assigned here. For an insert, the new ID comes from
                    // GetIdentity after Update.
                    myDataRow["ConfiguratorType"] = Convert.ToInt32(Group.ConfiguratorType);
                    myDataRow["Name"] = Group.Name;
                    myDataRow["ClientID"] = Group.ClientID;
                    myDataRow["Manufacturer"] = Group.Manufacturer;
                    myDataRow["BusinessSegmentID"] = Group.BusinessSegmentID;
                    // A null or empty MarketSegmentID leaves the column untouched. On update it
                    // keeps its stored value; on insert it keeps the new row's default.
                    if (!String.IsNullOrEmpty(Group.MarketSegmentID))
                    {
                        myDataRow["MarketSegmentID"] = Group.MarketSegmentID;
                    }

                    myDataRow["ConfiguratorClass"] = Convert.ToInt32(Group.ConfiguratorClass);
                    // NONE is stored as NULL rather than as its numeric value, and every other
                    // type is stored as a byte.
                    if (Group.PKTestGroupType == PKTestGroupTypes.NONE)
                    {
                        myDataRow["PKTestGroupType"] = DBNull.Value;
                    }
                    else
                    {
                        myDataRow["PKTestGroupType"] = (Byte)Group.PKTestGroupType;
                    }

                    // A new row only becomes Added, and gets inserted by Update, once it is added
                    // to the table. An existing row is already tracked as Modified.
                    if (!bUpdate)
                    {
                        dsData.Tables[0].Rows.Add(myDataRow);
                    }
                    mySqlDataAdapter.Update(dsData, "PKTestGroup");
                    if (bUpdate)
                    {
                        currentID = Group.PKTestGroupID;
                    }
                    else
                    {
                        // Must run after Update and on the same connection and transaction, so it
                        // reads the identity created by this insert.
                        currentID = GetIdentity(conn, trans);
                    }
                }
                return currentID;
            }
            );
        }
        #endregion 

        #region Save PKTestTemplate
        /// <summary>
        /// Saves the template through a stored procedure, then syncs the link table between the
        /// template and its conformance rules. bNew is captured before template.ID is overwritten
        /// below.
        /// </summary>
        protected override void SavePKTestTemplateData(SettingParameters mySP, PKTestTemplate template)
        {
            ExecuteAction((conn, trans) =>
            {
                int id = -1;
                bool bNew = (template.ID==-1);
                using (SqlCommand myCommand = new SqlCommand("dbo.SavePKTestTemplate", conn, trans))
                {
                    myCommand.CommandType = CommandType.StoredProcedure;
                    // template.EmailReport is dereferenced for its ID, so a template without a
                    // report cannot be saved here.
                    myCommand.Parameters.AddRange(new SqlParameter[]
                            {
                                new SqlParameter("@ID", template.ID),
                                new SqlParameter("@Name", template.Name),
                                new SqlParameter("@RunAsUser", template.RunAsUser),
                                new SqlParameter("@FromEmailAddress", template.EmailFromAddress),
                                new SqlParameter("@EmailSubject", template.EmailSubject),
                                new SqlParameter("@ToEmailAddress", template.EmailToAddress),
                                new SqlParameter("@TemplateType", (Byte)template.Type),
                                new SqlParameter("@Active", template.Active),
                                new SqlParameter("@ReportID", template.EmailReport.ID),
                                new SqlParameter("@BrandID", template.BrandID)
                            });
                    SqlParameter outID = new SqlParameter("@OutID", SqlDbType.Int);
                    outID.Direction = ParameterDirection.Output;
                    myCommand.Parameters.Add(outID);

                    myCommand.ExecuteNonQuery();

                    // If the procedure leaves @OutID NULL, id stays -1, and template.ID becomes -1
                    // for the link queries that follow.
                    if (myCommand.Parameters["@OutID"].Value != DBNull.Value)
                        id = (int)myCommand.Parameters["@OutID"].Value;
                }
                // The rule statements below use this ID, so a new template's links point to the ID
                // the procedure just created.
                template.ID = id;
                // Save applied conformance rules
                Dictionary<int?, PKConformanceRules.PKConformanceRule> AppliedConformanceRuleToSave = new Dictionary<int?, PKConformanceRules.PKConformanceRule>();
                // Keyed by rule ID. Add throws if two rules share an ID or an ID is null, which
                // also keeps null keys out of the int loop below.
                foreach (PKConformanceRules.PKConformanceRule rule in template.DatabaseConformanceRules)
                {
                    AppliedConformanceRuleToSave.Add(rule.ID, rule);
                }
                List<int?> AppliedConformanceRuleToDelete = new List<int?>();

                
                DataSet myUpdateData = new DataSet();

                string SQLString = "Select * from PKAutomationTemplateConformanceRules where PKAutomationTemplateID = @PKAutomationTemplateID";
                SqlCommand mySelectCommand = new SqlCommand(SQLString, conn, trans);
                mySelectCommand.Parameters.AddWithValue("@PKAutomationTemplateID", template.ID);
                SqlDataAdapter myAutomationTemplateConformanceRulesAdapter = new SqlDataAdapter(mySelectCommand);
                
                using (myAutomationTemplateConformanceRulesAdapter)
                {
                    // The builder only supplies commands the adapter lacks. The insert uses the
                    // stored procedure set below, and only Added rows are created here, so nothing
                    // else is sent.
                    SqlCommandBuilder myCommandBuilder = new SqlCommandBuilder(myAutomationTemplateConformanceRulesAdapter);
                    myAutomationTemplateConformanceRulesAdapter.Fill(myUpdateData, "PKAutomationTemplateConformanceRules");

                    // A batch size of 0 lets the adapter send as many inserts per batch as the
                    // server accepts. Batching also requires UpdatedRowSource None, which is set
                    // on the insert command below.
                    myAutomationTemplateConformanceRulesAdapter.UpdateBatchSize = 0;

                    // Create a command for inserting the rule
                    myAutomationTemplateConformanceRulesAdapter.InsertCommand = new SqlCommand("dbo.SavePKTestTemplateConformanceRules", conn, trans);
                    myAutomationTemplateConformanceRulesAdapter.InsertCommand.CommandType = CommandType.StoredProcedure;
                    myAutomationTemplateConformanceRulesAdapter.InsertCommand.UpdatedRowSource = UpdateRowSource.None;
                    // Each parameter takes its value from the named column of every Added row when
                    // Update runs.
                    myAutomationTemplateConformanceRulesAdapter.InsertCommand.Parameters.AddRange(new SqlParameter[]
                        {
                            // Note - we are saying that the value for ID will be found in this column of the DataTable
                            new SqlParameter("@PKAutomationTemplateID", SqlDbType.Int, 32, "PKAutomationTemplateID"), 
                            new SqlParameter("@ConformanceRuleID", SqlDbType.Int, 32, "ConformanceRuleID")
                        });


                    // A new template skips reconciliation, so every wanted rule is inserted.
                    // Otherwise each stored link that is still wanted is removed from the save
                    // set, and the others are queued for deletion. For example, stored {1,2} and
                    // wanted {2,3} means 3 is inserted, 1 is deleted and 2 is left alone.
                    if (!bNew & myUpdateData.Tables[0].Rows.Count > 0)
                    {
                        foreach (DataRow dr in myUpdateData.Tables[0].Rows)
                        {
                            // The cast requires ConformanceRuleID to be a non-NULL integer in
                            // every stored row.
                            int? appliedConformanceRuleID = (int?)dr["ConformanceRuleID"];
                            if (AppliedConformanceRuleToSave.ContainsKey(appliedConformanceRuleID))
                            {
                                AppliedConformanceRuleToSave.Remove(appliedConformanceRuleID);
                            }
                            else
                            {
                                AppliedConformanceRuleToDelete.Add(appliedConformanceRuleID);
                            }
                        }
                    }

                    // Only rules not already linked are still in the dictionary here, and each
                    // gets a new Added row.
                    foreach (int ruleID in AppliedConformanceRuleToSave.Keys)
                    {
                        DataRow dr = myUpdateData.Tables[0].NewRow();
                        dr["PKAutomationTemplateID"] = template.ID;
                        dr["ConformanceRuleID"] = ruleID;
                        myUpdateData.Tables[0].Rows.Add(dr);
                    }

                    // Sends only the Added rows, through the stored procedure. The loaded rows are
                    // unchanged and produce no commands.
                    myAutomationTemplateConformanceRulesAdapter.Update(myUpdateData, "PKAutomationTemplateConformanceRules");
                }

                // Deletions run as a separate statement after the inserts, in the same
                // transaction.
                if (AppliedConformanceRuleToDelete.Count > 0)
                {
                    // Builds a parameter list such as "(@Rule0, @Rule1)" for two IDs. Only
                    // parameter names are concatenated into the SQL; the IDs themselves are passed
                    // as values.
                    string likeString = "(";
                    int ruleIndex = 0;
                    foreach (int? id2 in AppliedConformanceRuleToDelete)
                    {
                        likeString += "@Rule" + ruleIndex.ToString() + ", ";
                        ruleIndex++;
                    }
                    if (likeString.EndsWith(", "))
                    {
                        // Strips the trailing ", " left after the last name.
                        likeString = likeString.TrimEnd(new char[] { ',', ' ' });
                    }
                    likeString += ")";
                    // Restricting the delete to this template's ID keeps links of other templates
                    // that use the same rule.
                    using (SqlCommand myCommand = new SqlCommand("Delete From PKAutomationTemplateConformanceRules where PKAutomationTemplateID = @ID and ConformanceRuleID in " + likeString, conn,trans))
                    {
                        myCommand.Parameters.AddWithValue("@ID", template.ID);
                        ruleIndex = 0;
                        // Parameters are added in the same order and with the same index numbering
                        // as the names in the list, so @RuleN binds to the Nth queued ID.
                        foreach (int? id2 in AppliedConformanceRuleToDelete)
                        {
                            myCommand.Parameters.AddWithValue("@Rule" + ruleIndex.ToString(), id2);
                            ruleIndex++;
                        }
                        myCommand.ExecuteNonQuery();
                    }
                }
            });

        }
        #endregion
    }
}
