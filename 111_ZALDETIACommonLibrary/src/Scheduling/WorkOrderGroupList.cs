/*
 * A List of WorkOrderGroup objects with list-level settings (drag-and-drop result and target,
 * shipment ID and status move) that converts to and from a workordergrouplist XML document. Both
 * XML methods create a BaseSerialization helper when they need it, use it for the list's own
 * public properties, handle the nested groups themselves, and set the helper back to null before
 * returning. The list also offers a CloneMe that clones each group and two in-place binary
 * insertion sorts: descending by DropNumber and ascending by Ordering.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Reflection;
using System.Xml;
using System.IO;

namespace ZALDETIA.CommonLibrary.Scheduling
{
    /// <summary>
    /// A list of WorkOrderGroup's.
    /// </summary>
    public class WorkOrderGroupList : List<WorkOrderGroup>
    {
        #region Private Class Members
        private bool m_bDragNDropSuccess;
        private string m_sDragNDropTo;
        /// <summary>
        /// Helper used only within a LoadSerialization or GetSerialization call; both methods set
        /// it back to null at their end.
        /// </summary>
        private BaseSerialization m_oBaseSerialization;
        private int m_ShipmentID;
        private byte m_StatusMove;

        #endregion

        #region Public Class Accessors

        /// <summary>
        /// Hides List's indexer. GetProperties in the XML methods also returns this indexer, and
        /// the Serialization(false) attribute marks it for BaseSerialization.
        /// </summary>
        [Serialization(false)]
        public new WorkOrderGroup this[int indexin]
        {
            get { return (WorkOrderGroup)base[indexin]; }
            set { base[indexin] = (WorkOrderGroup)value; }
        }

        public bool DragNDropSuccess
        {
            get { return m_bDragNDropSuccess; }
            set { m_bDragNDropSuccess = value; }
        }

        public string DragNDropTo
        {
            get { return m_sDragNDropTo; }
            set { m_sDragNDropTo = value; }
        }

        public WorkOrderGroupList()
        {
            m_bDragNDropSuccess = false;
            m_sDragNDropTo = "";
        }

        public void LoadSerialization(string sXML)
        {

            if (m_oBaseSerialization == null) 
            {
                m_oBaseSerialization = new BaseSerialization();
            
            }
            PropertyInfo[] PI = this.GetType().GetProperties();
            // When the helper reports failure, the list is left unchanged; otherwise it is cleared
            // and refilled with one group per workordergroup element under workordergroups, each
            // loaded from its own OuterXml.
            if (m_oBaseSerialization.LoadSerialization(sXML, this.GetType(), this, PI))
            {
                XmlDocument oXmlDoc = new XmlDocument();

                oXmlDoc.LoadXml( sXML);
                XmlNodeList workOrderNodeList = oXmlDoc.SelectNodes("//workordergrouplist/workordergroups/workordergroup");

                Clear();
                for (int i = 0; i < workOrderNodeList.Count; i++)
                {
                    XmlNode currentNode = workOrderNodeList[i];
                    WorkOrderGroup workOrderGroup = new WorkOrderGroup();
                    workOrderGroup.LoadSerialization(currentNode.OuterXml);
                    Add(workOrderGroup);
                }
                workOrderNodeList = null;
            }
            m_oBaseSerialization = null;
        }

        public string GetSerialization()
        {

            if (m_oBaseSerialization == null)
            {
                m_oBaseSerialization = new BaseSerialization();

            }
            System.Text.StringBuilder workOrderGroupBuilder = new System.Text.StringBuilder();

            // Not wrapped in using; the explicit Flush and Close below finish the document before
            // the builder is read.
            System.Xml.XmlWriter oXmlTextWriter;
            oXmlTextWriter = System.Xml.XmlWriter.Create(workOrderGroupBuilder, XmlSettingHelper.GetSettings());


            oXmlTextWriter.WriteStartElement("workordergrouplist");
            // The Version attribute comes from the helper and is written before the list's
            // properties and before the workordergroups wrapper that LoadSerialization reads
            // groups from.
            oXmlTextWriter.WriteAttributeString("Version", m_oBaseSerialization.Version.ToString());

        
            PropertyInfo[] PI = this.GetType().GetProperties();
            m_oBaseSerialization.GetSerialization(oXmlTextWriter, this.GetType(), this, PI);

            oXmlTextWriter.WriteStartElement("workordergroups", null);
            foreach (WorkOrderGroup workOrderGroup in this) 
            {
                workOrderGroup.GetSerialization(oXmlTextWriter);
            }
            oXmlTextWriter.WriteEndElement();

            oXmlTextWriter.WriteEndElement();
            oXmlTextWriter.Flush();
            oXmlTextWriter.Close();


            m_oBaseSerialization = null;
            return workOrderGroupBuilder.ToString();
        }

        public int ShipmentID
        {
            get { return m_ShipmentID; }
            set { m_ShipmentID = value; }
        }

        public byte StatusMove
        {
            get { return m_StatusMove; }
            set { m_StatusMove = value; }
        }

        /// <summary>
        /// Sets StatusMove and ShipmentID together; the list's contents are not changed.
        /// </summary>
        public void MoveTo(byte Status, int ShipmentID)
        {
            m_StatusMove = Status;
            m_ShipmentID = ShipmentID;
        }

        #region CloneMe
        /// <summary>
        /// Each group is cloned through WorkOrderGroup.CloneMe, so the groups keep their IDs;
        /// list-level values such as ShipmentID, StatusMove and the drag-and-drop fields are not
        /// carried over.
        /// </summary>
        public WorkOrderGroupList CloneMe()
        {
            var newWOGList = new WorkOrderGroupList();
            foreach (var item in this)
            {
                newWOGList.Add(item.CloneMe());
            }
            return newWOGList;
        }
        #endregion

        #endregion

        #region Sort By Drop Number

        /// <summary>
        /// Sort the list by DropNumber
        /// </summary>
        public void SortbyDropNumber()
        {
            // Binary insertion sort into descending DropNumber order. The search moves right while
            // the earlier value is greater, so a new element goes before existing equal values.
            // Example: with [5,3] and then 4, the search checks 3 (4<3 is false, so end=1) and
            // then 5 (4<5, so start=1), and 4 is swapped into index 1, giving [5,4,3].
            for (int i = 1; i < this.Count; i++)
            {
                int iElem = ((WorkOrderGroup)this[i]).DropNumber;

                int recStart = 0;
                int recEnd = i;

                while (recStart < recEnd)
                {
                    int res = (recStart + recEnd) / 2;
                    int res2 = ((WorkOrderGroup)this[res]).DropNumber;
                    if (iElem < res2)
                        recStart = res + 1;
                    else
                        recEnd = res;
                }

                // Moves the element from index i down to recStart by adjacent swaps, which keeps
                // every element between them in order.
                for (int j = i; j > recStart; j--)
                {
                    Swap(j - 1, j);
                }
            }
        }
        #endregion

        #region Sort By Ordering

        /// <summary>
        /// Sort the list by Ordering
        /// </summary>
        public void SortMe()
        {
            // Same insertion pattern, but ascending by Ordering. Because an equal value moves the
            // search right, a new element goes after existing equals, so groups with the same
            // Ordering keep their relative order. Example: with [1,3] and then 2, the search
            // checks 3 and then 1, and 2 lands at index 1, giving [1,2,3].
            for (int i = 1; i < this.Count; i++)
            {
                int iElem = ((WorkOrderGroup)this[i]).Ordering;

                int recStart = 0;
                int recEnd = i;

                while (recStart < recEnd)
                {
                    int res = (recStart + recEnd) / 2;
                    int res2 = ((WorkOrderGroup)this[res]).Ordering;
                    if (iElem >= res2)
                        recStart = res + 1;
                    else
                        recEnd = res;
                }

                for (int j = i; j > recStart; j--)
                {
                    Swap(j - 1, j);
                }
            }
        }
        /// <summary>
        /// Works through the hiding indexer, which passes straight through to List's own indexer.
        /// </summary>
        private void Swap(int i, int j)
        {
            WorkOrderGroup tempWorkOrderGroup = this[i];
            this[i] = this[j];
            this[j] = tempWorkOrderGroup;
        }
        #endregion
    }
}
