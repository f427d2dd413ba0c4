/*
 * Pairs a name and a value with an XmlNode as one instruction record, and groups such records in a
 * list type that also carries window, window set, window set ID and glass numbers. Those four
 * integers tag the list as a whole rather than any single entry, while the entries themselves are
 * added and read through the inherited List<T> members. Neither type validates or links its
 * fields; callers fill them in.
 */
using System.Xml;

namespace WeltaRia.LineItemOptions
{
    /*********************************************************/
    /* Class for storing instructions passed to BOM generator 
    /*********************************************************/
    public class BomInstructionData
    {
        #region Private Data
        private string m_sName;
        private string m_sValue;
        /// <summary>
        /// Starts as null, so a record built without setting Instruction carries only its name and
        /// value; Name and Value also start as null.
        /// </summary>
        private XmlNode m_oInstruction = null;
        #endregion

        #region Public Instance Properties
        public string Name
        {
            get
            {
                return m_sName;
            }
            set
            {
                m_sName = value;
            }
        }

        public string Value
        {
            get
            {
                return m_sValue;
            }
            set
            {
                m_sValue = value;
            }
        }

        public XmlNode Instruction
        {
            get
            {
                return m_oInstruction;
            }
            set
            {
                m_oInstruction = value;
            }
        }
        #endregion
    }

    /*********************************************************/
    /* Collection class for storing BOM instructions 
    /*********************************************************/
    public class BomInstructionDataList : System.Collections.Generic.List<BomInstructionData>
    {
        #region Private Data
        /// <summary>
        /// All four tags default to zero, which is what a reader gets from a list that was never
        /// tagged.
        /// </summary>
        private int m_iWindowNumber = 0;
        private int m_iWindowSetNumber = 0;
        private int m_iWindowSetID = 0;
        private int m_iGlassNumber = 0;
        #endregion

        #region Public Instance Properties
        public int WindowNumber
        {
            get
            {
                return m_iWindowNumber;
            }
            set
            {
                m_iWindowNumber = value;
            }
        }

        public int WindowSetNumber
        {
            get
            {
                return m_iWindowSetNumber;
            }
            set
            {
                m_iWindowSetNumber = value;
            }
        }

        public int WindowSetID
        {
            get
            {
                return m_iWindowSetID;
            }
            set
            {
                m_iWindowSetID = value;
            }
        }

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
        #endregion
    }

}
