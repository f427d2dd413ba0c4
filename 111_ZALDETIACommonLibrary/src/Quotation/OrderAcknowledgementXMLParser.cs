/*
 * Reads an order acknowledgement XML string into an order ID, three tracking values and an
 * availability flag. The constructor sets defaults and calls ParseXML once, and the properties
 * only expose the results. ParseXML needs a root element named "orderack" and walks its first five
 * children by position: status, order ID and then tracking 1 to 3. Each value comes from that
 * child's "value" attribute.
 */
using System;
using System.Xml;
using System.Collections;

namespace ZALDETIA.CommonLibrary.Quotation
{
	public class OrderAcknowledgementXMLParser
	{
		public OrderAcknowledgementXMLParser(String sxmlAcknowledgement)
		{
			// OrderID gets no default here, so it stays null unless the second child supplies a
			// value.
			fIsAvailable = false;
			this.sTracking1 = "";
			this.sTracking2 = "";
            this.sTracking3 = "";
			// Nothing in ParseXML assigns dtOrdered, so OrderedDate always reports the time this
			// object was constructed.
			this.dtOrdered = DateTime.Now;
			ParseXML(sxmlAcknowledgement);
		}

		private void ParseXML(String sxmlAcknowledgement)
		{
			// "Empty" means no acknowledgement; all defaults remain and IsAvailable is false.
			if(sxmlAcknowledgement.Equals("Empty"))
				return;

			XmlDocument oDoc = new XmlDocument();
			oDoc.XmlResolver = null;
			oDoc.LoadXml(sxmlAcknowledgement);
			XmlNode oRootNode = oDoc.DocumentElement;

			// A root with any other name is ignored and leaves the object unavailable.
			if((oRootNode != null) && (oRootNode.Name.Equals("orderack")))
			{
				// When the first child has value="pending", the method returns before the order ID
				// and tracking fields are read.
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

				// Children are matched by position, not by element name, so reordering them in the
				// XML changes which field gets which value.
				oRootNode = oRootNode.NextSibling;
				oEnumerator = oRootNode.Attributes.GetEnumerator();
				oEnumerator.Reset();
				while(oEnumerator.MoveNext())
				{
					XmlAttribute oAttribute = (XmlAttribute)oEnumerator.Current;
					if(oAttribute.Name.Equals("value"))
					{
						this.sOrderID = oAttribute.Value;
					}
				}

				oRootNode = oRootNode.NextSibling;
				oEnumerator = oRootNode.Attributes.GetEnumerator();
				oEnumerator.Reset();
				while(oEnumerator.MoveNext())
				{
					XmlAttribute oAttribute = (XmlAttribute)oEnumerator.Current;
					if(oAttribute.Name.Equals("value"))
					{
						this.sTracking1 = oAttribute.Value;
					}
				}

				oRootNode = oRootNode.NextSibling;
				oEnumerator = oRootNode.Attributes.GetEnumerator();
				oEnumerator.Reset();
				while(oEnumerator.MoveNext())
				{
					XmlAttribute oAttribute = (XmlAttribute)oEnumerator.Current;
					if(oAttribute.Name.Equals("value"))
					{
						this.sTracking2 = oAttribute.Value;
					}
				}

				oRootNode = oRootNode.NextSibling;
				oEnumerator = oRootNode.Attributes.GetEnumerator();
				oEnumerator.Reset();
				while(oEnumerator.MoveNext())
				{
					XmlAttribute oAttribute = (XmlAttribute)oEnumerator.Current;
					if(oAttribute.Name.Equals("value"))
					{
						this.sTracking3 = oAttribute.Value;
					}
				}
				
				// Reached only when the status is not pending and all five children have been
				// visited.
				fIsAvailable = true;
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

		private string sOrderID;
		public string OrderID
		{
			get
			{
				return this.sOrderID;
			}
		}

		private string sTracking1;
		public string Tracking1
		{
			get
			{
				return this.sTracking1;
			}
		}

		private string sTracking2;
		public string Tracking2
		{
			get
			{
				return this.sTracking2;
			}
		}

		private string sTracking3;
		public string Tracking3
		{
			get
			{
				return this.sTracking3;
			}
		}

		private DateTime dtOrdered;
		public DateTime OrderedDate
		{
			get
			{
				return this.dtOrdered;
			}
		}

		#endregion member variables


	}
}
