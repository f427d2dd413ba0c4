/*
 * Data holders for the scheduler's work-order views: an assembly sequence with its rework details,
 * an assembly, a purchased part and a history entry, each paired with an ArrayList subclass whose
 * hiding indexer casts elements to that type. Values go in and out only through get/set properties
 * with no validation, so any value, null strings included, is accepted. ZALDETIAAssemblySeq is the
 * object the rework dialog reads to prefill its fields. HistoryEntryList overrides the
 * parameterless Sort to order entries with HistoryEntryComparer, earliest DateEntered first.
 */
using System;
using System.Collections;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Scheduling;
using System.Reflection;
using System.Windows.Forms;

namespace ZALDETIA.SchedulerNET
{
	/// <summary>
	/// Summary description for WorkorderSupportClass.
	/// </summary>

	public class ZALDETIAAssemblySeq
	{
		/// <summary>
		/// Each field backs the property of the same meaning one to one; strings start null,
		/// numbers zero and flags false until set, because the constructor assigns nothing.
		/// </summary>
		private string  gAssemblySequenceID ;
		private string  gAssemblyID;
		private string  gWorkOrderID;
		private int		iSequenceNumber;
		private bool	bSpecialOrder;
		/// <summary>
		/// A plain int here, unlike the AssemblyStatus enum used for the status in
		/// ReworkAssemblyData.
		/// </summary>
		private int		iStatus;
		private int		iMaxInScheduleStatus;
		private bool	bRework;
		/// <summary>
		/// Numeric rework code; the rework dialog matches it against ReworkCode.ID to preselect its
		/// code list.
		/// </summary>
		private int		iReworkCode;
        private string sReworkCodeName;
		private string	sReworkComment;
		private string	sReworkCause;
        private string  sEmployeeName;
		private bool	bRush;
		private bool	bReject;
		private string	sNote1;
		private string	sNote2;
        private bool    bReusePart;
        /// <summary>
        /// Employee ID kept as text, which the rework dialog selects by in edit mode; when no
        /// employee is chosen, that dialog produces either "0" or a Guid string.
        /// </summary>
        private string gReworkEmployeeID; 

        public string ReworkEmployeeID
        {
            get { return gReworkEmployeeID; }
            set { gReworkEmployeeID = value; }
        }
        public string EmployeeName
        {
            get { return sEmployeeName; }
            set { sEmployeeName = value; }
        }
		public string AssemblySequenceID
		{
			get
			{
				return gAssemblySequenceID;
			}
			set
			{
				gAssemblySequenceID = value;
			}
		}
		public string AssemblyID
		{
			get
			{
				return gAssemblyID;
			}
			set
			{
				gAssemblyID = value;
			}
		}
		public string WorkOrderID
		{
			get
			{
				return gWorkOrderID;
			}
			set
			{
				gWorkOrderID = value;
			}
		}
		public int SequenceNumber
		{
			get
			{
				return iSequenceNumber;
			}
			set
			{
				iSequenceNumber = value;
			}
		}
		public bool SpecialOrder
		{
			get
			{
				return bSpecialOrder;
			}
			set
			{
				bSpecialOrder = value;
			}
		}
		public int Status
		{
			get
			{
				return iStatus;
			}
			set
			{
				iStatus = value;
			}
		}
		public int MaximumStatusOnSchedules
		{
			get
			{
				return iMaxInScheduleStatus;
			}
			set
			{
				iMaxInScheduleStatus = value;
			}
		}
		public bool Rework
		{
			get
			{
				return bRework;
			}
			set
			{
				bRework = value;
			}
		}
		public int ReworkCode
		{
			get
			{
				return iReworkCode;
			}
			set
			{
				iReworkCode = value;
			}
		}
        public string ReworkCodeName
        {
            get
            {
                return sReworkCodeName;
            }
            set
            {
                sReworkCodeName = value;
            }
        }
		public string ReworkComment
		{
			get
			{
				return sReworkComment;
			}
			set
			{
				sReworkComment = value;
			}
		}
		public string ReworkCause
		{
			get
			{
				return sReworkCause;
			}
			set
			{
				sReworkCause = value;
			}
		}
		public bool Rush
		{
			get
			{
				return bRush;
			}
			set
			{
				bRush = value;
			}
		}
		public bool Reject
		{
			get
			{
				return bReject;
			}
			set
			{
				bReject = value;
			}
		}
		public string Note1
		{
			get
			{
				return sNote1;
			}
			set
			{
				sNote1 = value;
			}
		}
		public string Note2
		{
			get
			{
				return sNote2;
			}
			set
			{
				sNote2 = value;
			}
		}
        public bool ReusePart
        {
            get
            {
                return  bReusePart;
            }
            set
            {
                bReusePart = value;
            }
        }

		/// <summary>
		/// Empty constructor, so every field keeps its default until a setter runs.
		/// </summary>
		public ZALDETIAAssemblySeq()
		{
		
		}
			
	}

	/// <summary>
	/// Typed indexer over ArrayList. Items added through the untyped Add that are not
	/// ZALDETIAAssemblySeq throw InvalidCastException when read here.
	/// </summary>
	public class ZALDETIAAssemblySeqList : ArrayList
	{
		/// <summary>
		/// new hides ArrayList's object indexer so that callers get a typed element, and the setter
		/// takes only ZALDETIAAssemblySeq at compile time while Add still takes any object.
		/// </summary>
		new public ZALDETIAAssemblySeq this[int indexin]
		{
			get 
			{
				return (ZALDETIAAssemblySeq) (base[indexin]);
			}
			set 
			{
				base[indexin] = value;
			}
		}

	}

	/// <summary>
	/// Assembly header with the ID as text, name, quantity as a double, special-order flag,
	/// description and last-updated time.
	/// </summary>
	public class ZALDETIAAssembly
	{
		private string gID ;
		private string sName ;
		private double fQty ;
		private bool bSpecialOrder ;
		private string sDescription ;
		/// <summary>
		/// Reads as DateTime.MinValue until LastUpdated is set.
		/// </summary>
		private DateTime dtLastUpdated;

		public string ID
		{
			get
			{
				return gID;
			}
			set
			{
				gID = value;
			}
		}
		public string Name
		{
			get
			{
				return sName;
			}
			set
			{
				sName = value;
			}
		}
		public double Qty
		{
			get
			{
				return fQty;
			}
			set
			{
				fQty = value;
			}
		}
		public bool SpecialOrder
		{
			get
			{
				return bSpecialOrder;
			}
			set
			{
				bSpecialOrder = value;
			}
		}
		public string Description
		{
			get
			{
				return sDescription;
			}
			set
			{
				sDescription = value;
			}
		}
		public DateTime LastUpdated
		{
			get
			{
				return dtLastUpdated;
			}
			set
			{
				dtLastUpdated = value;
			}
		}

	}

	/// <summary>
	/// Typed view over ArrayList; reading an element of another type throws InvalidCastException.
	/// </summary>
	public class ZALDETIAAssemblyList : ArrayList
	{
		new public ZALDETIAAssembly this[int indexin]
		{
			get 
			{
				return (ZALDETIAAssembly) (base[indexin]);
			}
			set 
			{
				base[indexin] = value;
			}
		}

	}

	/// <summary>
	/// One purchased-part row: part number and sequence, owning assembly, an int status, purchase,
	/// expected, actual-received and last-received times, description, comment, cost, quantity and
	/// a PO number.
	/// </summary>
	public class PurchasePartView
	{
		private string sPartNumber;
		private int iPartSequence;
		private string sAssembly;
		private int iStatus;
		private DateTime dtPurchaseDate;
		private DateTime dtExpectedDate;
		private string sDescription;
		private string sComment;
		private double fCost;
		private double fQty;
        /// <summary>
        /// DateTime fields that are never set read as DateTime.MinValue.
        /// </summary>
        private DateTime dActualReceivedDate;
        private DateTime dLastReceivedDate;

        /// <summary>
        /// Starts as string.Empty, so PONum reads as an empty string rather than null until it is
        /// assigned; the other strings in this class start null.
        /// </summary>
        private string m_sPONum = string.Empty;
        public string PONum
        {
            get { return m_sPONum; }
            set { m_sPONum = value; }
        }
		public double Qty
		{
			get
			{
				return fQty;
			}
			set
			{
				fQty = value;
			}
		}
		public string PartNumber
		{
			get
			{
				return sPartNumber;
			}
			set
			{
				sPartNumber = value;
			}
		}
		public int PartSequence
		{
			get
			{
				return iPartSequence;
			}
			set
			{
				iPartSequence = value;
			}
		}
		public string Assembly
		{
			get
			{
				return sAssembly;
			}
			set
			{
				sAssembly = value;
			}
		}
		public int Status
		{
			get
			{
				return iStatus;
			}
			set
			{
				iStatus = value;
			}
		}
		public DateTime PurchaseDate
		{
			get
			{
				return dtPurchaseDate;
			}
			set
			{
				dtPurchaseDate = value;
			}
		}
		public DateTime ExpectedDate
		{
			get
			{
				return dtExpectedDate;
			}
			set
			{
				dtExpectedDate = value;
			}
		}
		public string Description
		{
			get
			{
				return sDescription;
			}
			set
			{
				sDescription = value;
			}
		}
		public string Comment
		{
			get
			{
				return sComment;
			}
			set
			{
				sComment = value;
			}
		}
		public double Cost
		{
			get
			{
				return fCost;
			}
			set
			{
				fCost = value;
			}
		}
        public DateTime ActualReceivedDate
        {
            get
            {
                return dActualReceivedDate;
            }
            set
            {
                dActualReceivedDate = value;
            }
        }
        public DateTime LastReceivedDate
        {
            get
            {
                return dLastReceivedDate;
            }
            set
            {
                dLastReceivedDate = value;
            }
        }


	}

	public class PurchasePartViewList : ArrayList
	{
		new public PurchasePartView this[int indexin]
		{
			get 
			{
				return (PurchasePartView) (base[indexin]);
			}
			set 
			{
				base[indexin] = value;
			}
		}
		public override void Sort()
		{
			IComparer myComparer = new HistoryEntryComparer();
			Sort(myComparer);
		}

	}

	/// <summary>
	/// One history record: title and message text, the time it was entered, user and machine as
	/// Guids plus their names, and a HistorySources value for its source.
	/// </summary>
	public class HistoryEntry
	{
		private string				sTitle;
		private string				sMessage;
        private DateTime            dtDateEntered;
		/// <summary>
		/// Guid fields stay Guid.Empty until they are set.
		/// </summary>
		private Guid				gUserID;
		private Guid				gMachineID;
        private string              sMachineName;
        private string              sUserName;
        private HistorySources      hsHistorySource;
    
        private Guid                gAssemblyID;

        public string MachineName
        {
            get
            {
                return sMachineName;
            }
            set
            {
                sMachineName = value;
            }

        }


		public string Title
		{
			get
			{
				return sTitle;
			}
			set
			{
				sTitle = value;
			}
		}
		
		public string Message
		{
			get
			{
				return sMessage;
			}
			set
			{
				sMessage = value;
			}
		}
		
        public DateTime DateEntered
		{
			get
			{
				return dtDateEntered;
			}
			set
			{
				dtDateEntered = value;
			}
		}
		
		public Guid UserID
		{
			get
			{
				return gUserID;
			}
			set
			{
				gUserID = value;
			}
		}
		
		public Guid MachineID
		{
			get
			{
				return gMachineID;
			}
			set
			{
				gMachineID = value;
			}
		}
		
        public string UserName
		{
			get
			{
				return sUserName;
			}
			set
			{
				sUserName = value;
			}
		}

        public HistorySources Source
        {
            get
            {
                return hsHistorySource;
            }
            set
            {
                hsHistorySource = value;
            }
        }


	}

	public class HistoryEntryList : ArrayList
	{
		/// <summary>
		/// Typed read of an element; the setter stores the value unchanged in the base list.
		/// </summary>
		new public HistoryEntry this[int indexin]
		{
			get 
			{
				return (HistoryEntry) (base[indexin]);
			}
			set 
			{
				base[indexin] = value;
			}
		}
		/// <summary>
		/// Replaces the default parameterless Sort with ordering by DateEntered; Sort(IComparer) is
		/// a different ArrayList overload, so this call does not recurse.
		/// </summary>
		public override void Sort()
		{
			IComparer myComparer = new HistoryEntryComparer();
			Sort(myComparer);
		}

	}

	/// <summary>
	/// Orders entries by DateEntered with DateTime.Compare, which is negative when the first is
	/// earlier, zero when the times are equal and positive when it is later, giving earliest-first
	/// order. Both arguments are cast to HistoryEntry, so any other type throws
	/// InvalidCastException.
	/// </summary>
	public class HistoryEntryComparer : IComparer 
	{
		public	int Compare(Object obj1, Object obj2)
		{
			HistoryEntry item1 = (HistoryEntry) obj1;
			HistoryEntry item2 = (HistoryEntry) obj2;
			return DateTime.Compare(item1.DateEntered, item2.DateEntered);
		}
	}

}
