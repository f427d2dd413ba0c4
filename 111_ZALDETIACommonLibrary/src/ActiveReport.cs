/*
 * Holds report specification records and their per-report print options, and converts them to and
 * from XML and a versioned binary form. ReportOptions reads option XML in two layouts. The flat
 * layout has one element per option with Checked, AnswerDate and AnswerEnum children. The setup
 * layout is recognised by a Categories child; its option elements carry attributes and are
 * rewritten into the flat layout, setting the flags along the way. ActiveReport is filled from a
 * database row, XML or binary data, and ActiveReportList wraps a list of them inside an
 * "activereports" element. Binary reading must consume fields in exactly the order they were
 * written.
 */
using System;
using WeltaRia.WebCommon;
using System.Data;
using System.Drawing;
using Xml = System.Xml;
using System.Collections;
using System.Collections.Generic;
using System.Linq;

namespace ZALDETIA.CommonLibrary
{

	#region Report Options

	/// <summary>
	/// Flag set for one report. It starts from the constructor defaults and changes only through
	/// LoadSerialization or UpdateReportOptionValue, each of which overwrites just the options it
	/// is given.
	/// </summary>
	public class ReportOptions
	{

		#region properties

		/// <summary>
		/// Flat-layout text from the last successful string load: the input itself, or the flat
		/// text rebuilt from setup-layout input.
		/// </summary>
		public string ReportOptionsXml { get; set; }
		public PrintDimensionsType PrintDimensions { get; set; }

		/// <summary>
		/// Assigned only together with PrintLinesByDate, from that option's date value, or MinValue
		/// when none is given.
		/// </summary>
		public DateTime LastEditDate { get; set; }
		public bool PrintLinesByDate { get; set; }
		public bool HideDescription { get; set; }
		public bool PictureGraphic { get; set; }
		public bool IncludeContactInfo { get; set; }
		public bool IncludeCompanyLogo { get; set; }
		public bool ImageDimensions { get; set; }
		public bool ShowQA { get; set; }
		public bool ShowUnitConfig { get; set; }
		public bool LineItemPrices { get; set; }
		public bool TotalsOnReport { get; set; }
		public bool IncludeCoverPage { get; set; }
		public bool GenerateCost { get; set; }
		public bool RenderLIMAdditionalDrawings { get; set; }
		public bool RenderLIAdditionalDrawings { get; set; }
		public bool IncludeDrawingPrimes { get; set; }

		#endregion

		#region constructor

		/// <summary>
		/// PictureGraphic, LineItemPrices and TotalsOnReport start true, and the other flags start
		/// false. ShowUnitConfig and IncludeDrawingPrimes are not assigned here, so they keep the
		/// bool default of false.
		/// </summary>
		public ReportOptions()
		{
			this.PrintDimensions = PrintDimensionsType.None;
			this.LastEditDate = DateTime.MinValue;
			this.IncludeCoverPage = false;
			this.PrintLinesByDate = false;
			this.PictureGraphic = true;
			this.ImageDimensions = false;
			this.ShowQA = false;
			this.LineItemPrices = true;
			this.TotalsOnReport = true;
			this.GenerateCost = false;
			this.HideDescription = false;
			this.IncludeContactInfo = false;
			this.IncludeCompanyLogo = false;
			this.RenderLIMAdditionalDrawings = false;
			this.RenderLIAdditionalDrawings = false;
		}

		#endregion

		#region loading serializations

		/// <summary>
		/// Returns false for null or whitespace input and for any exception, such as malformed XML.
		/// When a Categories child is present, the conversion method sets the flags, and the flat
		/// loader below is not run. StringBuilder.ToString does not return null, so that branch
		/// returns true unless an exception is raised.
		/// </summary>
		public bool LoadSerialization(string reportOptionsXML)
		{
			try
			{
				if (string.IsNullOrWhiteSpace(reportOptionsXML))
				{
					return false;
				}

				var reportOptionsXmlDocument = new System.Xml.XmlDocument();
				reportOptionsXmlDocument.LoadXml(reportOptionsXML);

				//account for the XML schema difference btw DX5 ActiveReport.ReportOptionsXML and ReportOptionsSetupXML
				//We are intentionally giving DX6+ precedence over the saved value. We want to eventually move to the
				//setup XML schema, without causing most default report definitions.
				if (reportOptionsXmlDocument.DocumentElement.SelectSingleNode("Categories") != null)
				{
					this.ReportOptionsXml = LoadSerializationFromReportOptionsSetupXML(reportOptionsXmlDocument.DocumentElement);
					return this.ReportOptionsXml != null;
				}
				else
				{
					this.ReportOptionsXml = reportOptionsXML;
				}

				// Flat layout: the input text has already been kept as ReportOptionsXml above, so
				// it is stored even though parsing happens afterwards.
				return this.LoadSerialization(reportOptionsXmlDocument.DocumentElement);
			}
			catch
			{
				return false;
			}
		}

		/// <summary>
		/// Visits element children whose names parse exactly, case-sensitively, as a
		/// ReportOptionTypes member other than Custom. Unknown names are skipped. Value text that
		/// fails to parse falls back to false, MinValue or 0. Duplicate option elements are applied
		/// in document order, so the last one wins. For example,
		/// &lt;ReportOptions&gt;&lt;PrintDimensions&gt;&lt;AnswerEnum&gt;2&lt;/AnswerEnum&gt;&lt;/PrintDimensions&gt;&lt;/ReportOptions&gt;
		/// sets PrintDimensions to (PrintDimensionsType)2. The return value is never changed from
		/// true.
		/// </summary>
		private bool LoadSerialization(System.Xml.XmlNode reportOptionsNode)
		{
			bool loadASuccess = true;

			foreach (System.Xml.XmlNode childNode in reportOptionsNode.ChildNodes)
			{
				ReportOptionTypes reportOptionEnumType;
				if (childNode.NodeType == System.Xml.XmlNodeType.Element && Enum.TryParse(childNode.Name, out reportOptionEnumType) && reportOptionEnumType != ReportOptionTypes.Custom)
				{
					bool isChecked = false;
					DateTime answerDate = DateTime.MinValue;
					int answerEnum = 0;

					foreach (System.Xml.XmlNode valueNode in childNode.ChildNodes)
					{
						if (valueNode.NodeType == System.Xml.XmlNodeType.Element)
						{
							string valueText = valueNode.InnerText;

							switch (valueNode.Name)
							{
								case "Checked":
									if (!Boolean.TryParse(valueText, out isChecked))
									{
										isChecked = false;
									}
									break;
								case "AnswerDate":
									if (!DateTime.TryParse(valueText, out answerDate))
									{
										answerDate = DateTime.MinValue;
									}
									break;
								case "AnswerEnum":
									if (!int.TryParse(valueText, out answerEnum))
									{
										answerEnum = 0;
									}
									break;
								default:
									break;
							}
						}
					}

					// Runs for every recognised option element, even one with no value children,
					// so a bare <ShowQA/> resets ShowQA to false.
					UpdateReportOptionValue(reportOptionEnumType, isChecked, answerDate, answerEnum);
				}
			}

			return loadASuccess;
		}

		/// <summary>
		/// Update the specified report option
		/// </summary>
		/// <param name="reportOptionType">Enumeration of the specified report option</param>
		/// <param name="boolValue">bool value for boolean report options</param>
		/// <param name="dateValue">DateTime value for date options. We will set the option's LastEditDate property with this value.</param>
		/// <param name="intValue">Int value for int report options</param>
		public bool UpdateReportOptionValue(ReportOptionTypes reportOptionType, bool boolValue, DateTime? dateValue = null, int? intValue = null)
		{
			// Only PrintDimensions reads intValue, where null becomes 0; the integer is cast
			// without a range check. Only PrintLinesByDate reads dateValue. Every other option
			// reads boolValue, so callers can pass null for the unused arguments.
			switch (reportOptionType)
			{
				case ReportOptionTypes.GenerateCost:
					this.GenerateCost = boolValue;
					break;
				case ReportOptionTypes.HideDescription:
					this.HideDescription = boolValue;
					break;
				case ReportOptionTypes.ImageDimensions:
					this.ImageDimensions = boolValue;
					break;
				case ReportOptionTypes.IncludeCompanyLogo:
					this.IncludeCompanyLogo = boolValue;
					break;
				case ReportOptionTypes.IncludeContactInfo:
					this.IncludeContactInfo = boolValue;
					break;
				case ReportOptionTypes.IncludeCoverPage:
					this.IncludeCoverPage = boolValue;
					break;
				case ReportOptionTypes.IncludeDrawingPrimes:
					this.IncludeDrawingPrimes = boolValue;
					break;
				case ReportOptionTypes.LineItemPrices:
					this.LineItemPrices = boolValue;
					break;
				case ReportOptionTypes.PictureGraphic:
					this.PictureGraphic = boolValue;
					break;
				case ReportOptionTypes.PrintDimensions:
					this.PrintDimensions = (PrintDimensionsType)(intValue ?? 0);
					break;
				case ReportOptionTypes.PrintLinesByDate:
					this.PrintLinesByDate = boolValue;
					this.LastEditDate = dateValue ?? DateTime.MinValue;
					break;
				case ReportOptionTypes.RenderLIAdditionalDrawings:
					this.RenderLIAdditionalDrawings = boolValue;
					break;
				case ReportOptionTypes.RenderLIMAdditionalDrawings:
					this.RenderLIMAdditionalDrawings = boolValue;
					break;
				case ReportOptionTypes.ShowQA:
					this.ShowQA = boolValue;
					break;
				case ReportOptionTypes.ShowUnitConfig:
					this.ShowUnitConfig = boolValue;
					break;
				case ReportOptionTypes.TotalsOnReport:
					this.TotalsOnReport = boolValue;
					break;
				// Custom, or any value not listed, leaves all state unchanged and returns false.
				// The other cases return true.
				case ReportOptionTypes.Custom:
				default:
					return false;
			}

			return true;
		}

		/// <summary>
		/// Rewrites setup-layout options into the flat layout under a ReportOptions root and
		/// applies each option to this instance. Every element grandchild of the root becomes an
		/// output element with the same name. Its Enabled attribute is copied as a child element,
		/// ReportOptionEnumeration picks the option type, and Default becomes AnswerEnum or
		/// Checked. The output never contains AnswerDate, so PrintLinesByDate loaded this way sets
		/// LastEditDate to MinValue.
		/// </summary>
		private string LoadSerializationFromReportOptionsSetupXML(System.Xml.XmlNode rootNode)
		{
			System.Text.StringBuilder reportOptionsSerialization = new System.Text.StringBuilder();

			using (System.Xml.XmlWriter reportOptionsSerializationWriter = System.Xml.XmlWriter.Create(reportOptionsSerialization, XmlSettingHelper.GetSettings()))
			{
				reportOptionsSerializationWriter.WriteStartDocument();
				reportOptionsSerializationWriter.WriteStartElement("ReportOptions");

				foreach (System.Xml.XmlNode categoriesNode in rootNode.ChildNodes)
				{
					if (categoriesNode.NodeType == System.Xml.XmlNodeType.Element)
					{
						foreach (System.Xml.XmlNode categoryOptionNode in categoriesNode.ChildNodes)
						{
							if (categoryOptionNode.NodeType == System.Xml.XmlNodeType.Element)
							{
								// This cast cannot fail because the node type was checked as
								// Element on the line above.
								System.Xml.XmlElement optionParentNode = (System.Xml.XmlElement)categoryOptionNode;
								reportOptionsSerializationWriter.WriteStartElement(optionParentNode.Name);

								bool isChecked = false;
								int answerEnum = 0;
								ReportOptionTypes reportOptionEnumType = ReportOptionTypes.Custom;

								// Attributes are handled in document order, and the value of
								// Default is read against whatever option type has been found so
								// far.
								foreach (System.Xml.XmlAttribute optionAttribute in optionParentNode.Attributes)
								{
									string attributeValue = optionAttribute.Value;

									switch (optionAttribute.Name)
									{
										case "Enabled":
											reportOptionsSerializationWriter.WriteStartElement(optionAttribute.Name);
											reportOptionsSerializationWriter.WriteString(attributeValue);
											reportOptionsSerializationWriter.WriteEndElement();
											break;
										case "ReportOptionEnumeration":
											if (!Enum.TryParse(attributeValue, out reportOptionEnumType))
											{
												reportOptionEnumType = ReportOptionTypes.Custom;
											}
											break;
										case "Default":
											// If Default comes before ReportOptionEnumeration, the
											// type is still Custom at this point, so even a
											// PrintDimensions option is written as Checked. For
											// example, Default="Frame Size" there parses as false.
											if (reportOptionEnumType == ReportOptionTypes.PrintDimensions)
											{
												// The match is exact and case-sensitive. "Rough
												// Opening" maps to 1, "Frame Size" maps to 2, and
												// any other text keeps 0.
												if (attributeValue.Equals("Rough Opening"))
												{
													answerEnum = 1;
												}
												else if (attributeValue.Equals("Frame Size"))
												{
													answerEnum = 2;
												}
												reportOptionsSerializationWriter.WriteStartElement("AnswerEnum");
												reportOptionsSerializationWriter.WriteString(answerEnum.ToString());
											}
											else
											{
												// A failed parse sets isChecked to false. The parse
												// ignores case, so "True" and "true" both count as
												// true.
												bool.TryParse(attributeValue, out isChecked);
												reportOptionsSerializationWriter.WriteStartElement("Checked");
												reportOptionsSerializationWriter.WriteString(isChecked.ToString().ToLower()); //ActiveReport's LoadSerialization expects lower case
											}
											reportOptionsSerializationWriter.WriteEndElement();
											break;
										default:
											break;
									}
								}
								// With no usable ReportOptionEnumeration attribute the type stays
								// Custom, so this call changes nothing, but the element is still
								// written to the output.
								UpdateReportOptionValue(reportOptionEnumType, isChecked, null, answerEnum);

								reportOptionsSerializationWriter.WriteEndElement();
							}
						}
					}
				}

				reportOptionsSerializationWriter.WriteEndDocument();
			}

			return reportOptionsSerialization.ToString();
		}
		#endregion
	}

	#endregion

	#region ActiveReportList class
	// summary:
	//		List of ActiveReport spec object

	public class ActiveReportList : System.Collections.Generic.List<ActiveReport>
	{
		#region constructors
		public ActiveReportList() : base()
		{
		}

		public ActiveReportList(IEnumerable<ActiveReport> data) : base()
		{
			this.AddRange(data);
		}

		public ActiveReportList(ActiveReport[] data) : base()
		{
			this.AddRange(data);
		}

		/// <summary>
		/// Each item is cast to ActiveReport, so an array holding any other type throws
		/// InvalidCastException when that item is reached.
		/// </summary>
		public ActiveReportList(Array data) : base() {
			foreach (object item in data)
			{
				this.Add((ActiveReport)item);
			}
		}

		#endregion

		/// <summary>
		/// Builds a new list on every read. The list is separate, but it holds the same
		/// ActiveReport instances whose SubReport flag is true, so edits to those items show in
		/// both lists.
		/// </summary>
		public ActiveReportList Subreports
		{
			get
			{
				ActiveReportList subreports = new ActiveReportList();

				foreach (var report in this.Where(report => report.SubReport))
				{
					subreports.Add(report);
				}

				return subreports;
			}
		}
		#region serialization methodss

		/// <summary>
		/// The writer must be flushed and closed before the builder is read, or buffered output may
		/// be missing from the returned string.
		/// </summary>
		public string GetSerialization()
		{
			System.Text.StringBuilder sb = new System.Text.StringBuilder();
			Xml.XmlWriter myXmlTextWriter = Xml.XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
			this.GetSerialization(myXmlTextWriter);
			myXmlTextWriter.Flush();
			myXmlTextWriter.Close();
			return sb.ToString();
		}

		/// <summary>
		/// Writes into the caller's writer, so this can be nested inside a larger document; each
		/// item writes its own activereport element.
		/// </summary>
		public void GetSerialization(Xml.XmlWriter myXmlTextWriter)
		{
			myXmlTextWriter.WriteStartElement("activereports");
			foreach (ActiveReport ar in this)
			{
				ar.GetSerialization(myXmlTextWriter);
			}
			myXmlTextWriter.WriteEndElement();
		}

		/// <summary>
		/// Appends one ActiveReport per child node of the root to the current contents; the list is
		/// not cleared first. Malformed XML throws from LoadXml before anything is added.
		/// </summary>
		public void LoadSerialization(string sXML)
		{
			System.Xml.XmlDocument document = new System.Xml.XmlDocument();
			document.LoadXml(sXML);
			foreach (System.Xml.XmlNode node in document.DocumentElement.ChildNodes) {
				ActiveReport ar = new ActiveReport();
				ar.LoadSerialization(node);
				this.Add(ar);
			}
		}

		/// <summary>
		/// Takes the container node directly, for example an activereports element found inside a
		/// larger document, and appends as the string overload does.
		/// </summary>
		public void LoadSerialization(System.Xml.XmlNode activeReportNode)
		{
			foreach (System.Xml.XmlNode node in activeReportNode.ChildNodes)
			{
				ActiveReport ar = new ActiveReport();
				ar.LoadSerialization(node);
				this.Add(ar);
			}
		}
		#endregion
	}

	#endregion

	#region ActiveReport class
	// summary:
	//		ActiveReport Spec Object
	public class ActiveReport : WELLERIABinarySerialization, IActiveReport
	{
		/// <summary>
		/// Written first in the binary form; LoadBinarySerialization throws for any other value.
		/// </summary>
		private const short m_iBinarySerializeVersion = 1;
		/// <summary>
		/// Gives each new instance a fresh GUID string as ID. Name, Description, Definition,
		/// DataSourceFileName, RecordSetPattern and ViewName stay null until loaded.
		/// </summary>
		public ActiveReport()
		{
			this.ID = Guid.NewGuid().ToString();
			this.SortOrder = new System.Collections.ArrayList();
			this.WorkStation = new Scheduling.Workstation();
			this.ViewID = 0; // 0 = null
			this.PrinterName = string.Empty;
			this.QuantityToPrint = 1;
			this.DefaultPrinter = false;
			this.Security = "";
			this.ReportOptionsXml = "";
			this.ReportQuoteNumber = ReportQuoteNum.SingleQuote;
			this.ScheduleID = 0;
			this.AvailableReportOptions = new ReportOptions();
			this.ReportPrinterSettings = "";
			this.ReportPageSettings = "";
			this.LayoutType = ActiveReportLayoutType.ActiveReportsTwo;
			this.ScriptReferences = new System.Collections.Generic.List<ScriptReference>();
		}

		/// <summary>
		/// Name and the other text columns here go through Convert.ToString, which turns DBNull
		/// into an empty string. ManufacturerOnly and SubReport have no DBNull check, so a null
		/// there, or a missing required column, throws out of the constructor. The later optional
		/// columns sit in try/catch blocks, so a missing column keeps the value already set.
		/// </summary>
		public ActiveReport(System.Data.Common.DbDataReader myReader, out bool HasClientAssociations) : this()
		{
			HasClientAssociations = false;

			this.ID = Convert.ToString(myReader["ReportID"]);
			this.Name = Convert.ToString(myReader["Name"]);
			this.Description = Convert.ToString(myReader["Description"]);
			this.Definition = Convert.ToString(myReader["XMLDefinition"]);
			this.RecordSetPattern = Convert.ToString(myReader["RecordSetPattern"]);
			if (myReader["MultipleQuoteReport"] != System.DBNull.Value) {
				// The integer is cast to the enum without a range check.
				this.ReportQuoteNumber = (ReportQuoteNum)Convert.ToInt32(myReader["MultipleQuoteReport"]);
			} else {
				this.ReportQuoteNumber = ReportQuoteNum.SingleQuote;
			}
			this.ManufacturerOnly = (UserTypeForReports)Convert.ToInt32(myReader["ManufacturerOnly"]);
			// Any nonzero integer becomes true.
			this.SubReport = Convert.ToBoolean(Convert.ToInt32(myReader["SubReport"]));
			//Not every result set carries this column
			try {
                // The value is trimmed before storing; a blank value keeps the empty string from
                // the parameterless constructor.
                if (myReader["ReportOptionsXml"] != System.DBNull.Value && myReader["ReportOptionsXml"].ToString().Trim().Length > 0)
                {
                    this.ReportOptionsXml = myReader["ReportOptionsXml"].ToString().Trim();
                }
			}
			catch {
			}
			try
			{
                if (myReader["HasClientAssociations"] != System.DBNull.Value)
                {
                    HasClientAssociations = Convert.ToBoolean(Convert.ToInt32(myReader["HasClientAssociations"]));
                }
			}
			catch
			{
			}

			// Kept in a local so that a failed or missing read still leaves ActiveReportsTwo.
			var reportLayoutType = ActiveReportLayoutType.ActiveReportsTwo;
			try
			{
				if (myReader["LayoutType"] != System.DBNull.Value)
				{
					reportLayoutType = (ActiveReportLayoutType)Convert.ToInt32(myReader["LayoutType"]);
				}
			}
			catch {}
			this.LayoutType = reportLayoutType;

			//handle script references
			try
			{
				// Script references are read only for ActiveReportsNine; other layouts keep the
				// empty list from the parameterless constructor. Standard is added before Custom
				// when both columns are non-null.
				if (reportLayoutType == ActiveReportLayoutType.ActiveReportsNine)
				{
					this.ScriptReferences = new System.Collections.Generic.List<ScriptReference>();

					if (myReader["ScriptReference_Standard"] != System.DBNull.Value)
					{
						this.ScriptReferences.Add( new ScriptReference() { FileName = myReader["ScriptReference_Standard"].ToString(), ScriptReferenceType = ScriptReferenceType.Standard } );
					}
					if (myReader["ScriptReference_Custom"] != System.DBNull.Value)
					{
						this.ScriptReferences.Add( new ScriptReference() { FileName = myReader["ScriptReference_Custom"].ToString(), ScriptReferenceType = ScriptReferenceType.Custom});
					}
				}
			}
			catch{}

			// Stays false when the column is missing, null or fails to convert.
			bool CanSignConversion = false;
			try
			{
				if (myReader["CanSign"] != System.DBNull.Value)
				{
					CanSignConversion = Convert.ToBoolean(myReader["CanSign"]);
				}
			}
			catch{}
			this.CanSign = CanSignConversion;
		}

		#region serialization methods

		#region binary

		/// <summary>
		/// Writes the version first and then fixed fields in a set order that
		/// LoadBinarySerialization mirrors line for line. Adding, removing or reordering a field
		/// means changing both methods together. Changing the version constant makes previously
		/// written data fail the version check. SortOrder, WorkStation and AvailableReportOptions
		/// are not written.
		/// </summary>
		protected override Byte[] GetBinarySerialization(WeltaRia.WebCommon.SerializationWriter writer, bool CalledFromParent)
		{
			writer.WriteOptimized(m_iBinarySerializeVersion);

			writer.Write(this.CanSign);
			writer.Write(this.DataSourceFileName);
			writer.Write(this.DefaultPrinter);
			writer.Write(this.Definition);
			writer.Write(this.Description);
			writer.Write(this.ID);
			writer.WriteOptimized(Convert.ToInt32(this.LayoutType));
			writer.WriteOptimized(Convert.ToInt32(this.ManufacturerOnly));
			writer.Write(this.Name);
			writer.WriteOptimized(this.Order);
			writer.Write(this.PrinterName);
			writer.WriteOptimized(this.QuantityToPrint);
			writer.Write(this.RecordSetPattern);
			writer.Write(this.ReleaseDefault);
			writer.Write(this.ReportOptionsXml);
			writer.Write(this.ReportPageSettings);
			writer.Write(this.ReportPrinterSettings);
			writer.WriteOptimized(Convert.ToInt32(this.ReportQuoteNumber));
			writer.WriteOptimized(Convert.ToInt32(this.ReportType));
			writer.WriteOptimized(this.ScheduleID);

			//script references
			if (this.ScriptReferences.Count > 0)
			{
				writer.Write(true);
				writer.WriteOptimized(this.ScriptReferences.Count);
				foreach (var scriptReference in this.ScriptReferences)
				{
					scriptReference.GetBinarySerialization(writer);
				}
			}
			else
			{
				writer.Write(false);
			}

			writer.Write(this.Security);
			writer.Write(this.SubReport);

			writer.WriteOptimized(this.ViewID);
			writer.Write(this.ViewName);

			return WeltaRia.WebCommon.SerializationWriter.ReturnData( writer , CalledFromParent );
		}

		/// <summary>
		/// Reads fields in the same order that GetBinarySerialization writes them, and throws
		/// before reading anything else if the version differs. Script references are appended to
		/// the current list rather than replacing it. The reader is closed only when
		/// CalledFromParent is false; otherwise it is left open for the caller.
		/// </summary>
		protected override void LoadBinarySerialization( WeltaRia.WebCommon.SerializationReader reader , bool CalledFromParent )
		{
			short version = reader.ReadOptimizedInt16();
			if (version != m_iBinarySerializeVersion)
				throw new Exception(WeltaRia.WebCommon.SerializationReader.GetVersionMismatchMessage());

			this.CanSign = reader.ReadBoolean();
			this.DataSourceFileName = reader.ReadString();
			this.DefaultPrinter = reader.ReadBoolean();
			this.Definition = reader.ReadString();
			this.Description = reader.ReadString();
			this.ID = reader.ReadString();
			this.LayoutType = (ActiveReportLayoutType)reader.ReadOptimizedInt32();
			this.ManufacturerOnly = (UserTypeForReports)reader.ReadOptimizedInt32();
			this.Name = reader.ReadString();
			this.Order = reader.ReadOptimizedInt32();
			this.PrinterName = reader.ReadString();
			this.QuantityToPrint = reader.ReadOptimizedInt32();
			this.RecordSetPattern = reader.ReadString();
			this.ReleaseDefault = reader.ReadBoolean();
			this.ReportOptionsXml = reader.ReadString();
			this.ReportPageSettings = reader.ReadString();
			this.ReportPrinterSettings = reader.ReadString();
			this.ReportQuoteNumber = (ReportQuoteNum)reader.ReadOptimizedInt32();
			this.ReportType = (Scheduling.ReportType)reader.ReadOptimizedInt32();
			this.ScheduleID = reader.ReadOptimizedInt32();

			//script references
			if (reader.ReadBoolean())
			{
				var scriptReferencesCount = reader.ReadOptimizedInt32();
				for (var i = 0; i < scriptReferencesCount; i++)
				{
					var scriptReference = new ScriptReference();
					scriptReference.LoadBinarySerialization(reader);
					this.ScriptReferences.Add(scriptReference);
				}
			}

			this.Security = reader.ReadString();
			this.SubReport = reader.ReadBoolean();

			this.ViewID = reader.ReadOptimizedInt32();
			this.ViewName = reader.ReadString();

			if (!CalledFromParent) 
			{
				reader.Close();
			}
		}
		#endregion

		#region xml
		/// <summary>
		/// Same pattern as the list's string overload: flush and close before reading the builder.
		/// </summary>
		public string GetSerialization()
		{
			System.Text.StringBuilder sb = new System.Text.StringBuilder();
			Xml.XmlWriter myXmlTextWriter = Xml.XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
			this.GetSerialization(myXmlTextWriter);
			myXmlTextWriter.Flush();
			myXmlTextWriter.Close();
			return sb.ToString();
		}

		/// <summary>
		/// Writes one child element per property inside an activereport element. Booleans are
		/// written as 0 or 1 and enums as their integer values, matching the Int32.Parse calls in
		/// LoadSerialization. A null string property gives an empty element, which reloads as an
		/// empty string rather than null. SortOrder, WorkStation and AvailableReportOptions are not
		/// written.
		/// </summary>
		public void GetSerialization(Xml.XmlWriter myXmlTextWriter)
		{
			System.Globalization.CultureInfo myCulture = System.Globalization.CultureInfo.InvariantCulture;
			myXmlTextWriter.WriteStartElement("activereport");
			myXmlTextWriter.WriteStartElement("CanSign");
			myXmlTextWriter.WriteString(Convert.ToInt32(this.CanSign).ToString(myCulture));
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("DataSourceFileName");
			myXmlTextWriter.WriteString(this.DataSourceFileName);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("DefaultPrinter");
			myXmlTextWriter.WriteString(Convert.ToInt32(this.DefaultPrinter).ToString(myCulture));
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("Definition");
			myXmlTextWriter.WriteString(this.Definition);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("Description");
			myXmlTextWriter.WriteString(this.Description);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("ID");
			myXmlTextWriter.WriteString(this.ID);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("LayoutType");
			myXmlTextWriter.WriteString(Convert.ToInt32(this.LayoutType).ToString(myCulture));
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("ManufacturerOnly");
			myXmlTextWriter.WriteString(Convert.ToInt32(this.ManufacturerOnly).ToString(myCulture));
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("Name");
			myXmlTextWriter.WriteString(this.Name);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("Order");
			myXmlTextWriter.WriteString(Convert.ToInt32(this.Order).ToString(myCulture));
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("PrinterName");
			myXmlTextWriter.WriteString(this.PrinterName);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("QuantityToPrint");
			myXmlTextWriter.WriteString(Convert.ToInt32(this.QuantityToPrint).ToString(myCulture));
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("RecordSetPattern");
			myXmlTextWriter.WriteString(this.RecordSetPattern);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("ReleaseDefault");
			myXmlTextWriter.WriteString(Convert.ToInt32(this.ReleaseDefault).ToString(myCulture));
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("ReportOptionsXml");
			myXmlTextWriter.WriteString(this.ReportOptionsXml);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("ReportPageSettings");
			myXmlTextWriter.WriteString(this.ReportPageSettings);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("ReportPrinterSettings");
			myXmlTextWriter.WriteString(this.ReportPrinterSettings);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("ReportQuoteNumber");
			myXmlTextWriter.WriteString(Convert.ToInt32(this.ReportQuoteNumber).ToString(myCulture));
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("ReportType");
			myXmlTextWriter.WriteString(Convert.ToInt32(this.ReportType).ToString());
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("ScheduleID");
			myXmlTextWriter.WriteString(Convert.ToInt32(this.ScheduleID).ToString());
			myXmlTextWriter.WriteEndElement();

			//script references
			ScriptReference.GetSerializationList(this.ScriptReferences, myXmlTextWriter);

			myXmlTextWriter.WriteStartElement("Security");
			myXmlTextWriter.WriteString(this.Security);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("SubReport");
			myXmlTextWriter.WriteString(Convert.ToInt32(this.SubReport).ToString());
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("ViewID");
			myXmlTextWriter.WriteString(Convert.ToInt32(this.ViewID).ToString());
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("ViewName");
			myXmlTextWriter.WriteString(this.ViewName);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteEndElement();
		}

		/// <summary>
		/// The document element is taken as the activereport element itself, matching the output of
		/// GetSerialization.
		/// </summary>
		public void LoadSerialization(string serialization)
		{
			System.Xml.XmlDocument document = new System.Xml.XmlDocument();
			document.LoadXml(serialization);
			this.LoadSerialization(document.DocumentElement);
		}

		/// <summary>
		/// Matches child elements by name, so their order does not matter. Unknown elements are
		/// ignored, and missing ones keep their current values. Numeric and boolean fields go
		/// through Int32.Parse, so an empty or non-numeric value such as "true" throws partway
		/// through, with the fields before it already set.
		/// </summary>
		public void LoadSerialization(System.Xml.XmlNode node)
		{
			System.Globalization.CultureInfo myCulture = System.Globalization.CultureInfo.InvariantCulture;
			foreach (System.Xml.XmlNode child in node.ChildNodes)
			{
				if (child.NodeType == System.Xml.XmlNodeType.Element)
				{
					string sInnerText = child.InnerText;
					switch (child.Name)
					{
						case "CanSign":
							this.CanSign = Convert.ToBoolean(Int32.Parse(sInnerText));
							break;
						case "DataSourceFileName":
							this.DataSourceFileName = sInnerText;
							break;
						case "DefaultPrinter":
							this.DefaultPrinter = Convert.ToBoolean(Int32.Parse(sInnerText));
							break;
						case "Definition":
							this.Definition = sInnerText;
							break;
						case "Description":
							this.Description = sInnerText;
							break;
						case "ID":
							this.ID = sInnerText;
							break;
						case "LayoutType":
							this.LayoutType = (ActiveReportLayoutType)Int32.Parse(sInnerText);
							break;
						case "ManufacturerOnly":
							this.ManufacturerOnly = (UserTypeForReports)Int32.Parse(sInnerText);
							break;
						case "Name":
							this.Name = sInnerText;
							break;
						case "Order":
							this.Order = Int32.Parse(sInnerText);
							break;
						case "PrinterName":
							this.PrinterName = sInnerText;
							break;
						case "QuantityToPrint":
							this.QuantityToPrint = Int32.Parse(sInnerText);
							break;
						case "RecordSetPattern":
							this.RecordSetPattern = sInnerText;
							break;
						case "ReleaseDefault":
							this.ReleaseDefault = Convert.ToBoolean(Int32.Parse(sInnerText));
							break;
						case "ReportOptionsXml":
							this.ReportOptionsXml = sInnerText;
							break;
						case "ReportPageSettings":
							this.ReportPageSettings = sInnerText;
							break;
						case "ReportPrinterSettings":
							this.ReportPrinterSettings = sInnerText;
							break;
						case "ReportQuoteNumber":
							this.ReportQuoteNumber = (ReportQuoteNum)Int32.Parse(sInnerText);
							break;
						case "ReportType":
							this.ReportType = (Scheduling.ReportType)Int32.Parse(sInnerText);
							break;
						case "ScheduleID":
							this.ScheduleID = Int32.Parse(sInnerText);
							break;
						// Replaces the whole list with the one built from this element.
						case "ScriptReferences":
							this.ScriptReferences = ScriptReference.LoadSerializationList( child );
							break;
						case "Security":
							this.Security = sInnerText;
							break;
						case "SubReport":
							this.SubReport = Convert.ToBoolean(Int32.Parse(sInnerText));
							break;
						case "ViewID":
							this.ViewID = Int32.Parse(sInnerText);
							break;
						case "ViewName":
							this.ViewName = sInnerText;
							break;

						default:
							break;
					}
				}
			}
		}
		#endregion

		#endregion

		/// <summary>
		/// Returns Name, which is null on an instance that has not been loaded yet.
		/// </summary>
		public override string ToString()
		{
            return this.Name;
		}

		public string ID { get; set; }
		public bool DefaultPrinter { get; set; }
		public string Name { get; set; }
		public string ViewName { get; set; }
		public string Description { get; set; }

		[Serialization(true, false)]
		public string Definition { get; set; }

		public string DataSourceFileName { get; set; }
		public string RecordSetPattern { get; set; }
		public UserTypeForReports ManufacturerOnly { get; set; }
		public int Order { get; set; }
		public bool SubReport { get; set; }
		/// <summary>
		/// Not part of the XML, binary or database loading shown here; it starts as an empty
		/// ArrayList.
		/// </summary>
		public System.Collections.ArrayList SortOrder { get; set; }
		public Scheduling.ReportType ReportType { get; set; }

		[Serialization(false, false)]
		public Scheduling.Workstation WorkStation { get; set; }
		public int ViewID { get; set; }
		public string PrinterName { get; set; }
		public int QuantityToPrint { get; set; }
		public string Security { get; set; }
		/// <summary>
		/// Raw option XML kept as a string. Nothing in this class parses it into
		/// AvailableReportOptions.
		/// </summary>
		public string ReportOptionsXml { get; set; }
		public ReportQuoteNum ReportQuoteNumber { get; set; }
		public int ScheduleID { get; set; }

		/// <summary>
		/// Starts as a default ReportOptions and is neither filled from ReportOptionsXml nor
		/// written by either serialization here.
		/// </summary>
		[Serialization( false , false )]
		public ReportOptions AvailableReportOptions { get; set; }

		public string ReportPrinterSettings { get; set; }

		public string ReportPageSettings { get; set; }

		public bool ReleaseDefault { get; set; }

		public ActiveReportLayoutType LayoutType { get; set; }

		/// <summary>
		/// Never null after construction. For ActiveReportsNine rows from the database it holds at
		/// most two entries, Standard and then Custom.
		/// </summary>
		public System.Collections.Generic.List<ScriptReference> ScriptReferences { get; set; }

		public bool CanSign { get; set; }
	}
	#endregion
}
