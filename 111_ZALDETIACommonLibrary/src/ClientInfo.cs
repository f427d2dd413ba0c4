/*
 * Holds one client's identity, billing, tax, contact and shipping data, along with twenty-five
 * numbered extra fields and a separate name-value list of extras. The data moves in three ways: as
 * XML through GetSerialization and LoadSerialization, and as a versioned binary stream through the
 * WELLERIABinarySerialization overrides. Identity comparison runs through ClientsAreEqual, which
 * both IsClient and Equals call. It matches on ClientID first and falls back to the integration ID
 * pair. The constructor makes every nested object non-null, and the binary writer and reader call
 * into each of them without checks. The field order in the binary writer and reader must stay
 * identical.
 */
using System;
using System.Text;
using System.Xml;
using System.Collections.Generic;
using WeltaRia.WebCommon;
using ZALDETIA.CommonLibrary.NameValue;
using System.Globalization;

namespace ZALDETIA.CommonLibrary
{
     public class ClientInfo : WELLERIABinarySerialization
     {
          #region Constructor
          /// <summary>
          /// Starts with an empty ClientID, empty strings, zero taxes and
          /// ReleaseScreensOption.ImmediateRelease. IntegrationID2 is not set here, so it stays
          /// null until it is assigned or loaded.
          /// </summary>
          public ClientInfo()
          {
               gClientID = Guid.Empty;
               sClientName = "";
               sBillingName = "";
               sIntegrationID = "";
               sCountry = "";
               sCurrencyCode = "";
               fTax1 = 0;
               fTax2 = 0;
               sTaxID = "";
               shippinginfo = null;
               // Exactly 25 slots, each filled with string.Empty so a fresh object has no null
               // slot. The count 25 is repeated in get_ExtraField, set_ExtraField and both
               // serializers, and must change in all of them together.
               sExtraFields = new string[25];
               for (int i = 0; i < 25; i++)
               {
                    sExtraFields[i] = string.Empty;
               }
               sContactName = "";
               sContactCustomerInfo = "";
               sExtraFieldLarge = "";
               sContactID = "";
               alExtraFields = new clsNameValueList();
               sLot = "";
               ReleaseScreensOption = ReleaseScreensOption.ImmediateRelease;
               // ParentClientIDs, both shipping objects and Groupings are created here.
               // GetBinarySerialization and LoadBinarySerialization call straight into them, and
               // LoadSerialization loads ParentClientIDs and Groupings in place.
               this.ParentClientIDs = new NameGUIDList();
               this.shippinginfo = new ClientShippingInfo();
               this.DatabaseShippingInfo = new ClientShippingInfo();
               this.Groupings = new ClientGroupingList();
          }
          #endregion

          #region Properties
          public Guid ClientID
          {
               get { return gClientID; }
               set { gClientID = value; }
          }
          public string ClientName
          {
               get { return sClientName; }
               set { sClientName = value; }
          }
          public string BillingName
          {
               get { return sBillingName; }
               set { sBillingName = value; }
          }
          public string IntegrationID
          {
               get { return sIntegrationID; }
               set { sIntegrationID = value; }
          }
          /// <summary>
          /// Auto-property with no backing field, null by default. GetSerialization omits its
          /// element while it is null.
          /// </summary>
          public string IntegrationID2 { get; set; }
          
          public string Country
          {
               get { return sCountry; }
               set { sCountry = value; }
          }
          public string CurrencyCode
          {
               get { return sCurrencyCode; }
               set { sCurrencyCode = value; }
          }
          /// <summary>
          /// Both serializers write the tax values without regard to the current culture: invariant
          /// text in XML and a boxed object in binary, so a comma-decimal locale cannot change the
          /// stored value.
          /// </summary>
          public float Tax1
          {
               get { return fTax1; }
               set { fTax1 = value; }
          }
          public float Tax2
          {
               get { return fTax2; }
               set { fTax2 = value; }
          }
          public string TaxID
          {
               get { return sTaxID; }
               set { sTaxID = value; }
          }
          /// <summary>
          /// ExtraField1 to ExtraField5 read and write slots 0 to 4 directly, the same storage that
          /// get_ExtraField(1) to get_ExtraField(5) use.
          /// </summary>
          [Obsolete("Use the get_ExtraField and set_ExtraField properties instead.")]
          public string ExtraField1
          {
               get { return sExtraFields[0]; }
               set { sExtraFields[0] = value; }
          }
          [Obsolete("Use the get_ExtraField and set_ExtraField properties instead.")]
          public string ExtraField2
          {
               get { return sExtraFields[1]; }
               set { sExtraFields[1] = value; }
          }
          [Obsolete("Use the get_ExtraField and set_ExtraField properties instead.")]
          public string ExtraField3
          {
               get { return sExtraFields[2]; }
               set { sExtraFields[2] = value; }
          }
          [Obsolete("Use the get_ExtraField and set_ExtraField properties instead.")]
          public string ExtraField4
          {
               get { return sExtraFields[3]; }
               set { sExtraFields[3] = value; }
          }
          [Obsolete("Use the get_ExtraField and set_ExtraField properties instead.")]
          public string ExtraField5
          {
               get { return sExtraFields[4]; }
               set { sExtraFields[4] = value; }
          }

          /// <summary>
          /// The index is 1-based: Index 1 reads slot 0 and Index 25 reads slot 24. Zero, negatives
          /// and anything from 26 up throw IndexOutOfRangeException with INVALID_CLIENT_EXTRA_FIELD
          /// before the array is touched.
          /// </summary>
          public string get_ExtraField(int Index)
          {
               if ((Index < 1) || Index > 25)
               {
                    throw new IndexOutOfRangeException(INVALID_CLIENT_EXTRA_FIELD);
               }
               return sExtraFields[Index - 1];
          }

          /// <summary>
          /// Uses the same 1-based range check as get_ExtraField, and the value is stored as given,
          /// null included.
          /// </summary>
          public void set_ExtraField(int Index, string Value)
          {
               if ((Index < 1) || Index > 25)
               {
                    throw new IndexOutOfRangeException(INVALID_CLIENT_EXTRA_FIELD);
               }
               sExtraFields[Index - 1] = Value;
          }           
          
          public string ExtraFieldLarge
          {
               get { return sExtraFieldLarge; }
               set { sExtraFieldLarge = value; }
          }
          public ClientShippingInfo ShippingInfo
          {
               get { return shippinginfo; }
               set { shippinginfo = value; }
          }
          /// <summary>
          /// A second ClientShippingInfo kept beside ShippingInfo. Each has its own element name
          /// and binary position, so loading one never overwrites the other.
          /// </summary>
          public ClientShippingInfo DatabaseShippingInfo
          {
               get { return m_oDatabaseShippingInfo; }
               set { m_oDatabaseShippingInfo = value; }
          }
          public string ContactName
          {
               get { return sContactName; }
               set { sContactName = value; }
          }
          public string ContactCustomerInfo
          {
               get { return sContactCustomerInfo; }
               set { sContactCustomerInfo = value; }
          }
          public string ContactID
          {
               get { return sContactID; }
               set { sContactID = value; }
          }
          /// <summary>
          /// Separate from the numbered extra fields. This list is serialized as a CDATA block in
          /// XML and through its own binary method.
          /// </summary>
          public clsNameValueList ExtraFields
          {
               get { return alExtraFields; }
               set { alExtraFields = value; }
          }

          /// <summary>
          /// Add on for Screen Release integration.  Used to identify when a job should
          /// tell the OM that a screen can be released.
          /// </summary>
          public ReleaseScreensOption ReleaseScreensOption { get; set; }

          /// <summary>
          /// LoadSerialization loads into this existing list rather than replacing it.
          /// </summary>
          public NameGUIDList ParentClientIDs { get; set; }
          #endregion

          /// <summary>
          /// List of ClientsToClientGroupings.
          /// </summary>
          public ClientGroupingList Groupings { get; set; }

          #region Public Methods

          #region IsClient
          /// <summary>
          /// Checks whether the id's match this client's id's
          /// </summary>
          public bool IsClient(Guid clientID, string integrationID, string integrationID2)
          {
               // Passes this instance as the first side and the arguments as the second. The order
               // matters because ClientsAreEqual reads the second side's integration IDs to choose
               // its rule.
               return ClientsAreEqual(this.ClientID, this.IntegrationID, this.IntegrationID2,
                                      clientID, integrationID, integrationID2);
          }

          /// <summary>
          /// Decides in order. Equal ClientIDs match outright, so two freshly built instances, both
          /// Guid.Empty, are equal. Otherwise an empty second IntegrationID means no match. If the
          /// second side has an IntegrationID2, both IDs must match as a pair. If it has none,
          /// IntegrationID must match and the first side must also lack IntegrationID2. With
          /// different ClientIDs: (A, X) vs (A, X) is true; (A, null) vs (A, "") is true; (A, X) vs
          /// (A, "") is false; (A, "") vs (A, X) is false because "" differs from X.
          /// </summary>
          public static bool ClientsAreEqual(Guid clientID, string integrationID, string integrationID2,
                                             Guid clientID_2, string integrationID_2, string integrationID2_2)
          {
               bool retVal = false;

               if (clientID == clientID_2)
               {
                    retVal = true;
               }
               else if (!string.IsNullOrEmpty(integrationID_2))
               {
                    //For IntegrationID2 we care about the combination of integration1 and integration2, NOT the individual values
                    if (!string.IsNullOrEmpty(integrationID2_2))
                    {
                         retVal = (integrationID == integrationID_2) &&
                                  integrationID2 == integrationID2_2;
                    }
                    else if (string.IsNullOrEmpty(integrationID2))
                    {
                         //Integration1 has to match, and the CI passed in has no integration2
                         retVal = integrationID == integrationID_2;
                    }
               }

               return retVal;
          }
          #endregion

          /// <summary>
          /// Dispatches on the exact runtime type. A ClientInfo or a Clients goes to
          /// ClientsAreEqual. Anything else returns false, including a subclass of ClientInfo,
          /// because GetType() must equal the type exactly.
          /// </summary>
          public override bool Equals(Object obj)
          {
               if (obj == null) { return false; }
               if (ReferenceEquals(this, obj))
                    return true; //Catch similar reference equality for speed

               if (obj.GetType() == typeof(ClientInfo))
               {
                    return this.Equals(obj as ClientInfo);
               }
               else if (obj.GetType() == typeof(Clients))
               {
                    return this.Equals(obj as Clients);
               }

               return false; //Unknown Type
          }

          private bool Equals(ClientInfo obj)
          {
               return ClientsAreEqual(this.ClientID, this.IntegrationID, this.IntegrationID2,
                                     obj.ClientID, obj.IntegrationID, obj.IntegrationID2);
          }

          /// <summary>
          /// Reads the same three identity values from a Clients object, so a ClientInfo equals a
          /// Clients with matching IDs when compared from the ClientInfo side.
          /// </summary>
          private bool Equals(Clients obj)
          {
               return ClientsAreEqual(this.ClientID, this.IntegrationID, this.IntegrationID2,
                                      obj.ClientID, obj.IntegrationID, obj.IntegrationID2);
          }


          #region Serialization/Deserialization
          /// <summary>
          /// Serializes this instance of the clientinfo object to the given xml writer. you
          /// can then store this and send it to the client to udpate the client object
          /// on a loaded workorder.
          /// </summary>
          public void GetSerialization(XmlWriter myXmlTextWriter)
          {
               // Writes one clientinfo element with a child per field. Nothing here writes a
               // CultureInfo attribute, so LoadSerialization parses this output's numbers with the
               // invariant culture.
               myXmlTextWriter.WriteStartElement("clientinfo");
               

               myXmlTextWriter.WriteStartElement("ClientID");
               myXmlTextWriter.WriteString(gClientID.ToString());
               myXmlTextWriter.WriteEndElement();

               myXmlTextWriter.WriteStartElement("ClientName");
               myXmlTextWriter.WriteString(sClientName);
               myXmlTextWriter.WriteEndElement();

               myXmlTextWriter.WriteStartElement("BillingName");
               myXmlTextWriter.WriteString(sBillingName);
               myXmlTextWriter.WriteEndElement();

               myXmlTextWriter.WriteStartElement("IntegrationID");
               myXmlTextWriter.WriteString(sIntegrationID);
               myXmlTextWriter.WriteEndElement();

               // The element is left out only while IntegrationID2 is null; an empty string is
               // still written. When the element is absent, LoadSerialization leaves the property
               // unchanged.
               if (this.IntegrationID2 != null)
               {
                    myXmlTextWriter.WriteElementString("IntegrationID2", this.IntegrationID2);
               }

               myXmlTextWriter.WriteStartElement("Country");
               myXmlTextWriter.WriteString(sCountry);
               myXmlTextWriter.WriteEndElement();

               myXmlTextWriter.WriteStartElement("CurrencyCode");
               myXmlTextWriter.WriteString(sCurrencyCode);
               myXmlTextWriter.WriteEndElement();

               myXmlTextWriter.WriteStartElement("Tax1");
               // Invariant formatting writes 7.5 as "7.5" in every locale, which is what the
               // invariant parse on load expects.
               myXmlTextWriter.WriteString(fTax1.ToString(System.Globalization.CultureInfo.InvariantCulture));
               myXmlTextWriter.WriteEndElement();

               myXmlTextWriter.WriteStartElement("Tax2");
               myXmlTextWriter.WriteString(fTax2.ToString(System.Globalization.CultureInfo.InvariantCulture));
               myXmlTextWriter.WriteEndElement();

               myXmlTextWriter.WriteStartElement("TaxID");
               myXmlTextWriter.WriteString(sTaxID);
               myXmlTextWriter.WriteEndElement();

               myXmlTextWriter.WriteStartElement("ContactName");
               myXmlTextWriter.WriteString(sContactName);
               myXmlTextWriter.WriteEndElement();

               myXmlTextWriter.WriteStartElement("ContactCustomerInfo");
               myXmlTextWriter.WriteString(sContactCustomerInfo);
               myXmlTextWriter.WriteEndElement();

               // sLot is written under the ContactLot element name, and LoadSerialization reads it
               // back under that same name.
               myXmlTextWriter.WriteStartElement("ContactLot");
               myXmlTextWriter.WriteString(sLot);
               myXmlTextWriter.WriteEndElement();

               myXmlTextWriter.WriteStartElement("ContactID");
               myXmlTextWriter.WriteString(sContactID);
               myXmlTextWriter.WriteEndElement();

               // ExtraField1 through ExtraField25 map to slots 0 through 24, and every slot is
               // written, empty ones included.
               for (int i = 1; i <= 25; i++)
               {
                    myXmlTextWriter.WriteStartElement("ExtraField" + i.ToString());
                    myXmlTextWriter.WriteString(sExtraFields[i - 1]);
                    myXmlTextWriter.WriteEndElement();
               }
               myXmlTextWriter.WriteStartElement("ReleaseScreensOption");
               // The enum is written as its integer value, not its name, so renumbering
               // ReleaseScreensOption members changes how stored XML reads back.
               myXmlTextWriter.WriteString(Convert.ToInt32(ReleaseScreensOption).ToString());
               myXmlTextWriter.WriteEndElement();

               // Written only when the list has entries. The nested XML is inserted raw without
               // escaping, so it has to be well-formed markup already.
               if ((this.ParentClientIDs != null) && (this.ParentClientIDs.Count > 0))
               {
                    myXmlTextWriter.WriteStartElement("ParentClientIDs");
                    myXmlTextWriter.WriteRaw(this.ParentClientIDs.GetSerialization());
                    myXmlTextWriter.WriteEndElement();
               }

               // Groupings is handed this writer directly and writes its own markup, only when it
               // is non-empty.
               if (this.Groupings.Count > 0)
               {
                    this.Groupings.GetSerialization(myXmlTextWriter);
               }

               myXmlTextWriter.WriteStartElement("ExtraFieldLarge");
               // CDATA keeps any markup inside the large text as literal characters, and
               // LoadSerialization reads it back through InnerText.
               myXmlTextWriter.WriteCData(sExtraFieldLarge);
               myXmlTextWriter.WriteEndElement();

               myXmlTextWriter.WriteStartElement("ExtraFields");
               // The name-value list's serialized string is wrapped in CDATA rather than inserted
               // raw, so on load it comes back as plain text through InnerText.
               myXmlTextWriter.WriteCData(alExtraFields.GetSerialization());
               myXmlTextWriter.WriteEndElement();

               if (shippinginfo != null)
               {
                    myXmlTextWriter.WriteStartElement("Shipping");
                    myXmlTextWriter.WriteRaw(shippinginfo.GetSerialization());
                    myXmlTextWriter.WriteEndElement();
               }

               // Both shipping objects are non-null after construction, so these elements normally
               // appear. Setting either one to null drops its element.
               if (m_oDatabaseShippingInfo != null)
               {
                    myXmlTextWriter.WriteStartElement("DatabaseShippingInfo");
                    myXmlTextWriter.WriteRaw(this.DatabaseShippingInfo.GetSerialization());
                    myXmlTextWriter.WriteEndElement();
               }
               
               // This overload neither flushes nor closes the writer, so a caller passing its own
               // writer has to do that.
               myXmlTextWriter.WriteEndElement();
          }

          public string GetSerialization()
          {
               StringBuilder strXMLOutput = new StringBuilder();
               // The XmlWriter buffers its output, so Flush and Close must run before the
               // StringBuilder is read, or the text would be incomplete.
               XmlWriter myXmlTextWriter = XmlWriter.Create(strXMLOutput, XmlSettingHelper.GetSettings());
               
               this.GetSerialization(myXmlTextWriter);

               myXmlTextWriter.Flush();
               myXmlTextWriter.Close();

               return strXMLOutput.ToString();
          }

          public void LoadSerialization(string serialization)
          {
               XmlDocument doc = new XmlDocument();
               // Whatever element is the root gets loaded. Its name is not checked, only the names
               // of its children.
               doc.LoadXml(serialization);
               LoadSerialization(doc.DocumentElement);
          }

          /// <summary>
          /// Numbers parse with the CultureInfo attribute on the node if one is present, and with
          /// the invariant culture otherwise. ClientName, BillingName, IntegrationID, Country,
          /// CurrencyCode, Tax1, Tax2 and TaxID are required: if any is missing,
          /// the read throws NullReferenceException. The other elements are optional, and a missing
          /// one keeps its current value. Extra fields are the exception, since they are cleared.
          /// </summary>
          public void LoadSerialization(XmlNode node)
          {
               // The invariant culture is the default and matches how GetSerialization formats
               // Tax1 and Tax2.
               IFormatProvider culture = CultureInfo.InvariantCulture;
               XmlNode configNode, xmlNode;

               //Load up the CultureInfo as need be
               if (node.Attributes != null)
               {
                    configNode = node.Attributes.GetNamedItem("CultureInfo");
                    if (configNode != null)
                    {
                         // An unrecognised culture name throws here, before any field of this
                         // object has been changed.
                         culture = new CultureInfo(configNode.Value, true);
                    }
               }
               xmlNode = node.SelectSingleNode("ClientID");
               if (xmlNode != null)
               {
                    // ClientID is replaced only when the element exists, and new Guid throws
                    // FormatException if the text is not a GUID.
                    this.ClientID = new Guid(xmlNode.InnerText);
               }

               xmlNode = node.SelectSingleNode("ClientName");
               this.ClientName = xmlNode.InnerText;

               xmlNode = node.SelectSingleNode("BillingName");
               this.BillingName = xmlNode.InnerText;

               xmlNode = node.SelectSingleNode("IntegrationID");
               this.IntegrationID = xmlNode.InnerText;

               xmlNode = node.SelectSingleNode("IntegrationID2");
               if (xmlNode != null)
               {
                    this.IntegrationID2 = xmlNode.InnerText;
               }

               xmlNode = node.SelectSingleNode("Country");
               sCountry = xmlNode.InnerText;

               xmlNode = node.SelectSingleNode("CurrencyCode");
               sCurrencyCode = xmlNode.InnerText;

               // With a CultureInfo attribute naming a comma-decimal culture, "7,5" is read as
               // 7.5. Without the attribute, the same value must appear as "7.5".
               xmlNode = node.SelectSingleNode("Tax1");
               //use float.Parse with invariant culture to avoid math issues when saving big numbers in serialization in areas with decimal commas
               fTax1 = float.Parse(xmlNode.InnerText, culture);

               xmlNode = node.SelectSingleNode("Tax2");
               //use float.Parse with invariant culture to avoid math issues when saving big numbers in serialization in areas with decimal commas
               fTax2 = float.Parse(xmlNode.InnerText, culture);

               xmlNode = node.SelectSingleNode("TaxID");
               sTaxID = xmlNode.InnerText;

               xmlNode = node.SelectSingleNode("ContactName");
               if (xmlNode != null)
               {
                    sContactName = xmlNode.InnerText;
               }
               xmlNode = node.SelectSingleNode("ContactCustomerInfo");
               if (xmlNode != null)
               {
                    sContactCustomerInfo = xmlNode.InnerText;
               }
               xmlNode = node.SelectSingleNode("ContactLot");
               if (xmlNode != null)
               {
                    sLot = xmlNode.InnerText;
               }
               xmlNode = node.SelectSingleNode("ContactID");
               if (xmlNode != null)
               {
                    sContactID = xmlNode.InnerText;
               }

               // ExtraFieldN fills slot N-1. For example, a node holding only ExtraField3 sets
               // slot 2 and leaves the other 24 slots empty.
               for (int i = 1; i <= 25; i++)
               {
                    xmlNode = node.SelectSingleNode("ExtraField" + i.ToString());
                    if (xmlNode != null)
                    {
                         sExtraFields[i - 1] = xmlNode.InnerText; 
                    }
                    else      // Need to clear out extra fields we aren't filling in.
                         sExtraFields[i - 1] = String.Empty;
               }

               xmlNode = node.SelectSingleNode("ReleaseScreensOption");
               if (xmlNode != null)
               {
                    // Convert.ToInt32 throws FormatException on non-numeric text. A number with no
                    // matching enum member is still cast without error.
                    ReleaseScreensOption = (ReleaseScreensOption)Convert.ToInt32(xmlNode.InnerText);
               }

               xmlNode = node.SelectSingleNode("ParentClientIDs");
               if (xmlNode != null)
               {
                    // Passes the inner markup, which is exactly what GetSerialization inserted raw
                    // inside this element.
                    this.ParentClientIDs.LoadSerialization(xmlNode.InnerXml);
               }

               xmlNode = node.SelectSingleNode("ClientGroupings");
               // This element is written only when Groupings is non-empty. The list's load takes a
               // missing element as no groupings.
               this.Groupings.LoadSerialization(xmlNode);
               
               xmlNode = node.SelectSingleNode("ExtraFieldLarge");
               if (xmlNode != null)
               {
                    sExtraFieldLarge = xmlNode.InnerText;
               }

               xmlNode = node.SelectSingleNode("ExtraFields");
               if (xmlNode != null)
               {
                    // InnerText returns the CDATA content as plain text, which is the string
                    // GetSerialization wrapped, and the list's string loader takes it from there.
                    alExtraFields.LoadSerialization(xmlNode.InnerText);
               }

               xmlNode = node.SelectSingleNode("Shipping");
               if (xmlNode != null)
               {
                    // A new object replaces the old one before loading, so any other holder of the
                    // previous ShippingInfo reference keeps its data.
                    shippinginfo = new ClientShippingInfo();
                    shippinginfo.LoadSerialization(xmlNode.InnerXml);
               }

               xmlNode = node.SelectSingleNode("DatabaseShippingInfo");
               if (xmlNode != null)
               {
                    // Like ShippingInfo, a new object is created, so the earlier
                    // DatabaseShippingInfo instance is left untouched.
                    this.DatabaseShippingInfo = new ClientShippingInfo();
                    this.DatabaseShippingInfo.LoadSerialization(xmlNode.InnerXml);
               }
          }
          #endregion
          #endregion

          #region Binary Serialization Methods

          /// <summary>
          /// Stream layout for version 1: the version as an optimized short, then the fields in
          /// exactly this order. LoadBinarySerialization reads them in the same order, so adding,
          /// removing or moving a field here needs the same change there and a new version number.
          /// </summary>
          protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
          {
               //Version
               writer.WriteOptimized(m_iBinarySerializeVersion);
               
               //Normal properties
               writer.Write(this.BillingName);
               writer.Write(this.ClientID);
               writer.Write(this.ClientName);
               writer.Write(this.ContactID);
               writer.Write(this.ContactName);
               writer.Write(this.Country);
               writer.Write(this.CurrencyCode);
               for (int i = 0; i < 25; i++)
                    writer.Write(this.sExtraFields[i]);
               writer.Write(this.ExtraFieldLarge);
               writer.Write(this.IntegrationID);
               // The taxes go through WriteObject, and the reader casts ReadObject back to float,
               // so the value written must stay a float.
               writer.WriteObject(this.Tax1);
               writer.WriteObject(this.Tax2);
               writer.Write(this.TaxID);
               writer.Write(Convert.ToInt32(this.ReleaseScreensOption));
               // Nested objects get the same writer, so their bytes sit inline at this point in
               // the stream.
               this.ParentClientIDs.GetBinarySerialization(writer);

               this.ShippingInfo.GetBinarySerialization(writer);
               this.ExtraFields.GetBinarySerialization(writer);
               this.DatabaseShippingInfo.GetBinarySerialization(writer);
               // IntegrationID2, Groupings and ContactCustomerInfo come after the nested objects,
               // and the reader must reach them at the same position.
               writer.Write(this.IntegrationID2);
               this.Groupings.GetBinarySerialization(writer);
               writer.Write(this.ContactCustomerInfo);
               
               return SerializationWriter.ReturnData(writer, CalledFromParent);
          }

          /// <summary>
          /// Any stream whose leading version differs from m_iBinarySerializeVersion is rejected
          /// before a field is assigned, so the object is never half-filled from another layout.
          /// </summary>
          protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
          {
               int version = reader.ReadOptimizedInt16();
               if (version != m_iBinarySerializeVersion)
               {
                    throw new Exception(SerializationReader.GetVersionMismatchMessage());
               }

               //Normal properties
               this.BillingName = reader.ReadString();
               this.ClientID = reader.ReadGuid();
               this.ClientName = reader.ReadString();
               this.ContactID = reader.ReadString();
               this.ContactName = reader.ReadString();
               this.Country = reader.ReadString();
               this.CurrencyCode = reader.ReadString();
               for (int i = 0; i < 25; i++) 
                    this.sExtraFields[i] = reader.ReadString();
               this.ExtraFieldLarge = reader.ReadString();
               this.IntegrationID = reader.ReadString();
               // The unboxing cast throws InvalidCastException if the object read is not exactly a
               // float, for example a double.
               this.Tax1 = (float)reader.ReadObject();
               this.Tax2 = (float)reader.ReadObject();
               this.TaxID = reader.ReadString();
               this.ReleaseScreensOption = (ReleaseScreensOption)reader.ReadInt32();
               this.ParentClientIDs.LoadBinarySerialization(reader);

               // Loads into the existing nested objects that the constructor created.
               this.ShippingInfo.LoadBinarySerialization(reader);
               this.ExtraFields.LoadBinarySerialization(reader);
               this.DatabaseShippingInfo.LoadBinarySerialization(reader);
               this.IntegrationID2 = reader.ReadString();
               this.Groupings.LoadBinarySerialization(reader);
               this.ContactCustomerInfo = reader.ReadString();

               // A nested load leaves the reader open so the parent can go on reading the fields
               // that follow.
               if (!CalledFromParent)
               {
                    reader.Close();
               }
          }
          #endregion

          #region Private Members
          /// <summary>
          /// Written first in every binary stream and compared on load. Any change to the field
          /// order or content must raise it.
          /// </summary>
          private const short m_iBinarySerializeVersion = 1;
          private Guid gClientID;
          private string sClientName, sBillingName, sIntegrationID, sCountry, sCurrencyCode,
          sTaxID, sContactName, sContactCustomerInfo, sContactID, sExtraFieldLarge, sLot;
          /// <summary>
          /// Backing store for the 1-based extra fields; index 0 holds ExtraField1.
          /// </summary>
          private string[] sExtraFields;
          
          private float fTax1, fTax2;
          private clsNameValueList alExtraFields;
          private ClientShippingInfo shippinginfo;
          /// <summary>
          /// The message carried by the IndexOutOfRangeException from the extra-field accessors.
          /// </summary>
          private const string INVALID_CLIENT_EXTRA_FIELD = "Invalid Client Extra Field. Client Extra Fields must be between 1 and 25.";
          private ClientShippingInfo m_oDatabaseShippingInfo;

          #endregion

         /// <summary>
         /// The extra field of that 1-based index, as get_ExtraField/set_ExtraField hold it (121 reads them in by index).
         /// </summary>
         public string this[int Index]
         {
              // Both accessors go through the range-checked methods, so this[0] and this[26] throw
              // the same exception.
              get { return get_ExtraField(Index); }
              set { set_ExtraField(Index, value); }
         }
     }
}
