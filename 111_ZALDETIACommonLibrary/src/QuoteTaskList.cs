/*
 * Holds the quote tasks of a workflow and adds sorting, paging, cloning and deadline calculation,
 * plus XML and binary forms that carry TotalTaskCount alongside the items. QuoteTaskComparer
 * supplies the sort order, putting the chosen key first and falling back on the others. Link lists
 * are loaded against an already filled task list, because each link resolves its tasks by
 * searching it.
 */
using System;
using System.IO;
using System.Xml;
using System.Text;
using System.Globalization;
using System.Collections.Generic;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    public class QuoteTaskList : WorkflowTaskList
    {
        #region Constructors

        public QuoteTaskList()
            : base() { }

        #endregion

        /// <summary>
        /// Set by callers or by loading; this class never derives it from the items.
        /// </summary>
        public int TotalTaskCount { get; set; }

        public void Sort(QuoteTaskSortOptions option)
        {
            base.Sort(new QuoteTaskComparer(option));
        }

        /// <summary>
        /// Walks the list once and copies items whose position lies in [index, index + length):
        /// index 2 and length 3 take positions 2, 3 and 4. An index past the end, a negative index
        /// or a length of 0 gives an empty list; the result shares the task objects and its
        /// TotalTaskCount stays 0.
        /// </summary>
        public QuoteTaskList GetRange(int index, int length)
        {
            QuoteTaskList ret_val = new QuoteTaskList();
            int count = 0;
            bool add = false;
            foreach (QuoteTask t in this)
            {
                if (count == index)
                    add = true;

                if (count == index + length)
                    break;

                if (add) ret_val.Add(t);

                ++count;
            }

            return ret_val;
        }

        /// <summary>
        /// Each task's Clone gives the source and the copy the same new SerializationGuid, which
        /// lets QuoteWFLinkList.Clone rebind links to the copies, so tasks must be cloned before
        /// their links.
        /// </summary>
        public QuoteTaskList Clone(Guid quoteID, string quoteNumber)
        {
            QuoteTaskList clone = new QuoteTaskList();
            foreach (QuoteTask task in this)
                clone.Add(task.Clone(quoteID, quoteNumber));

            return clone;
        }

        /// <summary>
        /// Complete, dismissed and unreachable tasks keep their deadline. Otherwise the deadline is
        /// the day before the earliest-starting child, or numDays - 1 when no child starts earlier,
        /// but never before the task's own end day: with numDays 30, children starting on days 10
        /// and 15 and EndDay 12, the result is 12 rather than 9.
        /// </summary>
        public void CalculateDeadline(QuoteTask oTask, int numDays)
        {
            switch (oTask.Status)
            {
                case QuoteTaskStatuses.Complete:
                case QuoteTaskStatuses.Dismissed:
                case QuoteTaskStatuses.Unreachable:
                    return;
                default:
                    break;
            }
            int lowStartDay = numDays;

            foreach (QuoteWFLink oLink in oTask.ChildLinks)
            {
                QuoteTask oChildTask = oLink.ChildTask;

                if (oChildTask.StartDay < lowStartDay)
                    lowStartDay = oChildTask.StartDay;
            }

            oTask.DeadlineDay = lowStartDay - 1;

            if (oTask.DeadlineDay < oTask.EndDay)
                oTask.DeadlineDay = oTask.EndDay;
        }

        /// <summary>
        /// Each task depends only on its children's start days, so list order does not change the
        /// results.
        /// </summary>
        public void CalculateDeadlines(int numDays)
        {
            foreach (QuoteTask oQuoteTask in this)
                CalculateDeadline(oQuoteTask, numDays);
        }

        /// <summary>
        /// Scans the whole list and returns the last task with that instance, or null when none
        /// matches.
        /// </summary>
        public QuoteTask GetTaskByInstance(int taskInstance)
        {
            QuoteTask foundTask = null;

            foreach (QuoteTask task in this)
                if (task.Instance == taskInstance)
                    foundTask = task;

            return foundTask;
        }

        /// <summary>
        /// Hides the base indexer to return a QuoteTask; the cast throws if the named item is
        /// another task type.
        /// </summary>
        public new QuoteTask this[string name]
        {
            get { return (QuoteTask)base[name]; }
        }

        /// <summary>
        /// Produces a QuoteTaskList element holding TotalTaskCount and a QuoteTasks element with
        /// each task's XML inserted raw, which is the layout LoadSerialization reads back.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriter w = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

            IFormatProvider format = CultureInfo.InvariantCulture;

            w.WriteStartElement("QuoteTaskList");
            w.WriteStartElement("TotalTaskCount");
            w.WriteString(TotalTaskCount.ToString(format));
            w.WriteEndElement();

            w.WriteStartElement("QuoteTasks");
            foreach (QuoteTask oQuoteTask in this)
            {
                w.WriteRaw(oQuoteTask.GetSerialization());
            }
            w.WriteEndElement();

            w.WriteEndElement();

            w.Flush();
            w.Close();

            return sb.ToString();
        }

        /// <summary>
        /// Reads TotalTaskCount if present, then replaces the items with new tasks built from each
        /// child of QuoteTasks. The QuoteTasks element must exist, and current items are dropped
        /// only after the XML has parsed.
        /// </summary>
        public void LoadSerialization(string sXML)
        {
            XmlDocument doc = new XmlDocument();
            IFormatProvider format = CultureInfo.InvariantCulture;

            doc.LoadXml(sXML);

            XmlElement rootNode = doc.DocumentElement;

            XmlNode node;
            node = rootNode.SelectSingleNode("TotalTaskCount");
            int i;
            if (node != null && int.TryParse(node.InnerText, NumberStyles.Integer, format, out i))
                TotalTaskCount = i;

            this.Clear();

            node = rootNode.SelectSingleNode("QuoteTasks");
            foreach (XmlNode child in node.ChildNodes)
            {
                QuoteTask task = new QuoteTask();
                task.LoadSerialization(child);
                Add(task);
            }
        }

        #region Binary Serialization

        private const short m_iBinarySerializeVersion = 1;

        protected override short BinarySerializeVersion
        {
            get { return m_iBinarySerializeVersion; }
        }

        protected override Type ChildObjectType
        {
            get { return typeof(QuoteTask); }
        }

        /// <summary>
        /// The base list data comes first and TotalTaskCount after it; LoadBinarySerialization
        /// reads them in that order.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            base.GetBinarySerialization(writer, true);

            writer.WriteOptimized(TotalTaskCount);

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            base.LoadBinarySerialization(reader, true);

            TotalTaskCount = reader.ReadOptimizedInt32();

            if (!CalledFromParent)
                reader.Close();
        }

        #endregion
    }

    /// <summary>
    /// Compares quote tasks by deadline day, priority, start day and numeric quote number, moving
    /// the key chosen by the option to the front.
    /// </summary>
    public class QuoteTaskComparer : IComparer<Task>
    {
        QuoteTaskSortOptions m_eOption;

        public QuoteTaskComparer(QuoteTaskSortOptions option)
        {
            m_eOption = option;
        }

        #region IComparer<Task> Members

        public int Compare(Task a, Task b)
        {
            // Any item whose exact runtime type is not QuoteTask, including a subclass, compares
            // as equal.
            if ((a.GetType() != typeof(QuoteTask)) || (b.GetType() != typeof(QuoteTask)))
                return 0;

            QuoteTask oA = (QuoteTask)a;
            QuoteTask oB = (QuoteTask)b;
            List<int> rankings = new List<int>();

            int deadlineComp = oA.DeadlineDay.CompareTo(oB.DeadlineDay);
            int priorityComp = oA.Priority.CompareTo(oB.Priority);
            int startDayComp = oA.StartDay.CompareTo(oB.StartDay);
            // Stays 0 unless both quote numbers parse as integers, so non-numeric numbers never
            // decide the order.
            int quoteNumberComp = 0;

            int oAQuoteNumber = 0;
            if (int.TryParse(oA.QuoteNumber, out oAQuoteNumber))
            {
                int oBQuoteNumber = 0;
                if (int.TryParse(oB.QuoteNumber, out oBQuoteNumber))
                {
                    quoteNumberComp = oAQuoteNumber.CompareTo(oBQuoteNumber);
                }
            }

            rankings.Add(deadlineComp);
            rankings.Add(priorityComp);
            rankings.Add(startDayComp);
            rankings.Add(quoteNumberComp);

            // Moves the chosen comparison to the front and keeps the rest in default order; with
            // StartDay, [deadline, priority, startDay, quoteNumber] becomes [startDay, deadline,
            // priority, quoteNumber].
            switch (m_eOption)
            {
                case QuoteTaskSortOptions.Priority:
                    rankings.RemoveAt(1);
                    rankings.Insert(0, priorityComp);
                    break;
                case QuoteTaskSortOptions.StartDay:
                    rankings.RemoveAt(2);
                    rankings.Insert(0, startDayComp);
                    break;
                case QuoteTaskSortOptions.QuoteNumber:
                    rankings.RemoveAt(3);
                    rankings.Insert(0, quoteNumberComp);
                    break;
                case QuoteTaskSortOptions.Deadline:
                default:
                    break;
            }

            int retVal = 0;
            foreach (int val in rankings)
            {
                if (val != 0)
                {
                    retVal = val;
                    break;
                }
            }

            // When every key ties, the first task's CompareTo decides.
            return retVal == 0 ? a.CompareTo(b) : retVal;
        }

        #endregion
    }
}
