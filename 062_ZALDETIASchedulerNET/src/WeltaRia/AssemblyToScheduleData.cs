/*
 * Holds the data for scheduling one assembly sequence of a work order: master schedule, sequence
 * and work order IDs, a lead time, a production sequence, start and completion dates, the
 * multilevel BOM instructions and the PartData list for that sequence. Callers either build it
 * empty and fill in the properties, or pass all scalar values to the second constructor; both
 * constructors give Instructions and Parts fresh empty collections. Every property is a plain
 * get/set with no checks, so keeping the dates, lead time and sequence consistent is left to the
 * code that fills it.
 */
using System;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Scheduling;

namespace WeltaRia
{
    public class AssemblyToScheduleData
    {
        #region Properties

        /// <summary>
        /// 	<para>Description:  Master Schedule ID Number.</para>
        /// </summary>
        public int MasterScheduleID
        {
            get
            {
                return m_iMasterScheduleID;
            }
            set
            {
                m_iMasterScheduleID = value;
            }
        }//* int MasterScheduleID

        /// <summary>
        /// 	<para>Description:  Assembly Seq ID.</para>
        /// </summary>
        public int AssemblySeqID
        {
            get
            {
                return m_iAssemblySeqID;
            }
            set
            {
                m_iAssemblySeqID = value;
            }
        }//* int AssemblySeqID

        /// <summary>
        /// 	<para>Description:  Work order ID.</para>
        /// </summary>
        public int WorkOrderID
        {
            get
            {
                return m_iWorkOrderID;
            }
            set
            {
                m_iWorkOrderID = value;
            }
        }//* int WorkOrderID

        /// <summary>
        /// 	<para>Description:  Lead time.</para>
        /// </summary>
        public int LeadTime
        {
            get
            {
                return m_iLeadTime;
            }
            set
            {
                m_iLeadTime = value;
            }
        }//* int LeadTime

        /// <summary>
        /// 	<para>Description:  Production sequence.</para>
        /// </summary>
        public int ProductionSequence
        {
            get
            {
                return m_iProductionSequence;
            }
            set
            {
                m_iProductionSequence = value;
            }
        }//* int ProductionSequence

        /// <summary>
        /// 	<para>Description:  Start date.</para>
        /// </summary>
        public DateTime StartDate
        {
            get
            {
                return m_dtStartDate;
            }
            set
            {
                m_dtStartDate = value;
            }
        }//* DateTime StartDate

        /// <summary>
        /// 	<para>Description:  Completion date.</para>
        /// </summary>
        public DateTime CompletionDate
        {
            get
            {
                return m_dtCompletionDate;
            }
            set
            {
                m_dtCompletionDate = value;
            }
        }//* DateTime CompletionDate

        /// <summary>
        /// 	<para>Description:  Multilevel BOM Instructions.</para>
        /// </summary>
        public MultilevelBomInstructionList Instructions { get; set; }

        /// <summary>
        /// 	<para>Description:  Parts associated with this assembly sequence.</para>
        /// </summary>
        public List<PartData> Parts { get; set; }
        #endregion Properties

        #region Constructors

        /// <summary>
        /// 	<para>Constructor</para>
        /// </summary>
        public AssemblyToScheduleData()
        {
            // The parameterless constructor zeroes the IDs and counts and sets both dates to
            // DateTime.MinValue; it does not assign m_iWorkOrderID, which therefore keeps the int
            // default of zero.
            m_iMasterScheduleID = 0;
            m_iAssemblySeqID = 0;
            m_iLeadTime = 0;
            m_iProductionSequence = 0;
            m_dtStartDate = DateTime.MinValue;
            m_dtCompletionDate = DateTime.MinValue;
            // Each instance gets its own empty Instructions and Parts, so callers can add to them
            // without a null check; the public setters can still replace them with another
            // collection or with null.
            Instructions = new MultilevelBomInstructionList();
            Parts = new List<PartData>();
        }//* @AssemblyToScheduleData

        /// <summary>
        /// 	<para>Description:  Constructor.</para>
        /// </summary>
        public AssemblyToScheduleData(
            int iMasterScheduleId,
            int iAssemblySeqID,
            int iWorkOrderID,
            int iLeadTime,
            int iProductionSequence,
            DateTime dtStartDate,
            DateTime dtCompletionDate)
        {
            // Values are stored exactly as passed: nothing checks that dtStartDate precedes
            // dtCompletionDate or that the IDs and lead time are positive, so a completion date
            // earlier than the start date, or a lead time of -1, is kept as given.
            m_iMasterScheduleID = iMasterScheduleId;
            m_iAssemblySeqID = iAssemblySeqID;
            m_iWorkOrderID = iWorkOrderID;
            m_iLeadTime = iLeadTime;
            m_iProductionSequence = iProductionSequence;
            m_dtStartDate = dtStartDate;
            m_dtCompletionDate = dtCompletionDate;
            Instructions = new MultilevelBomInstructionList();
            Parts = new List<PartData>();
        }//* @AssemblyToScheduleData(int, int, int, int, int, DateTime, DateTime)

        #endregion Constructors
        #region Private Data Members

        /// <summary>
        /// These fields back only the explicit properties; Instructions and Parts are
        /// auto-properties with no field declared here.
        /// </summary>
        private int m_iMasterScheduleID;
        private int m_iAssemblySeqID;
        private int m_iWorkOrderID;
        private int m_iLeadTime;
        private int m_iProductionSequence;
        private DateTime m_dtStartDate;
        private DateTime m_dtCompletionDate;

        #endregion Private Data Members
    }//* AssemblyToScheduleData
}
