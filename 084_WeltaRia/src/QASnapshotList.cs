/*
 * A List of QASnapshot adding no members; its three constructors pass straight to List's empty,
 * capacity and copy-from-sequence constructors.
 */
using System.Collections.Generic;
using System.Xml.XPath;

namespace WeltaRia
{
    /// <summary>
    /// List of QASnapshots
    /// </summary>
    public class QASnapshotList : List<QASnapshot>
    {
        public QASnapshotList()
            : base()
        {

        }

        public QASnapshotList(int capacity)
            : base(capacity)
        {

        }

        public QASnapshotList(IEnumerable<QASnapshot> collection)
            : base(collection)
        {

        }
    }
}
