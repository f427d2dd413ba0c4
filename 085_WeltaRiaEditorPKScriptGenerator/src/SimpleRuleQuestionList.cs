/*
 * Loads simple rule question rows into a dictionary keyed by their ID. The three public LoadFromDB
 * overloads only translate their arguments into a LoadSets choice, a price book and an optional ID
 * list, then call the private loader. That loader clears the list, builds one SELECT over
 * SimpleRuleQuestions with left joins to question, group, dimension, grille app and pattern
 * tables, picks a WHERE clause from the IDs or the set, and builds a SimpleRuleQuestion from each
 * row. When no WHERE clause applies, no query runs and the list ends up empty.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;

namespace WeltaRiaEditor.PKScriptGenerator
{
    /// <summary>
    /// Summary description for SimpleRuleQuestionList.
    /// </summary>
    public class SimpleRuleQuestionList : Dictionary<int, SimpleRuleQuestion>
    {
        #region CtorDecl

        /// <summary>
        /// Initializes a new instance of the <see cref="SimpleRuleQuestionList"/> class.
        /// </summary>
        public SimpleRuleQuestionList()
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="SimpleRuleQuestionList"/> class.
        /// </summary>
        /// <param name="Capacity">The capacity.</param>
        public SimpleRuleQuestionList(Int32 Capacity) : 
            base(Capacity)
        {
        }
        #endregion

        /// <summary>
        /// Selects the subset the private loader filters on; NotSet matches no case, so it only
        /// loads anything together with an explicit ID list.
        /// </summary>
        private enum LoadSets
        {
            NotSet = 0,
            SourceQuestions = 1,
            TargetQuestions = 2,
            LookupColumns = 3,
        }

        /// <summary>
        /// Shallow loads a SimpleRuleQuestions
        /// Use when more detailed info is not required
        /// </summary>
        public void LoadFromDB(string sPPlusConnection, SimpleRuleTypes Type, bool Target)
        {
            // Passes price book 0, so the pricing price-book filter never applies on this path.
            LoadSets oLoadSet;
            if (Target)
            { 
                oLoadSet = LoadSets.TargetQuestions;
            }
            else
            {
                oLoadSet = LoadSets.SourceQuestions;
            }

            this.LoadFromDB(sPPlusConnection, Type, oLoadSet, 0, null);
        }
        public void LoadFromDB(string sPPlusConnection, SimpleRuleTypes Type, int PriceBookID, bool Lookups)
        {
            // With Lookups false this loads source questions, narrowed by price book for pricing
            // rules; with Lookups true it loads lookup columns, which need a pricing type and a
            // nonzero price book to load anything.
            LoadSets oLoadSet;
            if (Lookups)
            {
                oLoadSet = LoadSets.LookupColumns;
            }
            else
            {
                oLoadSet = LoadSets.SourceQuestions;
            }

            this.LoadFromDB(sPPlusConnection, Type, oLoadSet, PriceBookID, null);
        }

        public void LoadFromDB(string sPPlusConnection, List<Int32> IDs)
        {
            // A null or empty list loads nothing, since NotSet produces no WHERE clause.
            this.LoadFromDB(sPPlusConnection, SimpleRuleTypes.NotSet, LoadSets.NotSet, 0, IDs);
        }

        private void LoadFromDB(string sPPlusConnection, SimpleRuleTypes Type, LoadSets WhichSet, int PriceBookID, List<Int32> IDs)
        {
            // Cleared before the query, so no entries from an earlier load remain.
            this.Clear();

            SqlConnection cn = new SqlConnection(sPPlusConnection);
            cn.Open();
            SqlDataReader dr = null;
            try
            {
                String sType = ((int)Type).ToString();
                String sSQL = "SELECT srq.ID, srq.AnswerBackendName, " +
                    "srq.AnswerValue, srq.GrilleAppID, srq.GrillePatternID, srq.DimensionID, " +
                    "srq.QuestionConditionType as QConditionType";

                // VisibilityCondition is selected only when DataAccess.DBSchema reports 38 or
                // more, so on lower schemas the reader has no such column.
                if ((int)DataAccess.DBSchema(sPPlusConnection) >= 38)
                {
                    sSQL += ", srq.VisibilityCondition";
                }

                // Each referenced table gives two IDs: the joined alias (QID, QGID and so on) is
                // NULL when the LEFT JOIN finds no matching row, while the Original alias keeps
                // the ID stored on the rule question.
                sSQL += ", ga.GAI as SourceGAI, gp.GPI as SourceGPI" +
                    ", q.QuestionID as QID, srq.QuestionID as OriginalQID, q.BackendName as QBack, q.DisplayName as QDisp, q.QuestionType as QType" +
                    ", qg.GroupID as QGID, srq.QuestionGroupID as OriginalQGID, qg.BackendName as QGBack, qg.GroupName as QGDisp" +
                    ", wq.QuestionID as WQID, srq.WrappingQuestionID as OriginalWQID, wq.BackendName as WQBack, wq.DisplayName as WQDisp, wq.QuestionType as WQType" +
                    ", wqg.GroupID as WQGID, srq.WrappingQuestionGroupID as OriginalWQGID, wqg.BackendName as WQGBack, wqg.GroupName as WQGDisp" +
                    ", gaq.QuestionID as GAQID, srq.GrilleAppQuestionID as OriginalGAQID, gaq.BackendName as GAQBack, gaq.DisplayName as GAQDisp, gaq.QuestionType as GAQType" +
                    ", wd.DimensionID as DID, srq.DimensionID as OriginalDID, wd.BackendName as DBack, wd.DisplayName as DDisp, wd.QuestionType as DType" +
                    " FROM SimpleRuleQuestions as srq" +
                    " LEFT JOIN Questions as q on q.QuestionID = srq.QuestionID" +
                    " LEFT JOIN QuestionGroups as qg on qg.GroupID = srq.QuestionGroupID" +
                    " LEFT JOIN WrappingQuestions as wq on wq.QuestionID = srq.WrappingQuestionID" +
                    " LEFT JOIN WrappingQuestionGroups as wqg on wqg.GroupID = srq.WrappingQuestionGroupID" +
                    " LEFT JOIN GrilleAppQuestion as gaq on gaq.QuestionID = srq.GrilleAppQuestionID" +
                    " LEFT JOIN WindowDimensions as wd on wd.DimensionID = srq.DimensionID" +
                    " LEFT JOIN GrilleApp as ga on ga.GAI = srq.GrilleAppID" +
                    " LEFT JOIN GrillePattern as gp on gp.GPI = srq.GrillePatternID";

                String sWHERE = null;

                // An ID list takes precedence over WhichSet; e.g. IDs 4, 9 and 12 give WHERE
                // srq.ID IN (4,9,12).
                if (IDs != null && IDs.Count > 0)
                {
                    sWHERE = " WHERE srq.ID IN (" + IDs[0].ToString();
                    for (int i = 1; i < IDs.Count; i++)
                    {
                        sWHERE += "," + IDs[i];
                    }
                    sWHERE += ")";
                }
                else 
                {
                    switch (WhichSet)
                    {
                        case LoadSets.SourceQuestions:
                            // Pricing rules with a nonzero price book take only source questions
                            // of rules joined to that price book; other types or price book 0 take
                            // all source questions of the type.
                            if (Type == SimpleRuleTypes.Pricing && PriceBookID != 0)
                            {
                                sWHERE = " WHERE srq.ID IN (SELECT sr.SourceQuestionID FROM SimpleRules sr INNER JOIN PricingRules pr ON sr.ID = pr.SimpleRuleID WHERE sr.Type = " + sType + " AND pr.PriceBookID = " + PriceBookID.ToString() + ")";
                            }
                            else
                            {
                                sWHERE = " WHERE srq.ID IN (SELECT SourceQuestionID FROM SimpleRules WHERE Type = " + sType + ")";
                            }
                            break;
                        case LoadSets.TargetQuestions:
                            sWHERE = " WHERE srq.ID IN (SELECT TargetQuestionID FROM SimpleRules WHERE Type = " + sType + ")";
                            break;
                        case LoadSets.LookupColumns:
                            // Lookup columns are filtered only by price book; for non-pricing
                            // types or price book 0, sWHERE stays null and nothing is loaded.
                            if (Type == SimpleRuleTypes.Pricing && PriceBookID != 0)
                            {
                                sWHERE = " WHERE srq.ID IN (SELECT SimpleRuleQuestionID FROM PricingLookupQuestions WHERE PriceBookID = " + PriceBookID.ToString() + ")";
                            }
                            break;
                    }
                }


                if (sWHERE != null)
                {
                    sSQL += sWHERE;
                    SqlCommand cmd = new SqlCommand(sSQL, cn);
                    dr = cmd.ExecuteReader();

                    while (dr.Read())
                    {
                        SimpleRuleQuestion rq = new SimpleRuleQuestion(dr);
                        if (rq != null)
                        {
                            // Keyed by the row's ID; a repeated ID would make Add throw.
                            this.Add((Int32)dr["ID"], rq);
                        }
                    }
                }

            }
            catch (Exception e)
            {
                throw e;
            }
            finally
            {
                // The reader and then the connection are closed whether the load succeeded or
                // threw.
                if (dr != null)
                {
                    dr.Close();
                }
                cn.Close();
            }
        }   // end method

    }   // end class

}   // end nameSpace
