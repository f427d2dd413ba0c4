/*
 * Carries the outcome of two lookups, the reporting database version with its release date and the
 * vendor list, and moves them to and from XML. The XmlNode constructor starts from the defaults of
 * the parameterless one and overwrites only the child elements it recognizes, ignoring any others.
 * GetSerialization writes each success flag only when it is false, and the matching data only when
 * it is true. Because both flags default to true, output that omits a flag element reads back as a
 * success.
 */
using System;
using System.Xml;
using System.Globalization;

namespace WeltaRia.WebCommon
{
	public class AdditionalInformationNeededForManifestProcessing
	{
		#region Publicly accessible variables.
		public bool SuccessfullyRetrievedReportingDBVersion;
		public int ReportingDBVersion;
		public DateTime  ReportingDBReleaseDate;

		public bool SuccessfullyRetrievedPKVendorInformation;
		public PKVendorList PKVendors;
		#endregion

		#region Constructors
		/// <summary>
		/// Constructor
		/// </summary>
		public AdditionalInformationNeededForManifestProcessing()
		{
			this.SuccessfullyRetrievedReportingDBVersion = true;
			this.ReportingDBVersion = 0;
			// MinValue marks a missing release date; GetSerialization skips the element in that
			// case, so loading that output leaves MinValue in place.
			this.ReportingDBReleaseDate = DateTime.MinValue;

			this.SuccessfullyRetrievedPKVendorInformation = true;
			this.PKVendors = new PKVendorList();
		}

		/// <summary>
		/// Constructor
		/// </summary>
		public AdditionalInformationNeededForManifestProcessing(XmlNode BaseNode) : this()
		{
			foreach (XmlNode objChild in BaseNode.ChildNodes)
			{
				if (objChild.NodeType == XmlNodeType.Element)
				{
					switch (objChild.Name)
					{
						case (@"SuccessfullyRetrievedReportingDBVersion"):
							this.SuccessfullyRetrievedReportingDBVersion = Convert.ToBoolean(objChild.InnerText);
							break;
						case (@"ReportingDBVersion"):
							this.ReportingDBVersion = Convert.ToInt32(objChild.InnerText);
							break;
						case (@"ReportingDBReleaseDate"):
							// The pattern must match the one GetSerialization uses exactly,
							// because ParseExact rejects anything else, such as text with a T
							// separator or without seconds.
							this.ReportingDBReleaseDate = DateTime.ParseExact(objChild.InnerText, "yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture);
							break;
						case (@"SuccessfullyRetrievedPKVendorInformation"):
							this.SuccessfullyRetrievedPKVendorInformation = Convert.ToBoolean(objChild.InnerText);
							break;
						case (@"PKVendorList"):
							// Passes the whole PKVendorList element, so its root is parsed again
							// and each element child becomes a PKVendor appended to the list the
							// parameterless constructor created.
							this.PKVendors.LoadSerialization(objChild.OuterXml);
							break;
					}
				}
			}
		}
		#endregion

		public void GetSerialization(XmlWriter oXmlWriter)
		{
			oXmlWriter.WriteStartElement(@"AdditionalInformationNeededForManifestProcessing");
			if (this.SuccessfullyRetrievedReportingDBVersion)
			{
				oXmlWriter.WriteStartElement(@"ReportingDBVersion");
				oXmlWriter.WriteString(this.ReportingDBVersion.ToString());
				oXmlWriter.WriteEndElement();
				if (this.ReportingDBReleaseDate != DateTime.MinValue)
				{
					oXmlWriter.WriteStartElement(@"ReportingDBReleaseDate");
					oXmlWriter.WriteString(this.ReportingDBReleaseDate.ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture));
					oXmlWriter.WriteEndElement();
				}
			}
			else
			{
				oXmlWriter.WriteStartElement(@"SuccessfullyRetrievedReportingDBVersion");
				oXmlWriter.WriteString(this.SuccessfullyRetrievedReportingDBVersion.ToString());
				oXmlWriter.WriteEndElement();
			}

			if (this.SuccessfullyRetrievedPKVendorInformation)
			{
				// An empty list writes no element, and reading that output leaves the list empty,
				// so zero vendors round-trips.
				if (this.PKVendors.Count > 0)
				{
					// WriteRaw inserts the list's XML string unescaped, so it nests as markup
					// inside this element.
					oXmlWriter.WriteRaw(this.PKVendors.GetSerialization());
				}
			}
			else
			{
				oXmlWriter.WriteStartElement(@"SuccessfullyRetrievedPKVendorInformation");
				oXmlWriter.WriteString(this.SuccessfullyRetrievedPKVendorInformation.ToString());
				oXmlWriter.WriteEndElement();
			}
			oXmlWriter.WriteEndElement();
		}
	}
}
