/*
 * Checks the product-list setup directly in the database, reporting mapping gaps among windowsets,
 * product-list tiles, product lists, product-list questions and their answers. The parameterless
 * Conforms opens one SqlConnection from the environment's connection string and runs seven private
 * query methods on it in a fixed order. Each method runs fixed SQL text and writes a separator and
 * a header before its first row only. It then appends one line per row to the shared StringBuilder
 * and returns its row count. The counts are summed into failedRecordCount. The window-group
 * overload throws, so this rule works only from the database.
 */
using ZALDETIA.CommonLibrary.PKConformanceRules;
using WeltaRia;
using System;
using System.Data.SqlClient;
using System.Text;

namespace PKConformanceRulesLibrary
{
    public class ProductListSetupConformance : ARunPKConformanceRule
    {
        public override PKEnvironment Environment { get; set; }
        public override PKConformanceRule ConformanceRule { get; set; }

        /// <summary>
        /// Printed before each section header; a query that returns no rows writes nothing, not
        /// even this separator.
        /// </summary>
        string _messageBreaker = "*********************************";

        /// <summary>
        /// Returns true only when all seven queries return zero rows; the message is then empty.
        /// </summary>
        public override bool Conforms(out string message, out int failedRecordCount)
        {
            message = string.Empty;
            failedRecordCount = 0;

            StringBuilder messageBuilder = new StringBuilder();

            // The connection is opened once and shared by all seven queries; if any query throws,
            // the exception leaves Conforms and the using block still disposes the connection.
            using (SqlConnection conn = new SqlConnection(this.Environment.ParadigmPlusConnectionString))
            {
                conn.Open();

                // Plain assignment here replaces the zero set above; the six calls below add to
                // it. This call order is also the order of sections in the message. Each helper
                // disposes its reader before returning, so no two readers are open on the shared
                // connection at once.
                failedRecordCount = this.GetWindowsetsWithoutTiles(conn, messageBuilder);
                failedRecordCount += this.GetTilesWithoutWindowsets(conn, messageBuilder);
                failedRecordCount += this.GetTilesWithoutProductLists(conn, messageBuilder);
                failedRecordCount += this.GetTilesWithoutProductListAnswers(conn, messageBuilder);
                failedRecordCount += this.GetProductListAnswersWithoutTiles(conn, messageBuilder);
                failedRecordCount += this.GetProductListAnswersWithoutProductLists(conn, messageBuilder);
                failedRecordCount += this.GetProductListQuestionsWithoutProductLists(conn, messageBuilder);
            }

            message = messageBuilder.ToString();
            return failedRecordCount == 0;
        }

        /// <summary>
        /// Reports windowsets that have no row in ProductListTilesToWindowSets and returns how many
        /// it wrote.
        /// </summary>
        private Int32 GetWindowsetsWithoutTiles(SqlConnection connection, StringBuilder messageBuilder)
        {
            Int32 result = 0;

            // The left join with IS NULL keeps only unmapped windowsets; the ISNULL test further
            // limits them to those whose ObjectTypeID is NULL or 0, so a windowset with any other
            // ObjectTypeID is never reported even when unmapped.
            string sql = "SELECT WindowSets.WindowSetID, WindowSets.Name " +
                         "FROM WindowSets LEFT OUTER JOIN ProductListTilesToWindowSets ON ProductListTilesToWindowSets.WindowSetID = WindowSets.WindowSetID " +
                         "WHERE ProductListTilesToWindowSets.ProductListTileID IS NULL " +
                         "  AND ISNULL(WindowSets.ObjectTypeID, 0) = 0 " +
                         "ORDER BY WindowSets.WindowSetID";

            using (SqlCommand cmd = new SqlCommand(sql, connection))
            {
                // Set after the first row so the separator and header appear once, and only when
                // there is at least one row.
                bool headerWritten = false;
                using (SqlDataReader dr = cmd.ExecuteReader())
                {
                    while (dr.Read())
                    {
                        if (!headerWritten)
                        {
                            messageBuilder.AppendLine(_messageBreaker);
                            messageBuilder.AppendLine("The following windowsets are not mapped to a tile: ");
                            headerWritten = true;
                        }
                        // Writes ID then name, e.g. WindowSetID 12 named Patio gives "12 : Patio";
                        // a NULL name becomes an empty string through DBNull.ToString.
                        messageBuilder.AppendLine(dr[0].ToString() + " : " + dr[1].ToString());
                        result++;
                    }
                }
            }

            // One increment per written line, so the returned count matches the lines added.
            return result;
        }

        /// <summary>
        /// Same pattern from the tile side: tiles with no ProductListTilesToWindowSets row.
        /// </summary>
        private Int32 GetTilesWithoutWindowsets(SqlConnection connection, StringBuilder messageBuilder)
        {
            Int32 result = 0;
            // Ordered by display name rather than ID, so the IDs in the output need not be
            // ascending.
            string sql = "SELECT ProductListTiles.ID, ProductListTiles.DisplayName " +
                         "FROM ProductListTiles LEFT OUTER JOIN ProductListTilesToWindowSets ON ProductListTilesToWindowSets.ProductListTileID = ProductListTiles.ID " +
                         "WHERE ProductListTilesToWindowSets.WindowSetID IS NULL " +
                         "ORDER BY ProductListTiles.DisplayName";

            using (SqlCommand cmd = new SqlCommand(sql, connection))
            {
                bool headerWritten = false;
                using (SqlDataReader dr = cmd.ExecuteReader())
                {
                    while (dr.Read())
                    {
                        if (!headerWritten)
                        {
                            messageBuilder.AppendLine(_messageBreaker);
                            messageBuilder.AppendLine("The following tiles are not mapped to a windowset: ");
                            headerWritten = true;
                        }
                        messageBuilder.AppendLine(dr[0].ToString() + " : " + dr[1].ToString());
                        result++;
                    }
                }
            }

            return result;
        }

        /// <summary>
        /// Reports tiles that have no row in ProductListTileToProductList.
        /// </summary>
        private Int32 GetTilesWithoutProductLists(SqlConnection connection, StringBuilder messageBuilder)
        {
            Int32 result = 0;
            string sql = "SELECT ProductListTiles.ID, ProductListTiles.DisplayName " +
                         "FROM ProductListTiles LEFT OUTER JOIN ProductListTileToProductList ON ProductListTileToProductList.ProductListTileID = ProductListTiles.ID " +
                         "WHERE ProductListTileToProductList.ProductListID IS NULL " +
                         "ORDER BY ProductListTiles.DisplayName";

            using (SqlCommand cmd = new SqlCommand(sql, connection))
            {
                bool headerWritten = false;
                using (SqlDataReader dr = cmd.ExecuteReader())
                {
                    while (dr.Read())
                    {
                        if (!headerWritten)
                        {
                            messageBuilder.AppendLine(_messageBreaker);
                            messageBuilder.AppendLine("The following tiles are not mapped to a product list: ");
                            headerWritten = true;
                        }
                        messageBuilder.AppendLine(dr[0].ToString() + " : " + dr[1].ToString());
                        result++;
                    }
                }
            }

            return result;
        }

        /// <summary>
        /// Reports tiles that have no row in ProductListTileToProductListAnswer.
        /// </summary>
        private Int32 GetTilesWithoutProductListAnswers(SqlConnection connection, StringBuilder messageBuilder)
        {
            Int32 result = 0;
            string sql = "SELECT ProductListTiles.ID, ProductListTiles.DisplayName " +
                         "FROM ProductListTiles LEFT OUTER JOIN ProductListTileToProductListAnswer ON ProductListTileToProductListAnswer.ProductListTileID = ProductListTiles.ID " +
                         "WHERE ProductListTileToProductListAnswer.ProductListAnswerID IS NULL " +
                         "ORDER BY ProductListTiles.DisplayName";

            using (SqlCommand cmd = new SqlCommand(sql, connection))
            {
                bool headerWritten = false;
                using (SqlDataReader dr = cmd.ExecuteReader())
                {
                    while (dr.Read())
                    {
                        if (!headerWritten)
                        {
                            messageBuilder.AppendLine(_messageBreaker);
                            messageBuilder.AppendLine("The following tiles are not mapped to a product list answer: ");
                            headerWritten = true;
                        }
                        messageBuilder.AppendLine(dr[0].ToString() + " : " + dr[1].ToString());
                        result++;
                    }
                }
            }

            return result;
        }

        /// <summary>
        /// Reports product-list answers that no tile is mapped to.
        /// </summary>
        private Int32 GetProductListAnswersWithoutTiles(SqlConnection connection, StringBuilder messageBuilder)
        {
            Int32 result = 0;
            // The inner joins mean only answers linked to a question through
            // ProductListQuestionsToAnswers are considered; an answer linked to two questions can
            // be reported once per question, and any tile mapping removes it.
            string sql = "SELECT ProductListQuestions.DisplayName AS QuestionDisplayName, ProductListAnswers.DisplayName " +
                         "FROM ProductListAnswers INNER JOIN ProductListQuestionsToAnswers ON ProductListQuestionsToAnswers.AnswerID = ProductListAnswers.AnswerID INNER JOIN ProductListQuestions ON ProductListQuestions.QuestionID = ProductListQuestionsToAnswers.QuestionID LEFT OUTER JOIN ProductListTileToProductListAnswer ON ProductListTileToProductListAnswer.ProductListAnswerID = ProductListAnswers.AnswerID " +
                         "WHERE ProductListTileToProductListAnswer.ProductListTileID IS NULL " +
                         "ORDER BY ProductListQuestions.DisplayName, ProductListAnswers.DisplayName";

            using (SqlCommand cmd = new SqlCommand(sql, connection))
            {
                bool headerWritten = false;
                using (SqlDataReader dr = cmd.ExecuteReader())
                {
                    while (dr.Read())
                    {
                        if (!headerWritten)
                        {
                            messageBuilder.AppendLine(_messageBreaker);
                            messageBuilder.AppendLine("The following answers are not mapped to a product list tile: ");
                            headerWritten = true;
                        }
                        // Questions and answers are reported by display name only, with no IDs.
                        messageBuilder.AppendLine("Question: " + dr[0].ToString() + " - Answer: " + dr[1].ToString());
                        result++;
                    }
                }
            }

            return result;
        }

        /// <summary>
        /// Reports question-answer links whose ProductListID is -1.
        /// </summary>
        private Int32 GetProductListAnswersWithoutProductLists(SqlConnection connection, StringBuilder messageBuilder)
        {
            Int32 result = 0;
            // No anti-join here: the rows are question-answer links whose ProductListID equals -1,
            // so answers with no row in ProductListQuestionsToAnswers are not reported by this
            // query.
            string sql = "SELECT ProductListQuestions.DisplayName AS QuestionDisplayName, ProductListAnswers.DisplayName " +
                         "FROM ProductListAnswers INNER JOIN ProductListQuestionsToAnswers ON ProductListQuestionsToAnswers.AnswerID = ProductListAnswers.AnswerID INNER JOIN ProductListQuestions ON ProductListQuestions.QuestionID = ProductListQuestionsToAnswers.QuestionID " +
                         "WHERE ProductListQuestionsToAnswers.ProductListID = -1 " +
                         "ORDER BY ProductListQuestions.DisplayName, ProductListAnswers.DisplayName";

            using (SqlCommand cmd = new SqlCommand(sql, connection))
            {
                bool headerWritten = false;
                using (SqlDataReader dr = cmd.ExecuteReader())
                {
                    while (dr.Read())
                    {
                        if (!headerWritten)
                        {
                            messageBuilder.AppendLine(_messageBreaker);
                            messageBuilder.AppendLine("The following answers are not mapped to a product list: ");
                            headerWritten = true;
                        }
                        messageBuilder.AppendLine("Question: " + dr[0].ToString() + " - Answer: " + dr[1].ToString());
                        result++;
                    }
                }
            }

            return result;
        }

        private Int32 GetProductListQuestionsWithoutProductLists(SqlConnection connection, StringBuilder messageBuilder)
        {
            Int32 result = 0;
            // Keeps questions with no row in ProductListToProductListQuestions or with a row whose
            // ProductListID is -1; a question that has one -1 row and one other row is still
            // reported, once for the -1 row.
            string sql = "SELECT ProductListQuestions.DisplayName " +
                         "FROM ProductListQuestions LEFT OUTER JOIN ProductListToProductListQuestions ON ProductListToProductListQuestions.QuestionID = ProductListQuestions.QuestionID " +
                         "WHERE ProductListToProductListQuestions.ProductListID = -1 " +
                         "OR ProductListToProductListQuestions.ProductListID IS NULL " +
                         "ORDER BY ProductListQuestions.DisplayName";

            using (SqlCommand cmd = new SqlCommand(sql, connection))
            {
                bool headerWritten = false;
                using (SqlDataReader dr = cmd.ExecuteReader())
                {
                    while (dr.Read())
                    {
                        if (!headerWritten)
                        {
                            messageBuilder.AppendLine(_messageBreaker);
                            messageBuilder.AppendLine("The following questions are not mapped to a product list: ");
                            headerWritten = true;
                        }
                        // Only the display name is written, so two questions sharing a name give
                        // identical lines.
                        messageBuilder.AppendLine("Question: " + dr[0].ToString());
                        result++;
                    }
                }
            }

            return result;
        }

        public override bool Conforms(AWindowGroup windowGroup, out string message, out int failedRecordCount)
        {
            // Override called in the P+ Configurator
            throw new Exception(Strings.TheConformanceRuleIsNotSupportedInThisContext);
        }
    }
}
