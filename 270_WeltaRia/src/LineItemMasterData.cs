/*
 * Groups one line-item master's exported fields with its line items, each an XMLFieldList, in an
 * untyped ArrayList; the export writes Fields first and then a LineItems element.
 */
using System.Collections;

namespace WeltaRia {
    /// <summary>
    /// Holds a line item master
    /// </summary>
    public class LineItemMasterData {
        XMLFieldList alFields;
        ArrayList alLineItems;

        public LineItemMasterData() {
            alFields = new XMLFieldList();
            alLineItems = new ArrayList();
        }

        public XMLFieldList Fields {
            get { return alFields; }
            set { alFields = value; }
        }
        public ArrayList LineItems {
            get { return alLineItems; }
            set { alLineItems = value; }
        }
    }
}
