using System;
using System.Xml;
using System.Collections;
using System.Xml.Serialization;
using System.Reflection;
using System.Globalization;
using System.Linq;
namespace ZALDETIA.CommonLibrary
{
	/// <summary>
	/// This class is used for 
	/// <list type="number">
	/// 	<item>Serializing an object (i.e. converting it to XML), and</item>
	///		<item>Loading serialization (i.e. extracting data from the already serialized object)</item>
	/// </list>
	/// Other classes inherit from here and define the properties which can be serialized.
	/// </summary>
	public class BaseSerialization
	{
		#region private variables

		/// <summary>
		/// Private variable that specifies the current version of this class
		/// </summary>
		private int m_Version = 1;

		#endregion

		#region public properties

		/// <summary>
		/// Property that returns the current version of this object. This determines how the object will be
		/// serialized (i.e. which properties will be serialized).
		/// </summary>

		public int Version
		{
			get
			{
				return m_Version;
			}
			set
			{
				this.m_Version = value;
			}
		}

		#endregion		

		#region event handler definitions

		/// <summary>
		/// Deserializing (also defined as load serializing) a class is designed to build an object from XML.
		/// It iterates through every serializable property in the class, and assigns the XML value to the property
		/// of the class. 
		/// <para>
		/// Since this is a generic function (a good thing), it has the limitation that it they work with only basic data types.
		/// Complex types (e.g., enums, structures, etc), however, require special handling. When this occurs, the
		/// <b>LoadSerialization* -</b> events are fired, where you can handle complex deserialization. You only need to 
		/// handle the data types externally (i.e. if <c>LoadSerializationType</c> = <c>SerializationType.Enum</c>, you 
		/// handle stuff in the <c>OnLoadSerializationEnum</c> function).
		/// </para>
		/// </summary>
		/// 
		public virtual event LoadSerialization EventLoadSerialization;

		/// <summary>
		/// Function stub for when LoadSerialization, Enum event occurs
		/// </summary>
		/// 
		protected virtual void OnEventLoadSerialization(Object Object, Type ClassName, string PropertyType, string PropertyName, SerializationType eSerializationType, string Value)
		{
			if(EventLoadSerialization != null)
			{
				this.EventLoadSerialization(Object, ClassName, PropertyType, PropertyName, eSerializationType, Value);
			}
		}

		#endregion

		#region public functions

		/// <summary>
		/// Function for outputting the current instance of an object into XML
		/// </summary>
		/// 
		/// <param name="oXmlTextWriter">XmlTextWriter that is the destination of the object's converted data</param>
		/// <param name="ClassName">The type of the object</param>
		/// <param name="oObject">The object or subclass of the object we wish to serialize</param>
		/// <param name="oPropertyInfoCol">An array of the properties to serialize</param>
		/// 
		/// <remarks>
		/// The object's serialized properties will be written to the oXmlTextWriter 
		/// </remarks>
		/// 
		public virtual void GetSerialization(XmlWriter oXmlTextWriter, Type ClassName, Object oObject, PropertyInfo[] oPropertyInfoCol)
		{
			// write the name of the object (useful when deserializing)
			oXmlTextWriter.WriteStartElement(ClassName.FullName.ToLower(), null);
			// The element holding the type name is written first, so a loader that reads
			// DocumentElement.FirstChild for a CultureInfo attribute looks at this element;
			// nothing written here adds such an attribute, so loading falls back to the invariant
			// culture.
			oXmlTextWriter.WriteCData(ClassName.FullName.ToString());
			oXmlTextWriter.WriteEndElement();

			foreach(PropertyInfo p in oPropertyInfoCol)
			{
				bool bSkip = false;
				bool bCDATA = true;
				object[] o = p.GetCustomAttributes(typeof(SerializationAttribute), true);

				if(o.Length > 0)
				{
					if(((SerializationAttribute)o[0]).Visible == false)
						bSkip = true;

					if(((SerializationAttribute)o[0]).CDATA == false)
						bCDATA = false;
				}

				// we also will skip any non readable, writeable attributes
				if(p.CanRead && p.CanWrite && !bSkip && p.Name != "Item")
				{					
					object oData = null;

					string sWriteData = String.Empty;

					// Failures in the getter are swallowed and leave oData null, which means the
					// property writes no element at all rather than an empty one.
					try							{ oData				= ClassName.GetProperty(p.Name).GetValue(oObject,null); }
					catch						{ }

					if(oData != null)
					{					
						oXmlTextWriter.WriteStartElement(p.Name.ToLower(), null);

						switch(p.PropertyType.ToString())
						{
							case "System.Collections.ArrayList":	
							{
								if(oData is ArrayList)
								{
									ArrayList ALocal = (ArrayList)oData;
									
									if(ALocal.Count > 0)
									{
										// The "arraylist;" marker becomes the first token; the
										// loader skips index 0 for that reason. Example: items 3
										// and 7 are written as "arraylist;3;7". An empty list
										// writes an empty element, which the loader leaves alone.
										sWriteData += "arraylist;";

										for(int i = 0; i < ALocal.Count; i++)
										{
											sWriteData += Convert.ToString(ALocal[i]);
											if(i < (ALocal.Count - 1)) sWriteData += ";";
										}
									}
								}
								break;
							}			
							case "System.Object":
							{
								if(oData is Array)
								{
									Array a = (Array)oData;

									// Items are joined with ';' and nothing is escaped, so an item
									// containing ';' splits into extra items when read back.
									for(int i = a.GetLowerBound(0); i <= a.GetUpperBound(0) ; i++)
									{
										if(a.GetValue(i) is DateTime)
											sWriteData += Convert.ToString(((DateTime)a.GetValue(i)).ToString("o", CultureInfo.InvariantCulture));
										else
											sWriteData += Convert.ToString(a.GetValue(i));

										if(i < a.GetUpperBound(0)) sWriteData += ";";
									}										
								}
								else 
									sWriteData = oData.ToString();
								break;
							}
							case "System.String":		{	sWriteData = oData.ToString();									break;	}
							case "System.Guid":			{	sWriteData = ((Guid)oData).ToString();							break;	}
							case "System.Int16":		{	sWriteData = Convert.ToInt16(oData).ToString();					break;	}
							case "System.Int32":		{	sWriteData = Convert.ToInt32(oData).ToString();					break;	}
							case "System.Int64":		{	sWriteData = Convert.ToInt64(oData).ToString();					break;	}
							// Single and Double are written with the invariant culture, which is
							// what CInfo falls back to on load.
							case "System.Single":		{	sWriteData = Convert.ToSingle(oData).ToString(CultureInfo.InvariantCulture);				break;	}
							case "System.Double":		{	sWriteData = Convert.ToDouble(oData).ToString(CultureInfo.InvariantCulture);				break;  }
							// DateTime.MinValue is treated as "no date" and writes an empty
							// element; loading that empty text into a DateTime throws and is
							// swallowed, so the property keeps its prior value.
							case "System.DateTime":		{	if(Convert.ToDateTime(oData) != DateTime.MinValue)	sWriteData = Convert.ToDateTime(oData).ToString("o", CultureInfo.InvariantCulture);	break;	}
							case "System.Boolean":		{	sWriteData = Convert.ToBoolean(oData).ToString();				break;	}

							default:
							{
								if(p.PropertyType.IsEnum)
								{
									// Unboxing to int requires an enum whose underlying type is
									// int; other underlying types throw here, and the throw is not
									// caught.
									sWriteData = ((int)oData).ToString();
								}
								
								break;
							}

							
						}

						if(bCDATA)
							oXmlTextWriter.WriteCData(sWriteData);
						else
							oXmlTextWriter.WriteString(sWriteData);

						oXmlTextWriter.WriteEndElement();
					}
				}

			}
		}

		/// <summary>
		/// Function for retrieving data from XML and filling in the propeties of an object
		/// <para>
		/// The function will search the given XML for the properties of the object, and (when found), automatically assign them to 
		/// the (XML-serialized) object's properties.
		/// </para>
		/// </summary>
		/// 
		/// <param name="sXml">The XML we wish to deserialize into an object</param>
		/// <param name="ClassName">The type of the object to receive the data</param>
		/// <param name="oObject">The actual object (or subclassed object) to receive the deserialized XML values</param>
		/// <param name="oPropertyInfoCol">The list of properties in the class which are to receive the deserialized XML values</param>
		/// 
		/// <returns>TRUE - procedure completed successfully</returns>
		/// 
		/// 
		/// <remarks>
		/// This function only deals with specific data types (i.e. int, byte, boolean, short, string, decimal, uint, ulong, long). All 
		/// other data types (enums, non-basic types) are deserialized via custom events (which you must implement in the object which 
		/// is receiving the deserialized XML). For specific information of what happens in these functions, read the overview for 
		/// <see cref="BaseSerialization.EventLoadSerialization"/> event.
		/// </remarks>
		/// 
		public virtual bool LoadSerialization(string sXml, Type ClassName, Object oObject, PropertyInfo[] oPropertyInfoCol)
		{
			// A null sXml throws here rather than returning false.
			if(sXml.Trim().Length == 0)
				return false;

			XmlNode oXnPropertyNode;
			XmlNode oXMLFormDefRoot;
			XmlDocument oXDoc = new XmlDocument();

			try
			{		
				oXDoc.LoadXml(sXml); 
			}
			catch
			{
				return false;
			}

			IFormatProvider CInfo = CultureInfo.InvariantCulture;		

			//get culture info
			//this is done to handle number format differences: i.e. some cultures have a thousand-seperator, others a 
			//decimal-seperator
			XmlNode xNode = oXDoc.DocumentElement.FirstChild;

			try
			{
				// Only DocumentElement.FirstChild is inspected for a CultureInfo attribute; if
				// that child has no attributes, or the culture name is unknown, the catch keeps
				// the invariant culture.
				for(int i = 0; i < xNode.Attributes.Count; i++)
				{
					if (xNode.Attributes[i].Name == "CultureInfo")
						CInfo = new CultureInfo(xNode.Attributes[i].Value, true);
				}
			}
			catch
			{ }


			oXMLFormDefRoot = oXDoc.DocumentElement;

			foreach(PropertyInfo p in oPropertyInfoCol)
			{
				bool bSkip = false;
				object[] o = p.GetCustomAttributes(typeof(SerializationAttribute), true);

				if(o.Length > 0)
				{
					if(((SerializationAttribute)o[0]).Visible == false)
						bSkip = true;
				}

				// we also will skip any non readable, writeable attributes
				if(p.CanRead && p.CanWrite && !bSkip && p.Name != "Item")
				{					
					// Element names are matched in lower case, mirroring GetSerialization, which
					// lowercases property names on write.
					oXnPropertyNode = oXMLFormDefRoot.SelectSingleNode(p.Name.ToLower());

					if(oXnPropertyNode != null)
					{	
						try
						{
							string[] s;
  
							switch(p.PropertyType.ToString())
							{
								case "System.Collections.ArrayList":
								{
									s = Convert.ToString(oXnPropertyNode.InnerText).Split(new Char[]{';'});
									// A single token means no "arraylist;" prefix was present, so
									// the property is left untouched. Empty tokens are dropped, so
									// "arraylist;3;;7" gives two items.
									if(s.Length > 1)
									{
										ArrayList Array = new ArrayList();

										try
										{
											// Starts at index 1 to skip the "arraylist" marker
											// token.
											for(int i = s.GetLowerBound(0) + 1; i <= s.GetUpperBound(0) ; i++)
											{
												if(s.GetValue(i).ToString().Trim().Length > 0)
												{
													Array.Add(Convert.ToString(s.GetValue(i)));
												}
											}
										}
										catch
										{
										}

										ClassName.GetProperty(p.Name).SetValue(oObject, Array, null);										
									}
									break;
								}
								case "System.Object":
								{
									s = Convert.ToString(oXnPropertyNode.InnerText).Split(new Char[]{';'});
									// With no ';' the text is assigned as a plain string; with one
									// or more, the first token decides whether the whole array is
									// read as dates or strings.
									if(s.Length > 1)
									{
										byte bTest = 0;

										try
										{
											Convert.ToDateTime(s.GetValue(0), CInfo);
											bTest = 1;
										}
										catch
										{
										}

										switch(bTest)
										{
											case 0: // String Array
											{
												string[] sArray = new string[s.Length];

												try
												{
													for(int i = s.GetLowerBound(0); i <= s.GetUpperBound(0) ; i++)
													{
														if(s.GetValue(i).ToString().Trim().Length > 0)
														{
															// Blank tokens leave null in the string array, so
															// its length always equals the token count.
															sArray[i] = Convert.ToString(s.GetValue(i));
														}
													}
												}
												catch
												{
												}

												ClassName.GetProperty(p.Name).SetValue(oObject, sArray, null);										
												break;
											}
											case 1: // DateTime Array
											{
												DateTime[] dtArray = new DateTime[s.Length];

												try
												{

													for(int i = s.GetLowerBound(0); i <= s.GetUpperBound(0) ; i++)
													{
														if(s.GetValue(i).ToString().Trim().Length > 0)
														{
															// If any later token is not a date, the catch stops
															// the loop and the array is assigned with the
															// remaining slots at DateTime.MinValue.
															dtArray[i] = Convert.ToDateTime(s.GetValue(i), CInfo);
														}
													}
												}
												catch
												{
												}

												ClassName.GetProperty(p.Name).SetValue(oObject, dtArray, null);										
												break;
											}
										}
									}
									else
									{
										ClassName.GetProperty(p.Name).SetValue(oObject, Convert.ToString(oXnPropertyNode.InnerText), null);										
									}

									break;
								}
								// Each conversion failure is caught per property below, so one bad
								// value skips only that property and the method still returns
								// true.
								case "System.Guid":			{	ClassName.GetProperty(p.Name).SetValue(oObject, new Guid(oXnPropertyNode.InnerText),						null);	break;	}
								case "System.String":		{	ClassName.GetProperty(p.Name).SetValue(oObject, Convert.ToString(oXnPropertyNode.InnerText),				null); break;	}
								// Integers are parsed with the current culture, not CInfo.
								case "System.Int16":		{	ClassName.GetProperty(p.Name).SetValue(oObject, Convert.ToInt16(oXnPropertyNode.InnerText),				null);	break;	}
								case "System.Int32":		{	ClassName.GetProperty(p.Name).SetValue(oObject, Convert.ToInt32(oXnPropertyNode.InnerText),				null);	break;	}
								case "System.Int64":		{	ClassName.GetProperty(p.Name).SetValue(oObject, Convert.ToInt64(oXnPropertyNode.InnerText),				null);	break;	}
								case "System.Single":		{	ClassName.GetProperty(p.Name).SetValue(oObject, Convert.ToSingle(oXnPropertyNode.InnerText, CInfo),		null); break;	}
								case "System.Double":		{	ClassName.GetProperty(p.Name).SetValue(oObject, Convert.ToDouble(oXnPropertyNode.InnerText, CInfo),		null); break;	}
								case "System.DateTime":		{	ClassName.GetProperty(p.Name).SetValue(oObject, Convert.ToDateTime(oXnPropertyNode.InnerText, CInfo),		null); break;	}
								case "System.Boolean":		{	ClassName.GetProperty(p.Name).SetValue(oObject, Convert.ToBoolean(oXnPropertyNode.InnerText),			null); break;	}

								default:
								{
									if(p.PropertyType.IsEnum)
									{
										string sTest = p.PropertyType.FullName.ToString();

										switch(sTest)
										{
											// Known enum types are converted by their numeric
											// value; any other enum goes to the
											// EventLoadSerialization event, and without a
											// subscriber its value is silently dropped.
											case "ZALDETIA.CommonLibrary.Scheduling.ScheduledStatus": ClassName.GetProperty(p.Name).SetValue(oObject, (Scheduling.ScheduledStatus)Convert.ToInt32(oXnPropertyNode.InnerText), null); break;
											case "ZALDETIA.CommonLibrary.Scheduling.PurchasedStatus": ClassName.GetProperty(p.Name).SetValue(oObject, (Scheduling.PurchasedStatus)Convert.ToInt32(oXnPropertyNode.InnerText), null); break;
											case "ZALDETIA.CommonLibrary.ConfiguratorTypes": ClassName.GetProperty(p.Name).SetValue(oObject, (ConfiguratorTypes)Convert.ToInt32(oXnPropertyNode.InnerText), null); break;
											case "ZALDETIA.CommonLibrary.Scheduling.FilterType": ClassName.GetProperty(p.Name).SetValue(oObject, (Scheduling.FilterType)Convert.ToInt32(oXnPropertyNode.InnerText), null); break;
											case "ZALDETIA.CommonLibrary.UserTypeForReports": ClassName.GetProperty(p.Name).SetValue(oObject, (UserTypeForReports)Convert.ToInt32(oXnPropertyNode.InnerText), null); break;
											case "ZALDETIA.CommonLibrary.Scheduling.ReportType": ClassName.GetProperty(p.Name).SetValue(oObject, (Scheduling.ReportType)Convert.ToInt32(oXnPropertyNode.InnerText), null); break;
											case "ZALDETIA.CommonLibrary.ActiveReportLayoutType": ClassName.GetProperty(p.Name).SetValue(oObject, (ActiveReportLayoutType)Convert.ToInt32(oXnPropertyNode.InnerText), null); break;
											case "ZALDETIA.CommonLibrary.ReportQuoteNum":ClassName.GetProperty(p.Name).SetValue(oObject, (ReportQuoteNum)Convert.ToInt32(oXnPropertyNode.InnerText), null); break;
											default:OnEventLoadSerialization(oObject, ClassName, sTest, p.Name, SerializationType.Enum, oXnPropertyNode.InnerText);break;
										}											
									}
									break;
								}
							}
						}
						catch(Exception e)
						{
							string x = e.Message.ToString();
						}

					}
				}

			}

			oXnPropertyNode = null;
			oXMLFormDefRoot = null;
			oXDoc = null;

			return true;
		}

		#endregion

	}
}
