/*
 * Carries the old and new row count from the wall property editor to subscribers, who can set
 * Cancel to true to reject the change.
 */
using System;
using System.Windows.Forms;

namespace WeltaRia.RoomConfigurator
{
    public class RowCountChangedEventArgs : EventArgs
    {
        /// <summary>
        /// Both counts start at -1 and can only be set from the constructor or a derived class,
        /// because their setters are protected.
        /// </summary>
        private int iOldRowCount = -1;
        private int iNewRowCount = -1;
        private bool bCancel;

        public RowCountChangedEventArgs(int NewOldRowCount, int NewNewRowCount)
        {
            OldRowCount = NewOldRowCount;
            NewRowCount = NewNewRowCount;
        }

        public int OldRowCount
        {
            get
            {
                return iOldRowCount;
            }

            protected set
            {
                if (iOldRowCount != value)
                {
                    iOldRowCount = value;
                }
            }
        }

        public int NewRowCount
        {
            get
            {
                return iNewRowCount;
            }

            protected set
            {
                if (iNewRowCount != value)
                {
                    iNewRowCount = value;
                }
            }
        }

        /// <summary>
        /// The raiser reads this after all subscribers have run, so any subscriber that sets it to
        /// true blocks the change.
        /// </summary>
        public bool Cancel
        {
            get { return bCancel; }
            set
            {
                if (bCancel != value)
                {
                    bCancel = value;
                }
            }
        }
    }
}
