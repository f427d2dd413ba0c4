/*
 * Represents one price book: a numeric ID, a name, start and end dates, a backend name, whether it
 * is open to all clients and whether it is the default. It serializes to a versioned binary layout
 * and to an XML element, and orders itself by ID then name. The companion comparer sorts books by
 * end date and places books without one last. DateTime.MinValue marks an unset date, as the
 * constructor defaults and that comparer show.
 */
using System;
using System.Xml;
using System.Globalization;
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    public class clsPriceBook : WELLERIABinarySerialization, IComparable<clsPriceBook>
    {
        #region Private Data


        private const short m_iBinarySerializeVersion = 1;

        #endregion

        #region constructor/destructor

        /// <summary>
        /// AvailableForAllClients starts true, so a new book is unrestricted until told otherwise;
        /// both dates start at DateTime.MinValue.
        /// </summary>
        public clsPriceBook()
        {
            ID = 0;
            Name = string.Empty;
            StartDate = DateTime.MinValue;
            EndDate = DateTime.MinValue;
            BackendName = string.Empty;
            AvailableForAllClients = true;
            IsDefault = false;
        }

        #endregion

        #region public properties

        /// <summary>
        /// Get/Set the ID of the pricebook
        /// </summary>
        public Int32 ID
        {
            get;
            set;
        }

        /// <summary>
        /// Get/Set the name of the pricebook
        /// </summary>
        public String Name
        {
            get;
            set;
        }

        public DateTime StartDate
        {
            get;
            set;
        }

        public DateTime EndDate
        {
            get;
            set;
        }

        public String BackendName
        {
            get;
            set;
        }

        /// <summary>
        /// Get/set whether the pricebook is for all clients or one client.
        /// </summary>
        public bool AvailableForAllClients
        {
            get;
            set;
        }

        public bool IsDefault
        {
            get;
            set;
        }

        #endregion

        public override String ToString()
        {
            return (this.ID.ToString() + " - " + this.Name);
        }

        /// <summary>
        /// Give the byte[] that represents this object
        /// </summary>
        protected override byte[] GetBinarySerialization(WeltaRia.WebCommon.SerializationWriter writer, bool CalledFromParent)
        {
            // Order after the version is BackendName, EndDate, ID, Name, StartDate,
            // AvailableForAllClients, IsDefault; LoadBinarySerialization reads the same sequence,
            // so the two must change together.
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.Write(this.BackendName);
            writer.WriteOptimized(this.EndDate);
            writer.WriteOptimized(this.ID);
            writer.Write(this.Name);
            writer.WriteOptimized(this.StartDate);
            writer.Write(AvailableForAllClients);
            writer.Write(IsDefault);

            return WeltaRia.WebCommon.SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(WeltaRia.WebCommon.SerializationReader reader, bool CalledFromParent)
        {
            // A mismatched version throws before any property is assigned.
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
                throw new Exception(WeltaRia.WebCommon.SerializationReader.GetVersionMismatchMessage());
            this.BackendName = reader.ReadString();
            this.EndDate = reader.ReadOptimizedDateTime();
            this.ID = reader.ReadOptimizedInt32();
            this.Name = reader.ReadString();
            this.StartDate = reader.ReadOptimizedDateTime();
            AvailableForAllClients = reader.ReadBoolean();
            IsDefault = reader.ReadBoolean();
            // Closes the reader only on a top-level load, not when a parent passes
            // CalledFromParent true.
            if (!CalledFromParent)
                reader.Close();
        }

        /// <summary>
        /// Sorts by ID, then by Name when IDs tie, using string.CompareTo, which is
        /// culture-sensitive. For example, ID 3 sorts before ID 5 whatever the names, and two books
        /// with ID 3 named "Alpha" and "Beta" give a negative result. other must not be null.
        /// </summary>
        public int CompareTo(clsPriceBook other)
        {
            int iCompareValue = this.ID.CompareTo(other.ID);
            if (iCompareValue == 0)
            {
                iCompareValue = this.Name.CompareTo(other.Name);
            }
            return iCompareValue;
        }

        public String GetSerialization()
        {
            System.Text.StringBuilder output = new System.Text.StringBuilder();
            XmlWriter writer = XmlWriter.Create(output, XmlSettingHelper.GetSettings());
            IFormatProvider format = CultureInfo.InvariantCulture;
            // Elements are written in alphabetical order except IsDefault, which comes last; each
            // holds its value as element text.
            writer.WriteStartElement("clsPriceBook");
            //Available for all clients
            writer.WriteStartElement("AvailableForAllClients");
            writer.WriteString(AvailableForAllClients.ToString());
            writer.WriteEndElement();
            //Backend Name
            writer.WriteStartElement("BackendName");
            writer.WriteString(BackendName);
            writer.WriteEndElement();
            //End Date
            writer.WriteStartElement("EndDate");
            // Dates are written in a fixed invariant pattern down to the second, so an unset date
            // appears as "0001-01-01 00:00:00" and fractional seconds are dropped.
            writer.WriteString(EndDate.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture));
            writer.WriteEndElement();
            //ID
            writer.WriteStartElement("ID");
            writer.WriteString(ID.ToString());
            writer.WriteEndElement();
            //Name
            writer.WriteStartElement("Name");
            writer.WriteString(Name);
            writer.WriteEndElement();
            //Start date
            writer.WriteStartElement("StartDate");
            writer.WriteString(StartDate.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture));
            writer.WriteEndElement();
            //IsDefault
            writer.WriteStartElement("IsDefault");
            writer.WriteString(IsDefault.ToString());
            writer.WriteEndElement();
            writer.WriteEndElement();
            writer.Flush();
            writer.Close();
            return output.ToString();
        }

    }

    public class clsPriceBookSorterByEndDate : IComparer<clsPriceBook>
    {
        /// <summary>
        /// bYNullDate is true when y has an end date. Both set gives chronological order; only x
        /// set returns -1, so x comes first; only y set returns 1; neither set returns 0. So end
        /// dates of 1 March and 1 June put March first, and a book with no end date goes after
        /// both.
        /// </summary>
        public int Compare(clsPriceBook x, clsPriceBook y)
        {
            bool bYNullDate = (y.EndDate != DateTime.MinValue);
            if (x.EndDate != DateTime.MinValue)
            {
                if (bYNullDate)
                {
                    return x.EndDate.CompareTo(y.EndDate);
                }
                else
                {
                    return -1;
                }
            }
            else if (bYNullDate)
            {
                return 1;
            }
            return 0;
        }
    }
}
