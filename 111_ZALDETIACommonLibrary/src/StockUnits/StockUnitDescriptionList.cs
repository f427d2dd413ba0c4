/*
 * A list of StockUnitDescription objects with the standard List constructors plus a lookup by line
 * number.
 */
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary.StockUnits
{
    public class StockUnitDescriptionList : List<StockUnitDescription>
    {
        public StockUnitDescriptionList()
            : base()
        { }

        public StockUnitDescriptionList(int capacity)
            : base(capacity)
        { }

        public StockUnitDescriptionList(IEnumerable<StockUnitDescription> collection)
            : base(collection)
        { }


        /// <summary>
        /// Linear scan returning the first entry whose LineNumber equals the argument, or null;
        /// since new descriptions start at -1, asking for -1 finds the first one never given a
        /// line.
        /// </summary>
        public StockUnitDescription GetByLineNumber(int LineNumber)
        {
            foreach (StockUnitDescription sudObj in this)
            {
                if (sudObj.LineNumber == LineNumber)
                    return sudObj;
            }

            return null;
        }

    }// end of class StockUnitDescriptionList
}
