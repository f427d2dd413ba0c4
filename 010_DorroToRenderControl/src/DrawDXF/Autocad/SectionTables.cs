/*
 * Groups the contents of a DXF TABLES section into nine typed lists, one per table kind, together
 * with start and end section strings. The constructor creates every list empty, so the getters
 * return a usable list unless a setter has replaced it with null. No parsing happens here: callers
 * add records to the lists and set the strings.
 */
namespace DorroTo.RenderControl.DrawDXF.Autocad
{
    public class SectionTables : ISection
    {
        // field definitions...
        private EDXFSections m_eSection;
        private string m_sStartSection;
        private string m_sEndSection;
        private RegisteredApplicationList m_alAppids;
        private BlockRecordList m_alBlocks;
        private DimensionStyleList m_alDimStyles;
        private LayerList m_alLayers;
        private LineTypeList m_alLineTypes;
        private TextStyleList m_alTextStyles;
        private UserCoordinateSystemList m_alUserCoordSystems;
        private ViewList m_alViews;
        private ViewPortList m_alViewPorts;

        /// <summary>
        /// SectionType is fixed to Tables and has no setter. Both section strings start as empty
        /// strings, not null.
        /// </summary>
        public SectionTables()
        {
            m_sStartSection = "";
            m_sEndSection = "";
            m_eSection = EDXFSections.Tables;
            m_alAppids = new RegisteredApplicationList();
            m_alBlocks = new BlockRecordList();
            m_alDimStyles = new DimensionStyleList();
            m_alLayers = new LayerList();
            m_alLineTypes = new LineTypeList();
            m_alTextStyles = new TextStyleList();
            m_alUserCoordSystems = new UserCoordinateSystemList();
            m_alViews = new ViewList();
            m_alViewPorts = new ViewPortList();
        }

        public string StartSection
        {
            get { return m_sStartSection; }
            set { m_sStartSection = value; }
        }
        public string EndSection
        {
            get { return m_sEndSection; }
            set { m_sEndSection = value; }
        }
        public EDXFSections SectionType
        {
            get { return m_eSection; }
        }
        /// <summary>
        /// Each list setter replaces the whole list. References taken from the getter before a
        /// replacement keep pointing at the old list and no longer see what is added to the new
        /// one.
        /// </summary>
        public RegisteredApplicationList RegisteredApps
        {
            get { return m_alAppids; }
            set { m_alAppids = value; }
        }
        public BlockRecordList BlockRecords
        {
            get { return m_alBlocks; }
            set { m_alBlocks = value; }
        }
        public DimensionStyleList DimStyles
        {
            get { return m_alDimStyles; }
            set { m_alDimStyles = value; }
        }
        public LayerList Layers
        {
            get { return m_alLayers;}
            set { m_alLayers = value; }
        }
        public LineTypeList LineTypes
        {
            get { return m_alLineTypes; }
            set { m_alLineTypes = value; }
        }
        public TextStyleList TextStyles
        {
            get { return m_alTextStyles; }
            set { m_alTextStyles = value; }
        }
        public UserCoordinateSystemList UserCoordSystems
        {
            get { return m_alUserCoordSystems; }
            set {m_alUserCoordSystems = value; }
        }
        public ViewList Views
        {
            get { return m_alViews; }
            set { m_alViews = value; }
        }
        public ViewPortList ViewPorts
        {
            get { return m_alViewPorts; }
            set { m_alViewPorts = value; }
        }
    }
}
