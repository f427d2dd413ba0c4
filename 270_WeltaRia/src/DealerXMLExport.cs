using System;
using System.Collections;
using System.IO;
using System.Xml;
using System.Drawing;
using System.Drawing.Imaging;
using System.Reflection;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary;
using DorroTo.RenderControl.Primes;
using ZALDETIA.IDataAccess;
using IDataAccess = ZALDETIA.IDataAccess;
using ZALDETIA.Errorhandler;
using Errorhandler = ZALDETIA.Errorhandler;

namespace WeltaRia {
	/// <summary>
	/// Exports A dealer xml file
	/// </summary>
	public class DealerXMLExport {

        // the name of the file that defines the Dealer Export 
        // format
        private const string cDealerXMLFormat = "DealerXMLFormat.xml";
        
        // path of the directory of this executing assembly
        private string sAppPath;

        // A reference to the IDataAccess layer
        private IDataAccess.IDataAccess oDA;


        /// <summary>
        /// Constructs a new DealerXMLExport object.
        /// </summary>
        /// <param name="DA">The data layer</param>
        public DealerXMLExport(IDataAccess.IDataAccess DA) {
            // set our internal data access
            oDA = DA;

            // Get the path of this assembly
            string sPath = typeof(DealerXMLExport).Assembly.Location;

            // strip the epath down so we just have the directory
            sAppPath = Path.GetDirectoryName(sPath);
        }
        /// <summary>
        /// Determines whether an Input format file exists
        /// </summary>
        /// <returns>a boolean indicating whether the file exists</returns>
        public static bool HaveInputXML() {
            // init return value
            bool bRetVal = false;
            
            // Get the path of this assembly
            string sPath = typeof(DealerXMLExport).Assembly.Location;

            // strip the epath down so we just have the directory
            string sTest = Path.GetDirectoryName(sPath);

            // Test for the file
            if (File.Exists(sTest + "\\" + cDealerXMLFormat)) {
                // if it's there, say so
                bRetVal = true;
            }

            // return to sender
            return bRetVal;

        }

		/// <summary>
		/// Exports the quote to a string conataining an XML representation of the quote
		/// </summary>
        /// <param name="oQuote"></param>
        /// <param name="ExportImages"></param>
        /// <param name="TwoStepUser"></param>
        /// <returns></returns>
        public string ExportQuote(ZALDETIA.CommonLibrary.Quotation.clsQuotation oQuote, bool ExportImages, bool TwoStepUser) {
            // XML to be returned
            string sXMLToReturn = null;
			// Stays null when the format file cannot be read or parsed, which makes ExportQuote
			// return null instead of XML.
			DealerXMLInput XMLInput = null;

			// A missing format file, malformed XML, or a Field node lacking Name or Data all land
			// in the catch below.
			try {
                // attempt to load the XML input format file
				XMLInput = new DealerXMLInput(LoadFile(sAppPath + "\\" + cDealerXMLFormat));
			}
			catch (Exception E) {
                // display an error message and return (null)
                Errorhandler.ErrorHandler ErrHandler = new Errorhandler.ErrorHandler(E);
                // The error is shown modally and swallowed, so callers only see the null return.
                ErrHandler.ShowDialog();
			}

			// if we have an XMLInput object, continue
			if (XMLInput != null) {
                // init the XMLOutput object, the output will go here
				DealerXMLOutput XMLOutput = new DealerXMLOutput();

                // add the Quote fields
                ProcessQuoteFields(XMLInput, XMLOutput, TwoStepUser, oQuote);

                // add the Quote header fields
                ProcessQuoteHeaderFields(XMLInput, XMLOutput, TwoStepUser, oQuote);
				
                // loop through the LineItemMasters
                foreach (clsLineItemMaster OneLineItemMaster in oQuote.LineItemMasters) {
                    // add the LineItemMaster fields
                    ProcessLineItemMasterFields(XMLInput, XMLOutput, TwoStepUser, OneLineItemMaster, ExportImages);
                }


                // get the xml
				sXMLToReturn = XMLOutput.GetXML();
			}

			// return to the caller
			return sXMLToReturn;
		}


        /// <summary>
        /// Processes QuoteHeader values
        /// </summary>
        /// <param name="input"></param>
        /// <param name="output"></param>
        /// <param name="TwoStepUser"></param>
        /// <param name="oQuote"></param>
        private void ProcessQuoteHeaderFields(DealerXMLInput input, DealerXMLOutput output, bool TwoStepUser, clsQuotation oQuote) {
            // Unused here: header values come from the header's own XML, not from reflection on
            // the quote.
            System.Type oType = oQuote.GetType();

            // if the LOADED quote header contains configured data, process it
            if (oQuote.QuoteHeader != null && oQuote.QuoteHeader.QuoteHeaderXML != null && oQuote.QuoteHeader.QuoteHeaderXML.Length > 0) {
                // this is the xml data from the header
                XmlDocument HeaderDom = new XmlDocument();
                // Throws on malformed header XML, and nothing in this method catches it, so one
                // bad header aborts the whole export.
                HeaderDom.LoadXml(oQuote.QuoteHeader.QuoteHeaderXML);

                // loop through all the expected output fields
                foreach (XMLField OneField in input.QuoteHeaderFields) {
                    // make a place for the data
                    XMLField oData = new XMLField();
                    // The output element takes the configured Name, while the configured Data is
                    // treated as an XPath into the header document.
                    oData.Name = OneField.Name;

                    // select the node
                    XmlNode node = HeaderDom.DocumentElement.SelectSingleNode(OneField.Data);
                    // When the XPath matches nothing, Data stays null and the element is still
                    // written, just empty.
                    if (node != null) {
                        // If the matched node has attributes, only the first one's value is used
                        // and the node's text is ignored.
                        if (node.Attributes.Count > 0) {
                            oData.Data = node.Attributes[0].Value;
                        }

                        else {
                            // InnerText joins the text of every descendant, so a path that matches
                            // a parent element yields all its child text run together.
                            oData.Data = node.InnerText;
                        }
                    }

                    // add it to the outgoing list
                    output.QuoteFields.Add(oData);

                }
            }
        }

        /// <summary>
        /// Processes LineItemMaster values
        /// </summary>
        /// <param name="input"></param>
        /// <param name="output"></param>
        /// <param name="TwoStepUser"></param>
        /// <param name="oLM"></param>
        /// <param name="ExportImages"></param>
        private void ProcessLineItemMasterFields(DealerXMLInput input, DealerXMLOutput output, bool TwoStepUser, clsLineItemMaster oLM, bool ExportImages) {

            // this is the type of the object (for reflection)
            System.Type oType = oLM.GetType();
            
            // this object will hold all the LineItemMaster fields
            LineItemMasterData masterData = new LineItemMasterData();
            
            // loop through all the LineItemMaster fields 
            foreach (XMLField OneField in input.LineItemMasterFields) {

                // Entries are written in the order the format file lists them, one per configured
                // field, even when the value is an error text.
                XMLField oData = new XMLField();
                oData.Name = OneField.Name;

                // Unlike the quote and line item paths there is no dotted-name handling here; a
                // name such as "A.B" just finds no property and becomes "invalid field".
                PropertyInfo oInfo = oType.GetProperty(OneField.Data);
                
                // A property is written with its value only when it carries exactly one
                // DealerXMLExportAttribute marked exportable.
                if (oInfo != null) {
                    // get the instance of the attribute 
                    DealerXMLExportAttribute[] Attributes = (DealerXMLExportAttribute[])oInfo.GetCustomAttributes(typeof(DealerXMLExportAttribute), false);

                    // if the Attributes object is null, it's an error,  (this should NEVER happen)
                    if (Attributes.Length == 1) {
                        // if this is exportable, export it
                        if (Attributes[0].IsExportable) {
                            // if the user has only permission to export to a Dealer report,
                            // and if this quote is for a dealer, don't output data if this 
                            // field should not be for them.
                            if (!Attributes[0].VisibleByTwoStepUsers && TwoStepUser) {
                                // A hidden field is still written for second-tier dealers, only
                                // with an empty value, so the element layout stays the same for
                                // every dealer.
                                oData.Data = "";
                            }
                            else {
                                // The switch keys on the output Name from the format file, not on
                                // the property name, so renaming a field in the format file drops
                                // its special handling.
                                if (Attributes[0].NeedsSpecialHandling) {
                                    switch (OneField.Name.ToLower()) {
                                        // The value is written as raw XML markup; if it is not
                                        // well-formed it corrupts the output document.
                                        case "unitconfiguration":
                                            oData.Data = Convert.ToString(oInfo.GetValue(oLM, null));
                                            oData.RawOutput = true;
                                            break;
                                        default:
                                            // This text is exported as the field's value rather
                                            // than raised as an error.
                                            oData.Data = "Programmer error - this field requires special processing, but there are no actions defined";
                                            break;
                                    }
                                }
                                else
                                    oData.Data = Convert.ToString(oInfo.GetValue(oLM, null));
                            }
                        }
                        else
                            oData.Data = "this field cannot be exported";
                    }
                    else
                        oData.Data = "this field cannot be exported";
                }
                else
                    oData.Data = "invalid field";


                // add it to the list
                masterData.Fields.Add(oData);
            }
            
            // export images
            if (ExportImages) {
                // create an xml field object for the bmp
                XMLField oData = new XMLField();

                // fill it out
                oData.Name = "BMP";
                // The drawing stream is read once here and again for the DXF below; whether the
                // second read sees data depends on how PrimeConverter handles the stream position.
                oData.Data = GetBmpImage(oLM.SerializedDrawingPrimes);

                // add it to the list
                masterData.Fields.Add(oData);

                // Image fields always follow the configured fields, with BMP placed before DXF.
                oData = new XMLField();
                oData.Name = "DXF";
                // Unlike the line item version further down, this DXF field is not marked
                // RawOutput, so its CDATA wrapper is escaped as ordinary text.
                oData.Data = GetDxfImage(oLM.SerializedDrawingPrimes);
                masterData.Fields.Add(oData);
            }
            
            // add the master info to the output
            output.LineItemMasterData.Add(masterData);

            // loop through the LineItems
            foreach (clsLineItem OneLineItem in oLM.LineItems) {
                // Line items are attached to this master's entry, not directly to the output.
                ProcessLineItemFields(input, masterData, TwoStepUser, OneLineItem, ExportImages);
            }


            // now process all the Master.LineItemMasters
            foreach (clsLineItemMaster OneLineItemMaster in oLM.LineItemMasters) {
                // Nested masters are added to the same flat output list after their parent, so the
                // written XML loses the nesting, and a cycle in the masters would recurse without
                // end.
                ProcessLineItemMasterFields(input, output, TwoStepUser, OneLineItemMaster, ExportImages);
            }
        }


        /// <summary>
        /// Processes LineItem values
        /// </summary>
        /// <param name="input"></param>
        /// <param name="output"></param>
        /// <param name="TwoStepUser"></param>
        /// <param name="oLI"></param>
        /// <param name="ExportImages"></param>
        private void ProcessLineItemFields(DealerXMLInput input, LineItemMasterData output, bool TwoStepUser, clsLineItem oLI, bool ExportImages) {

            // Used to look up each configured Data value as a public property of the line item.
            System.Type oType = oLI.GetType();
            
            // One list per line item; DealerXMLOutput writes each list as a single LineItem
            // element.
            XMLFieldList LineItemFields = new XMLFieldList();

            // loop through all the the fields we are expectin
            foreach (XMLField OneField in input.LineItemFields) {

                XMLField oData = new XMLField();
                oData.Name = OneField.Name;

                // attempt to get the plain old property
                if (OneField.Data.IndexOf(".") == -1) {
                    // GetProperty throws AmbiguousMatchException when the name has more than one
                    // match, and nothing here catches it.
                    PropertyInfo oInfo = oType.GetProperty(OneField.Data);
                    if (oInfo != null) {
                        // get the instance of the attribute 
                        DealerXMLExportAttribute[] Attributes = (DealerXMLExportAttribute[])oInfo.GetCustomAttributes(typeof(DealerXMLExportAttribute), false);

                        // if the Attributes object is null, it's an error,  (this should NEVER happen)
                        if (Attributes.Length == 1) {
                            // if this is exportable, export it
                            if (Attributes[0].IsExportable) {
                                // if the user has only permission to export to a Dealer report,
                                // and if this quote is for a dealer, don't output data if this 
                                // field should not be for them.
                                if (!Attributes[0].VisibleByTwoStepUsers && TwoStepUser) {
                                    // Blanked for second-tier dealers but still written, so the
                                    // element layout is the same for all dealers.
                                    oData.Data = "";
                                }
                                else {
                                    // No special cases exist for line items, so every field
                                    // flagged for special handling exports the error text below.
                                    if (Attributes[0].NeedsSpecialHandling) {
                                        switch (OneField.Name.ToLower()) {
                                            default:
                                                oData.Data = "Programmer error - this field requires special processing, but there are no actions defined";
                                                break;
                                        }
                                    }
                                    else
                                        oData.Data = Convert.ToString(oInfo.GetValue(oLI, null));
                                }
                            }
                            else
                                oData.Data = "this field cannot be exported";
                        }
                        else
                            oData.Data = "this field cannot be exported";
                    }
                    else
                        oData.Data = "invalid field";
                }

                // handle special fields
                else {

                    // A Data value such as "ExtraFields.2" is read from the line item's
                    // ExtraFields at index 2.
                    oData.Data = this.ProcessMultiLevelSpecialField(OneField.Data, oLI, oType);
                }


                // add it to the list
                LineItemFields.Add(oData);
            }

            // export images
            if (ExportImages) {
                // create an xml field object for the bmp
                XMLField oData = new XMLField();

                // fill it out
                oData.Name = "BMP";
                // The BMP is a 100×100 rendering stored as Base64 text.
                oData.Data = GetBmpImage(oLI.SerializedDrawingPrimes);

                // add it to the list
                LineItemFields.Add(oData);

                oData = new XMLField();
                oData.Name = "DXF";
                // Null when the primes cannot be converted; the element is then still written,
                // just empty.
                oData.Data = GetDxfImage(oLI.SerializedDrawingPrimes);
                LineItemFields.Add(oData);
            }

            // add the fields to the output
            output.LineItems.Add(LineItemFields);
        }

        /// <summary>
        /// Always renders at 100×100, which gives a fixed Base64 length for a 24-bit BMP whatever
        /// the drawing size. The Bitmap, Graphics and MemoryStream are never disposed, so their GDI
        /// handles stay alive until finalization.
        /// </summary>
        private string GetBmpImage(Stream primes) {
            // init return value
            Bitmap ReturnImage = new Bitmap(100, 100);
            
            // create a render control
            DorroTo.RenderControl.RenderDrawing oRender = new DorroTo.RenderControl.RenderDrawing();

            // load it with the unserialized primes
            oRender.PrimeContainers = (new PrimeConverter()).ConvertStreamToPrimes(primes);

            // draw on the bitmap
            oRender.DrawOnMe(Graphics.FromImage(ReturnImage), 100, 100, true, true);

            // save the image as ImageFormat Bmp
            MemoryStream ms = new MemoryStream();
            ReturnImage.Save(ms, ImageFormat.Bmp);

            // return to caller
            return Convert.ToBase64String(ms.ToArray());
        
        }
        /// <summary>
        /// Returns null when no primes can be converted, and otherwise a CDATA section, with a
        /// single space padding each side of the DXF text.
        /// </summary>
        private string GetDxfImage(Stream primes) {
            // init return value
            string Ret = null;
            
            // convert the primes
            ArrayList primesList = (new PrimeConverter()).ConvertStreamToPrimes(primes);

            // if we have them...
            if (primesList != null) {
                DorroTo.RenderControl.DrawDXF.RenderDXF oRender = new DorroTo.RenderControl.DrawDXF.RenderDXF(primesList);

                string DXFString = oRender.DrawPrimesDXF();
                
                if (DXFString != null) {
                    // A DXF text that contains "]]>" ends the CDATA section early.
                    Ret = "<![CDATA[ " + DXFString + " ]]>";
                }
                else {
                    // An empty drawing still produces a CDATA section, so the reader can tell "no
                    // drawing text" apart from "no drawing".
                    Ret = "<![CDATA[ ]]>";
                }
            }

            return Ret;


        }

        /// <summary>
        /// Processes all the quote fields
        /// </summary>
        /// <param name="input">all the input fields</param>
        /// <param name="output">all the output fields</param>
        /// <param name="TwoStepUser">whether this quote is for a two step dealer</param>
        /// <param name="oQuote">the quote object itself</param>
		private void ProcessQuoteFields(DealerXMLInput input, DealerXMLOutput output, bool TwoStepUser, clsQuotation oQuote) {

            // The quote type is looked up for each configured field; dotted names are sent on to
            // ProcessMultiLevelSpecialField.
            System.Type oType = oQuote.GetType();
				
			// loop through all the the fields we are expectin
			foreach (XMLField OneField in input.QuoteFields) {
				
				XMLField oData = new XMLField();
				oData.Name = OneField.Name;
                
                // attempt to get the plain old property
				if (OneField.Data.IndexOf(".") == -1) {
					PropertyInfo oInfo = oType.GetProperty(OneField.Data);
					if (oInfo != null) {
                        // get the instance of the attribute 
                        DealerXMLExportAttribute[] Attributes = (DealerXMLExportAttribute[])oInfo.GetCustomAttributes(typeof(DealerXMLExportAttribute), false);

                        // if the Attributes object is null, it's an error,  (this should NEVER happen)
                        if (Attributes.Length == 1) {
                            // if this is exportable, export it
                            if (Attributes[0].IsExportable) {
                                // if the user has only permission to export to a Dealer report,
                                // and if this quote is for a dealer, don't output data if this 
                                // field should not be for them.
                                if (!Attributes[0].VisibleByTwoStepUsers && TwoStepUser) {
                                    oData.Data = "";
                                }
                                else {
                                    if (Attributes[0].NeedsSpecialHandling) {
                                        switch (OneField.Name.ToLower()) {
                                            // The quote's property value must convert to a string
                                            // that Guid can parse, or the constructor throws and
                                            // the whole export aborts.
                                            case "clientid":
                                                // get the OneTime client ID.
                                                oData.Data = oDA.GetClientIntegrationID(new Guid(Convert.ToString(oInfo.GetValue(oQuote, null))));
                                                break;
                                            case "shippingmethodid":
                                                // This text is exported as the value in place of
                                                // real data.
                                                oData.Data = "not currently supported";
                                                break;
                                            case "shippingzoneid":
                                                oData.Data = "not currently supported";
                                                break;
                                            default:
                                                oData.Data = "Programmer error - this field requires special processing, but there are no actions defined";
                                                break;
                                        }
                                    }
                                    else
                                        oData.Data = Convert.ToString(oInfo.GetValue(oQuote, null));
                                }
                            }
                            else
                                oData.Data = "this field cannot be exported";
                        }
                        else
                            oData.Data = "this field cannot be exported";
					}
					else
						oData.Data = "invalid field";
				}

                // handle special fields
                else {

                    // A dotted name such as "ClientInfo.Name" reads a member of a nested object;
                    // only the text before the first dot is matched as the property.
                    oData.Data = this.ProcessMultiLevelSpecialField(OneField.Data, oQuote, oType);
                }


                // add it to the list
				output.QuoteFields.Add(oData);
			}

        }

        /// <summary>
        /// Takes the part before the first dot as the property name; everything after it is the
        /// sub-key. For example, "ExtraFields.3" gives "ExtraFields" and "3".
        /// </summary>
        private string ProcessMultiLevelSpecialField(string data, clsLineItem oLI, System.Type LIType) {
            string sRet;
            string sWhichField = data.Substring(0, data.IndexOf(".", 0));
            string sSubField = data.Substring(data.IndexOf(".", 0) + 1);

            if (LIType.GetProperty(sWhichField) != null) {
                if (sWhichField.ToLower() == "extrafields") {
                    // int.Parse throws on a sub-key that is not a number; an index out of range or
                    // a stored value that is not a string also throws, which aborts the export.
                    sRet = (string)oLI.ExtraFields[int.Parse(sSubField, null)];
                }
                else {
                    sRet = "Programmer error - this field requires special processing, but there are no actions defined";
                }
            }
            else {
                sRet = "Programmer error - this field cannot be found";
            }

            return sRet;
        }
        /// <summary>
        /// Supports ClientInfo and PIT members looked up by name, plus ExtraFields by index; any
        /// other dotted prefix exports an error text.
        /// </summary>
        private string ProcessMultiLevelSpecialField(string data, clsQuotation oQuote, System.Type QuoteType) {
            string sRet;
            string sWhichField = data.Substring(0, data.IndexOf(".", 0));
            string sSubField = data.Substring(data.IndexOf(".", 0) + 1);

            // The property lookup is case-sensitive while the switch below ignores case, so the
            // configured prefix must match the property's exact casing.
            PropertyInfo oPI = QuoteType.GetProperty(sWhichField);

            if (oPI != null) {
                switch (sWhichField.ToLower()) {
                    // get stuff out of the struct
                    case "clientinfo":
                        // get the value out of the struct
                        ClientsStruct info = (ClientsStruct)oPI.GetValue(oQuote, null);

                        // get the required property
                        PropertyInfo oPI2 = info.GetType().GetProperty(sSubField);

                        // make sure it's not null
                        if (oPI2 != null) {
                            // get the value of the struct field
                            sRet = Convert.ToString(oPI2.GetValue(info, null));
                        }
                        else
                            sRet = "invalid field";
                        break;
                    
                    // get stuff out of the ExtraFields
                    case "extrafields":
                        sRet = (string)oQuote.ExtraFields[int.Parse(sSubField, null)];
                        break;

                    // get stuff out of the PersonalInfoTag
                    case "pit":
                        // The cast throws if the value is not a PersonalInfoTag, and a null value
                        // then throws NullReferenceException on GetType.
                        PersonalInfoTag pit = (PersonalInfoTag)oPI.GetValue(oQuote, null);
                        
                        // get the required property
                        oPI2 = pit.GetType().GetProperty(sSubField);
                        
                        // make sure it's not null
                        if (oPI2 != null) {
                            // get the value of the struct field
                            sRet = Convert.ToString(oPI2.GetValue(pit, null));
                        }
                        else                            
                            sRet = "invalid field";
                        break;


                    default:
                        sRet = "Programmer error - this field requires special processing, but there are no actions defined";
                        break;
                }

            }
            else {
                sRet = "Programmer error - this field cannot be found";
            }

            // return to caller
            return sRet;
        }
        /// <summary>
        /// loads an XML file
        /// </summary>
        /// <param name="File">the path name of the file</param>
        /// <returns>the data of the file as a string</returns>
        private string LoadFile(string File) {
            // Reads with StreamReader's default encoding detection; the reader is not closed if
            // ReadToEnd throws.
            StreamReader oReader = new StreamReader(File);
            string sRetVal = oReader.ReadToEnd();

            oReader.Close();

            return sRetVal;
        }


    }
}
