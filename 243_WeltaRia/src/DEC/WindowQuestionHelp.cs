/*
 * Shows a question's possible answers in a grid, with each answer's help image and description,
 * and lets the user pick one as the question's current answer. The constructor works out the
 * images folder. Initialize stores the question and answers, fills the header, copies each answer
 * into a one-table DataSet, binds the grid to that table and preselects the current answer. The
 * Shown handler selects the answer again. The OK-style button finds the answer whose ID matches
 * the selected row, records it as answered by the user and closes; the other button only closes.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Data;

namespace WeltaRia.DEC
{
	public class WindowQuestionHelp : System.Windows.Forms.Form
	{
		/// <summary>
		/// File name of the placeholder shown for answers that have no help image; it is loaded
		/// from m_sRootDir like every other image here.
		/// </summary>
		private const string EMPTY_IMAGE = "EmptyImage.gif";

		/// <summary>
		/// Always ends in a backslash so that image file names can be appended directly.
		/// </summary>
		private string m_sRootDir;

		private string m_sLogoName;
		private string m_sBannerName;

		private WeltaRia.Question m_oQuestion;
		private WeltaRia.AnswerList m_alAnswers;

		/// <summary>
		/// Holds a single table with one row per answer, in the order the answer list enumerates
		/// them.
		/// </summary>
		System.Data.DataSet m_dataSet;

		private System.Windows.Forms.PictureBox pictureBox1;
		private System.Windows.Forms.PictureBox pictureBox2;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.Button button1;
		private System.Windows.Forms.Button button2;
		private System.Windows.Forms.Panel panel1;
		private System.Windows.Forms.Panel panel2;
		private System.Windows.Forms.Panel panel3;
		private System.Windows.Forms.DataGridView answersGrid;
		private System.Windows.Forms.DataGridViewTextBoxColumn colID;
		private System.Windows.Forms.DataGridViewTextBoxColumn colIndex;
		private System.Windows.Forms.DataGridViewImageColumn colImage;
		private System.Windows.Forms.DataGridViewTextBoxColumn colAnswer;
		private System.Windows.Forms.DataGridViewTextBoxColumn colDescription;
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		public WindowQuestionHelp()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

			// Example: an assembly at C:\App\bin\x.dll gives C:\App\bin\..\Images\, a folder
			// beside the assembly's own folder.
			string sDir = typeof(WindowQuestionHelp).Assembly.Location;
			m_sRootDir = System.IO.Path.GetDirectoryName(sDir);
			m_sRootDir += @"\..\Images\";
			
			this.Shown += new System.EventHandler(this.WindowQuestionHelp_Shown);
		}

		private void WindowQuestionHelp_Shown(object sender, System.EventArgs e)
		{
			// The grid may reset its selection when it is first displayed, so select again.
			SelectTheCurrentlySelectedAnswer();
		}

		/// <summary>
		/// Must be called before the form is shown: the fields set here are read by
		/// InitializeHeader and InitializeDisplay, which run immediately afterwards.
		/// </summary>
		public void Initialize(WeltaRia.Question oQ, WeltaRia.AnswerList oAL, Icon AppIcon, string logoName, string bannerName)
		{
			this.Icon = AppIcon;
			
			m_oQuestion = oQ;
			m_alAnswers = oAL;
			m_sLogoName = logoName;
			m_sBannerName = bannerName;

			InitializeHeader();
			InitializeDisplay();
		}

		#region HeaderInitializing

		private void InitializeHeader()
		{
			pictureBox1.Image = Image.FromFile(m_sRootDir + m_sLogoName);
			pictureBox2.Image = Image.FromFile(m_sRootDir + m_sBannerName);
			// Appends to the text the designer resources put in label1, with a space before the
			// backend name.
			label1.Text += " " + m_oQuestion.BackendName;
		}
		
		#endregion

		#region DisplayInitializing

		/// <summary>
		/// The order is needed: the table must exist before it is filled, the grid is bound to the
		/// filled table, and selection needs the grid's rows.
		/// </summary>
		private void InitializeDisplay()
		{
			CreateDataSet();
			PopulateDataSet();
			InitializeGrid();
			SelectTheCurrentlySelectedAnswer();
		}

		private void CreateDataSet()
		{
			m_dataSet = new DataSet();

			DataTable dt = new DataTable("WindowQuestions");
			// PopulateDataSet writes cells by position, so these five columns must keep this
			// order; the grid columns bind by name through their DataPropertyName.
			dt.Columns.Add("ID", Type.GetType("System.Guid"));
			dt.Columns.Add("Index", Type.GetType("System.Int32"));
			dt.Columns.Add("Image", typeof(System.Drawing.Bitmap));
			dt.Columns.Add("Answer", Type.GetType("System.String"));
			dt.Columns.Add("Description", Type.GetType("System.String"));
			m_dataSet.Tables.Add(dt);
		}
		
		private void PopulateDataSet()
		{
			DataRow dr;
			DataTable dt = m_dataSet.Tables[0];
			int iCounter = 0;
			
			foreach(WeltaRia.Answer curAnswer in m_alAnswers)
			{
				dr = dt.NewRow();
				dr[0] = curAnswer.ID;
				// Zero-based position in the answer list, e.g. the third answer gets 2.
				dr[1] = iCounter++;
				dr[2] = System.DBNull.Value;
				// A null or empty HelpImage falls back to EMPTY_IMAGE; otherwise HelpImage is a
				// file name under the images folder.
				if (curAnswer.HelpImage == null || curAnswer.HelpImage == "")
				{
					dr[2] = Image.FromFile(m_sRootDir + EMPTY_IMAGE);
				}
				else
				{
					dr[2] = Image.FromFile(m_sRootDir + curAnswer.HelpImage);
				}
				dr[3] = curAnswer.DisplayName;
				if (curAnswer.HelpDescription == null || curAnswer.HelpDescription == "")
				{
					dr[4] = "No Description Available!";
				}
				else
				{
					dr[4] = curAnswer.HelpDescription;
				}

				dt.Rows.Add(dr);
				dr.AcceptChanges();
			}
		}

		private void InitializeGrid()
		{
			answersGrid.DataSource = m_dataSet.Tables[0];
		}

		private void SelectTheCurrentlySelectedAnswer()
		{
			// Returns without changing the selection when the grid has no rows or the question has
			// no current answer.
			if(answersGrid.Rows == null || answersGrid.Rows.Count <= 0 || m_oQuestion.CurrentAnswer == null) return;

			answersGrid.ClearSelection();
			foreach(DataGridViewRow rowForAnswer in answersGrid.Rows)
			{
				// IDs are compared as strings; the grid allows one selected row, so the loop stops
				// at the first match.
				if(rowForAnswer.Cells[colID.Name].Value.ToString() == m_oQuestion.CurrentAnswer.ID.ToString())
				{
					rowForAnswer.Selected = true;
					break;
				}
			}
		}
		#endregion

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}


		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(WindowQuestionHelp));
			this.pictureBox1 = new System.Windows.Forms.PictureBox();
			this.label1 = new System.Windows.Forms.Label();
			this.panel1 = new System.Windows.Forms.Panel();
			this.pictureBox2 = new System.Windows.Forms.PictureBox();
			this.button1 = new System.Windows.Forms.Button();
			this.button2 = new System.Windows.Forms.Button();
			this.panel2 = new System.Windows.Forms.Panel();
			this.answersGrid = new System.Windows.Forms.DataGridView();
			this.colID = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.colIndex = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.colImage = new System.Windows.Forms.DataGridViewImageColumn();
			this.colAnswer = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.colDescription = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.panel3 = new System.Windows.Forms.Panel();
			((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).BeginInit();
			this.panel1.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.pictureBox2)).BeginInit();
			this.panel2.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.answersGrid)).BeginInit();
			this.panel3.SuspendLayout();
			this.SuspendLayout();
			// 
			// pictureBox1
			// 
			this.pictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			resources.ApplyResources(this.pictureBox1, "pictureBox1");
			this.pictureBox1.Name = "pictureBox1";
			this.pictureBox1.TabStop = false;
			// 
			// label1
			// 
			resources.ApplyResources(this.label1, "label1");
			this.label1.Name = "label1";
			// 
			// panel1
			// 
			this.panel1.Controls.Add(this.pictureBox2);
			this.panel1.Controls.Add(this.pictureBox1);
			this.panel1.Controls.Add(this.label1);
			resources.ApplyResources(this.panel1, "panel1");
			this.panel1.Name = "panel1";
			// 
			// pictureBox2
			// 
			resources.ApplyResources(this.pictureBox2, "pictureBox2");
			this.pictureBox2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.pictureBox2.Name = "pictureBox2";
			this.pictureBox2.TabStop = false;
			// 
			// button1
			// 
			resources.ApplyResources(this.button1, "button1");
			this.button1.Name = "button1";
			this.button1.Click += new System.EventHandler(this.button1_Click);
			// 
			// button2
			// 
			resources.ApplyResources(this.button2, "button2");
			this.button2.Name = "button2";
			this.button2.Click += new System.EventHandler(this.button2_Click);
			// 
			// panel2
			// 
			this.panel2.Controls.Add(this.answersGrid);
			this.panel2.Controls.Add(this.panel3);
			resources.ApplyResources(this.panel2, "panel2");
			this.panel2.Name = "panel2";
			// 
			// answersGrid
			// 
			this.answersGrid.AllowUserToAddRows = false;
			this.answersGrid.AllowUserToDeleteRows = false;
			this.answersGrid.BackgroundColor = System.Drawing.SystemColors.Window;
			this.answersGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			this.answersGrid.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.colID,
            this.colIndex,
            this.colImage,
            this.colAnswer,
            this.colDescription});
			resources.ApplyResources(this.answersGrid, "answersGrid");
			this.answersGrid.MultiSelect = false;
			this.answersGrid.Name = "answersGrid";
			this.answersGrid.RowHeadersVisible = false;
			this.answersGrid.RowTemplate.Height = 120;
			this.answersGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
			// 
			// colID
			// 
			this.colID.DataPropertyName = "ID";
			resources.ApplyResources(this.colID, "colID");
			this.colID.Name = "colID";
			// 
			// colIndex
			// 
			this.colIndex.DataPropertyName = "Index";
			resources.ApplyResources(this.colIndex, "colIndex");
			this.colIndex.Name = "colIndex";
			// 
			// colImage
			// 
			this.colImage.DataPropertyName = "Image";
			resources.ApplyResources(this.colImage, "colImage");
			this.colImage.ImageLayout = System.Windows.Forms.DataGridViewImageCellLayout.Stretch;
			this.colImage.Name = "colImage";
			// 
			// colAnswer
			// 
			this.colAnswer.DataPropertyName = "Answer";
			resources.ApplyResources(this.colAnswer, "colAnswer");
			this.colAnswer.Name = "colAnswer";
			// 
			// colDescription
			// 
			this.colDescription.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
			this.colDescription.DataPropertyName = "Description";
			resources.ApplyResources(this.colDescription, "colDescription");
			this.colDescription.Name = "colDescription";
			// 
			// panel3
			// 
			this.panel3.Controls.Add(this.button2);
			this.panel3.Controls.Add(this.button1);
			resources.ApplyResources(this.panel3, "panel3");
			this.panel3.Name = "panel3";
			// 
			// WindowQuestionHelp
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.panel2);
			this.Controls.Add(this.panel1);
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "WindowQuestionHelp";
			this.ShowInTaskbar = false;
			((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).EndInit();
			this.panel1.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.pictureBox2)).EndInit();
			this.panel2.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.answersGrid)).EndInit();
			this.panel3.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion

		#region EventHandlers

		/// <summary>
		/// Selection mode is full row and single select, so SelectedRows[0] is the only chosen row;
		/// with nothing selected the question is left as it was, and the form closes either way.
		/// </summary>
		private void button1_Click(object sender, System.EventArgs e)
		{
			if(answersGrid.SelectedRows != null && answersGrid.SelectedRows.Count > 0)
			{
				foreach(WeltaRia.Answer curAnswer in m_alAnswers)
				{
					if(curAnswer.ID.ToString() == answersGrid.SelectedRows[0].Cells[colID.Name].Value.ToString())
					{
						m_oQuestion.SetCurrentAnswerAndAnsweredBy(curAnswer, WeltaRia.AnsweredBy.User);
						break;
					}
				}
			}
			Close();
		}

		/// <summary>
		/// Closes without touching the question's answer.
		/// </summary>
		private void button2_Click(object sender, System.EventArgs e)
		{
			Close();
		}
		#endregion
	}
}
