/*
 * Holds the verification and installation details of a custom order and converts them to and from
 * XML and a versioned binary form. The parameterless constructor sets every field to a known
 * default, and GetSerialization compares each field with a fresh default instance to decide which
 * elements to write. LoadSerialization does the reverse and overwrites only the fields whose
 * elements are present and non-empty. The binary pair, GetBinarySerialization and
 * LoadBinarySerialization, writes and reads the fields in one fixed order after a version number.
 */
using System;
using System.IO;
using System.Xml;
using System.Data.SqlClient;
using WeltaRia.WebCommon;
using System.Text;
using System.Globalization;
using System.Xml.XPath;
using TraceTool;


namespace ZALDETIA.CommonLibrary.Quotation
{
	/// <summary>
	/// Field-by-field data holder whose equality operators compare every field, so two distinct
	/// instances with identical values are ==.
	/// </summary>
	public class CustomOrderVerificationFields : WELLERIABinarySerialization
	{
		/// <summary>
		/// Written first in every binary stream. LoadBinarySerialization rejects any stream whose
		/// version differs, so changing the binary field layout requires changing this value in
		/// step.
		/// </summary>
		private const short m_iBinarySerializeVersion = 1;

		/// <summary>
		/// Backing store for IncidentNumber, kept so that the setter can cap its length.
		/// </summary>
		private string m_sIncidentNumber;
		
		/// <summary>
		/// These defaults are the baseline that GetSerialization compares against. A field still at
		/// its default is left out of non-reporting XML, so changing a default here changes which
		/// elements are emitted.
		/// </summary>
		public CustomOrderVerificationFields()
		{
			VerificationCompleteDate = DateTime.MinValue;
            VerificationCompleteEmailDate = DateTime.MinValue;
			VerificationDate = DateTime.MinValue;
			VerifierName = String.Empty;
			IncidentID = 0;
			IncidentNumber = String.Empty;
			VerificationStatus = String.Empty;
			InstallationStartDate = DateTime.MinValue;
     		InstallationEndDate = DateTime.MinValue;
			InstallationStatus = String.Empty;
			InstallCrew = String.Empty;
			InstallDuration = String.Empty;
		}

		/// <summary>
		/// Copies every field from another instance. A null argument throws when its first property
		/// is read.
		/// </summary>
		public CustomOrderVerificationFields(CustomOrderVerificationFields copyFields) : this()
		{
			VerificationCompleteDate = copyFields.VerificationCompleteDate;
            VerificationCompleteEmailDate = copyFields.VerificationCompleteEmailDate;
			VerificationDate = copyFields.VerificationDate;
			VerifierName = copyFields.VerifierName;
			IncidentID = copyFields.IncidentID;
			IncidentNumber = copyFields.IncidentNumber;
			VerificationStatus = copyFields.VerificationStatus;
			InstallationStartDate = copyFields.InstallationStartDate;
			InstallationEndDate = copyFields.InstallationEndDate; 
			InstallationStatus = copyFields.InstallationStatus; 
			InstallCrew = copyFields.InstallCrew; 
			InstallDuration = copyFields.InstallDuration;
		}

        /// <summary>
        /// Note the parameter order: installationDuration comes before installationStatus and
        /// installCrew, unlike the order in which the properties are assigned below.
        /// </summary>
        public CustomOrderVerificationFields( DateTime verifyCompDate, DateTime verifyCompEmailDate,
			DateTime verifyDate, string verifyName, int incidentID, string incidentNumber, string verificationStatus,
			DateTime installationStartDate, DateTime installationEndDate, string installationDuration, string installationStatus, string installCrew)
			: this()
		{
			VerificationCompleteDate = verifyCompDate;
            VerificationCompleteEmailDate = verifyCompEmailDate;
			VerificationDate = verifyDate;
			VerifierName = verifyName;
			IncidentID = incidentID;
			IncidentNumber = incidentNumber;
			VerificationStatus = verificationStatus;
			InstallationStartDate = installationStartDate;
			InstallationEndDate = installationEndDate;
            InstallationStatus = installationStatus;
            InstallCrew = installCrew;
            InstallDuration = installationDuration;
		}

		/// <summary>
		/// Produces the compact form, in which default-valued fields are omitted.
		/// </summary>
		public string GetSerialization()
		{
			return GetSerialization(false);
		}

		/// <summary>
		/// With ForReporting false, only fields that differ from a default instance are written,
		/// and dates always use yyyy-MM-dd HH:mm:ss. With ForReporting true, every element is
		/// written, and a date whose time is exactly midnight is shortened to yyyy-MM-dd. For
		/// example, 00:00:00 gives the date alone, while 14:30:00 keeps the time. LoadSerialization
		/// only accepts the full pattern, so shortened reporting dates cannot be read back by it.
		/// </summary>
		public string GetSerialization(bool ForReporting)
		{
			// Fresh instance used only as the source of default values for the comparisons below.
			CustomOrderVerificationFields DefaultFields = new CustomOrderVerificationFields();

			StringBuilder sb = new StringBuilder();
			XmlWriter cfg = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
						
            // The invariant culture keeps the date and number text identical whatever culture the
            // thread uses, which ParseExact in LoadSerialization relies on.
            IFormatProvider enUsCIFormat = CultureInfo.InvariantCulture;


			// Write the root element
			cfg.WriteStartElement("CustomOrderVerificationFields");
			// Write Core Elements

			// VerificationCompleteDate
			if (VerificationCompleteDate != DefaultFields.VerificationCompleteDate || ForReporting)
			{
                cfg.WriteStartElement("VerificationCompleteDate", null);
				if(ForReporting)
				{
					// Checks for midnight; a date left at DateTime.MinValue also passes and is
					// reported as its date alone.
					if(VerificationCompleteDate.TimeOfDay == DateTime.MinValue.TimeOfDay)
					{
						cfg.WriteString(VerificationCompleteDate.ToString("yyyy-MM-dd", enUsCIFormat));
					}
					else 
					{
                        cfg.WriteString(VerificationCompleteDate.ToString("yyyy-MM-dd HH:mm:ss", enUsCIFormat));
					}
				}
				else 
				{
					cfg.WriteString(VerificationCompleteDate.ToString("yyyy-MM-dd HH:mm:ss", enUsCIFormat));
				}
				cfg.WriteEndElement();
			}

			//VerificationCompleteEmailDate
            if (VerificationCompleteEmailDate != DefaultFields.VerificationCompleteEmailDate || ForReporting)
            {
                cfg.WriteStartElement("VerificationCompleteEmailDate", null);
                if (ForReporting)
                {
                    if (VerificationCompleteEmailDate.TimeOfDay == DateTime.MinValue.TimeOfDay)
                    {
                        cfg.WriteString(VerificationCompleteEmailDate.ToString("yyyy-MM-dd", enUsCIFormat));
                    }
                    else
                    {
                        cfg.WriteString(VerificationCompleteEmailDate.ToString("yyyy-MM-dd HH:mm:ss", enUsCIFormat));
                    }
                }
                else
                {
                    cfg.WriteString(VerificationCompleteEmailDate.ToString("yyyy-MM-dd HH:mm:ss", enUsCIFormat));
                }
                cfg.WriteEndElement();
            }

			//VerificationDate
			if (VerificationDate != DefaultFields.VerificationDate || ForReporting)
			{
				cfg.WriteStartElement("VerificationDate", null);
				if(ForReporting)
				{
					if(VerificationDate.TimeOfDay == DateTime.MinValue.TimeOfDay)
					{
						cfg.WriteString(VerificationDate.ToString("yyyy-MM-dd", enUsCIFormat));
					}
					else 
					{
						cfg.WriteString(VerificationDate.ToString("yyyy-MM-dd HH:mm:ss", enUsCIFormat));
					}
				}
				else 
				{
					cfg.WriteString(VerificationDate.ToString("yyyy-MM-dd HH:mm:ss", enUsCIFormat));
				}
				cfg.WriteEndElement();
			}

			// Verifier Name
			if ((VerifierName != DefaultFields.VerifierName) || (ForReporting == true))
			{
				cfg.WriteStartElement("VerifierName", null);
				cfg.WriteString(VerifierName);
				cfg.WriteEndElement();
			}

			if ((IncidentID != DefaultFields.IncidentID) || (ForReporting == true)) 
			{
				cfg.WriteStartElement("IncidentID", null);
				// Converted with the current culture rather than enUsCIFormat, and read back with
				// Int32.Parse, which also uses the current culture.
				cfg.WriteString(IncidentID.ToString());
				cfg.WriteEndElement();
			}

			if ((IncidentNumber != DefaultFields.IncidentNumber) || (ForReporting == true)) 
			{
				cfg.WriteStartElement("IncidentNumber", null);
				cfg.WriteString(IncidentNumber);
				cfg.WriteEndElement();
			}

			// VerificationStatus
			if ((VerificationStatus != DefaultFields.VerificationStatus) || (ForReporting == true))
			{
				// The element name differs from the property name. LoadSerialization maps
				// TaskStatus back to VerificationStatus, so both names must change together.
				cfg.WriteStartElement("TaskStatus", null);
				cfg.WriteString(VerificationStatus);
				cfg.WriteEndElement();
			}

			// InstallationStartDate
			if (InstallationStartDate != DefaultFields.InstallationStartDate || ForReporting)
			{
				cfg.WriteStartElement("InstallationStartDate", null);
				if(ForReporting)
				{
					if(InstallationStartDate.TimeOfDay == DateTime.MinValue.TimeOfDay)
					{
						cfg.WriteString(InstallationStartDate.ToString("yyyy-MM-dd", enUsCIFormat));
					}
					else 
					{
						cfg.WriteString(InstallationStartDate.ToString("yyyy-MM-dd HH:mm:ss", enUsCIFormat));
					}
				}
				else 
				{
					cfg.WriteString(InstallationStartDate.ToString("yyyy-MM-dd HH:mm:ss", enUsCIFormat));
				}
				cfg.WriteEndElement();
			}

			// InstallationEndDate
			if (InstallationEndDate != DefaultFields.InstallationEndDate || ForReporting)
			{
				cfg.WriteStartElement("InstallationEndDate", null);
				if(ForReporting)
				{
					if(InstallationEndDate.TimeOfDay == DateTime.MinValue.TimeOfDay)
					{
						cfg.WriteString(InstallationEndDate.ToString("yyyy-MM-dd", enUsCIFormat));
					}
					else 
					{
						cfg.WriteString(InstallationEndDate.ToString("yyyy-MM-dd HH:mm:ss", enUsCIFormat));
					}
				}
				else 
				{
					cfg.WriteString(InstallationEndDate.ToString("yyyy-MM-dd HH:mm:ss", enUsCIFormat));
				}
				cfg.WriteEndElement();
			}

            // InstallDuration
            if ((InstallDuration != DefaultFields.InstallDuration) || (ForReporting == true))
            {
                cfg.WriteStartElement("InstallDuration", null);
                cfg.WriteString(InstallDuration);
                cfg.WriteEndElement();
            }


			// InstallCrew
			if ((InstallCrew != DefaultFields.InstallCrew) || (ForReporting == true))
			{
				cfg.WriteStartElement("InstallCrew", null);
				cfg.WriteString(InstallCrew);
				cfg.WriteEndElement();
			}

			// InstallationStatus
			if ((InstallationStatus != DefaultFields.InstallationStatus) || (ForReporting == true))
			{
				cfg.WriteStartElement("InstallationStatus", null);
				cfg.WriteString(InstallationStatus);
				cfg.WriteEndElement();
			}
			

			// Write the end of the root element
			cfg.WriteEndElement();

			// Clean up.
			cfg.Flush();
			// Flushing and closing push any buffered output into the StringBuilder before its text
			// is returned.
			cfg.Close();
			return sb.ToString();
		}

		/// <summary>
		/// Treats the document's root element as the parent whose children are read; the root's own
		/// name is not checked.
		/// </summary>
		public CustomOrderVerificationFields LoadSerialization(string serialization)
		{
			XmlDocument xdoc = new XmlDocument();
			xdoc.LoadXml(serialization);
			return LoadSerialization(xdoc.DocumentElement);
		}

		/// <summary>
		/// Fills this instance in place and returns it, so fields with no matching element keep
		/// whatever value they already had.
		/// </summary>
		public CustomOrderVerificationFields LoadSerialization(XmlNode parentNode)
		{
			// Obtain the culture-independent format
			IFormatProvider enUsCIFormat = CultureInfo.InvariantCulture;

			// Loop through the child nodes of this parent node.
			foreach (System.Xml.XmlNode node in parentNode.ChildNodes)
			{
				// Empty elements are skipped, so an empty element cannot reset a field to empty.
				// Element order does not matter, and unknown names fall through the switch and are
				// ignored.
				if (!String.IsNullOrEmpty(node.InnerText))
				{
					switch (node.Name)
					{
						case "VerificationCompleteDate":
							// ParseExact requires the full date-and-time pattern. A date-only
							// value, such as reporting output for a midnight time, throws
							// FormatException.
							VerificationCompleteDate = DateTime.ParseExact(node.InnerText, "yyyy-MM-dd HH:mm:ss", enUsCIFormat);
							break;
                        case "VerificationCompleteEmailDate":
                            VerificationCompleteEmailDate = DateTime.ParseExact(node.InnerText, "yyyy-MM-dd HH:mm:ss", enUsCIFormat);
                            break;
						case "VerificationDate":
							VerificationDate = DateTime.ParseExact(node.InnerText, "yyyy-MM-dd HH:mm:ss", enUsCIFormat);
							break;
						case "VerifierName":
							VerifierName = node.InnerText;
							break;
						case "IncidentID":
							// Non-numeric text throws here. Fields already assigned earlier in the
							// loop stay changed.
							IncidentID = Int32.Parse(node.InnerText);
							break;
						case "IncidentNumber":
							// Passes through the IncidentNumber setter, so a value longer than 64
							// characters is truncated.
							IncidentNumber = node.InnerText;
							break;
						case "TaskStatus":
							VerificationStatus = node.InnerText;
							break;
						case "InstallationStartDate":
							InstallationStartDate = DateTime.ParseExact(node.InnerText, "yyyy-MM-dd HH:mm:ss", enUsCIFormat);
							break;
						case "InstallationEndDate":
							InstallationEndDate = DateTime.ParseExact(node.InnerText, "yyyy-MM-dd HH:mm:ss", enUsCIFormat);
							break;
                        case "InstallDuration":
                            InstallDuration = node.InnerText;
                            break;
						case "InstallationStatus":
							InstallationStatus = node.InnerText;
							break;
						case "InstallCrew":
							InstallCrew = node.InnerText;
							break;
					}
				}
			}

			return this;
		}

		public DateTime VerificationDate { get; set; }
		public DateTime VerificationCompleteDate { get; set; }
        public DateTime VerificationCompleteEmailDate { get; set; }
		public string VerifierName { get; set; }
		public int IncidentID { get; set; }
		public string IncidentNumber 
		{
			get { return m_sIncidentNumber; }
			// Keeps at most the first 64 characters; for example, a 70-character value loses its
			// last 6. Null and empty values are stored unchanged.
			set { m_sIncidentNumber = (!String.IsNullOrEmpty(value) && (value.Length > 64)) ? value.Substring(0, 64) : value; }
		}
		public string VerificationStatus { get; set; }
		public DateTime InstallationStartDate { get; set; }
		public DateTime InstallationEndDate { get; set; }
		public string InstallDuration { get; set; }
		public string InstallationStatus { get; set; }
		public string InstallCrew { get; set; }

        /// <summary>
        /// Reference equality is checked first, which covers both operands being null and the same
        /// instance. After that, exactly one null gives false, and otherwise all twelve fields must
        /// match.
        /// </summary>
        public static bool operator ==(CustomOrderVerificationFields fieldsA, CustomOrderVerificationFields fieldsB)
        {
            if (Object.ReferenceEquals(fieldsA, fieldsB) == true) //Both are null
                return true;

            if ((object)fieldsA == null || (object)fieldsB == null)
                return false;

            return fieldsA.VerificationCompleteDate == fieldsB.VerificationCompleteDate &&
			fieldsA.VerificationCompleteEmailDate == fieldsB.VerificationCompleteEmailDate &&
            fieldsA.VerificationDate == fieldsB.VerificationDate &&
            fieldsA.VerifierName == fieldsB.VerifierName &&
			fieldsA.IncidentID == fieldsB.IncidentID &&
            fieldsA.IncidentNumber == fieldsB.IncidentNumber &&
            fieldsA.InstallationStatus == fieldsB.InstallationStatus &&
            fieldsA.InstallCrew == fieldsB.InstallCrew &&
            fieldsA.InstallDuration == fieldsB.InstallDuration &&
            fieldsA.InstallationEndDate.CompareTo(fieldsB.InstallationEndDate) == 0 && 
            fieldsA.InstallationStartDate.CompareTo(fieldsB.InstallationStartDate) == 0 && 
            fieldsA.VerificationStatus == fieldsB.VerificationStatus;
        }

        /// <summary>
        /// Defined as the negation of == so the two operators cannot disagree.
        /// </summary>
        public static bool operator !=(CustomOrderVerificationFields fieldsA, CustomOrderVerificationFields fieldsB)
        {
            return !(fieldsA == fieldsB);
        }

        /// <summary>
        /// The order of writes here is the wire format. LoadBinarySerialization reads the same
        /// fields in the same order, so any addition or reordering must be mirrored there and the
        /// version bumped. String fields go through BinaryWriter.Write(string), which throws
        /// ArgumentNullException on null, so every string property must be non-null before calling.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool calledFromParent)
        {
            FENMEROBitContainerCollection iBitContainer = new FENMEROBitContainerCollection();

            // Write the version number.
            writer.WriteOptimized(m_iBinarySerializeVersion);
            
            writer.Write(VerificationCompleteDate);
            writer.Write(VerificationCompleteEmailDate);
            writer.Write(VerificationDate);
            ((BinaryWriter)writer).Write(VerifierName);
            writer.WriteOptimized(IncidentID);
            ((BinaryWriter)writer).Write(IncidentNumber);
            ((BinaryWriter)writer).Write(VerificationStatus);
            writer.Write(InstallationStartDate);
            writer.Write(InstallationEndDate);
            ((BinaryWriter)writer).Write(InstallationStatus);
            ((BinaryWriter)writer).Write(InstallCrew);
            ((BinaryWriter)writer).Write(InstallDuration);
            
            // How the bytes are returned depends on calledFromParent and is decided by
            // SerializationWriter.ReturnData.
            return SerializationWriter.ReturnData(writer, calledFromParent);        
        }

        /// <summary>
        /// Reads the fields in exactly the order GetBinarySerialization wrote them. A mismatched
        /// layout with the same version would misassign values silently rather than fail.
        /// </summary>
        protected override void LoadBinarySerialization(SerializationReader reader, bool calledFromParent)
        {
            FENMEROBitContainerCollection iBitContainer = new FENMEROBitContainerCollection();

            // Read the version number.
            Int16 iBinarySerializeVersion = reader.ReadOptimizedInt16();
            // Any version other than the current one, older or newer, is rejected before any field
            // is touched.
            if (iBinarySerializeVersion != m_iBinarySerializeVersion)
            {
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            }
                        
            VerificationCompleteDate = reader.ReadDateTime();
            VerificationCompleteEmailDate = reader.ReadDateTime();
            VerificationDate = reader.ReadDateTime();
            VerifierName = ((BinaryReader)reader).ReadString();
            IncidentID = reader.ReadOptimizedInt32();
            // Assigned through the setter, so a stored number longer than 64 characters is
            // truncated on load.
            IncidentNumber = ((BinaryReader)reader).ReadString();
            VerificationStatus = ((BinaryReader)reader).ReadString();
            InstallationStartDate = reader.ReadDateTime();
            InstallationEndDate = reader.ReadDateTime();
            InstallationStatus = ((BinaryReader)reader).ReadString();
            InstallCrew = ((BinaryReader)reader).ReadString();
            InstallDuration = ((BinaryReader)reader).ReadString();
            
            // A standalone load closes the reader. When a parent object is reading, the reader
            // stays open so the parent can continue reading the rest of the stream.
            if (!calledFromParent)
                ((BinaryReader)reader).Close();
        }
	}
}
