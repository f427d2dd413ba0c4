// The DXF file reader: splits the group-code pairs of a file into its sections
// and fills the table records and entities of the TABLES and ENTITIES sections through their Fill methods.
using System;
using System.Collections;

namespace DorroTo.RenderControl.DrawDXF.Autocad
{
    /// <summary>
    /// The ENTITIES section: every entity read, in file order.
    /// </summary>
    public class SectionEntities : ISection
    {
        private ArrayList m_alEntities = new ArrayList();

        public string StartSection { get; set; } = "";
        public string EndSection { get; set; } = "";
        public EDXFSections SectionType { get { return EDXFSections.Entities; } }

        public ArrayList AllEntities
        {
            get { return m_alEntities; }
            set { m_alEntities = value; }
        }
    }

    public class DXFFile
    {
        private readonly GroupCodeValuePairList m_alPairs;
        // section name -> index of its first pair after the name, and of its ENDSEC pair
        private readonly Hashtable m_htSectionStart = new Hashtable();
        private readonly Hashtable m_htSectionEnd = new Hashtable();

        public DXFFile(GroupCodeValuePairList pairs)
        {
            m_alPairs = pairs;
            TablesSection = new SectionTables();
        }

        public SectionEntities EntitiesSection { get; private set; }

        public SectionTables TablesSection { get; private set; }

        /// <summary>
        /// Finds where each section ("0 SECTION", "2 name" ... "0 ENDSEC") starts and ends.
        /// </summary>
        public void InitializePairs()
        {
            string sName = null;
            for (int i = 0; i < m_alPairs.Count; i++)
            {
                GroupCodeValuePair pair = m_alPairs[i];
                if (pair.GroupCode != 0)
                    continue;
                if (pair.Value == "SECTION" && i + 1 < m_alPairs.Count && m_alPairs[i + 1].GroupCode == 2)
                {
                    sName = m_alPairs[i + 1].Value.ToUpperInvariant();
                    m_htSectionStart[sName] = i + 2;
                }
                else if (pair.Value == "ENDSEC" && sName != null)
                {
                    m_htSectionEnd[sName] = i;
                    sName = null;
                }
            }
        }

        /// <summary>
        /// Reads the entities of the ENTITIES section; an entity of a type not read here is skipped.
        /// </summary>
        public void InitializeEntitiesSection()
        {
            if (!m_htSectionStart.ContainsKey("ENTITIES"))
                return;
            EntitiesSection = new SectionEntities { StartSection = "SECTION", EndSection = "ENDSEC" };
            IEntity oEntity = null;
            for (int i = (int)m_htSectionStart["ENTITIES"]; i < SectionEnd("ENTITIES"); i++)
            {
                GroupCodeValuePair pair = m_alPairs[i];
                if (pair.GroupCode == 0)
                {
                    oEntity = CreateEntity(pair.Value);
                    if (oEntity != null)
                        EntitiesSection.AllEntities.Add(oEntity);
                }
                else if (oEntity != null)
                    oEntity.FillEntity(pair);
            }
        }

        /// <summary>
        /// Reads the records of each table ("0 TABLE", "2 kind", records each begun by "0 kind", "0 ENDTAB") into
        /// the list of TablesSection for that kind.
        /// </summary>
        public void InitializeTablesSection()
        {
            if (!m_htSectionStart.ContainsKey("TABLES"))
                return;
            TablesSection.StartSection = "SECTION";
            TablesSection.EndSection = "ENDSEC";
            ITable oRecord = null;
            for (int i = (int)m_htSectionStart["TABLES"]; i < SectionEnd("TABLES"); i++)
            {
                GroupCodeValuePair pair = m_alPairs[i];
                if (pair.GroupCode == 0)
                {
                    oRecord = CreateTableRecord(pair.Value);
                    if (oRecord != null)
                        TableList(oRecord.Type).Add(oRecord);
                }
                else if (oRecord != null)
                    oRecord.FillTable(pair);
            }
        }

        /// <summary>
        /// Block definitions are not drawn, so the BLOCKS section is only located by InitializePairs.
        /// </summary>
        public void InitializeBlocksSection()
        {
        }

        private int SectionEnd(string sName)
        {
            return m_htSectionEnd.ContainsKey(sName) ? (int)m_htSectionEnd[sName] : m_alPairs.Count;
        }

        private static IEntity CreateEntity(string sType)
        {
            switch (sType.ToUpperInvariant())
            {
                case "LINE": return new DXFLine();
                case "ARC": return new DXFArc();
                case "CIRCLE": return new DXFCircle();
                case "TEXT": return new DXFText();
                case "MTEXT": return new DXFText { Type = EEntityTypes.MText };
                case "LWPOLYLINE": return new DXFLWPolyline();
                case "DIMENSION": return new DXFDimensionLine();
                case "HATCH": return new DXFHatch();
                case "SOLID": return new DXFSolid();
            }
            return null;
        }

        private static ITable CreateTableRecord(string sType)
        {
            switch (sType.ToUpperInvariant())
            {
                case "APPID": return new RegisteredApplication();
                case "BLOCK_RECORD": return new BlockRecord();
                case "DIMSTYLE": return new DimensionStyle();
                case "LAYER": return new Layer();
                case "LTYPE": return new LineType();
                case "STYLE": return new TextStyle();
                case "UCS": return new UserCoordinateSystem();
                case "VIEW": return new View();
                case "VPORT": return new ViewPort();
            }
            return null;
        }

        private IList TableList(ETableCollections eType)
        {
            switch (eType)
            {
                case ETableCollections.Appid: return TablesSection.RegisteredApps;
                case ETableCollections.Block_Record: return TablesSection.BlockRecords;
                case ETableCollections.DimStyle: return TablesSection.DimStyles;
                case ETableCollections.Layer: return TablesSection.Layers;
                case ETableCollections.LType: return TablesSection.LineTypes;
                case ETableCollections.Style: return TablesSection.TextStyles;
                case ETableCollections.UCS: return TablesSection.UserCoordSystems;
                case ETableCollections.View: return TablesSection.Views;
                default: return TablesSection.ViewPorts;
            }
        }
    }
}
