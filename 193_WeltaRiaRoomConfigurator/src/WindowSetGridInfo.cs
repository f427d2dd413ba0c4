/*
 * Holds the grid data for one window set: its numeric ID, name and Guid, its cell collection, its
 * layout questions, a link to the window set to its left or below, and the AWindowset it
 * describes. Apart from InColumn, every member is a plain get/set property with no checks.
 */
using System;
using System.Collections.Generic;
using CoreLibrary = ZALDETIA.CommonLibrary;

namespace WeltaRia.RoomConfigurator
{
    /// <summary>
    /// Class: WindowSetGridInfo.cs
    /// Desription: to encapsulate all the window Set related info. 
    /// To be exposed theruout the the app. 
    /// </summary>
    public class WindowSetGridInfo
    {
        #region instance variables

        private int m_iWindowSetID;
        private string m_sWindowSetName = string.Empty;
        private Guid m_gID = Guid.Empty;

        private ZALDETIA.CellCollection m_oCells;
        private QuestionList m_oLayoutQuestions;
        private WindowSetGridInfo m_oWindowSetGridInfoLeftOrBelow;
        private AWindowset m_oAWindowSet;
        #endregion

        #region public
        /// <summary>
        /// Constructor
        /// </summary>
        public WindowSetGridInfo()
        {
            // Cells starts as an empty collection so InColumn works on a new instance; assigning
            // null later would make InColumn throw.
            Cells = new ZALDETIA.CellCollection();
        }

        #endregion

        #region properties
        public int WindowSetID
        {
            get { return m_iWindowSetID; }
            set { m_iWindowSetID = value; }
        }
        
        public string WindowSetName
        {
            get { return m_sWindowSetName; }
            set { m_sWindowSetName = value; }
        }

        public Guid ID
        {
            get { return m_gID; }
            set { m_gID = value; }
        }

        public ZALDETIA.CellCollection Cells
        {
            get { return m_oCells; }
            set { m_oCells = value; }
        }

        public QuestionList LayoutQuestions
        {
            get { return m_oLayoutQuestions; }
            set { m_oLayoutQuestions = value; }
        }

        public WindowSetGridInfo WindowSetGridInfoLeftOrBelow
        {
            get { return m_oWindowSetGridInfoLeftOrBelow; }
            set { m_oWindowSetGridInfoLeftOrBelow = value; }
        }

        public AWindowset AWindowSet
        {
            get { return m_oAWindowSet; }
            set { m_oAWindowSet = value; }
        }

        /// <summary>
        /// Returns the distinct row numbers of the cells in the given column, in the order they are
        /// first met. For example, cells at (row 0, col 1), (row 2, col 1) and (row 0, col 1) give
        /// [0, 2] for column 1, and a column with no cells gives an empty list.
        /// </summary>
        public List<int> InColumn(int iCol)
        {
            List<int> iCols = new List<int>();
            foreach (ZALDETIA.Cell c in m_oCells)
            {
                if (c.Col == iCol && !iCols.Contains(c.Row))
                    iCols.Add(c.Row);
            }
            return iCols;
        }

        #endregion
    }
}
