using System;
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Serializable structure holding all the information about the mapping between database assessment questions and
    /// the columns displayed in the TQGrid
    /// </summary>
    public class AssessmentTQGridConfiguration
    {
        /// <summary>
        /// Create an empty configuration for a certain brand
        /// </summary>
        /// <param name="brandId">the brand id which this configuration is used for</param>
        public AssessmentTQGridConfiguration(int brandId)
        {
            BrandId = brandId;
            // Starts empty so callers can add products without a null check.
            Products = new List<AssessmentTQProduct>();
        }

        /// <summary>
        /// Get the BrandId which this confiuration is for
        /// </summary>
        public int BrandId { get; private set; }

        /// <summary>
        /// Get a list of the TQ products
        /// </summary>
        public List<AssessmentTQProduct> Products { get; }
    }

    /// <summary>
    /// The structure holding information about one of the product columns in the AssessmentTQGrid
    /// </summary>
    public class AssessmentTQProduct
    {
        public int NomenclatureID;
        public int StepSetID;
        public string NomenclatureBackendName;
        public string NomenclatureDisplayName;
        public int WSID;
        public string WSDisplayName;
        public byte[] Icon;
        public bool Enabled;
        public int ProductId;

        /// <summary>
        /// Get the column in this product which has the dimensions column
        /// </summary>
        public AssessmentTQColumn DimensionsColumn
        {
            get
            {
                // Returns null when no column has the Dimensions type; if several do, the first in
                // list order wins.
                AssessmentTQColumn dimensionsColumn = null;
                foreach (AssessmentTQColumn column in Columns)
                {
                    if (column.SpecialColumnType == AssessmentTQSpecialColumnType.Dimensions)
                    {
                        dimensionsColumn = column;
                        break;
                    }
                }
                return dimensionsColumn;
            }
        }

        /// <summary>
        /// The columns in this product
        /// </summary>
        public List<AssessmentTQColumn> Columns = new List<AssessmentTQColumn>();
    }

    /// <summary>
    /// The structure holding information about one of the columns in this configuration
    /// </summary>
    public class AssessmentTQColumn
    {
        /// <summary>
        /// The generated column guid
        /// </summary>
        public Guid ColumnID;
        /// <summary>
        /// The column header in the AssessmentTQGrid
        /// </summary>
        public string Header;
        /// <summary>
        /// The special column type for this column, if any
        /// </summary>
        public AssessmentTQSpecialColumnType SpecialColumnType;

        /// <summary>
        /// Find the question matching either by id or by name
        /// </summary>
        /// <param name="QuestionID">The question id to match</param>
        /// <param name="QuestionName">The question name to match</param>
        /// <returns>the question if found; null otherwise</returns>
        public AssessmentTQQuestion FindQuestion(Guid QuestionID, string QuestionName)
        {
            AssessmentTQQuestion foundQuestion = null;
            // With an empty id and an empty name nothing can match, so the scan is skipped and
            // null is returned.
            if (QuestionID != Guid.Empty || !string.IsNullOrEmpty(QuestionName))
            {
                foreach (AssessmentTQQuestion question in Questions)
                {
                    // An id match wins immediately and stops the scan, even if an earlier question
                    // matched by name.
                    if (QuestionID != Guid.Empty)
                    {
                        if (question.QuestionID == QuestionID)
                        {
                            foundQuestion = question;
                            break;
                        }
                    }
                    // A name match does not stop the loop, so a later question matching by id
                    // still replaces it; among name-only matches the last one is kept. Example:
                    // questions [A(name "x"), B(id 5)] searched with (5, "x") return B.
                    if (foundQuestion == null)
                    {
                        // Name comparison is ordinal and case-sensitive.
                        if (!String.IsNullOrEmpty(QuestionName) && string.Equals(QuestionName, question.QuestionName))
                        {
                            foundQuestion = question;
                        }
                    }
                }
            }
            return foundQuestion;
        }

        /// <summary>
        /// The assessment questions queried to fill this column
        /// </summary>
        public List<AssessmentTQQuestion> Questions = new List<AssessmentTQQuestion>();
    }

    /// <summary>
    /// The structure holding information about the assessment questions mapped as a query for one of the columns in this configuration
    /// </summary>
    public class AssessmentTQQuestion
    {
        /// <summary>
        /// The assessment question id
        /// </summary>
        public Guid QuestionID;
        /// <summary>
        /// The assessment question name
        /// </summary>
        public string QuestionName;
    }
}
