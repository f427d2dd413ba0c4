/*
 * A DataGrid that shows, as a tooltip, the text of one column of the row under the mouse pointer,
 * wrapped to a set number of characters per line. OnMouseMove hit-tests the pointer, finds the
 * bound DataTable through GetDataSource and reads the cell at the UI display column. It then
 * passes that text through Reconstruct and sets it as the tooltip. The field m_iHitRow carries the
 * last handled row between mouse moves. The column properties check their values against whatever
 * table is bound when they are set, so binding first and setting them afterwards changes what they
 * keep.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.Data;
using System.ComponentModel;

namespace DorroTo
{
    public class EldeVio : DataGrid
	{
        #region constant
        private const int HOVER_WIDTH = 150;
		private const int FONT_SIZE = 9;
		private const string FONT_FAMILY = "Microsoft Sans Serif";
		/// <summary>
		/// The default wrap width, and also the value MaxCharacterForEachLine falls back to when
		/// given zero or less.
		/// </summary>
		private const int TOOLTIP_MAX_CHAR_LENGTH_EACH_LINE = 100;
        #endregion constant

        #region variable

        /// <summary>
        /// Row index of the last row handled by OnMouseMove. The value -1 means none, so the next
        /// cell hit always rebuilds the tooltip.
        /// </summary>
        private int m_iHitRow;
        /// <summary>
        /// Read only by GetColumnWidth, to pick the table column whose name is matched against
        /// column styles.
        /// </summary>
        private int m_iTableColumnDisplay;
        private int m_iMaxCharEachLine;
        /// <summary>
        /// Grid column whose cell text becomes the tooltip. It is compared with the hit column and
        /// also used as the indexer column.
        /// </summary>
        private int m_iUIColumnDisplay;
        private ToolTip toolTip1;
        private System.ComponentModel.IContainer components;

        /// <summary>
        /// Adding the control to the container lets the container dispose it along with its other
        /// components.
        /// </summary>
        public EldeVio(System.ComponentModel.IContainer container)
		{
            container.Add(this);
            InitializeComponent();
            m_iHitRow = -1;
            m_iTableColumnDisplay = 0;
            m_iMaxCharEachLine = TOOLTIP_MAX_CHAR_LENGTH_EACH_LINE;
            m_iUIColumnDisplay = 0;
		}
        /// <summary>
        /// The column fields keep their default of 0 here, the same values the other constructor
        /// sets explicitly.
        /// </summary>
        public EldeVio()
        {
            InitializeComponent();
            m_iHitRow = -1;
            m_iMaxCharEachLine = TOOLTIP_MAX_CHAR_LENGTH_EACH_LINE;
        }
        #endregion variable

        #region Windows Form Designer generated code
        /// <summary>
        /// The tooltip appears after 500 ms over the control and hides after 3000 ms.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
            ((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
            this.SuspendLayout();
            //
            // toolTip1
            //
            this.toolTip1.AutoPopDelay = 3000;
            this.toolTip1.InitialDelay = 500;
            this.toolTip1.ReshowDelay = 500;
            //
            // EldeVio
            //
            ((System.ComponentModel.ISupportInitialize)(this)).EndInit();
            this.ResumeLayout(false);

        }
        #endregion Windows Form Designer generated code

        #region properties

        [Category("Display")]
        public int UIBasedDisplayColumn
        {
            get
            {
                return m_iUIColumnDisplay;
            }
            set
            {
                // The value is checked against the table bound at the time it is set. With a
                // table bound, an index at or past the column count falls back to 0; with no
                // table bound, the value is kept as given.
                // Negative values pass unchanged while a table is bound.
                if (this.GetDataSource() != null)
                {
                    if (value >= this.GetDataSource().Columns.Count)
                    {
                        m_iUIColumnDisplay = 0;
                    }
                    else
                    {
                        m_iUIColumnDisplay = value;
                    }
                }
                else
                {
                    m_iUIColumnDisplay = value;
                }
            }
        }

        [Category("Display")]
        public int TableBasedDisplayColumn
        {
            get
            {
                return m_iTableColumnDisplay;
            }
            set
            {
                // Unlike UIBasedDisplayColumn, a value set while no table is bound is discarded
                // and 0 is stored. Negative values still pass while a table is bound.
                if (this.GetDataSource() != null)
                {
                    if (value >= this.GetDataSource().Columns.Count)
                    {
                        m_iTableColumnDisplay = 0;
                    }
                    else
                    {
                        m_iTableColumnDisplay = value;
                    }
                }
                else
                {
                    m_iTableColumnDisplay = 0;
                }
            }
        }

        [Category("Display")]
        public int MaxCharacterForEachLine
        {
            get
            {
                return m_iMaxCharEachLine;
            }
            set
            {
                // Setting 0 or -5, for example, restores 100.
                if (value <= 0)
                {
                    m_iMaxCharEachLine = TOOLTIP_MAX_CHAR_LENGTH_EACH_LINE;
                }
                else
                {
                    m_iMaxCharEachLine = value;
                }
            }
        }
        #endregion properties

        #region method
        protected override void OnMouseMove(MouseEventArgs e)
		{
            DataTable dataTable = null;
			DataRow dataRow = null;
			try
			{
                DataGrid.HitTestInfo hitTest = this.HitTest(new Point(e.X, e.Y));
				// The tooltip is rebuilt only when the pointer enters a different row, or reaches
				// the display column of a row first entered on another column, so moving across
				// cells of a row already shown keeps the current tooltip and never re-reads the
				// text.
				if (hitTest.Type == DataGrid.HitTestType.Cell && m_iHitRow != hitTest.Row)
				{   
					m_iHitRow = hitTest.Row;
                    // The old tooltip is switched off before the new row is examined, so it is not
                    // left showing over a different row.
                    if (toolTip1.Active == true)
                    {
                        toolTip1.Active = false;
                    }
                    dataTable = GetDataSource();
                    if (dataTable != null)
                    {
                        // A hit row at or past the table's row count leaves dataRow null, which
                        // sends control to the else branch below.
                        if (m_iHitRow < dataTable.Rows.Count)
                        {
                            dataRow = dataTable.Rows[m_iHitRow];
                        }

                        if (dataRow != null&&(hitTest.Column == m_iUIColumnDisplay))
                        {
                            try
                            {
                                // GetColumnWidth runs before the cell is read. If
                                // m_iTableColumnDisplay is not a column of the table, its
                                // exception lands in the catch below and no tooltip is shown.
                                Console.WriteLine(GetColumnWidth(dataTable).ToString());
                                // A cell whose value is not a string, DBNull included, fails this
                                // cast and also ends in the catch.
                                String strInput = (String)this[m_iHitRow, m_iUIColumnDisplay];
                                    // The tooltip is attached to the whole grid, not to a cell, so
                                    // it shows anywhere over the control until replaced or
                                    // deactivated.
                                    this.toolTip1.SetToolTip(this, Reconstruct(strInput));
                                    this.toolTip1.Active = true;
                            }
                            catch
                            {
                                this.toolTip1.Active = false;
                            }
                        }
                        else
                        {
                            this.toolTip1.Active = false;
                            m_iHitRow = -1;
                        }
                    }
				}
			}
			catch (Exception exp)
			{
				// Failures outside the inner try are only written to the console. base.OnMouseMove
				// still runs afterwards, so MouseMove handlers are always raised.
				Console.WriteLine(exp.Message.ToString());
			}
			base.OnMouseMove(e);
        }
        private DataTable GetDataSource()
        {
            DataTable dataTable = null;
            if (this.DataSource != null)
            {
                // A DataSet or a subclass, read through DataMember, a DataTable or a subclass, or a
                // DataView through its table, is found by type test. Any other source gives null.
                if (this.DataSource is DataSet)
                {
                    // The table is looked up by the DataMember name. A name with no matching table
                    // gives null, and OnMouseMove then does nothing.
                    dataTable = (this.DataSource as DataSet).Tables[this.DataMember];
                }
                else if (this.DataSource is DataTable)
                {
                    dataTable = (System.Data.DataTable)this.DataSource;
                }
                else if (this.DataSource is DataView)
                {
                    dataTable = (this.DataSource as DataView).Table;
                }
            }
            return dataTable;
        }
        /// <summary>
        /// The method scans every table style's column styles for a mapping name equal to the
        /// display column's name. The inner break leaves only that style, and the outer loop stops
        /// only on a nonzero width, so it returns the first nonzero width found, or 0 when none
        /// matches.
        /// </summary>
        private int GetColumnWidth(DataTable dataTable)
        {
            int i_Width = 0;
            string strColumnName = string.Empty;
            strColumnName = dataTable.Columns[m_iTableColumnDisplay].ColumnName;
            foreach (DataGridTableStyle gridTableStyle in this.TableStyles)
            {
                foreach (DataGridColumnStyle gridColumnStyle in gridTableStyle.GridColumnStyles)
                {
                    if (gridColumnStyle.MappingName.Equals(strColumnName))
                    {
                        i_Width = gridColumnStyle.Width;
                        break;
                    }
                }
                if (i_Width != 0)
                {
                    break;
                }
            }
            return i_Width;
        }
        /// <summary>
        /// Input longer than the limit is cut into chunks of m_iMaxCharEachLine joined by newlines.
        /// Example with a limit of 100 and 250 characters: ceiling(2.5) gives 3 passes, producing
        /// lines of 100, 100 and 50 characters. With exactly 200 characters there are 2 full lines.
        /// Input at or under the limit is returned unchanged.
        /// </summary>
        private String Reconstruct(String input)
        {
            String strOutput = string.Empty;
            if (input.Length > m_iMaxCharEachLine)
            {
                double dInput = Convert.ToDouble(input.Length);
                double dDisplayChar = Convert.ToDouble(m_iMaxCharEachLine);
                double dCarriageReturn = Math.Ceiling(dInput / dDisplayChar);
                for (int i = 0; i < Convert.ToInt32(dCarriageReturn); i++)
                {
                    // An empty output marks the first pass. Because the input is longer than the
                    // limit, the first chunk is never empty, so this branch runs once only.
                    if (strOutput.Equals(string.Empty))
                    {
                        strOutput = input.Substring(0, m_iMaxCharEachLine);
                        input = input.Substring(m_iMaxCharEachLine);
                    }
                    else
                    {
                        if (input.Length >= m_iMaxCharEachLine)
                        {
                            strOutput = strOutput + Environment.NewLine + input.Substring(0, m_iMaxCharEachLine);
                            input = input.Substring(m_iMaxCharEachLine);
                        }
                        else
                        {
                            input = input.Substring(0);
                            // The final tail, shorter than the limit, becomes the last line.
                            strOutput = strOutput + Environment.NewLine + input.Substring(0, input.Length);
                        }
                    }
                }
            }
            else
            {
                strOutput = input;
            }
            return strOutput;
        }
        #endregion

    }
}
