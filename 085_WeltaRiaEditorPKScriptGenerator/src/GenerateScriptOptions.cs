/*
 * Holds ten independent on/off switches and one integer setting as a plain settings object that a
 * caller fills in and passes on. Nothing here raises events, validates values or links one
 * property to another, so any mix of flags is accepted. Every switch starts false and the integer
 * starts at zero.
 */
namespace WeltaRiaEditor.PKScriptGenerator
{
    public class GenerateScriptOptions
    {
        private bool m_GenWindowQAFilter;
        private bool m_GenWrapQAFilter;
        private bool m_GenGrilleAppQAFilter;
        private bool m_GenWindowTransform;
        private bool m_GenWindowQADefault;
        private bool m_GenGrilleAppQADefault;
        private bool m_GenAllPricing;
        private bool m_GenAllBOM;
        private bool m_GenAllDrawing;
        private bool m_GenTELDATORModels;

        /// <summary>
        /// All ten backing fields are set to false here, which matches the default a bool field
        /// already gets, so a new instance has every switch off. A flag added to the class later
        /// gets no entry here unless one is written.
        /// </summary>
        public GenerateScriptOptions()
            : base()
        {
            m_GenGrilleAppQADefault = false;
            m_GenGrilleAppQAFilter = false;
            m_GenWindowQADefault = false;
            m_GenWindowQAFilter = false;
            m_GenWindowTransform = false;
            m_GenWrapQAFilter = false;
            m_GenAllPricing = false;
            m_GenAllBOM = false;
            m_GenAllDrawing = false;
            m_GenTELDATORModels = false;
        }

        public bool GenerateTELDATORModels
        {
            get
            {
                return m_GenTELDATORModels;
            }
            // The value is compared before it is stored, but nothing else runs on a change, so
            // this setter behaves the same as the plain assignments used by most of the other
            // properties.
            set
            {
                if (m_GenTELDATORModels != value)
                {
                    m_GenTELDATORModels = value;
                }
            }
        }

        public bool GenerateAllDrawing
        {
            get
            {
                return m_GenAllDrawing;
            }
            set
            {
                if (m_GenAllDrawing != value)
                {
                    m_GenAllDrawing = value;
                }
            }
        }

        /// <summary>
        /// Unlike the two properties above, this setter and the ones below it assign the value
        /// directly without a comparison first.
        /// </summary>
        public bool GenerateAllBOM
        {
            get
            {
                return m_GenAllBOM;
            }
            set
            {
                m_GenAllBOM = value;
            }
        }

        public bool GenerateAllPricing
        {
            get
            {
                return m_GenAllPricing;
            }
            set
            {
                m_GenAllPricing = value;
            }
        }

        public bool GenerateGrilleAppQAFilters
        {
            get
            {
                return m_GenGrilleAppQAFilter;
            }
            set
            {
                m_GenGrilleAppQAFilter = value;
            }
        }

        public bool GenerateWrapQAFilters
        {
            get
            {
                return m_GenWrapQAFilter;
            }
            set
            {
                m_GenWrapQAFilter = value;
            }
        }

        public bool GenerateWindowQAFilters
        {
            get
            {
                return m_GenWindowQAFilter;
            }
            set
            {
                m_GenWindowQAFilter = value;
            }
        }

        public bool GenerateWindowQADefaults
        {
            get
            {
                return m_GenWindowQADefault;
            }
            set
            {
                m_GenWindowQADefault = value;
            }
        }

        public bool GenerateGrilleAppQADefaults
        {
            get
            {
                return m_GenGrilleAppQADefault;
            }
            set
            {
                m_GenGrilleAppQADefault = value;
            }
        }

        public bool GenerateWindowTransforms
        {
            get
            {
                return m_GenWindowTransform;
            }
            set
            {
                m_GenWindowTransform = value;
            }
        }

        /// <summary>
        /// The constructor does not set this auto-property, so it stays 0 until a caller assigns
        /// it. No range check is made, so zero or negative values are stored exactly as given.
        /// </summary>
        public int RulesPerGeneratePriceModsSubFunction
        {
            get;
            set;
        }
    }
}
