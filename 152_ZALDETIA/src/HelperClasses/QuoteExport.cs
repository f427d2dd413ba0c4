using System;
using System.Collections;
using System.IO;
using System.Xml;
using System.Drawing;
using System.Drawing.Imaging;
using System.Globalization;
using DorroTo.RenderControl;
using DorroTo.RenderControl.Primes;
using DorroTo.RenderControl.DrawDXF;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.HelperClasses
{
	public static class QuoteExport
	{
		/// <summary>
		/// The application name is put first under the root element. Images are then either
		/// rendered into the XML or their serialized primes are blanked.
		/// </summary>
		public static String ExportQuote(clsQuotation oQuote, bool bIsTwoSteper, bool IncludeImages, string ApplicationName)
		{
			string xml = oQuote.GetExportSerialization(bIsTwoSteper);

			XmlDocument document = new XmlDocument();
			document.LoadXml(xml);

			XmlElement appElement = document.CreateElement("ApplicationName");
			appElement.InnerText = ApplicationName;
			document.DocumentElement.PrependChild(appElement);

			if (IncludeImages) 
			{ 
				InjectImages(document, oQuote);
			}
			else 
			{
				RemoveImages(document);
			}
			return document.OuterXml;
		}

		/// <summary>
		/// Only the serializeddrawingprimes text is cleared. The dxf and bmp nodes are left as they
		/// are. The culture value is read but never used.
		/// </summary>
		private static void RemoveImages(XmlDocument myXmlDocument)
		{
			var theRootNode = myXmlDocument.DocumentElement;
			CultureInfo ciCorrectCulture = CultureInfo.InvariantCulture;
			XmlNode ciAttr = null;

			if (theRootNode.Attributes.Count > 0)
			{
				ciAttr = theRootNode.Attributes.GetNamedItem("CultureInfo");
				if (ciAttr != null)
				{
					ciCorrectCulture = new CultureInfo(ciAttr.Value, true);
				}
			}
			XmlNode mastersNode = theRootNode.SelectSingleNode("lineitemmasters");

			// This assumes every master has a lineitems node, and that the root has
			// lineitemmasters.
			foreach (XmlNode nodeMaster in mastersNode.ChildNodes)
			{

				XmlNode linesNode = nodeMaster.SelectSingleNode("lineitems");
				foreach (XmlNode nodeLine in linesNode.ChildNodes)
				{
					ciAttr = nodeLine.SelectSingleNode("serializeddrawingprimes");
					if (ciAttr != null)
					{
						ciAttr.InnerText = "";
					}
				}
				ciAttr = nodeMaster.SelectSingleNode("serializeddrawingprimes");
				if (ciAttr != null)
				{
					ciAttr.InnerText = "";
				}
			}
		}

		private static void InjectImages(XmlDocument myXmlDocument, clsQuotation oQuote)
		{
			var theRootNode = myXmlDocument.DocumentElement;
			CultureInfo ciCorrectCulture = CultureInfo.InvariantCulture;
			XmlNode ciAttr = null;

			if (theRootNode.Attributes.Count > 0)
			{
				ciAttr = theRootNode.Attributes.GetNamedItem("CultureInfo");
				if (ciAttr != null)
				{
					ciCorrectCulture = new CultureInfo(ciAttr.Value, true);
				}
			}
			XmlNode mastersNode = theRootNode.SelectSingleNode("lineitemmasters");

			foreach (clsLineItemMaster oDrawing in oQuote.LineItemMasters)
			{

				foreach (XmlNode nodeMaster in mastersNode.ChildNodes)
				{
					ciAttr = nodeMaster.SelectSingleNode("id");
					// IDs are read from the first attribute of the id node. Master and line nodes
					// are matched to objects by GUID, and the loop stops at the first match.
					if (new Guid(GetAttrValue(ciAttr, 0)) == oDrawing.LineItemMasterID)
					{		
						// The native primes are checked, but the images are rendered from
						// SerializedDrawingPrimes.
						if ((oDrawing.SerializedDrawingPrimesNative != null) && (oDrawing.SerializedDrawingPrimesNative.Length != 0))
						{
							// Actual Drawing
							XmlNode dxfNode = nodeMaster.SelectSingleNode("dxf");
							XmlNode bmpNode = nodeMaster.SelectSingleNode("bmp");

							dxfNode.InnerXml = GetDxfImage(oDrawing.SerializedDrawingPrimes);

							bmpNode.InnerText = GetBmpImage(oDrawing.SerializedDrawingPrimes);
						}

						//Procure primary / additional drawings
						InjectAdditionalDrawings(nodeMaster, oDrawing.AdditionalDrawings);

						XmlNode linesNode = nodeMaster.SelectSingleNode("lineitems");
						foreach (clsLineItem oLine in oDrawing.LineItems)
						{
							foreach (XmlNode nodeLine in linesNode.ChildNodes)
							{
								ciAttr = nodeLine.SelectSingleNode("id");

								if (new Guid(GetAttrValue(ciAttr, 0)) == oLine.LineItemID)
								{
									if ((oLine.SerializedDrawingPrimes != null) && (oLine.SerializedDrawingPrimes.Length > 0))
									{
										// Actual Drawing
										XmlNode dxfNode = nodeLine.SelectSingleNode("dxf");
										XmlNode bmpNode = nodeLine.SelectSingleNode("bmp");

										dxfNode.InnerXml = GetDxfImage(oLine.SerializedDrawingPrimes);
									
										bmpNode.InnerText = GetBmpImage(oLine.SerializedDrawingPrimes);
									}
									//Procure primary / additional drawings
									InjectAdditionalDrawings(nodeLine, oLine.AdditionalDrawings);
									break;
								}
							}
						}
						break;
					}
				}
			}
		}

		/// <summary>
		/// Returns the attribute at the given index. It throws when the node is null or has too few
		/// attributes.
		/// </summary>
		private static String GetAttrValue(XmlNode node, int Count)
		{
			return node.Attributes.Item(Count).Value;
		}

		/// <summary>
		/// Returns null when the primes cannot be converted. The DXF text is wrapped in CDATA, and
		/// an empty CDATA block is used when rendering gives nothing.
		/// </summary>
		private static string GetDxfImage(System.IO.Stream primes)
		{
			string returnString = null;

			ArrayList oPrimes = new PrimeConverter().ConvertStreamToPrimes(primes);
			if (oPrimes!=null)
			{
				string retstring = new RenderDXF(oPrimes).DrawPrimesDXF();

				if (retstring != null)
				{
					returnString = "<![CDATA[ " + retstring + " ]]>";
				}
				else
				{
					returnString = "<![CDATA[ ]]>";
				}
			}
			return returnString;
		}

        //Causes a thread deadlock if the render control is disposed with the control.
		private static string GetBmpImage(System.IO.Stream primes)
		{
		    var oRender = new RenderDrawing();
		    var oBmp = new Bitmap(100, 100);
			string ret = "";
			oRender.PrimeContainers = new PrimeConverter().ConvertStreamToPrimes(primes);
			oRender.DrawOnMe(Graphics.FromImage(oBmp), 100, 100, true, true);
			var oMs = new MemoryStream();
			oBmp.Save(oMs, ImageFormat.Bmp);
			ret = Convert.ToBase64String(oMs.ToArray());
			return ret;
		}

		private static void InjectAdditionalDrawings(XmlNode rootNode, LineItemDrawingList additionalDrawings)
		{
			if ((rootNode == null) || (additionalDrawings == null) || (additionalDrawings.Count == 0))
			{
				return;
			}

			XmlNode additionalDrawingContainerNode = rootNode.SelectSingleNode("AdditionalDrawings");
					
			if (additionalDrawingContainerNode == null)
			{
				return;
			}
			// all additional drawings will be instances of AdditionalDrawing node
			// but they could also contain a "Primary" designator (true).  Since the quote serialization
			// already contains the primary drawing, so we need to skip those, but still keep in mind
			// the order of the AdditionalDrawings list, so do the following:
			// check each additional drawing node (using Name and DrawingSection) continue if primary is true
			// find the line item drawing in .net memory (using Name and .DrawingSection)
			// check drawing to make sure it contains drawing bytes
			// inject the DXF/bmp data if we found them

			foreach (XmlNode inlineDrawingNode in additionalDrawingContainerNode.ChildNodes)
			{
				// determine if this is marked as a primary drawing - we don't need to re-write those since s/n already has it.
				bool isPrimaryDrawing;
				bool didReadPrimary = bool.TryParse(inlineDrawingNode.SelectSingleNode("Primary")?.InnerText, out isPrimaryDrawing);
				isPrimaryDrawing = didReadPrimary ? isPrimaryDrawing : false;
				if (isPrimaryDrawing)
				{
					continue;
				}

				// determine drawing name and section to search for in memory
				string drawingName = inlineDrawingNode.SelectSingleNode("Name")?.InnerText;
				// A missing or unparsable section becomes -1. It then matches only in-memory
				// drawings whose section is also -1.
				int drawingSection = int.TryParse(inlineDrawingNode.SelectSingleNode("DrawingSection")?.InnerText, out var drawingSectionRead) ? drawingSectionRead : -1;


				// find the matching additional drawing
				LineItemDrawing matchingDrawing = additionalDrawings.Find(x => x.Name == drawingName && x.DrawingSection == drawingSection);
				
				// after finding matching drawing, check to make sure it contains drawing primes
				if (matchingDrawing != null && matchingDrawing.SerializedDrawingPrimes != null && matchingDrawing.SerializedDrawingPrimes.Length > 0)
				{
					inlineDrawingNode.SelectSingleNode("dxf").InnerXml = GetDxfImage(matchingDrawing.SerializedDrawingPrimes);
					inlineDrawingNode.SelectSingleNode("bmp").InnerText = GetBmpImage(matchingDrawing.SerializedDrawingPrimes);
				}
			}
		}
	}
}
