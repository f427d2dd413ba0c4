/*
 * Represents billing tax codes in two formats. The XML form is built element by element with a
 * fresh XmlWriter and parsed back from an XmlNode; the binary form is versioned and goes through
 * the WELLERIABinarySerialization overrides. TaxCodeBillingList wraps its items in a
 * TaxCodeBillingList root by pasting each item's XML string in raw. It rebuilds itself by handing
 * every child of the root to a new TaxCodeBilling. TaxCodeBillingComparer orders items by Code,
 * optionally reversed. Dates and booleans are written in invariant text forms that the matching
 * parse calls accept back.
 */
using System;
using System.Xml;
using System.Globalization;
using System.Collections;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
	/// <summary>
	/// An untyped ArrayList with a typed indexer. Add still accepts any object, and reading a
	/// non-TaxCodeBilling entry through this[] throws InvalidCastException from the cast.
	/// </summary>
	public class TaxCodeBillingList : System.Collections.ArrayList
	{
		public	TaxCodeBillingList(): base()
		{
		}

		public	TaxCodeBilling this[int indexin]
		{
			get {return (TaxCodeBilling) base[indexin];}
			set {base[indexin] = value;}
		}

		/// <summary>
		/// Returns the whole list as one XML string, and an empty list still yields the
		/// TaxCodeBillingList root with no children. Each item builds its XML with its own writer
		/// and returns a string, which WriteRaw inserts as unescaped markup rather than as text.
		/// </summary>
		public	string	GetSerialization()
		{
			//build the xml into a string
			System.Text.StringBuilder stringWriter = new System.Text.StringBuilder();
			System.Xml.XmlWriter myXmlTextWriter = System.Xml.XmlTextWriter.Create(stringWriter, XmlSettingHelper.GetSettings());
			
			//open tag
			myXmlTextWriter.WriteStartElement("TaxCodeBillingList");

			//write out the xml
			foreach(TaxCodeBilling o in this) 
			{
				//loop through each item and write out the xml data
				myXmlTextWriter.WriteRaw(o.GetSerialization());
			}
			
			//close tag
			myXmlTextWriter.WriteEndElement();
			
			//flush and close the stream
			myXmlTextWriter.Flush();
			// Flushing and closing before ToString ensures that buffered output, including the
			// closing root tag, has reached the StringBuilder.
			myXmlTextWriter.Close();
			
			return(stringWriter.ToString());
		}

		/// <summary>
		/// Appends rather than replaces: existing entries stay, and one TaxCodeBilling is added per
		/// child node of the root. An empty or malformed string makes LoadXml throw XmlException
		/// before anything is added.
		/// </summary>
		public void		LoadSerialization(string sXML)
		{
			System.Xml.XmlDocument doc = new System.Xml.XmlDocument();
			doc.LoadXml(sXML);

			//loop through each node and load TaxCodeBilling objects
			foreach (System.Xml.XmlNode oRecord in doc.DocumentElement.ChildNodes)
			{
				//instantiate the object
				TaxCodeBilling oTaxCodeBilling = new TaxCodeBilling();
				
				//send in xml node and have object load itself up
				oTaxCodeBilling.LoadSerialization(oRecord);

				//add it to the array list
				this.Add(oTaxCodeBilling);
			}
		}

	} //end of class TaxCodeBillingList

	/// <summary>
	/// An IComparer for sorting TaxCodeBilling items by Code, for example with ArrayList.Sort.
	/// SortDescending reverses the order.
	/// </summary>
	public class TaxCodeBillingComparer : System.Collections.IComparer
	{
		private	bool	m_bSortDesc = false;
		
		public TaxCodeBillingComparer()
		{

		}

		public	bool	SortDescending
		{
			get	{	return m_bSortDesc;	}
			set	{	m_bSortDesc = value;}
		}

		/// <summary>
		/// Both arguments must be TaxCodeBilling instances; anything else throws ArgumentException.
		/// </summary>
		public int Compare (object x, object y)
		{
			int iResult = 0;
			TaxCodeBilling oOne;
			TaxCodeBilling oTwo;

			//do a couple checks before we get started
			if (x is TaxCodeBilling && y is TaxCodeBilling)
			{
				oOne = (TaxCodeBilling) x;
				oTwo = (TaxCodeBilling) y;
			}
			else
			{
				throw(new System.ArgumentException("Object is not of type TaxCodeBilling"));
			}

			//do they both exist
			if (oOne == null)
			{
				if (oTwo == null)
				{
					iResult = 0;
				}
				else
				{
					iResult = -1;
				}
			}
			else			//the first one exists, is he higher then null, so yes. 
			{
				if (oTwo == null)
				{
					iResult = 1;
				}
				else
				{
					// The order comes from string.CompareTo on Code, which is culture-sensitive.
					// For Codes "A" and "B" it returns a negative value; with SortDescending set,
					// the sign is flipped and "B" sorts first.
					iResult = oOne.Code.CompareTo(oTwo.Code);
				}
			}

			//lastly check to see if we are sorting descending so we can swap
			if (m_bSortDesc)
			{
				//reverse the sign
				iResult = -iResult;
			}

			return(iResult);
		}
	}



	/// <summary>
	/// One tax code's billing settings. The boolean fields start false, the ints start at zero and
	/// the strings start null.
	/// </summary>
	public class TaxCodeBilling : WELLERIABinarySerialization
	{
		/// <summary>
		/// The leading version short for the binary form. LoadBinarySerialization throws when the
		/// stored value differs from 1.
		/// </summary>
		private	short m_iBinarySerializeVersion = 1;
		private int m_iTaxCodeID = 0;
		private	DateTime m_dLastModified;
		private int m_iDeleted = 0;
		private string m_sDescription;
		private string m_sType;
		private string m_sBasisCode;
		private string m_sCode;
		private bool m_bGroupCode = false;
		private bool m_bActive = false;
		private bool m_bMustTax= false;
        private bool m_bDisplayTaxCode = false;


		#region "Properties"

		public	int		TaxCodeID
		{
			get	{	return m_iTaxCodeID;	}
			set	{	m_iTaxCodeID = value;}
		}
	
		public	DateTime	LastModified
		{
			get	{return m_dLastModified;}
			set	{m_dLastModified = value;}
		}

		public	int		Deleted	
		{
			get	{return m_iDeleted;}
			set	{m_iDeleted = value;}
		}

		public	string	Description	
		{
			get	{return m_sDescription;}
			set	{m_sDescription = value;}
		}
	
		public	string	Type		
		{
			get	{return m_sType;}
			set	{m_sType =value;}
		}

		public	string	BasisCode	
		{
			get	{return m_sBasisCode;}
			set	{m_sBasisCode = value;}
		}

		public	string	Code		
		{
			get	{return m_sCode;}
			set	{m_sCode = value;}
		}

		public	bool	GroupCode	
		{
			get	{return m_bGroupCode;}
			set	{m_bGroupCode = value;}
		}
		public	bool	Active		
		{
			get	{return m_bActive;}
			set	{m_bActive = value;}
		}

		public	bool	MustTax		
		{
			get	{return m_bMustTax;}
			set	{m_bMustTax = value;}
		}

        public bool DisplayTaxCode
        {
            get { return m_bDisplayTaxCode; }
            set { m_bDisplayTaxCode = value; }
        }
		#endregion


		#region "Serialization Support"

        /// <summary>
        /// Returns a standalone TaxCodeBilling element with one child element per property.
        /// LoadSerialization matches children by name, so it does not depend on this order.
        /// Description, Type, BasisCode and Code must be non-null here because ToString is called
        /// on each.
        /// </summary>
        public string GetSerialization()
        {
            //build our string from bits
            System.Text.StringBuilder stringWriter = new System.Text.StringBuilder();
			System.Xml.XmlWriter myXmlTextWriter = System.Xml.XmlTextWriter.Create(stringWriter, XmlSettingHelper.GetSettings());

            //starting root node
            myXmlTextWriter.WriteStartElement("TaxCodeBilling");

            //write the values out
            myXmlTextWriter.WriteStartElement("TaxCodeID");
            myXmlTextWriter.WriteString(this.TaxCodeID.ToString());
            myXmlTextWriter.WriteEndElement();
			
            myXmlTextWriter.WriteStartElement("LastModified");
            // LastModified is written in the invariant culture's general format so the text does
            // not vary with the server's culture. LoadSerialization parses it with the same
            // culture.
            myXmlTextWriter.WriteString(this.LastModified.ToString(System.Globalization.CultureInfo.InvariantCulture));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Deleted");
            myXmlTextWriter.WriteString(this.Deleted.ToString());
            myXmlTextWriter.WriteEndElement();
			
            myXmlTextWriter.WriteStartElement("Description");
            myXmlTextWriter.WriteString(this.Description.ToString());
            myXmlTextWriter.WriteEndElement();
			
            myXmlTextWriter.WriteStartElement("Type");
            myXmlTextWriter.WriteString(this.Type.ToString());
            myXmlTextWriter.WriteEndElement();
			
            myXmlTextWriter.WriteStartElement("BasisCode");
            myXmlTextWriter.WriteString(this.BasisCode.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Code");
            myXmlTextWriter.WriteString(this.Code.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("GroupCode");
            // bool.ToString gives "True" or "False", which Convert.ToBoolean accepts back on load.
            myXmlTextWriter.WriteString(this.GroupCode.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Active");
            myXmlTextWriter.WriteString(this.Active.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("MustTax");
            myXmlTextWriter.WriteString(this.MustTax.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("DisplayTaxCode");
            myXmlTextWriter.WriteString(m_bDisplayTaxCode.ToString());
            myXmlTextWriter.WriteEndElement();

            //closing the root node
            myXmlTextWriter.WriteEndElement();

            //close the writer;
            myXmlTextWriter.Flush();
            myXmlTextWriter.Close();

            return (stringWriter.ToString());
        }

		/// <summary>
		/// Parses a complete XML string and loads from its root element. An empty or malformed
		/// string throws XmlException.
		/// </summary>
		public void LoadSerialization(string serialization)
        {
            System.Xml.XmlDocument doc = new System.Xml.XmlDocument();
            doc.LoadXml(serialization);

            //root node
            this.LoadSerialization(doc.DocumentElement);
        }

        /// <summary>
        /// Fills properties from the element children of node, matched by name. Other node types
        /// and unknown names are skipped, and a missing element leaves that property at its current
        /// value. Int32.Parse and Convert.ToBoolean throw FormatException on text they cannot read.
        /// </summary>
        public void LoadSerialization(System.Xml.XmlNode node)
        {

            //read back in the values from the xml node
			foreach(System.Xml.XmlNode nodes in node.ChildNodes)
            {
                //we only want to load up single nodes here, not the attribs, so check the nodetype
                if (nodes.NodeType == System.Xml.XmlNodeType.Element)
                {
                    switch (nodes.Name)
                    {
                        case "TaxCodeID":
                            TaxCodeID = System.Int32.Parse(nodes.InnerText);
                            break;
                        case "LastModified":
                            // Uses the same invariant culture as GetSerialization, so the
                            // general-format text written there parses back to the same date and
                            // time, to the second.
                            LastModified = Convert.ToDateTime(nodes.InnerText, System.Globalization.CultureInfo.InvariantCulture);
                            break;
                        case "Deleted":
                            Deleted = Int32.Parse(nodes.InnerText);
                            break;
                        case "Description":
                            Description = nodes.InnerText.ToString();
                            break;
                        case "Type":
                            Type = nodes.InnerText.ToString();
                            break;
                        case "BasisCode":
                            BasisCode = nodes.InnerText.ToString();
                            break;
                        case "Code":
                            Code = nodes.InnerText.ToString();
                            break;
                        case "GroupCode":
                            GroupCode = Convert.ToBoolean(nodes.InnerText);
                            break;
                        case "Active":
                            Active = Convert.ToBoolean(nodes.InnerText);
                            break;
                        case "MustTax":
                            MustTax = Convert.ToBoolean(nodes.InnerText);
                            break;
                        case "DisplayTaxCode":
                            DisplayTaxCode = Convert.ToBoolean(nodes.InnerText);
                            break;
                    }
                }
            }
        }

		/// <summary>
		/// The binary order here (Active, BasisCode, Code, and so on) differs from the XML element
		/// order. LoadBinarySerialization must read the same sequence with the same types, with
		/// MustTax and DisplayTaxCode last.
		/// </summary>
		protected override byte[] GetBinarySerialization (SerializationWriter writer, bool CalledFromParent)
		{
            writer.WriteOptimized(m_iBinarySerializeVersion);

			//turn each of the variables into bytes!
			writer.Write(Active);
			writer.Write(BasisCode);
			writer.Write(Code);
			writer.Write(Deleted);
			writer.Write(Description);
			writer.Write(GroupCode);
			writer.Write(LastModified);
			writer.Write(TaxCodeID);
			writer.Write(Type);
            writer.Write(MustTax);
            writer.Write(DisplayTaxCode);


            return SerializationWriter.ReturnData(writer, CalledFromParent);

        }

        /// <summary>
        /// Checks the version short, then reads each field in the order it was written. A version
        /// mismatch throws before any property changes.
        /// </summary>
        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
		{
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
            {
                    throw new Exception(SerializationReader.GetVersionMismatchMessage());
            }

			Active = reader.ReadBoolean();
			BasisCode = reader.ReadString();
			Code = reader.ReadString();
			Deleted = reader.ReadInt32();
			Description = reader.ReadString();
			GroupCode = reader.ReadBoolean();
			LastModified = reader.ReadDateTime();
			TaxCodeID = reader.ReadInt32();
			Type = reader.ReadString();
			MustTax = reader.ReadBoolean();
            DisplayTaxCode = reader.ReadBoolean();

			// Only a top-level load closes the reader. With CalledFromParent true, the reader is
			// left open for the caller.
			if (!CalledFromParent) 
			{
				reader.Close();
			}
        }
		#endregion

	} //end of class TaxCodeBilling
}
