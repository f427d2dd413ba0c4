/*
 * Describes a glass pane by number and a rectangle given as start and end X and Y, and tests
 * whether a grille midpoint lies inside it. ContainsGrille checks only one axis: a positive X
 * midpoint is compared to the X span, otherwise a positive Y midpoint to the Y span. GlassDataList
 * is a plain list of these records.
 */
namespace WeltaRia.LineItemOptions
{
    /***********************************************/
    /* Class for storing glass data
    /***********************************************/
    public class GlassData
    {
        #region Private Data
        private int m_iGlassNumber = 0;
        private double m_dStartX = 0.0;
        private double m_dEndX = 0.0;
        private double m_dStartY = 0.0;
        private double m_dEndY = 0.0;
        #endregion

        #region Public Instance Properties
        public int GlassNumber
        {
            get
            {
                return m_iGlassNumber;
            }
            set
            {
                m_iGlassNumber = value;
            }
        }

        public double StartX
        {
            get
            {
                return m_dStartX;
            }
            set
            {
                m_dStartX = value;
            }
        }

        public double EndX
        {
            get
            {
                return m_dEndX;
            }
            set
            {
                m_dEndX = value;
            }
        }

        public double StartY
        {
            get
            {
                return m_dStartY;
            }
            set
            {
                m_dStartY = value;
            }
        }

        public double EndY
        {
            get
            {
                return m_dEndY;
            }
            set
            {
                m_dEndY = value;
            }
        }
        #endregion

        public bool ContainsGrille(double midpointX, double midpointY)
        {
            bool bContains = false;
            // X wins when positive: with StartX 10 and EndX 30, midpoint (20, 50) returns true
            // without the Y span being looked at.
            if (midpointX > 0)
            {
                // Both bounds are exclusive, so a midpoint exactly on StartX or EndX counts as
                // outside.
                bContains = (midpointX > m_dStartX && midpointX < m_dEndX);
            }
            else if (midpointY > 0)
            {
                bContains = (midpointY > m_dStartY && midpointY < m_dEndY);
            }
            // False when both midpoints are zero or negative.
            return bContains;
        }
    }

    /***********************************************/
    /* Collection class for storing glass data
    /***********************************************/
    public class GlassDataList : System.Collections.Generic.List<GlassData>
    {
    }



}
