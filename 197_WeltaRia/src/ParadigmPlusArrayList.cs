/*
 * Supplies a remotable name/value pair, a remotable quantity/value pair, and an array list that
 * compares strings ordinally and ignores case. The pairs' parameterless constructors leave the
 * strings null and the quantity zero.
 */
using System; 
using System.Collections; 
using System.Collections.Generic;

namespace WeltaRia
{
    public class NameValue : MarshalByRefObject
    {
        private string sname;
        private string svalue;
        
        public NameValue()
        {
        }

        public NameValue(string sName, string sValue)
        {
            sname = sName;
            svalue = sValue;
        }

        /// <summary>
        /// Returning null gives remoting proxies of this object an infinite lease, so an idle
        /// object is never released while clients still hold it.
        /// </summary>
        public override object InitializeLifetimeService()
        {
            return null;
        }
        
        public string Name
        {
            get { return sname; }
            set { sname = value; }
        }

        public string Value
        {
            get { return svalue; }
            set { svalue = value; }
        }
    }

    public class QtyValue: MarshalByRefObject
    {
        private int iqty;
        private string svalue;
        
        public QtyValue()
        {
        }


        public QtyValue(int qty, string sValue)
        {
            iqty = qty;
            svalue = sValue;
        }

        /// <summary>
        /// The same unlimited lease as NameValue.
        /// </summary>
        public override object InitializeLifetimeService()
        {
            return null;
        }
        
        
        public int Qty
        {
            get { return iqty; }
            set { iqty = value; }
        }

        public string Value
        {
            get { return svalue; }
            set { svalue = value; }
        }

    }

    public class ParadigmPlusArrayList : CommonLibrary.ZALDETIAArrayList3
    {
        /// <summary>
        /// All three constructors pass the same ordinal, case-insensitive comparer, so an instance
        /// compares strings the same way whichever constructor built it.
        /// </summary>
        public ParadigmPlusArrayList() : base(StringComparer.OrdinalIgnoreCase)
        {
        }

        public ParadigmPlusArrayList(int capacity)
            : base(capacity, StringComparer.OrdinalIgnoreCase)
        {
        }

        public ParadigmPlusArrayList(ICollection collection)
            : base(collection, StringComparer.OrdinalIgnoreCase)
        {
        }
    }

}
