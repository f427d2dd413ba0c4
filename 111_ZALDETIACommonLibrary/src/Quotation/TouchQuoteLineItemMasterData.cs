/*
 * Gathers per-line data: a custom line name, three sub-objects (tablet information, mismatches,
 * takeoff data), a second-measure status, a product id and a group of assessment fields that
 * include two compressed configuration byte arrays. The constructor creates the three sub-objects,
 * and no member null-checks them, so they must stay non-null. XML output writes most parts only
 * when they hold data, and every assessment element is written only when a unit configuration
 * exists. Binary output writes every field in a fixed order that LoadBinarySerialization reads
 * back in exactly the same order, guarded by a version number.
 */
using System;
using System.Xml;
using WeltaRia.WebCommon;  //SerializationReader/SerializationWriter
using System.Globalization;

namespace ZALDETIA.CommonLibrary.Quotation
{
	public class TouchQuoteLineItemMasterData: WELLERIABinarySerialization
	{
		#region Const
		/// <summary>
		/// Written first in the binary stream; LoadBinarySerialization rejects any stream whose
		/// stored value differs, so the binary layout and this number belong together.
		/// </summary>
		private const Int16 m_iBinarySerializeVersion = 1;
		#endregion

		#region Constructors
		public TouchQuoteLineItemMasterData()
		{
			this.TabletInformation = new TouchQuoteLineItemMasterTabletInformation();
			this.MisMatches = new TouchQuoteLineItemMasterMisMatches();
			this.TakeoffData = new TouchQuoteLineItemMasterTakeoffDataList();
			// Puts the assessment fields in their empty state: null unit configuration, zero IDs,
			// empty GUIDs, invariant culture LCID (127), and null mismatches and grid.
			this.RemoveAssessmentUnitConfiguration();
		}
		#endregion

		#region Public Properties
		public String CustomLineName { get; set; }
		public TouchQuoteLineItemMasterTabletInformation TabletInformation { get; set; }
		public TouchQuoteLineItemMasterMisMatches MisMatches { get; set; }
		public TouchQuoteLineItemMasterTakeoffDataList TakeoffData { get; set; }
		public SecondMeasureStatus SecondMeasureStatus { get; set; }
		public int ProductId { get; set; }
		public byte[] AssessmentUnitConfigurationNative { get; set; }
		public byte[] AssessmentStackedUnitConfigurationNative { get; set; }
		public int AssessmentBrandID { get; set; }
		public int AssessmentProductKnowledgeVer { get; set; }
		public Guid AssessmentConfiguratorID { get; set; }
		public Guid AssessmentConfiguratorVersion { get; set; }
		public int AssessmentPKCultureID { get; set; }
		public AssessmentMismatchQuestionList AssessmentMismatches { get; set; }
		public AssessmentGrid AssessmentGrid { get; set; }
		#endregion

		/// <summary>
		/// Returns true on the first part that holds data. Status, ProductId, the stacked
		/// configuration, mismatches and grid are not checked, so a line holding only those counts
		/// as empty.
		/// </summary>
		public bool HasData()
		{
			if (!string.IsNullOrEmpty(this.CustomLineName))
				return true;
			if (this.TabletInformation.HasData())
				return true;
			if(this.MisMatches.HasData())
				return true;
			if (this.TakeoffData.HasData())
				return true;
			if (this.HasAssessmentUnitConfiguration())
				return true;
			return false;
		}


		/// <summary>
		/// Copies the assessment identity and the compressed unit configuration from the line item
		/// master; the stacked configuration, ProductId, mismatches and grid keep their current
		/// values.
		/// </summary>
		public void SetFromLineItemMaster(clsLineItemMaster lim)
		{
			this.AssessmentBrandID = lim.BrandID;
			this.AssessmentConfiguratorID = lim.ConfiguratorID;
			this.AssessmentConfiguratorVersion = lim.ConfiguratorVersion;
			this.AssessmentPKCultureID = lim.PKCultureID;
			this.AssessmentProductKnowledgeVer = lim.ProductKnowledgeVer;
			this.AssessmentUnitConfigurationNative = lim.UnitConfigurationNative;
		}

		/// <summary>
		/// Returns an empty string when there are no configuration bytes; otherwise decompresses
		/// them with Zip.UnZipData.
		/// </summary>
		public string GetUncompressedAssessmentUnitConfiguration()
		{
			var s = string.Empty;
			if (HasAssessmentUnitConfiguration())
			{
				s = Zip.UnZipData(this.AssessmentUnitConfigurationNative);
			}
			return s;
		}

		public string GetUncompressedAssessmentStackedUnitConfiguration()
		{
			var s = string.Empty;
			if (HasAssessmentStackedUnitConfiguration())
			{
				s = Zip.UnZipData(this.AssessmentStackedUnitConfigurationNative);
			}
			return s;
		}

		/// <summary>
		/// Null or whitespace-only input clears the array. SetAssessmentUnitConfigurationXML clears
		/// only on null or empty, so a value of "  " is compressed there but cleared here.
		/// </summary>
		internal void SetUncompressedAssessmentUnitConfiguration(string value)
		{
			if (!string.IsNullOrWhiteSpace(value))
			{
				this.AssessmentUnitConfigurationNative = Zip.ZipData(value);
			}
			else
			{
				this.AssessmentUnitConfigurationNative = null;
			}
		}

		internal void SetUncompressedAssessmentStackedUnitConfiguration(string value)
		{
			if (!string.IsNullOrWhiteSpace(value))
			{
				this.AssessmentStackedUnitConfigurationNative = Zip.ZipData(value);
			}
			else
			{
				this.AssessmentStackedUnitConfigurationNative = null;
			}
		}

		/// <summary>
		/// An empty array counts the same as null, so both HasData and the XML output treat a
		/// zero-length configuration as absent.
		/// </summary>
		public bool HasAssessmentUnitConfiguration()
		{
			return this.AssessmentUnitConfigurationNative != null && this.AssessmentUnitConfigurationNative.Length > 0;
		}

		public bool HasAssessmentStackedUnitConfiguration()
		{
			return this.AssessmentStackedUnitConfigurationNative != null && this.AssessmentStackedUnitConfigurationNative.Length > 0;
		}

		public void SetAssessmentUnitConfigurationXML(string AssessmentUnitConfigurationXML)
		{
			this.AssessmentUnitConfigurationNative = string.IsNullOrEmpty(AssessmentUnitConfigurationXML) ? null : Zip.ZipData(AssessmentUnitConfigurationXML);
		}

		/// <summary>
		/// Same rule as SetAssessmentUnitConfigurationXML, applied to the stacked configuration
		/// array.
		/// </summary>
		public void SetAssessmentStackedUnitConfigurationXML(string AssessmentUnitConfigurationXML)
		{
			this.AssessmentStackedUnitConfigurationNative = string.IsNullOrEmpty(AssessmentUnitConfigurationXML) ? null : Zip.ZipData(AssessmentUnitConfigurationXML);
		}

		public bool HasAssessmentMismatches()
		{
			// A non-null but empty list counts as absent, so it is not written in either format.
			return this.AssessmentMismatches != null && AssessmentMismatches.Count > 0;
		}

		public bool HasAssessmentGrid()
		{
			return this.AssessmentGrid != null && this.AssessmentGrid.HasData();
		}

		/// <summary>
		/// Leaves the stacked configuration and ProductId untouched; only the fields listed here
		/// are reset.
		/// </summary>
		public void RemoveAssessmentUnitConfiguration()
		{
			this.AssessmentUnitConfigurationNative = null;
			this.AssessmentBrandID = 0;
			this.AssessmentProductKnowledgeVer = 0;
			this.AssessmentConfiguratorID = Guid.Empty;
			this.AssessmentConfiguratorVersion = Guid.Empty;
			this.AssessmentPKCultureID = CultureInfo.InvariantCulture.LCID;
			AssessmentMismatches = null;
			AssessmentGrid = null;
		}

		/// <summary>
		/// Resetting any relevant fields that would mean the new copied lim that
		/// this data is added to, is a new lim, by resetting whatever keys there are
		/// to a default value or an actual new value.
		/// </summary>
		public void ResetFieldsForCopy()
		{
			// Only the three sub-objects reset their keys; the name, status and assessment fields
			// carry over to the copy unchanged.
			this.TabletInformation.ResetFieldsForCopy();
			this.MisMatches.ResetFieldsForCopy();
			this.TakeoffData.ResetFieldsForCopy();
		}

		#region Serialization
		#region XML
		/// <summary>
		/// Export this object's data in xml to be shared with the desktop.
		/// </summary>
		/// <param name="myXmlTextWriter">output buffer</param>
		/// <param name="forHistory">Create xml for displaying a history nicely</param>
		/// <returns>none</returns>
		public void GetSerialization(System.Xml.XmlWriter myXmlTextWriter, bool forHistory)
		{
			// Each part below is written as a child of this root element, and LoadSerialization
			// looks for this same name.
			myXmlTextWriter.WriteStartElement("TouchQuoteLineItemMasterData");
			IFormatProvider fmt = CultureInfo.InvariantCulture;

			// Optional elements are skipped when empty, and LoadSerialization leaves a field
			// unchanged when its element is missing.
			if (!string.IsNullOrEmpty(this.CustomLineName))
			{
				myXmlTextWriter.WriteStartElement("CustomLineName");
				myXmlTextWriter.WriteString(this.CustomLineName);
				myXmlTextWriter.WriteEndElement();
			}
			if (this.MisMatches.HasData())
			{
				myXmlTextWriter.WriteStartElement("MisMatches");
				this.MisMatches.GetSerialization(myXmlTextWriter);
				myXmlTextWriter.WriteEndElement();
			}
			if (this.TabletInformation.HasData())
			{
				myXmlTextWriter.WriteStartElement("TabletInformation");
				this.TabletInformation.GetSerialization(myXmlTextWriter, false);
				myXmlTextWriter.WriteEndElement();
			}
			if (this.TakeoffData.HasData())
			{
				myXmlTextWriter.WriteStartElement("TakeoffData");
				this.TakeoffData.GetSerialization(myXmlTextWriter);
				myXmlTextWriter.WriteEndElement();
			}

			// The status is always written as its integer value; for example, a status whose value
			// is 2 becomes the text "2".
			myXmlTextWriter.WriteStartElement("SecondMeasureStatus");
			myXmlTextWriter.WriteString(((int)SecondMeasureStatus).ToString());
			myXmlTextWriter.WriteEndElement();

			// Every assessment element sits under this check, so without a unit configuration the
			// stacked configuration, ProductId, the IDs, mismatches and grid are not written even
			// when they are set.
			if (HasAssessmentUnitConfiguration())
			{
				myXmlTextWriter.WriteStartElement("AssessmentUnitConfigurationXML");
				// The bytes written are the compressed form, base64-encoded; GetLength(0) is the
				// length of the one-dimensional array.
				myXmlTextWriter.WriteBase64(AssessmentUnitConfigurationNative, 0, AssessmentUnitConfigurationNative.GetLength(0));
				myXmlTextWriter.WriteEndElement();
				if (HasAssessmentStackedUnitConfiguration())
				{
					myXmlTextWriter.WriteStartElement("AssessmentStackedUnitConfigurationXML");
					myXmlTextWriter.WriteBase64(AssessmentStackedUnitConfigurationNative, 0, AssessmentStackedUnitConfigurationNative.GetLength(0));
					myXmlTextWriter.WriteEndElement();
				}
				// A ProductId of zero or below is omitted, so on load ProductId keeps whatever
				// value the object already had.
				if (this.ProductId > 0)
				{
					myXmlTextWriter.WriteStartElement("ProductId");
					myXmlTextWriter.WriteString(this.ProductId.ToString());
					myXmlTextWriter.WriteEndElement();
				}
				myXmlTextWriter.WriteStartElement("AssessmentBrandID");
				myXmlTextWriter.WriteString(AssessmentBrandID.ToString());
				myXmlTextWriter.WriteEndElement();
				myXmlTextWriter.WriteStartElement("AssessmentPKVersion");
				myXmlTextWriter.WriteString(AssessmentProductKnowledgeVer.ToString());
				myXmlTextWriter.WriteEndElement();
				myXmlTextWriter.WriteStartElement("AssessmentConfiguratorID");
				myXmlTextWriter.WriteString(AssessmentConfiguratorID.ToString());
				myXmlTextWriter.WriteEndElement();
				myXmlTextWriter.WriteStartElement("AssessmentConfiguratorVersion");
				myXmlTextWriter.WriteString(AssessmentConfiguratorVersion.ToString());
				myXmlTextWriter.WriteEndElement();
				myXmlTextWriter.WriteStartElement("AssessmentPKCultureID");
				myXmlTextWriter.WriteString(AssessmentPKCultureID.ToString());
				myXmlTextWriter.WriteEndElement();
				// Mismatches and grid open their own element, using the name passed here;
				// LoadSerialization matches on these same names.
				if (HasAssessmentMismatches())
				{
					AssessmentMismatches.GetSerialization(myXmlTextWriter, "AssessmentMismatchQuestions");
				}
				if (HasAssessmentGrid())
				{
					this.AssessmentGrid.GetSerialization(myXmlTextWriter, "AssessmentGrid");
				}
			}
			myXmlTextWriter.WriteEndElement();
		}

		public void LoadSerialization(string serialization)
		{
			XmlDocument doc = new XmlDocument();
			doc.LoadXml(serialization);
			// The whole document is passed on, so the loader below needs the root element itself
			// to be TouchQuoteLineItemMasterData.
			this.LoadSerialization(doc);
		}

		public void LoadSerialization(XmlNode node)
		{
			IFormatProvider fmt = CultureInfo.InvariantCulture;
			// If no child of the given node has this name, serializedData is null and the loop
			// below throws.
			XmlNode serializedData = node.SelectSingleNode("TouchQuoteLineItemMasterData");
			foreach (XmlNode n in serializedData.ChildNodes)
			{
				// Only element children are handled. Other node types and unknown element names
				// are ignored, and element order does not matter.
				if (n.NodeType == XmlNodeType.Element)
				{
					string localResult = n.InnerText;
					switch (n.Name)
					{
						case "CustomLineName":
							this.CustomLineName = localResult;
							break;

						case "MisMatches":
							// The three sub-objects are reused and filled in place, while the
							// mismatches and grid further down are replaced by new instances.
							this.MisMatches.LoadSerialization(n);
							break;

						case "TabletInformation":
							this.TabletInformation.LoadSerialization(n);
							break;

						case "TakeoffData":
							this.TakeoffData.LoadSerialization(n);
							break;
						case "SecondMeasureStatus":
							// The cast does no range check, so an integer with no matching member
							// is stored as-is in the enum.
							this.SecondMeasureStatus = (SecondMeasureStatus)Convert.ToInt32(localResult);
							break;

						case "AssessmentUnitConfigurationXML":
							// Base64 is decoded back to the compressed bytes; no decompression
							// happens until GetUncompressedAssessmentUnitConfiguration is called.
							AssessmentUnitConfigurationNative = System.Convert.FromBase64String(localResult);
							break;

						case "ProductId":
							this.ProductId = Convert.ToInt32(localResult);
							break;

						case "AssessmentStackedUnitConfigurationXML":
							AssessmentStackedUnitConfigurationNative = System.Convert.FromBase64String(localResult);
							break;

						case "AssessmentBrandID":
							AssessmentBrandID = Convert.ToInt32(localResult);
							break;

						case "AssessmentPKVersion":
							AssessmentProductKnowledgeVer = Convert.ToInt32(localResult);
							break;

						case "AssessmentConfiguratorID":
							AssessmentConfiguratorID = new Guid(localResult);
							break;

						case "AssessmentConfiguratorVersion":
							AssessmentConfiguratorVersion = new Guid(localResult);
							break;

						case "AssessmentPKCultureID":
							AssessmentPKCultureID = Convert.ToInt32(localResult);
							break;

						case "AssessmentMismatchQuestions":
							AssessmentMismatches = new AssessmentMismatchQuestionList();
							AssessmentMismatches.LoadSerialization(n);
							break;

						case "AssessmentGrid":
							this.AssessmentGrid = new AssessmentGrid();
							this.AssessmentGrid.LoadSerialization(n);
							break;
					}
				}
			}
		}

		#endregion

		#region Binary Serialization
		/// <summary>
		/// The write order here is the binary format: version, name, the three sub-objects, status,
		/// both configuration arrays, the ints and GUIDs, ProductId, then the flagged mismatches
		/// and grid.
		/// </summary>
		protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
		{
			writer.WriteOptimized(m_iBinarySerializeVersion);
			writer.Write(this.CustomLineName);
			// Each sub-object writes into the same writer, so its bytes sit inline between the
			// name and the status.
			this.MisMatches.GetBinarySerialization(writer);
			this.TabletInformation.GetBinarySerialization(writer);
			this.TakeoffData.GetBinarySerialization(writer);
			
			writer.Write((int)SecondMeasureStatus);

			writer.Write(AssessmentUnitConfigurationNative);
			writer.Write(AssessmentStackedUnitConfigurationNative);
			writer.WriteOptimized(AssessmentBrandID);
			writer.WriteOptimized(AssessmentProductKnowledgeVer);
			writer.Write(AssessmentConfiguratorID);
			writer.Write(AssessmentConfiguratorVersion);
			writer.WriteOptimized(AssessmentPKCultureID);
			writer.WriteOptimized(this.ProductId);

			// A boolean flag comes before each optional part so the reader knows whether to read
			// it. An empty list gives false here and is later loaded as null.
			bool bHasMismatches = HasAssessmentMismatches();
			writer.Write(bHasMismatches);
			if (bHasMismatches)
			{
				AssessmentMismatches.GetBinarySerialization(writer);
			}

			bool bHasGrid = HasAssessmentGrid();
			writer.Write(bHasGrid);
			if (bHasGrid)
			{
				this.AssessmentGrid.GetBinarySerialization(writer);
			}

			return SerializationWriter.ReturnData(writer, CalledFromParent);
		}

		protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
		{
			// The version is read before any field, so a mismatch throws without changing the
			// object.
			if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
			{
				throw new Exception(SerializationReader.GetVersionMismatchMessage());
			}
			this.CustomLineName = reader.ReadString();
			// Sub-objects are read in the order they were written (mismatches, tablet information,
			// takeoff data); swapping any two would misread every later field.
			this.MisMatches.LoadBinarySerialization(reader);
			this.TabletInformation.LoadBinarySerialization(reader);
			this.TakeoffData.LoadBinarySerialization(reader);
			
			this.SecondMeasureStatus = (SecondMeasureStatus)reader.ReadInt32();

			AssessmentUnitConfigurationNative = reader.ReadByteArray();
			AssessmentStackedUnitConfigurationNative = reader.ReadByteArray();
			AssessmentBrandID = reader.ReadOptimizedInt32();
			AssessmentProductKnowledgeVer = reader.ReadOptimizedInt32();
			AssessmentConfiguratorID = reader.ReadGuid();
			AssessmentConfiguratorVersion = reader.ReadGuid();
			AssessmentPKCultureID = reader.ReadOptimizedInt32();
			this.ProductId = reader.ReadOptimizedInt32();

			// A false flag sets the field to null. For example, a mismatch list with Count 0 is
			// written as false and comes back as null, not as an empty list.
			bool bHasMismatches = reader.ReadBoolean();
			if (bHasMismatches)
			{
				AssessmentMismatches = new AssessmentMismatchQuestionList();
				AssessmentMismatches.LoadBinarySerialization(reader);
			}
			else
			{
				AssessmentMismatches = null;
			}

			bool bHasGrid = reader.ReadBoolean();
			if (bHasGrid)
			{
				this.AssessmentGrid = new AssessmentGrid();
				this.AssessmentGrid.LoadBinarySerialization(reader);
			}
			else
			{
				this.AssessmentGrid = null;
			}

			// The reader is closed only when CalledFromParent is false; otherwise it stays open
			// for the caller.
			if (!CalledFromParent)
				reader.Close();
		}

		#endregion
		#endregion

		#region Cloneing
		/// <summary>
		/// The object initializer runs after the constructor, so the defaults set by
		/// RemoveAssessmentUnitConfiguration are overwritten with this object's values, and only
		/// the mismatches and grid may stay at the constructor's null.
		/// </summary>
		public TouchQuoteLineItemMasterData Clone()
		{
			// The two configuration byte arrays are copied by reference, so the clone shares them
			// with this object.
			var tqm = new TouchQuoteLineItemMasterData()
				{
					CustomLineName = this.CustomLineName,
					SecondMeasureStatus = this.SecondMeasureStatus,
					MisMatches = this.MisMatches.Clone(),
					TabletInformation = this.TabletInformation.Clone(),
					TakeoffData = this.TakeoffData.Clone(),
					AssessmentUnitConfigurationNative = this.AssessmentUnitConfigurationNative,
					AssessmentStackedUnitConfigurationNative = this.AssessmentStackedUnitConfigurationNative,
					AssessmentBrandID = this.AssessmentBrandID,
					AssessmentProductKnowledgeVer = this.AssessmentProductKnowledgeVer,
					AssessmentConfiguratorID = this.AssessmentConfiguratorID,
					AssessmentConfiguratorVersion = this.AssessmentConfiguratorVersion,
					AssessmentPKCultureID = this.AssessmentPKCultureID,
					ProductId = this.ProductId
				};

			// The mismatches and grid are cloned only when present; otherwise the clone keeps the
			// null set by the constructor.
			if (this.AssessmentMismatches != null)
			{
				tqm.AssessmentMismatches = this.AssessmentMismatches.Clone();
			}
			if (this.AssessmentGrid != null)
			{
				tqm.AssessmentGrid = this.AssessmentGrid.Clone();
			}
			return tqm;
		}
		#endregion
	}
}
