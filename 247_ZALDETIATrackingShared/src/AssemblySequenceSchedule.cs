/*
 * Records one scan of an assembly sequence against a master schedule: which sequence, which
 * schedule, the resulting status, the scan time, the user name and a list of history entries. Both
 * links are plain references, and nothing here keeps them in step with
 * MasterSchedule.AssemblySequences.
 */
using System;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary.Scheduling;

namespace ZALDETIA.TrackingShared
{
    public class AssemblySequenceSchedule
    {
        private AssemblySequence m_oAssemblySequence;
        private MasterSchedule m_oSchedule;
        private AssemblyStatus m_eStatus;
        private DateTime m_dtScanTime;
        private string m_sUserName;
        private List<History> m_alHistory;

        public string UserName
        {
            get { return m_sUserName; }
            set { m_sUserName = value; }
        }

        public AssemblySequenceSchedule() 
        {
        	m_oAssemblySequence=null;
        	m_oSchedule=null;
        	m_eStatus = AssemblyStatus.Unknown;
        	m_dtScanTime=DateTime.MinValue;
            // History is the only member created here, as an empty list, so entries can be added
            // at once; UserName is left null.
            m_alHistory = new List<History>();
        }

        public List<History> History
        {
            get { return m_alHistory; }
            set { m_alHistory = value; }
        }

        public AssemblySequence AssemblySequence
        {
  			get{ return m_oAssemblySequence; }
  			set{ m_oAssemblySequence=value; }
  		}

        public MasterSchedule Schedule
        {
  			get{ return m_oSchedule; }
  			set{ m_oSchedule=value; }
        }

        public AssemblyStatus Status
        {
  			get{ return m_eStatus; }
  			set{ m_eStatus=value; }
        }

        public DateTime ScanTime
        {
  			get{ return m_dtScanTime; }
  			set{ m_dtScanTime=value; }
        }
    }
}
