/*
 * Holds one line item drawing: a name, a section, window text, a primary flag, two drawing byte
 * buffers with their unit drawing hash code and check digit, and flags about loading and
 * serializing them. The buffers are kept in stored form. The Stream properties pass data through
 * Zip.ZipData on set and Zip.UnZipDataByte on get, while the Native properties hand over the
 * stored bytes unchanged. There are two storage paths: XML through GetSerialization and
 * LoadSerialization, and binary through the WELLERIABinarySerialization overrides, whose write and
 * read methods must keep the same field order. Copying from another drawing, a line item or a line
 * item master clones the buffers, so no arrays are shared.
 */
using System;
using System.IO;
using System.Xml;
using System.Collections.Generic;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary.Quotation
{
	public class LineItemDrawing: WELLERIABinarySerialization
	{		
		/// <summary>
		/// Written as the first value of the binary form, and LoadBinarySerialization throws unless
		/// the value it reads equals this one, so any change to the binary layout needs a new
		/// number here.
		/// </summary>
		private const short m_iBinarySerializeVersion = 1;

		private string m_sName;
		private int m_iDrawingSection;
		private bool m_bPrimary;
		/// <summary>
		/// Stored bytes of the primes drawing, as produced by Zip.ZipData when set through
		/// SerializedDrawingPrimes; every check in this class treats null and an empty array alike
		/// as no drawing.
		/// </summary>
		private byte[] m_btSerializedDrawingPrimes = null;
		private bool m_bSpecialUnitDrawingSet;
		private byte[] m_btSpecialUnitDrawing = null;
		/// <summary>
		/// Together with the check digit below, this forms the pair that GetSerialization compares
		/// against AdditionalDrawingsUnitDrawingComparison to decide whether the primes bytes are
		/// written.
		/// </summary>
		private string m_sUnitDrawingHashCode;
		private int m_iUnitDrawingHashCheckDigit;
		/// <summary>
		/// When false, the primes bytes are left out of the XML body, although the element itself
		/// is still written; the default is true.
		/// </summary>
		private bool m_bUnitDrawingSerialize;
		private bool m_bHasHadPrimesLoaded = false;
		/// <summary>
		/// Set only through GetDrawingHashCodes or the property setter, and written to neither the
		/// XML nor the binary form.
		/// </summary>
		private short m_iFENMEROHashCodeID = 0;

		#region Constructors

		/// <summary>
		/// These defaults also serve as the reference values that GetSerialization compares
		/// against, so changing one changes which XML elements are omitted when
		/// SerializeEmptyFields is false; Windows is left null.
		/// </summary>
		public LineItemDrawing()
		{
			m_sName = String.Empty;
			m_iDrawingSection = 0;
			m_bPrimary = false;
			m_btSerializedDrawingPrimes = null;
			m_btSpecialUnitDrawing = null;
			m_bSpecialUnitDrawingSet = false;
			m_sUnitDrawingHashCode = String.Empty;
			m_iUnitDrawingHashCheckDigit = 0;
			m_bUnitDrawingSerialize = true;
			m_bHasHadPrimesLoaded = false;
			m_iFENMEROHashCodeID = 0;
		}

		/// <summary>
		/// Copies master field by field; a null or empty buffer on master leaves this one null, so
		/// an empty array in master becomes null in the copy.
		/// </summary>
		public LineItemDrawing(LineItemDrawing master)
		{
			m_sName = master.Name;
			m_iDrawingSection = master.DrawingSection;
			m_bPrimary = master.Primary;
			if ((master.SerializedDrawingPrimesNative != null) &&
				(master.SerializedDrawingPrimesNative.Length > 0))
				m_btSerializedDrawingPrimes = (byte[])master.SerializedDrawingPrimesNative.Clone();
			if ((master.SpecialUnitDrawingNative != null) &&
				(master.SpecialUnitDrawingNative.Length > 0))
				m_btSpecialUnitDrawing = (byte[])master.SpecialUnitDrawingNative.Clone();
			m_bSpecialUnitDrawingSet = master.SpecialUnitDrawingSet;
			m_sUnitDrawingHashCode = master.UnitDrawingHashCode;
			m_iUnitDrawingHashCheckDigit = master.UnitDrawingHashCheckDigit;
			m_bUnitDrawingSerialize = master.UnitDrawingSerialize;
			m_bHasHadPrimesLoaded = master.HasHadPrimesLoaded;
			this.Windows = master.Windows;
			
		}
		#endregion Constructors

		#region Serialization

		/// <summary>
		/// Same as the overload below with forExport false, so no empty dxf and bmp elements are
		/// added.
		/// </summary>
		public void GetSerialization(System.Xml.XmlWriter myXmlTextWriter, bool forHashing, bool SerializeEmptyFields, bool IncludeDrawings, AdditionalDrawingsUnitDrawingComparison ADUDC)
		{
			GetSerialization(myXmlTextWriter, forHashing, SerializeEmptyFields, IncludeDrawings, ADUDC, false);
		}
		
		/// <summary>
		/// Writes one LineItemDrawing element. With SerializeEmptyFields false, each simple field
		/// is written only when it differs from a new instance; for example, Name "" and
		/// DrawingSection 0 produce no Name or DrawingSection elements. A primary drawing stops
		/// after Primary, because everything from UnitDrawingHashCode on, including both buffers,
		/// is written only when Primary is false.
		/// </summary>
		public void GetSerialization(System.Xml.XmlWriter myXmlTextWriter, bool forHashing, bool SerializeEmptyFields, bool IncludeDrawings, AdditionalDrawingsUnitDrawingComparison ADUDC, bool forExport)
		{
			// A throwaway default instance supplies the comparison value for every "differs from
			// default" test below.
			LineItemDrawing liDrawingDefaults = new LineItemDrawing();
			myXmlTextWriter.WriteStartElement("LineItemDrawing");

			if(SerializeEmptyFields || m_sName != liDrawingDefaults.Name)
			{
				myXmlTextWriter.WriteStartElement("Name");
				myXmlTextWriter.WriteString(this.m_sName);
				myXmlTextWriter.WriteEndElement();
			}

			if(SerializeEmptyFields || m_iDrawingSection != liDrawingDefaults.DrawingSection)
			{
				myXmlTextWriter.WriteStartElement("DrawingSection");
				myXmlTextWriter.WriteString(this.m_iDrawingSection.ToString());
				myXmlTextWriter.WriteEndElement();
			}

			// Windows defaults to null, so it is tested with IsNullOrEmpty instead of against the
			// default instance.
			if (SerializeEmptyFields || !String.IsNullOrEmpty(Windows))
			{
				myXmlTextWriter.WriteStartElement("Windows");
				myXmlTextWriter.WriteString(this.Windows);
				myXmlTextWriter.WriteEndElement();
			}

			if(SerializeEmptyFields || m_bPrimary != liDrawingDefaults.Primary)
			{
				myXmlTextWriter.WriteStartElement("Primary");
				myXmlTextWriter.WriteString(this.m_bPrimary.ToString());
				myXmlTextWriter.WriteEndElement();
			}

            
			if(!this.m_bPrimary)
			{
				if(SerializeEmptyFields || m_sUnitDrawingHashCode != liDrawingDefaults.UnitDrawingHashCode)
				{
					myXmlTextWriter.WriteStartElement("UnitDrawingHashCode");
					myXmlTextWriter.WriteString(this.m_sUnitDrawingHashCode);
					myXmlTextWriter.WriteEndElement();
				}

				if(SerializeEmptyFields || m_iUnitDrawingHashCheckDigit != liDrawingDefaults.UnitDrawingHashCheckDigit)
				{
					myXmlTextWriter.WriteStartElement("UnitDrawingHashCheckDigit");
					myXmlTextWriter.WriteString(this.m_iUnitDrawingHashCheckDigit.ToString());
					myXmlTextWriter.WriteEndElement();
				}
				// The primes element is written when drawings are requested and either no
				// comparison object is given or its hash code and check digit pair differs from
				// this one. For example, if ADUDC holds ("A", 3), a drawing with ("A", 3) writes
				// nothing here, while ("A", 4) or ("B", 3) writes the element.
				if(IncludeDrawings && (ADUDC == null || (ADUDC != null && 
					(ADUDC.UnitDrawingHashCode != m_sUnitDrawingHashCode || 
					(ADUDC.UnitDrawingHashCode == m_sUnitDrawingHashCode && ADUDC.HashCodeCheckDigit != m_iUnitDrawingHashCheckDigit)))))
				{
					myXmlTextWriter.WriteStartElement("serializeddrawingprimesnative");
					// Both branches write the element; they differ only in whether the Base64 body
					// goes inside it.
					if(forHashing) 
					{
						//Only include the serializeddrawingprimesnative data in the hash
						//if the line item has no unit drawing hash code data (meaning the unit drawings were not stripped from the XML),
						//so that serialization and unserialization hash match
						if ((this.UnitDrawingHashCode == null || this.UnitDrawingHashCode.Length == 0)&& 
							UnitDrawingSerialize && this.SerializedDrawingPrimesNative != null && this.SerializedDrawingPrimesNative.Length>0) 
						{
							myXmlTextWriter.WriteBase64(SerializedDrawingPrimesNative, 0, SerializedDrawingPrimesNative.Length);
						}
					}
					else
					{
						//Let the UnitDrawingSerialize flag control the serialization of the unit drawings
						if(UnitDrawingSerialize && this.SerializedDrawingPrimesNative != null && this.SerializedDrawingPrimesNative.Length>0)  
						{
							myXmlTextWriter.WriteBase64(SerializedDrawingPrimesNative, 0, SerializedDrawingPrimesNative.Length);
						}
					}
					myXmlTextWriter.WriteEndElement();
					// The empty dxf and bmp elements follow the primes element, and only when that
					// element was written.
					if(forExport)
					{
						myXmlTextWriter.WriteStartElement("dxf");
						myXmlTextWriter.WriteEndElement();
						myXmlTextWriter.WriteStartElement("bmp");
						myXmlTextWriter.WriteEndElement();
					}
				}
				if(SerializeEmptyFields || (liDrawingDefaults.SpecialUnitDrawingSet != m_bSpecialUnitDrawingSet))
				{
					myXmlTextWriter.WriteStartElement("specialunitdrawingset");
					myXmlTextWriter.WriteString(this.m_bSpecialUnitDrawingSet.ToString());
					myXmlTextWriter.WriteEndElement();
				}
				// For a non-primary drawing this element is written regardless of
				// SerializeEmptyFields or IncludeDrawings, and it is empty when no bytes are held.
				myXmlTextWriter.WriteStartElement("specialunitdrawingnative");
		
				if(SpecialUnitDrawingNative!= null && SpecialUnitDrawingNative.Length>0) 
				{
					myXmlTextWriter.WriteBase64(SpecialUnitDrawingNative, 0, SpecialUnitDrawingNative.Length);
				}

				myXmlTextWriter.WriteEndElement();
			}
			
			
			myXmlTextWriter.WriteEndElement();
		}

		/// <summary>
		/// Fills fields from the child elements of rootNode. A missing element leaves the current
		/// value untouched, so loading into a non-default object merges instead of replacing.
		/// Int32.Parse and bool.Parse throw on malformed text; bool.Parse accepts the
		/// "True"/"False" that GetSerialization writes.
		/// </summary>
		public void LoadSerialization(System.Xml.XmlNode rootNode)
		{
			XmlNode myNode;
			byte[] btBytes = null;
			MemoryStream msOut;

			//Load Name
			myNode = rootNode.SelectSingleNode("Name");
			if(myNode != null)
				this.m_sName = myNode.InnerText;
			
			//Load DrawingSection
			myNode = rootNode.SelectSingleNode("DrawingSection");
			if(myNode != null)
				this.m_iDrawingSection = Int32.Parse(myNode.InnerText);
			
			//Load Windows
			myNode = rootNode.SelectSingleNode("Windows");
			if (myNode != null)
				Windows = myNode.InnerText;

			//Load Primary
			myNode = rootNode.SelectSingleNode("Primary");
			if(myNode != null)
				this.m_bPrimary = bool.Parse(myNode.InnerText);

			//Load UnitDrawingHashCode
			myNode = rootNode.SelectSingleNode("UnitDrawingHashCode");
			if(myNode != null)
				UnitDrawingHashCode = myNode.InnerText;

			//Load UnitDrawingHashCheckDigit
			myNode = rootNode.SelectSingleNode("UnitDrawingHashCheckDigit");
			if(myNode != null)
				this.m_iUnitDrawingHashCheckDigit = Int32.Parse(myNode.InnerText);

			//Load SpecialUnitDrawingSet
			myNode = rootNode.SelectSingleNode("specialunitdrawingset");
			if(myNode != null)
				SpecialUnitDrawingSet = bool.Parse(myNode.InnerText);

			//Load SerializedDrawingPrimes
			myNode = rootNode.SelectSingleNode("serializeddrawingprimes");
			if(myNode != null)
			{
				// Set as soon as the element exists, even when its text is empty and no bytes get
				// assigned.
				m_bHasHadPrimesLoaded = true;
				string s = myNode.InnerText;
				if (s.Length > 0)
				{
					// These bytes go through the Stream setter and so through Zip.ZipData;
					// GetSerialization in this class writes only the native element.
					btBytes = System.Convert.FromBase64String(s);
					msOut = new MemoryStream();
					msOut.Write(btBytes, 0, btBytes.Length);
					this.SerializedDrawingPrimes = msOut;
				}
			}
			//Load SerializedDrawingPrimesNative
			myNode = rootNode.SelectSingleNode("serializeddrawingprimesnative");
			if(myNode != null)
			{
				m_bHasHadPrimesLoaded = true;
				string s = myNode.InnerText;
				if (s.Length > 0)
				{
					SerializedDrawingPrimesNative = System.Convert.FromBase64String(s);
				}

			}

			//Load SpecialUnitDrawing
			myNode = rootNode.SelectSingleNode("specialunitdrawing");
			// Same two-element pattern as the primes: decoded bytes go through the Stream setter,
			// and the native element read next overrides them.
			if(myNode != null)
			{
				string s = myNode.InnerText;
				if (s.Length > 0)
				{
					btBytes = System.Convert.FromBase64String(s);
					msOut = new MemoryStream();
					msOut.Write(btBytes, 0, btBytes.Length);
					SpecialUnitDrawing = msOut;
				}
			}
			//Load SpecialUnitDrawingNative
			myNode = rootNode.SelectSingleNode("specialunitdrawingnative");
			if(myNode != null)
			{
				string s = myNode.InnerText;
				if (s.Length > 0)
				{
					SpecialUnitDrawingNative = System.Convert.FromBase64String(s);
				}
			}

		}
		#endregion

		#region Properties

		public short FENMEROHashCodeID
		{
			get{return m_iFENMEROHashCodeID;}
			set{m_iFENMEROHashCodeID = value;}
		}
		public bool HasHadPrimesLoaded
		{
			get{return m_bHasHadPrimesLoaded;}
			set{m_bHasHadPrimesLoaded = value;}
		}

		public string Name
		{
			get{return this.m_sName;}
			set{this.m_sName = value;}
		}

		public override string ToString()
		{
			return this.m_sName;
		}

		public int DrawingSection
		{
			get{return this.m_iDrawingSection;}
			set{this.m_iDrawingSection = value;}
		}

		public bool Primary
		{
			get{return this.m_bPrimary;}
			set{this.m_bPrimary = value;}
		}

		/// <summary>
		/// Auto property starting as null; the XML and binary writers both skip it when it is null
		/// or empty.
		/// </summary>
		public string Windows
		{
			get;
			set;
		}

		/// <summary>
		/// The getter returns a stream over the bytes recovered by Zip.UnZipDataByte, or an empty
		/// MemoryStream when nothing is stored, so it never returns null.
		/// </summary>
		public Stream SerializedDrawingPrimes
		{
			get
			{
				if((m_btSerializedDrawingPrimes!=null) && (m_btSerializedDrawingPrimes.Length>0)) 
					return BaseSerializationHelper.ReadFully(Zip.UnZipDataByte(m_btSerializedDrawingPrimes));
				else
					return new MemoryStream();
			}
			set
			{
				// A null or zero-length stream clears the buffer, which makes the Native property
				// return null.
				if (value == null || value.Length == 0)
				{
					m_btSerializedDrawingPrimes = null;
				}
				else
				{
					// Rewinding makes the whole stream get read. A MemoryStream just filled by
					// LoadSerialization, with its position at the end, still yields all its bytes.
					value.Position = 0;

					m_btSerializedDrawingPrimes = Zip.ZipData(BaseSerializationHelper.ReadFully(value));
				}
			}
		}

		/// <summary>
		/// Exposes the stored bytes without copying or Zip calls; the binary form, the copy paths
		/// and the XML Base64 body all use this form.
		/// </summary>
		public byte[] SerializedDrawingPrimesNative
		{
			get
			{
				return this.m_btSerializedDrawingPrimes;
			}
			set
			{
				this.m_btSerializedDrawingPrimes = value;
			}
		}

		public bool SpecialUnitDrawingSet
		{
			get{return m_bSpecialUnitDrawingSet;}
			set{this.m_bSpecialUnitDrawingSet = value;}
		}
		
		/// <summary>
		/// Same get and set rules as SerializedDrawingPrimes, applied to the special unit drawing
		/// buffer.
		/// </summary>
		public Stream SpecialUnitDrawing
		{
			get
			{
				if((this.m_btSpecialUnitDrawing!=null) && (this.m_btSpecialUnitDrawing.Length>0)) 
					return BaseSerializationHelper.ReadFully(Zip.UnZipDataByte(m_btSpecialUnitDrawing));
				else
					return new MemoryStream();
			}
			set
			{
				if (value == null || value.Length == 0)
				{
					m_btSpecialUnitDrawing = null;
				}
				else
				{
					value.Position = 0;

					m_btSpecialUnitDrawing = Zip.ZipData(BaseSerializationHelper.ReadFully(value));
				}
			}
		}

		public byte[] SpecialUnitDrawingNative
		{
			get{return this.m_btSpecialUnitDrawing;}
			set{this.m_btSpecialUnitDrawing = value;}
		}
		
		public bool UnitDrawingSerialize
		{
			get{return m_bUnitDrawingSerialize;}
			set{m_bUnitDrawingSerialize = value;}
		}

		public string UnitDrawingHashCode
		{
			get{return m_sUnitDrawingHashCode;}
			set{m_sUnitDrawingHashCode = value;}
		}
		
		public int UnitDrawingHashCheckDigit
		{
			get{return m_iUnitDrawingHashCheckDigit;}
			set{m_iUnitDrawingHashCheckDigit = value;}
		}
		

		#endregion

		#region Public Methods
		/// <summary>
		/// Populates the individual properties from a line item
		/// </summary>
		/// <param name="oLI"></param>
		public void FillFromLineItem(ZALDETIA.CommonLibrary.Quotation.clsLineItem oLI)
		{
			// A source without drawing bytes leaves this object's existing buffers in place. The
			// hash code, check digit and SpecialUnitDrawingSet are always overwritten, and name,
			// section and Primary are not touched.
			if ((oLI.SerializedDrawingPrimesNative != null) &&
				(oLI.SerializedDrawingPrimesNative.Length>0))
				m_btSerializedDrawingPrimes = (byte[])oLI.SerializedDrawingPrimesNative.Clone();
			this.m_iUnitDrawingHashCheckDigit = oLI.UnitDrawingHashCheckDigit;
			this.m_sUnitDrawingHashCode = oLI.UnitDrawingHashCode;
			if ((oLI.SpecialUnitDrawingNative != null) && 
				(oLI.SpecialUnitDrawingNative.Length>0))
				m_btSpecialUnitDrawing = (byte[])oLI.SpecialUnitDrawingNative.Clone();
			m_bSpecialUnitDrawingSet = oLI.SpecialUnitDrawingSet;

		}

		/// <summary>
		/// Populates the individual properties from a line item master
		/// </summary>
		/// <param name="oLIM"></param>
		public void FillFromLineItem(ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster oLIM)
		{
			// Same rules as the clsLineItem overload, applied to a line item master.
			if ((oLIM.SerializedDrawingPrimesNative != null) &&
				(oLIM.SerializedDrawingPrimesNative.Length>0))
				m_btSerializedDrawingPrimes = (byte[])oLIM.SerializedDrawingPrimesNative.Clone();
			this.m_iUnitDrawingHashCheckDigit = oLIM.UnitDrawingHashCheckDigit;
			this.m_sUnitDrawingHashCode = oLIM.UnitDrawingHashCode;
			if ((oLIM.SpecialUnitDrawingNative != null) && 
				(oLIM.SpecialUnitDrawingNative.Length>0))
				m_btSpecialUnitDrawing = (byte[])oLIM.SpecialUnitDrawingNative.Clone();
			m_bSpecialUnitDrawingSet = oLIM.SpecialUnitDrawingSet;
		}

		/// <summary>
		/// Numbers this drawing's hash code entry from the caller's counter and then advances it,
		/// so one ref variable passed over several drawings gives consecutive IDs. Starting at 5,
		/// the first drawing gets 5 and the next gets 6, and ID is 7 afterwards. The given ID is
		/// also kept in FENMEROHashCodeID.
		/// </summary>
		public FENMEROHashCode GetDrawingHashCodes(ref short ID)
		{
			FENMEROHashCode hashCode = new FENMEROHashCode();

			hashCode.ID = ID;
			hashCode.HashCode = this.UnitDrawingHashCode;
			hashCode.CheckDigit = this.UnitDrawingHashCheckDigit;
			this.FENMEROHashCodeID = ID;
			ID++;
			return hashCode;
		}
		#endregion

		#region WELLERIABinarySerialization implementation

		/// <summary>
		/// Reads in the exact order GetBinarySerialization writes: version, presence flags,
		/// DrawingSection, Name, the optional primes, special drawing and Windows values, check
		/// digit, hash code, and finally the four boolean flags. Optional values whose flag is
		/// clear keep their current values.
		/// </summary>
		protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
		{
			short version = reader.ReadOptimizedInt16();
			if(version != m_iBinarySerializeVersion)
				throw new Exception(SerializationReader.GetVersionMismatchMessage());

			FENMEROBitContainerCollection serializedFlags = this.CreateFENMEROBitContainerCollection();
			serializedFlags.LoadBinarySerialization(reader);

			this.DrawingSection = reader.ReadOptimizedInt32();

			this.Name = reader.ReadString();
			if (serializedFlags["SerializedDrawingPrimes"])
			{
				SerializedDrawingPrimesNative = reader.ReadByteArray();
				this.m_bHasHadPrimesLoaded = true;
			}
			if (serializedFlags["SpecialUnitDrawing"])
			{
				SpecialUnitDrawingNative = reader.ReadByteArray();
			}
			if (serializedFlags["Windows"])
				Windows = reader.ReadString();
			// The check digit was written with plain Write, not WriteOptimized, so it must be read
			// with ReadInt32.
			this.UnitDrawingHashCheckDigit = reader.ReadInt32();
			this.UnitDrawingHashCode = reader.ReadString();

			FENMEROBitContainerCollection binarySerializationFlags = new FENMEROBitContainerCollection();
			binarySerializationFlags.LoadBinarySerialization(reader);

			// This overwrites the HasHadPrimesLoaded value set while reading the primes, so the
			// stored flag decides its final state.
			this.ReadBinarySerializationBitFlags(binarySerializationFlags);

			// The reader is closed only for a top-level call; when a parent passes its reader
			// along, that parent keeps reading after this returns.
			if(!CalledFromParent)
					reader.Close();
		}

		protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
		{
			writer.WriteOptimized(LineItemDrawing.m_iBinarySerializeVersion);

			// The presence bits are written ahead of the data so the reader knows which optional
			// values follow. An empty array or an empty Windows string counts as absent and leaves
			// the reader's value unchanged.
			FENMEROBitContainerCollection serializedFlags = this.CreateFENMEROBitContainerCollection();
			serializedFlags["SerializedDrawingPrimes"] = (this.SerializedDrawingPrimesNative != null) && (this.SerializedDrawingPrimesNative.Length > 0);
			serializedFlags["SpecialUnitDrawing"] = (this.SpecialUnitDrawingNative != null) && (this.SpecialUnitDrawingNative.Length > 0);
			serializedFlags["Windows"] = !String.IsNullOrEmpty(Windows);
			serializedFlags.GetBinarySerialization(writer);

			writer.WriteOptimized(this.DrawingSection);

			writer.Write(this.Name);
			if (serializedFlags["SerializedDrawingPrimes"])
			{
				writer.Write(this.SerializedDrawingPrimesNative);
			}
			if (serializedFlags["SpecialUnitDrawing"])
			{
				writer.Write(this.SpecialUnitDrawingNative);
			}
			if (serializedFlags["Windows"])
				writer.Write(Windows);
			writer.Write(this.UnitDrawingHashCheckDigit);
			writer.Write(this.UnitDrawingHashCode);
			// These four flags must use the names that ReadBinarySerializationBitFlags indexes, or
			// reading throws.
			this.GetBinarySerializationBitFlags().GetBinarySerialization(writer);

			return SerializationWriter.ReturnData(writer, CalledFromParent);
		}
		#endregion

		#region Binary Serialization Helper Methods
		///<summary>Creates a FENMEROBitCollection with the uniquely serialized flag values set.</summary>
		private FENMEROBitContainerCollection CreateFENMEROBitContainerCollection()
		{
			// Write and read both build this collection from the same name list so the bits line
			// up; a name added here needs matching write and read steps in both methods.
			var serializedFlags = new FENMEROBitContainerCollection(
				new List<string>() { "SerializedDrawingPrimes", "SpecialUnitDrawing", "Windows" });

			return serializedFlags;
		}

		///<summary>Creates a FENMEROBitCollection with the "non-standard" values set (that don't end up in the byte[] serialization.</summary>
		private FENMEROBitContainerCollection GetBinarySerializationBitFlags()
		{
			FENMEROBitContainerCollection returnValue = new FENMEROBitContainerCollection();

			returnValue["HasHadPrimesLoaded"]		= this.HasHadPrimesLoaded;
			returnValue["Primary"]					= this.Primary;
			returnValue["SpecialUnitDrawingSet"]	= SpecialUnitDrawingSet;
			returnValue["UnitDrawingSerialize"]		= UnitDrawingSerialize;

			return returnValue;
		}

		///<summary>Sets all the "non-standard" (ie non byte serialized values) respective values based on the FENMEROBitCollection passed in</summary>
		///<remarks>Note that it assumes that every value is in the container, so if one of its value is missing, then it'll just
		///fail (ie if the container doesn't contain the value, it will throw an exception</remarks>
		private void ReadBinarySerializationBitFlags(FENMEROBitContainerCollection flags)
		{
			this.HasHadPrimesLoaded		= flags["HasHadPrimesLoaded"];
			this.Primary				= flags["Primary"];
			this.SpecialUnitDrawingSet	= flags["SpecialUnitDrawingSet"];
			this.UnitDrawingSerialize	= flags["UnitDrawingSerialize"];
		}
		#endregion
	}
}
