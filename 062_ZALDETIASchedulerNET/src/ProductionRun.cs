/*
 * Models a production run: its name, schedule number, status, run type, hours, estimated and
 * actual start and completion dates, the work orders and workstations it holds, the line item
 * Guids and work order IDs it covers, and ten free-text head fields. The constructor gives every
 * collection an empty instance and every head field an empty string, and CloneMe produces a
 * separate run object from the current one. Apart from CloneMe and ToString the class is plain
 * get/set properties over private fields, with no validation or cross-field rules.
 */
using System;
using System.Collections.Generic;

using ZALDETIA.CommonLibrary.Scheduling;

namespace ZALDETIA.SchedulerNET
{
    public class ProductionRun
    {
        /// <summary>
        /// m_sRunName is never given a starting value, so Name and ToString return null until a
        /// name is set.
        /// </summary>
        private string              m_sRunName;
        private int                 m_iRunID;
        private WorkOrderList       m_oRunOrders;
        /// <summary>
        /// Not set by the constructor, so Status starts at the enum's zero value and the dates
        /// below start at DateTime.MinValue until assigned.
        /// </summary>
        private ProductionRunStatus m_eStatus;
        private double              m_fTotalHours;
        private DateTime            m_dtEstimatedStart;
        private DateTime            m_dtEstimatedComplete;
        private List<Guid>          m_alLineItems;
        private string              m_sScheduleNumber;

        private ProductionRunType   m_eRunType;

        #region Head Fields
        private string              m_sHeadField1;
        private string              m_sHeadField2;
        private string              m_sHeadField3;
        private string              m_sHeadField4;
        private string              m_sHeadField5;
        private string              m_sHeadField6;
        private string              m_sHeadField7;
        private string              m_sHeadField8;
        private string              m_sHeadField9;
        private string              m_sHeadField10;
        #endregion

        private DateTime            m_dtActualStart;
        private DateTime            m_dtActualComplete;

        private List<int>           m_alWorkOrders;
        private WorkstationList     m_oWorkstations;


        public ProductionRun()
        {
            m_alLineItems    = new List<Guid>();
            m_alWorkOrders   = new List<int>();
            m_oWorkstations  = new WorkstationList();
            m_oRunOrders     = new WorkOrderList();
            // New runs start with schedule number "100" and the Standard run type rather than null
            // or the enum default.
            m_sScheduleNumber = "100";
            m_sHeadField1 = "";
            m_sHeadField2 = "";
            m_sHeadField3 = "";
            m_sHeadField4 = "";
            m_sHeadField5 = "";
            m_sHeadField6 = "";
            m_sHeadField7 = "";
            m_sHeadField8 = "";
            m_sHeadField9 = "";
            m_sHeadField10 = "";
            m_eRunType = ProductionRunType.Standard;
        }

        /// <summary>
        /// Copies every stored value into a new run through its property setters. Orders and
        /// Workstations come from their own CloneMe methods, so CloneMe needs both to be non-null.
        /// LineItems and WorkOrders are copied with AddRange into the new run's own lists; since
        /// Guid and int are value types, later changes to either run's lists do not affect the
        /// other, and a null list makes AddRange throw ArgumentNullException.
        /// </summary>
        public ProductionRun CloneMe()
        {
            ProductionRun clone = new ProductionRun();

            clone.Name                  = m_sRunName;
            clone.ScheduleNumber        = m_sScheduleNumber;
            clone.ID                    = m_iRunID;
            clone.Orders                = m_oRunOrders.CloneMe();
            clone.Status                = m_eStatus;
            clone.TotalHours            = m_fTotalHours;
            clone.EstimatedStartDate    = m_dtEstimatedStart;
            clone.EstimatedCompleteDate = m_dtEstimatedComplete;
            clone.ActualStartDate       = m_dtActualStart;
            clone.ActualCompleteDate    = m_dtActualComplete;
            clone.LineItems.AddRange(m_alLineItems);
            clone.WorkOrders.AddRange(m_alWorkOrders);
            clone.Workstations          = m_oWorkstations.CloneMe();

            clone.RunType = m_eRunType;

            // Head fields are copied through the getters, which read the same fields that the
            // lines above use directly.
            clone.HeadField1 = HeadField1;
            clone.HeadField2 = HeadField2;
            clone.HeadField3 = HeadField3;
            clone.HeadField4 = HeadField4;
            clone.HeadField5 = HeadField5;
            clone.HeadField6 = HeadField6;
            clone.HeadField7 = HeadField7;
            clone.HeadField8 = HeadField8;
            clone.HeadField9 = HeadField9;
            clone.HeadField10 = HeadField10;

            return clone;
        }

        /// <summary>
        /// String conversion shows only the run name, not the schedule number or ID.
        /// </summary>
        public override string ToString()
        {
            return m_sRunName;
        }

        #region Accessors

        public string Name
        {
            get { return m_sRunName; }
            set { m_sRunName = value; }
        }

        public string ScheduleNumber
        {
            get { return m_sScheduleNumber; }
            set { m_sScheduleNumber = value; }
        }

        public int ID
        {
            get { return m_iRunID; }
            set { m_iRunID = value; }
        }

        /// <summary>
        /// Orders and Workstations setters store the given reference as is, so the run and the
        /// caller share the same list object.
        /// </summary>
        public WorkOrderList Orders
        {
            get { return m_oRunOrders; }
            set { m_oRunOrders = value; }
        }

        public DateTime EstimatedStartDate
        {
            get { return m_dtEstimatedStart;  }
            set { m_dtEstimatedStart = value; }
        }

        public DateTime EstimatedCompleteDate
        {
            get { return m_dtEstimatedComplete;  }
            set { m_dtEstimatedComplete = value; }
        }

        public DateTime ActualStartDate
        {
            get { return m_dtActualStart;  }
            set { m_dtActualStart = value; }
        }

        public DateTime ActualCompleteDate
        {
            get { return m_dtActualComplete;  }
            set { m_dtActualComplete = value; }
        }

        public ProductionRunStatus Status
        {
            get { return m_eStatus; }
            set { m_eStatus = value; }
        }

        public double TotalHours
        {
            get { return m_fTotalHours; }
            set { m_fTotalHours = value; }
        }

        /// <summary>
        /// LineItems and WorkOrders setters replace the list reference, so a list assigned here is
        /// shared with the caller rather than copied.
        /// </summary>
        public List<Guid> LineItems
        {
            get { return m_alLineItems; }
            set { m_alLineItems = value; }
        }

        public List<int> WorkOrders
        {
            get { return m_alWorkOrders; }
            set { m_alWorkOrders = value; }
        }

        public WorkstationList Workstations
        {
            get { return m_oWorkstations; }
            set { m_oWorkstations = value; }
        }

        public ProductionRunType RunType
        {
            get { return m_eRunType; }
            set { m_eRunType = value; }
        }
        
        /// <summary>
        /// The ten head fields have no fixed meaning here; each is an independent string that
        /// starts empty and accepts null.
        /// </summary>
        public string HeadField1
        {
            get { return m_sHeadField1; }
            set { m_sHeadField1 = value; }
        }

        public string HeadField2
        {
            get { return m_sHeadField2; }
            set { m_sHeadField2 = value; }
        }

        public string HeadField3
        {
            get { return m_sHeadField3; }
            set { m_sHeadField3 = value; }
        }

        public string HeadField4
        {
            get { return m_sHeadField4; }
            set { m_sHeadField4 = value; }
        }

        public string HeadField5
        {
            get { return m_sHeadField5; }
            set { m_sHeadField5 = value; }
        }

        public string HeadField6
        {
            get { return m_sHeadField6; }
            set { m_sHeadField6 = value; }
        }

        public string HeadField7
        {
            get { return m_sHeadField7; }
            set { m_sHeadField7 = value; }
        }

        public string HeadField8
        {
            get { return m_sHeadField8; }
            set { m_sHeadField8 = value; }
        }

        public string HeadField9
        {
            get { return m_sHeadField9; }
            set { m_sHeadField9 = value; }
        }

        public string HeadField10
        {
            get { return m_sHeadField10; }
            set { m_sHeadField10 = value; }
        }
        #endregion
    }
}
