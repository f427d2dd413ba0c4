/*
 * Describes one part optimization for a machine and schedule, holding its parts, cut parts and
 * material cuts, and groups such optimizations by fixture group with a stored count of cut parts.
 */
using System.Collections.Generic;

namespace ZALDETIA.SchedulerNET
{
    public class PartOptimization
    {
        public int                 ID;
        public int                 ScheduleID;
        public int                 MachineID;

        private string             m_sMachineName            = "";
        private string             m_sScheduleName           = "";
        private string             m_sCutLengthInstruction   = "";

        /// <summary>
        /// The three collections are created with each instance, so they are never null unless a
        /// caller assigns null to these public fields.
        /// </summary>
        public List<Part>          Parts             = new List<Part>();
        public CutPartsList        CutParts          = new CutPartsList();
        public MaterialCutList     MaterialCuts      = new MaterialCutList();

        /// <summary>
        /// Unlike the three private-backed strings above, which start empty, these two strings
        /// start null and Length starts at 0.
        /// </summary>
        public string              PartNumber;
        public string              FixtureGroup;
        public double              Length;

        public string MachineName
        {
            get { return m_sMachineName; }
            set { m_sMachineName = value; }
        }

        public string ScheduleName
        {
            get { return m_sScheduleName; }
            set { m_sScheduleName = value; }
        }

        public string CutLengthInstruction
        {
            get { return m_sCutLengthInstruction; }
            set { m_sCutLengthInstruction = value; }
        }
    }

    public class PartOptimizationGroup
    {
        private string                m_sFixtureGroup;
        /// <summary>
        /// TotalCutParts is a stored value that nothing here derives from PartsOptimized; whoever
        /// adds or removes entries must update it to keep the two consistent.
        /// </summary>
        private int                   m_nTotalCutParts;
        private List<PartOptimization> m_alPartsOptimized;

        public PartOptimizationGroup()
        {
            m_sFixtureGroup    = "";
            m_nTotalCutParts   = 0;
            m_alPartsOptimized = new List<PartOptimization>();
        }

        public string FixtureGroup
        {
            get { return m_sFixtureGroup; }
            set { m_sFixtureGroup = value; }
        }

        public int TotalCutParts
        {
            get { return m_nTotalCutParts; }
            set { m_nTotalCutParts = value; }
        }

        public List<PartOptimization> PartsOptimized
        {
            get { return m_alPartsOptimized; }
            set { m_alPartsOptimized = value; }
        }
    }
}
