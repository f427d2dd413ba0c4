/*
 * Section descriptors: each class fixes its section kind in the constructor and exposes it
 * read-only through ISection, alongside start and end strings that a caller sets.
 */
namespace DorroTo.RenderControl.DrawDXF.Autocad
{
    public class SectionHeader : ISection
    {
        private EDXFSections m_eSection;
        private string m_sStartSection;
        private string m_sEndSection;
        
        public SectionHeader()
        {
            m_eSection = EDXFSections.Header;
        }
        /// <summary>
        /// StartSection and EndSection are null until assigned; nothing here fills them.
        /// </summary>
        public string StartSection
        {
            get
            {
                return m_sStartSection;
            }
            set
            {
                m_sStartSection = value;
            }
        }
        public string EndSection
        {
            get
            {
                return m_sEndSection;
            }
            set
            {
                m_sEndSection = value;
            }
        }
        /// <summary>
        /// There is no setter, so the kind fixed in the constructor cannot change.
        /// </summary>
        public EDXFSections SectionType
        {
            get
            {
                return m_eSection;
            }
        }
    }

    public class SectionObjects : ISection
    {
        private EDXFSections m_eSection;
        private string m_sStartSection;
        private string m_sEndSection;

        public SectionObjects()
        {
            // Same shape as SectionHeader, fixed to the Objects section.
            m_eSection = EDXFSections.Objects;
        }
        public string StartSection
        {
            get
            {
                return m_sStartSection;
            }
            set
            {
                m_sStartSection = value;
            }
        }
        public string EndSection
        {
            get
            {
                return m_sEndSection;
            }
            set
            {
                m_sEndSection = value;
            }
        }
        public EDXFSections SectionType
        {
            get
            {
                return m_eSection;
            }
        }

    }
}
