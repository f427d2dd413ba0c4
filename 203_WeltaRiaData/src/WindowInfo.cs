/*
 * Holds a window's integer id and name in a MarshalByRefObject so it can be passed across remoting
 * boundaries.
 */
using System;

namespace WeltaRia.Data
{
	/// <summary>
	/// Summary description for WindowInfo.
	/// </summary>
	public class WindowInfo : MarshalByRefObject
	{
        private int iWindowID;
        private string sWindowName;

        public int WindowID
        {
            get { return this.iWindowID; }
            set { this.iWindowID = value; }
        }

        public string WindowName
        {
            get { return this.sWindowName; }
            set { this.sWindowName = value; }
        }

        /// <summary>
        /// Returns just the name, so an unset name yields null.
        /// </summary>
        public override string ToString()
        {
            return this.sWindowName;
        }
	}
}
