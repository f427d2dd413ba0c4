/*
 * Times named intervals with Stopwatch timestamps and converts them to and from XML. HiPerfTimer
 * records a start tick and a stop tick, and derives seconds from their difference and the tick
 * frequency. ParadigmPerformance wraps one timer with a name, a description and a creation time.
 * ParadigmPerformanceList creates counters through AddCounter and serializes them under one root
 * by embedding each counter's own XML string; loading reads the same nesting back. A duration is
 * meaningful only after Start and then Stop.
 */
using System;
using System.Diagnostics;
using System.Globalization;
using System.Text;
using System.Xml;

namespace ZALDETIA.CommonLibrary
{
    public class ParadigmPerformance : MarshalByRefObject, ICloneable
    {
        private const int SerializationVersion = 1;
		public ParadigmPerformance()
		{
			sName = "";
			sDescription = "";
			oTimer = new HiPerfTimer();
            dtCreatedTime = DateTime.Now;
		}

		/// <summary>
		/// Returning null gives this remoted object an unlimited lease, so it is not collected
		/// while clients still hold it.
		/// </summary>
		public override object InitializeLifetimeService() { return null; }

        /// <summary>
        /// Seconds between the last Start and Stop. Before either call both ticks are 0, giving 0;
        /// after Start alone it is negative.
        /// </summary>
        public double Time
        {
            get
            {
                return oTimer.Duration;
            }
        }
        public string Name
        {
            get
            {
                return sName;
            }
            set
            {
                sName = value;
            }
        }
        string sName;
        public string Description
        {
            get
            {
                return sDescription;
            }
            set
            {
                sDescription = value;
            }
        }
        string sDescription;
        public DateTime Created
        {
            get
            {
                return dtCreatedTime;
            }
        }

        public void Start()
        {
            oTimer.Start();
        }

        public void Stop()
        {
            oTimer.Stop();
        }

        private HiPerfTimer oTimer;
        private DateTime dtCreatedTime;

        /// <summary>
        /// The object initializer overwrites the constructor's fresh creation time and timer; the
        /// timer is copied, so stopping the clone does not move the original.
        /// </summary>
        public object Clone()
        {
            return new ParadigmPerformance() { Description = this.Description, dtCreatedTime = this.dtCreatedTime, Name = sName, oTimer = this.oTimer.CloneMe() };
        }

        /// <summary>
        /// The creation time is written with the invariant culture, so the loader's default culture
        /// can parse it back.
        /// </summary>
        public string GetSerialization()
        {
			StringBuilder md = new StringBuilder();
            XmlWriter textWriter = XmlWriter.Create(md, XmlSettingHelper.GetSettings());


            textWriter.WriteStartElement("ParadigmPerformance");
            textWriter.WriteStartElement("name");
            textWriter.WriteString(this.Name);
            textWriter.WriteEndElement();
            textWriter.WriteStartElement("description");
            textWriter.WriteString(this.Description);
            textWriter.WriteEndElement();
            textWriter.WriteStartElement("createdtime");
            textWriter.WriteString(this.dtCreatedTime.ToString(CultureInfo.InvariantCulture));
            textWriter.WriteEndElement();

            textWriter.WriteStartElement("timer");
            // Inserted as raw markup rather than escaped text, so loading can read it back through
            // the timer element's InnerXml.
            textWriter.WriteRaw(oTimer.GetSerialization());
            textWriter.WriteEndElement();

            textWriter.WriteEndElement();
            textWriter.Flush();
            textWriter.Close();

            return md.ToString();
        }

        public void LoadSerialization(string serialization)
        {
            XmlDocument xn = new XmlDocument();
            xn.LoadXml(serialization);
            XmlNode myCounter = xn.DocumentElement;

            this.LoadSerialization(myCounter);
        }

        /// <summary>
        /// Parses the creation time with the culture named in a CultureInfo attribute when present,
        /// otherwise with the invariant culture; GetSerialization never writes that attribute. A
        /// missing name, description, createdtime or timer element makes SelectSingleNode return
        /// null and the next line throw.
        /// </summary>
        public void LoadSerialization(XmlNode node)
        {
            System.IFormatProvider cultureInfo = System.Globalization.CultureInfo.InvariantCulture;
            XmlNode myCultureInfo = node.Attributes != null ? node.Attributes.GetNamedItem("CultureInfo") : null;
            if (myCultureInfo != null)
            {
                cultureInfo = new System.Globalization.CultureInfo(myCultureInfo.Value);
            }
            XmlNode myName = node.SelectSingleNode("name");
            this.sName = myName.InnerText;
            XmlNode myDescription = node.SelectSingleNode("description");
            this.sDescription = myDescription.InnerText;
            XmlNode myDateTime = node.SelectSingleNode("createdtime");
            this.dtCreatedTime = DateTime.Parse(myDateTime.InnerText, cultureInfo);
            XmlNode myTimer = node.SelectSingleNode("timer");
            this.oTimer.LoadSerialization(myTimer.InnerXml);
        }
	}

    /// <summary>
    /// Wraps two Stopwatch timestamps; every Start or Stop overwrites the previous value.
    /// </summary>
    public class HiPerfTimer
    {
        #region Constructor
        public HiPerfTimer()
        {
        }

        public HiPerfTimer CloneMe()
        {
            return new HiPerfTimer() { startTime = this.startTime, stopTime = this.stopTime };
        }
        #endregion

        #region Methods

        public long Start()
        {
            this.startTime = Stopwatch.GetTimestamp();
            return startTime;
        } // Start

        public long Stop()
        {
            this.stopTime = Stopwatch.GetTimestamp();
            return stopTime;
        } // Stop
        #endregion
        #region Properties
        /// <summary>
        /// Tick difference over ticks per second: start 1000, stop 4000 and frequency 1000 give 3.0
        /// seconds.
        /// </summary>
        public double Duration
        {
            get
            {
                return (double)(stopTime - startTime) / (double)Frequency;
            }
        } // Duration
        public long Frequency
        {
            get
            {
                return Stopwatch.Frequency;
            }
        }
        #endregion
        #region Data Members
        private long startTime, stopTime;
        #endregion

        public string GetSerialization()
        {
            StringBuilder md = new StringBuilder();
            XmlWriter textWriter = XmlWriter.Create(md, XmlSettingHelper.GetSettings());
            // Loading looks only at the start and end children, not at this root name.
            textWriter.WriteStartElement("HiPrefTimer");
            textWriter.WriteStartElement("start");
            textWriter.WriteString(startTime.ToString(CultureInfo.InvariantCulture));
            textWriter.WriteEndElement();
            textWriter.WriteStartElement("end");
            textWriter.WriteString(stopTime.ToString(CultureInfo.InvariantCulture));
            textWriter.WriteEndElement();

            textWriter.WriteEndElement();
            textWriter.Flush();
            textWriter.Close();
            return md.ToString();
        }

        public void LoadSerialization(string serialization)
        {
            XmlDocument xn = new XmlDocument();
            xn.LoadXml(serialization);
            XmlNode myCounter = xn.DocumentElement;
            this.LoadSerialization(myCounter);
        }

        public void LoadSerialization(XmlNode node)
        {


            XmlNode myStart = node.SelectSingleNode("start");
            this.startTime = long.Parse(myStart.InnerText, System.Globalization.CultureInfo.InvariantCulture);
            XmlNode myEnd = node.SelectSingleNode("end");
            this.stopTime = long.Parse(myEnd.InnerText, System.Globalization.CultureInfo.InvariantCulture);

        }
    } // class


    /// <summary>
    /// Counters are stored as ParadigmPerformance objects; the typed indexer throws
    /// InvalidCastException if anything else was added.
    /// </summary>
    public class ParadigmPerformanceList : ZALDETIAArrayList, ICloneable
    {
        private const int SerializationVersion = 1;
        public ParadigmPerformance this[int indexin]
        {
            get
            {
                return (ParadigmPerformance)(base[indexin]);
            }
            set
            {
                base[indexin] = value;
            }
        }

        public ParadigmPerformance AddCounter(string Name, string Description)
        {
            ParadigmPerformance p = new ParadigmPerformance();
            p.Name = Name;
            p.Description = Description;
            this.Add(p);
            return p;
        }


        string sName;
        public string Name
        {
            get
            {
                return sName;
            }
            set
            {
                sName = value;
            }
        }


        #region ICloneable Members

        /// <summary>
        /// Each counter is cloned, so the copy's timers are independent of this list's.
        /// </summary>
        public override object Clone()
        {
            ParadigmPerformanceList pList = new ParadigmPerformanceList();
            pList.Name = sName;

            foreach (ParadigmPerformance p in this)
            {
                pList.Add(p.Clone());
            }
            return pList;
        }

        #endregion

        public string GetSerialization()
        {
            StringBuilder md = new StringBuilder();
            XmlWriter textWriter = XmlWriter.Create(md, XmlSettingHelper.GetSettings());
            textWriter.WriteStartElement("ParadigmPerformanceCounters");
            textWriter.WriteAttributeString("Name", sName);
            foreach (ParadigmPerformance p in this)
            {
                textWriter.WriteRaw(p.GetSerialization());
            }
            textWriter.WriteEndElement();
            textWriter.Flush();
            textWriter.Close();

            return md.ToString();
        }

        /// <summary>
        /// Takes the list name from the root's first attribute by position, then appends a counter
        /// per child without clearing the list first. A root without attributes throws.
        /// </summary>
        public void LoadSerialization(string sXML)
        {
            XmlDocument xn = new XmlDocument();
            xn.LoadXml(sXML);
            XmlNode mainNode = xn.DocumentElement;
            sName = mainNode.Attributes[0].Value;
            foreach (XmlNode myCounter in mainNode.ChildNodes)
            {
                ParadigmPerformance p = new ParadigmPerformance();
                p.LoadSerialization(myCounter);
                this.Add(p);
            }
        }
    }
}
