using System;

namespace WeltaRia
{
    /// <summary>
    /// GridPosition.  
    /// Used to hold row,column location info.
    /// Later, this could be tied to other things.  
    /// For now, it is just a place to hold Row,Column info for an item.
    /// </summary>
    public class GridPosition : MarshalByRefObject
    {

        private int row;
        private int column;

        /// <summary>
        /// Constructor for the position.  Assigns the -1 for both the column and the row.
        /// </summary>
        public GridPosition()
        {
            // Both values start at -1 for a position whose row and column have not been set.
            this.row = this.column = -1;
        }

        /// <summary>
        /// Overridden so this class's instances do not timeout.
        /// </summary>
        /// <returns>null</returns>
        public override object InitializeLifetimeService()
        {
            // A null lease lets a remotely accessed GridPosition live as long as its application
            // domain. It is not collected after the default remoting lease expires.
            return null;
        }

        /// <summary>
        /// This constructor takes a row and column position.
        /// </summary>
        /// <param name="rowin">ROW of the item</param>
        /// <param name="colin">COLUMN of the item</param>
        public GridPosition(int rowin, int colin)
        {
            this.row = rowin;
            this.column = colin;
        }

        /// <summary>
        /// Property that is used for accessing the ROW info.
        /// </summary>
        /// <value>Gets and Sets row.</value>
        public int Row
        {
            get
            {
                return this.row;
            }
            set
            {
                this.row = value;
            }
        }

        /// <summary>
        /// Property that is used for accessing the COLUMN info.
        /// </summary>
        /// <value>Gets and Sets column.</value>
        public int Column
        {
            get
            {
                return this.column;
            }
            set
            {
                this.column = value;
            }
        }

        /// <summary>
        /// Clone method for the item.
        /// </summary>
        /// <returns>The clone.</returns>
        public object Clone()
        {
            // The result is a new local GridPosition. The return type is object, so callers must
            // cast it.
            return new GridPosition
                       { Row = this.row, Column = this.column };
        }
    }
}
