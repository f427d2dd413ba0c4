/*
 * Shows one nomenclature test result as a read-only grid of version, question and answer rows,
 * with the count of mapped answers in a read-only text box. LoadData replaces all rows with one
 * per question, keeps the passed data in NomenclaturePKTestData and writes the count. Clear
 * removes the rows but leaves the stored data and the count text as they were. Column headers come
 * from localized strings that are set once InitializeComponent has built the grid.
 */
using ZALDETIA.CommonLibrary;
using System.Windows.Forms;
using ZALDETIA.PKTesting.PKTestingResources;

namespace ZALDETIA.PKTesting
{
    public class ProductSearchControl : UserControl
    {
        /// <summary>
        /// Shown in the answer column when the answer at the same index as a question is null.
        /// </summary>
        private const string sAnswerNotFound = "<not mapped>";

        private System.ComponentModel.IContainer components;
        private Panel pnlProductSearchInfo;
        private TextBox tbTotalOptions;
        private Label lblTotalOptions;
        private GroupBox gbProductSearchOptions;
        private DataGridView dgvProductSearchData;
        private DataGridViewTextBoxColumn colProductVersion;
        private DataGridViewTextBoxColumn colQuestions;
        private DataGridViewTextBoxColumn colAnswers;
        private Panel pnlInfo;
        private Panel pnlParent;

        public NomenclaturePKTestResultData NomenclaturePKTestData { get; private set; }

        public ProductSearchControl()
        {
            InitializeComponent();
            // This must come after InitializeComponent, because the columns exist only once it has
            // run; indexes 0 to 2 follow the order in which colProductVersion, colQuestions and
            // colAnswers are added.
            dgvProductSearchData.Columns[0].HeaderText = Strings.ProductSearchVersion;
            dgvProductSearchData.Columns[1].HeaderText = Strings.Question;
            dgvProductSearchData.Columns[2].HeaderText = Strings.Answer;
        }

        /// <summary>
        /// Clear the data fields for ProductSearchControl.
        /// </summary>
        public void Clear()
        {
            // Removes rows from the end backward, so each RemoveAt index stays valid as the
            // collection shrinks.
            for (int i = dgvProductSearchData.Rows.Count - 1; i >= 0; i--)
            {
                dgvProductSearchData.Rows.RemoveAt(i);
            }
        }

        /// <summary>
        /// Load mapped answer condition data
        /// </summary>
        /// <param name="nomenclaturePKTestData"></param>
        public void LoadData(NomenclaturePKTestResultData nomenclaturePKTestData)
        {
            // clear existing data
            if (dgvProductSearchData.Rows.Count > 0)
            {
                dgvProductSearchData.Rows.Clear();
            }

            // A null argument leaves the grid empty and keeps the previous NomenclaturePKTestData
            // and count text.
            if (nomenclaturePKTestData != null)
            {
                NomenclaturePKTestData = nomenclaturePKTestData;
                // Questions drives the loop, and NomenclatureAnswers and NomenclatureAnswerVersion
                // are read at the same index, so both must hold at least as many entries as
                // Questions.
                for (int i = 0; i < NomenclaturePKTestData.Questions.Count; i++)
                {
                    if (NomenclaturePKTestData.NomenclatureAnswers[i] == null)
                    {
                        dgvProductSearchData.Rows.Add(new object[] { NomenclaturePKTestData.NomenclatureAnswerVersion[i], NomenclaturePKTestData.Questions[i], sAnswerNotFound });
                    }
                    else
                    {
                        dgvProductSearchData.Rows.Add(new object[] { NomenclaturePKTestData.NomenclatureAnswerVersion[i], NomenclaturePKTestData.Questions[i], NomenclaturePKTestData.NomenclatureAnswers[i] });
                    }
                }
                // The count comes from the data's GetNumberOfMappedAnswers, not from counting grid
                // rows.
                tbTotalOptions.Text = nomenclaturePKTestData.GetNumberOfMappedAnswers().ToString();
            }
        }

        public bool EditData()
        {
            return true;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ProductSearchControl));
            this.pnlProductSearchInfo = new System.Windows.Forms.Panel();
            this.gbProductSearchOptions = new System.Windows.Forms.GroupBox();
            this.dgvProductSearchData = new System.Windows.Forms.DataGridView();
            this.colProductVersion = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colQuestions = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colAnswers = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.tbTotalOptions = new System.Windows.Forms.TextBox();
            this.lblTotalOptions = new System.Windows.Forms.Label();
            this.pnlInfo = new System.Windows.Forms.Panel();
            this.pnlParent = new System.Windows.Forms.Panel();
            this.pnlProductSearchInfo.SuspendLayout();
            this.gbProductSearchOptions.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvProductSearchData)).BeginInit();
            this.pnlInfo.SuspendLayout();
            this.pnlParent.SuspendLayout();
            this.SuspendLayout();
            // 
            // pnlProductSearchInfo
            // 
            this.pnlProductSearchInfo.Controls.Add(this.gbProductSearchOptions);
            resources.ApplyResources(this.pnlProductSearchInfo, "pnlProductSearchInfo");
            this.pnlProductSearchInfo.Name = "pnlProductSearchInfo";
            // 
            // gbProductSearchOptions
            // 
            this.gbProductSearchOptions.Controls.Add(this.dgvProductSearchData);
            resources.ApplyResources(this.gbProductSearchOptions, "gbProductSearchOptions");
            this.gbProductSearchOptions.Name = "gbProductSearchOptions";
            this.gbProductSearchOptions.TabStop = false;
            // 
            // dgvProductSearchData
            // 
            this.dgvProductSearchData.AllowUserToAddRows = false;
            this.dgvProductSearchData.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill;
            this.dgvProductSearchData.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.None;
            this.dgvProductSearchData.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvProductSearchData.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.colProductVersion,
            this.colQuestions,
            this.colAnswers});
            resources.ApplyResources(this.dgvProductSearchData, "dgvProductSearchData");
            this.dgvProductSearchData.Name = "dgvProductSearchData";
            this.dgvProductSearchData.ReadOnly = true;
            this.dgvProductSearchData.RowHeadersVisible = false;
            // 
            // colProductVersion
            // 
            this.colProductVersion.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells;
            resources.ApplyResources(this.colProductVersion, "colProductVersion");
            this.colProductVersion.Name = "colProductVersion";
            this.colProductVersion.ReadOnly = true;
            // 
            // colQuestions
            // 
            this.colQuestions.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells;
            resources.ApplyResources(this.colQuestions, "colQuestions");
            this.colQuestions.Name = "colQuestions";
            this.colQuestions.ReadOnly = true;
            // 
            // colAnswers
            // 
            this.colAnswers.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells;
            resources.ApplyResources(this.colAnswers, "colAnswers");
            this.colAnswers.Name = "colAnswers";
            this.colAnswers.ReadOnly = true;
            // 
            // tbTotalOptions
            // 
            resources.ApplyResources(this.tbTotalOptions, "tbTotalOptions");
            this.tbTotalOptions.Name = "tbTotalOptions";
            this.tbTotalOptions.ReadOnly = true;
            // 
            // lblTotalOptions
            // 
            resources.ApplyResources(this.lblTotalOptions, "lblTotalOptions");
            this.lblTotalOptions.Name = "lblTotalOptions";
            // 
            // pnlInfo
            // 
            this.pnlInfo.Controls.Add(this.tbTotalOptions);
            this.pnlInfo.Controls.Add(this.lblTotalOptions);
            resources.ApplyResources(this.pnlInfo, "pnlInfo");
            this.pnlInfo.Name = "pnlInfo";
            // 
            // pnlParent
            // 
            this.pnlParent.Controls.Add(this.pnlProductSearchInfo);
            this.pnlParent.Controls.Add(this.pnlInfo);
            resources.ApplyResources(this.pnlParent, "pnlParent");
            this.pnlParent.Name = "pnlParent";
            // 
            // ProductSearchControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pnlParent);
            this.Name = "ProductSearchControl";
            this.pnlProductSearchInfo.ResumeLayout(false);
            this.gbProductSearchOptions.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dgvProductSearchData)).EndInit();
            this.pnlInfo.ResumeLayout(false);
            this.pnlInfo.PerformLayout();
            this.pnlParent.ResumeLayout(false);
            this.ResumeLayout(false);
        }
    }
}
