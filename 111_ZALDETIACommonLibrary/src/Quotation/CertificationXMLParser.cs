/*
 * Reads a certification XML string into three read-only values: whether it is available, the
 * certifier name and the expiration date. The constructor sets defaults and then parses at once,
 * so each property holds its final value as soon as the object exists. ParseXML reads the first
 * three children of the root element by position and does not check their element names.
 */
using System;
using System.Xml;
using System.Collections;

namespace ZALDETIA.CommonLibrary.Quotation	
{
	public class CertificationXMLParser
	{
		public CertificationXMLParser(String sxmlCertification)
		{
			// These defaults remain when the input is "Empty", has no root element or is pending,
			// so ExpirationDate then holds the construction time.
			this.sCertifierName = "";
			this.fIsAvailable = false;
			this.dtExpiration = DateTime.Now;

			ParseXML(sxmlCertification);
		}

		private void ParseXML(String sxmlCertification)
		{
			// The literal "Empty" stands for no certificate; nothing is parsed and IsAvailable
			// stays false.
			if(sxmlCertification.Equals("Empty"))
				return;

			XmlDocument oDoc = new XmlDocument();
			// With no resolver, XmlDocument does not fetch external resources such as DTDs while
			// loading.
			oDoc.XmlResolver = null;
			oDoc.LoadXml(sxmlCertification);
			XmlNode oRootNode = oDoc.DocumentElement;

			if(oRootNode != null)
			{
				// The first child carries the status; value="pending" ends parsing before
				// IsAvailable is set.
				oRootNode = oRootNode.FirstChild;
				IEnumerator oEnumerator = oRootNode.Attributes.GetEnumerator();
				oEnumerator.Reset();
				while(oEnumerator.MoveNext())
				{
					XmlAttribute oAttribute = (XmlAttribute)oEnumerator.Current;
					if(oAttribute.Name.Equals("value"))
					{
						if(oAttribute.Value.Equals("pending"))
							return;
					}
				}

				oRootNode = oRootNode.NextSibling;
				oEnumerator = oRootNode.Attributes.GetEnumerator();
				oEnumerator.Reset();
				while(oEnumerator.MoveNext())
				{
					XmlAttribute oAttribute = (XmlAttribute)oEnumerator.Current;
					if(oAttribute.Name.Equals("name"))
					{
						this.sCertifierName = oAttribute.Value;
					}
				}

				oRootNode = oRootNode.NextSibling;
				oEnumerator = oRootNode.Attributes.GetEnumerator();
				oEnumerator.Reset();
				while(oEnumerator.MoveNext())
				{
					XmlAttribute oAttribute = (XmlAttribute)oEnumerator.Current;
					if(oAttribute.Name.Equals("ExpirationDate"))
					{
						// Convert.ToDateTime parses with the current culture.
						this.dtExpiration = Convert.ToDateTime(oAttribute.Value);
					}
				}
				// Set only after all three children have been read without an early return.
				this.fIsAvailable = true;
			}
		}

		#region member variables

		private bool fIsAvailable;
		public bool IsAvailable
		{
			get
			{
				return this.fIsAvailable;
			}
		}

		private DateTime dtExpiration;
		public DateTime ExpirationDate
		{
			get
			{
				return this.dtExpiration;
			}
		}

		private string sCertifierName;
		public string CertifierName
		{
			get
			{
				return this.sCertifierName;
			}
		}

		#endregion member variables


	}
}
