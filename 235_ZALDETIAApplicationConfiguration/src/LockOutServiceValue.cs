using System;
using System.Xml;

namespace ZALDETIA.ApplicationConfiguration
{
	/// <summary>
	/// Item describing the data for setting lockout and service goods
	/// </summary>
    public class LockOutServiceValue
    {
        private string m_sName;
        private int m_iLockOutMonth;
        private int m_iLockOutDay;
        private int m_iLockOutYearsToAdd;
        private int m_iLockOutYear;
        private string m_sNCPQuickCode; 

        /// <summary>
        /// Constructor
        /// </summary>
        public LockOutServiceValue()
        {
            //Set the defaults
			LockOutDaysToAdd = double.NaN;
            
        }
		public string Name { get { return m_sName; } }
		public int LockOutMonth { get { return m_iLockOutMonth; } }
		public int LockOutDay { get { return m_iLockOutDay; } }
		public int LockOutYearsToAdd { get { return m_iLockOutYearsToAdd; } }
		public int LockOutYear { get { return m_iLockOutYear; } }
		public string NCPQuickCode { get { return m_sNCPQuickCode; } }
		public double LockOutDaysToAdd { get; private set; }

        /// <summary>
        /// Load in the serialized XML node
        /// It is a single field
        /// </summary>
        /// <param name="LockOutServiceValueNode"></param>
        internal void LoadSerialization(XmlNode LockOutServiceValueNode)
        {
            if (LockOutServiceValueNode == null) return;
            if (!(LockOutServiceValueNode.Name.ToLower() == "lockoutservicevalue")) return;

            foreach (XmlNode cfieldnode in LockOutServiceValueNode.ChildNodes)
            {
                switch (cfieldnode.Name.ToLower())
                {
                    case "name":
                        m_sName = cfieldnode.InnerText;
                        break;
                    case "lockoutmonth":
                        // Convert.ToInt32 throws on non-numeric text. An empty element throws as
                        // well, but a missing element leaves the value at 0.
                        m_iLockOutMonth = Convert.ToInt32(cfieldnode.InnerText);
                        break;
                    case "lockoutday":
                        m_iLockOutDay = Convert.ToInt32(cfieldnode.InnerText);
                        break;
                    case "lockoutyearstoadd":
                        m_iLockOutYearsToAdd = Convert.ToInt32(cfieldnode.InnerText);
                        break;
                    case "lockoutyear":
                        m_iLockOutYear = Convert.ToInt32(cfieldnode.InnerText);
                        break;
					case "lockoutdaystoadd":
						double num;
						// LockOutDaysToAdd is parsed with the current culture, so the decimal
						// separator depends on the machine's locale. Unparseable text leaves NaN.
						if(double.TryParse(cfieldnode.InnerText, out num))
							LockOutDaysToAdd = num;
						break;
                    case "ncpquickcode":
                        m_sNCPQuickCode = cfieldnode.InnerText;
                        break;
                }
            }
        }

		/// <summary>
		/// Logic used to determine the future service date should be defined in one place.  If a quote's
		/// ship date is supplied it will use it to determine the delay in days after the quote ship date.
		/// This is important for reshipment scenarios where a lock out service value meant to service goods
		/// a year from now would be off if the ship date is a specific date.
		/// </summary>
		/// <param name="quoteShipDate">Ship date</param>
		/// <returns></returns>
        public DateTime DetermineFutureLockOutServiceShipDate(DateTime quoteShipDate)
        {
            DateTime ShipDate = quoteShipDate;

            // MinValue stands for "no ship date", and the current local time is used instead.
            if (ShipDate == DateTime.MinValue)
                ShipDate = DateTime.Now; //default to right now

			// The rules apply in priority order: days to add, then years to add, then a fixed
			// year. For example, years to add 1 with month 3 and day 15 from a 2020 ship date
			// gives 15 March 2021. The DateTime constructor throws if the month and day are 0, as
			// they are when left unconfigured.
			if (!double.IsNaN(LockOutDaysToAdd))
				ShipDate = ShipDate.AddDays(LockOutDaysToAdd);
			else if (this.LockOutYearsToAdd > 0)
				ShipDate = new DateTime(ShipDate.Year + this.LockOutYearsToAdd, this.LockOutMonth, this.LockOutDay);
			else
				ShipDate = new DateTime(this.LockOutYear, this.LockOutMonth, this.LockOutDay);

            return ShipDate;
        }
    }
}
