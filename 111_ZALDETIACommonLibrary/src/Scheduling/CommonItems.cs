/*
 * Plain data holders for scheduling items: a bill-of-materials entry (BOMItem) that owns lists of
 * name/value instructions and material entries (MBOMItem), and a purchase record (PurchaseItem).
 * Each type has a CloneMe that builds a new instance and copies every field. BOMItem goes one
 * level deeper and clones each element of its two lists, and the two list classes clone element by
 * element. A clone therefore shares no mutable object with its source, so callers can edit copies
 * without touching the originals. Apart from CloneMe, the types are fields behind get/set
 * properties that store values as given, with no checks.
 */
using System;
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary.Scheduling
{
    /// <summary>
    /// One named BOM entry with a value, plus the instructions and material entries that belong to
    /// it.
    /// </summary>
    public class BOMItem 
    {
        private string  m_sBOMName;
        private string  m_sBOMValue;
        /// <summary>
        /// Created empty in the constructor so Add works at once; the Instructions setter can
        /// replace it with another list, and CloneMe then walks that list.
        /// </summary>
        private List<Instruction> m_oInstructions;
        private List<MBOMItem> m_oMBOMs;
    
        /// <summary>
        /// Starts with empty strings and empty lists rather than nulls, so CloneMe can run on a
        /// fresh instance.
        /// </summary>
        public BOMItem()
        {
            m_sBOMName = "";
            m_sBOMValue = "";
            m_oInstructions = new List<Instruction>();
            m_oMBOMs = new List<MBOMItem>();
        }
        
        /// <summary>
        /// Copies the two strings and builds new lists of cloned Instruction and MBOMItem objects,
        /// so changing the clone's lists leaves this item alone. An item with 2 instructions and 1
        /// material entry yields a clone holding 2 new Instruction objects and 1 new MBOMItem.
        /// </summary>
        public BOMItem CloneMe()
        {
            BOMItem bi = new BOMItem();
            bi.BOMName = this.m_sBOMName;
            bi.BOMValue = this.m_sBOMValue;
            // bi.Instructions can take Add here because the new BOMItem's constructor already
            // created an empty list.
            foreach(Instruction instruction in this.m_oInstructions)
            {
                bi.Instructions.Add(instruction.CloneMe());
            }
            
            foreach(MBOMItem mbom in this.m_oMBOMs)
            {
                bi.MBOM.Add(mbom.CloneMe());
            }
            return bi;
        }
        public string BOMName
        {
            get
            {
                return m_sBOMName;
            }
            set
            {
                m_sBOMName = value;
            }
        }
        
        public string BOMValue
        {
            get
            {
                return m_sBOMValue;
            }
            set
            {
                m_sBOMValue = value;
            }
        }
        
        /// <summary>
        /// The setter stores the caller's list itself, not a copy, so later changes the caller
        /// makes to that list show up in this item.
        /// </summary>
        public List<Instruction> Instructions
        {
            get
            {
                return m_oInstructions;
            }
            set
            {
                m_oInstructions = value;
            }
        }

        /// <summary>
        /// Same as Instructions: the caller's list is stored as is, so this item and the caller
        /// share it.
        /// </summary>
        public List<MBOMItem> MBOM
        {
            get
            {
                return m_oMBOMs;
            }
            set
            {
                m_oMBOMs = value;
            }
        }

        public void LoadSerialization(string xml)
        {
        }

        public string GetSerialization()
        {
            return "";
        }    
                
    }
    
    /// <summary>
    /// Typed list of BOM entries.
    /// </summary>
    public class BOMItemList : System.Collections.Generic.List<BOMItem>
    {
        /// <summary>
        /// Clones each item in order, so the new list has the same count and order and contains no
        /// object from this list.
        /// </summary>
        public BOMItemList CloneMe()
        {
            BOMItemList bil = new BOMItemList();
            foreach(BOMItem item in this)
            {
                bil.Add(item.CloneMe());
            }
            return bil;
        }
    }
    
    
    /// <summary>
    /// A name/value pair attached to a BOMItem.
    /// </summary>
    public class Instruction
    {
        private string  m_sName;
        private string  m_sValue;
        
        public Instruction()
        {
            m_sName = "";
            m_sValue = "";
        }
        
        /// <summary>
        /// Both fields are strings, so copying the references gives an independent copy.
        /// </summary>
        public Instruction CloneMe()
        {
            return new Instruction(){Name = this.m_sName, Value = this.m_sValue};
        }
        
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

        
    }
    
    
    /// <summary>
    /// A material entry: an ID, a numeric value, a custom-order flag, a quantity and a unit of
    /// measure.
    /// </summary>
    public class MBOMItem
    {
        private string  m_sID;
        private double m_fValue;
        private bool    m_bCustomOrder;
        private double m_fQuantity;
        private string  m_sUOM;
        
        /// <summary>
        /// Quantity is not assigned and keeps the default 0; UOM is not assigned either, so it
        /// starts as null while MBOMID starts as an empty string.
        /// </summary>
        public MBOMItem()
        {
            m_sID = "";
            m_fValue = 0;
            m_bCustomOrder = false;
        }
        
        /// <summary>
        /// Copies all five fields through the public setters; each is a value type or a string, so
        /// the clone shares nothing with this instance.
        /// </summary>
        public MBOMItem CloneMe()
        {
            return new MBOMItem(){MBOMID = this.m_sID, MBOMValue = this.m_fValue, CustomOrder = this.m_bCustomOrder, Quantity = this.m_fQuantity, UOM = this.m_sUOM};
        }
        
        public string MBOMID
        {
            get
            {
                return m_sID;
            }
            set
            {
                m_sID = value;
            }
        }
        
        public double MBOMValue
        {
            get
            {
                return m_fValue;
            }
            set
            {
                m_fValue = value;
            }
        }
        
        public bool CustomOrder
        {
            get
            {
                return m_bCustomOrder;
            }
            set
            {
                m_bCustomOrder = value;
            }
        }

        public double Quantity
        {
            get
            {
                return m_fQuantity;
            }
            set
            {
                m_fQuantity = value;
            }
        }
        
        public string UOM
        {
            get
            {
                return m_sUOM;
            }
            set
            {
                m_sUOM = value;
            }
        }
    }
    
    /// <summary>
    /// A purchase record: item and line-item IDs, vendor, order status, three dates, purchase-order
    /// number and quantity received.
    /// </summary>
    public class PurchaseItem
    {
        private Guid m_gItemID;
        private Guid m_gLineItemID;
        private int m_iVendorID;
        private string m_sName;
        private string m_sValue;
        private string m_sVendorName;
        private OrderItemStatus m_eStatus;
        private DateTime m_dtOrderDate;
        private DateTime m_dtReceiveDate;
        private DateTime m_dtEstReceiveDate;
        private string m_sPONumber;
        private double m_fQtyReceived;
        /// <summary>
        /// Every field gets a non-null start value: empty strings, Guid.Empty for both IDs, 0 for
        /// vendor and quantity, DateTime.MinValue for the three dates, and NotOrdered for status.
        /// </summary>
        public PurchaseItem()
        {
            m_gItemID = Guid.Empty;
            m_gLineItemID = Guid.Empty;
            m_iVendorID = 0;
            m_sName = "";
            m_sValue = "";
            m_sPONumber = "";
            m_sVendorName = "";
            m_eStatus = OrderItemStatus.NotOrdered;
            m_dtOrderDate = DateTime.MinValue;
            m_dtReceiveDate = DateTime.MinValue;
            m_dtEstReceiveDate = DateTime.MinValue;
            m_fQtyReceived = 0;
        }
        
        /// <summary>
        /// The initializer can set private fields directly because it runs inside PurchaseItem;
        /// LineItemID goes through its property instead, with the same effect. All twelve fields
        /// are copied.
        /// </summary>
        public PurchaseItem CloneMe()
        {
            return new PurchaseItem(){
                                       m_gItemID = this.m_gItemID,
                                       LineItemID = this.m_gLineItemID,
                                       m_iVendorID = this.m_iVendorID, 
                                       m_sName = this.m_sName,
                                       m_sValue = this.m_sValue,
                                       m_eStatus = this.m_eStatus,
                                       m_dtOrderDate = this.m_dtOrderDate,
                                       m_dtReceiveDate = this.m_dtReceiveDate,
                                       m_dtEstReceiveDate = this.m_dtEstReceiveDate,
                                       m_sPONumber = this.m_sPONumber,
                                       m_sVendorName = this.m_sVendorName,
                                       m_fQtyReceived = this.m_fQtyReceived
                                      };
        }
        
        public Guid ItemID
        {
            get
            {
                return m_gItemID;
            }
            set
            {
                m_gItemID = value;
            }
        }
        
        public Guid LineItemID
        {
            get
            {
                return m_gLineItemID;
            }
            set
            {
                m_gLineItemID = value;
            }
        }
        
        public int VendorID
        {
            get
            {
                return m_iVendorID;
            }
            set
            {
                m_iVendorID = value;
            }
        }
        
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
        
        public string VendorName
        {
            get
            {
                return m_sVendorName;
            }
            set
            {
                m_sVendorName = value;
            }
        }
        public OrderItemStatus Status
        {
            get
            {
                return m_eStatus;
            }
            set
            {
                m_eStatus = value;
            }
        }
        
        public DateTime OrderDate
        {
            get
            {
                return m_dtOrderDate;
            }
            set
            {
                m_dtOrderDate = value;
            }
        }
        public DateTime ReceiveDate
        {
            get
            {
                return m_dtReceiveDate;
            }
            set
            {
                m_dtReceiveDate = value;
            }
        }
        public DateTime EstReceiveDate
        {
            get
            {
                return m_dtEstReceiveDate;
            }
            set
            {
                m_dtEstReceiveDate = value;
            }
        }
        public string PONumber
        {
            get
            {
                return m_sPONumber;
            }
            set
            {
                m_sPONumber = value;
            }
        }
        public double QtyReceived
        {
            get
            {
                return m_fQtyReceived;
            }
            set
            {
                m_fQtyReceived = value;
            }
        }
    }
    
    /// <summary>
    /// Typed list of purchase records.
    /// </summary>
    public class PurchaseItemList : System.Collections.Generic.List<PurchaseItem>
    {
        /// <summary>
        /// Clones each record in order into a new list of the same length.
        /// </summary>
        public PurchaseItemList CloneMe()
        {
            PurchaseItemList pil = new PurchaseItemList();
            foreach(PurchaseItem pi in this)
            {
                pil.Add(pi.CloneMe());
            }
            return pil;
        }
    }
}
