/*
 * Keeps a list of DLL version records and hands out filtered copies of it by brand, by DLL type or
 * by both. Each record carries a base name, a versioned file name, a type, a PK version and a
 * brand ID. It also lazily derives a numeric ID from the digits in its versioned file name. Beside
 * the list sits a lookup dictionary keyed on the lowercased base name and type number.
 * LoadHashTable rebuilds that dictionary after binary loading, after Clone, and after XML loading
 * only when asked; AddBrand merges another list's entries into it. Both XML and binary forms
 * round-trip every record field, and PKDLLTypesStatic turns a flags value into a list of types.
 */
using System;
using System.Collections.Generic;
using System.Collections;
using System.Xml;
using System.IO;
using System.Text;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Holds all the DLL versions for one brand.
    /// Used by Archive repository (the brand ID of 0 means Paradigm pieces)
    /// </summary>
    public class PKDLLInfoByVersionList : WELLERIABinarySerializationList<PKDLLInfoByVersion>
    {
        /// <summary>
        /// Reported to the base serializer through BinarySerializeVersion.
        /// </summary>
        private const int m_iBinarySerializeVersion = 1;

        #region Properties
        /// <summary>
        /// Keyed by lowercased BaseDLLName, a colon and the integer value of PKDLLType, so base
        /// name "Foo" with type value 3 gives "foo:3". Only LoadHashTable, AddBrand and the
        /// property setter change it, so records added or removed any other way are not reflected
        /// here.
        /// </summary>
        private Dictionary<string, PKDLLInfoByVersion> m_alPKDLLInfoByBaseNameAndType;
		#endregion 

		#region Constructor
        public PKDLLInfoByVersionList()
        {
            m_alPKDLLInfoByBaseNameAndType = new Dictionary<string, PKDLLInfoByVersion>();
		}
		#endregion 

        /// <summary>
        /// Moves every record of the given brand out of this list into a new list and returns it.
        /// This list's dictionary is left as it was, and the returned list's dictionary is not
        /// built.
        /// </summary>
        public PKDLLInfoByVersionList RemoveBrandSpecificPKDLLInfo(int brandID)
        {
            PKDLLInfoByVersionList list = new PKDLLInfoByVersionList();
            // Enumerates a snapshot copy, because removing from the list being enumerated would
            // make the enumerator throw.
            foreach (PKDLLInfoByVersion pkDLLByVer in new ArrayList(this))
            {
                if (pkDLLByVer.BrandID == brandID)
                {
                    list.Add(pkDLLByVer);
                    this.Remove(pkDLLByVer);
                }
            }
            return list;
        }

        /// <summary>
        /// Appends every record of the other list, then copies its dictionary entries one by one.
        /// Dictionary.Add throws ArgumentException when a key already exists here, that is when
        /// both lists hold the same base name and type, and by then the records have already been
        /// appended.
        /// </summary>
        public void AddBrand(PKDLLInfoByVersionList brandDLLInfo)
        {
            this.AddRange(brandDLLInfo);

            foreach (KeyValuePair<string, PKDLLInfoByVersion> pair in brandDLLInfo.m_alPKDLLInfoByBaseNameAndType)
            {
                m_alPKDLLInfoByBaseNameAndType.Add(pair.Key, pair.Value);
            }
        }

        /// <summary>
        /// Returns the records whose BrandID matches; the same record objects are shared with this
        /// list, not cloned, and the new list's dictionary is not built.
        /// </summary>
        public PKDLLInfoByVersionList GetBrandSpecificPKDLLInfo(int brandID)
        {
            PKDLLInfoByVersionList list = new PKDLLInfoByVersionList();
            foreach (PKDLLInfoByVersion pkDLLByVer in this)
            {
                if (pkDLLByVer.BrandID == brandID)
                {
                    list.Add(pkDLLByVer);
                }
            }
            return list;
        }

        /// <summary>
        /// Keeps records whose type is in the given list, so an empty list yields an empty result;
        /// a null list throws on Contains.
        /// </summary>
        public PKDLLInfoByVersionList GetSpecificDLLTypes(List<PKDLLTypes> types)
        {
            PKDLLInfoByVersionList list = new PKDLLInfoByVersionList();
            foreach (PKDLLInfoByVersion pkDLLByVer in this)
            {
                if (types.Contains(pkDLLByVer.PKDLLType))
                {
                    list.Add(pkDLLByVer);
                }
            }
            return list;
        }
        
        /// <summary>
        /// Same filter as the one-argument overload, but a record must also match the brand.
        /// </summary>
        public PKDLLInfoByVersionList GetSpecificDLLTypes(List<PKDLLTypes> types, int brandID)
        {
            PKDLLInfoByVersionList list = new PKDLLInfoByVersionList();
            foreach (PKDLLInfoByVersion pkDLLByVer in this)
            {
                if (pkDLLByVer.BrandID == brandID && types.Contains(pkDLLByVer.PKDLLType))
                {
                    list.Add(pkDLLByVer);
                }
            }
            return list;
        }

        /// <summary>
        /// Returns every record matching both one type and one brand; GetPKInfoByTypeAndID builds
        /// on it.
        /// </summary>
        public PKDLLInfoByVersionList GetSpecificDLLType(PKDLLTypes type, int brandID)
        {
            PKDLLInfoByVersionList list = new PKDLLInfoByVersionList();
            foreach (PKDLLInfoByVersion pkDLLByVer in this)
            {
                if (pkDLLByVer.BrandID == brandID && type == pkDLLByVer.PKDLLType)
                {
                    list.Add(pkDLLByVer);
                }
            }
            return list;
        }

        /// <summary>
        /// Filters by type and brand first, then returns the first record whose derived ID equals
        /// the given ID, or null when none does. Reading ID here may parse each candidate's file
        /// name the first time.
        /// </summary>
        public PKDLLInfoByVersion GetPKInfoByTypeAndID(PKDLLTypes type, int ID, int BrandID)
        {
            PKDLLInfoByVersion pkInfoByType = null;
            PKDLLInfoByVersionList filteredPKInfoList = GetSpecificDLLType(type, BrandID);
            foreach (PKDLLInfoByVersion pkInfo in filteredPKInfoList)
            {
                if (ID == pkInfo.ID)
                {
                    pkInfoByType = pkInfo;
                    break;
                }
            }
            return pkInfoByType;
        }

        /// <summary>
        /// The setter swaps in another dictionary instance, which later LoadHashTable calls clear
        /// and refill.
        /// </summary>
        public Dictionary<string, PKDLLInfoByVersion> PKDLLInfoByBaseNameAndType
		{
			get { return m_alPKDLLInfoByBaseNameAndType; }
			set { m_alPKDLLInfoByBaseNameAndType = value; }
		}

        /// <summary>
        /// Returns the distinct DLLPKVersion values in order of first appearance; List.Contains
        /// makes this scan grow quadratically with list size.
        /// </summary>
        public List<int> GetUsedPKVersions()
        {
            List<int> usedPKVersions = new List<int>();
            foreach (PKDLLInfoByVersion pkInfo in this)
            {
                if (!usedPKVersions.Contains(pkInfo.DLLPKVersion))
                    usedPKVersions.Add(pkInfo.DLLPKVersion);
            }
            return usedPKVersions;
        }

        #region Serialization
		#region Clone
		/// <summary>
		/// Deep copy: each record is cloned, then the dictionary is rebuilt over the clones so
		/// lookups point at the new objects, not the originals.
		/// </summary>
		public PKDLLInfoByVersionList Clone()
		{
            PKDLLInfoByVersionList clonedDLLList = new PKDLLInfoByVersionList();
            foreach (PKDLLInfoByVersion PKInfoByVersion in this)
            {
                clonedDLLList.Add(PKInfoByVersion.Clone());
			}

            clonedDLLList.LoadHashTable();
            return clonedDLLList;
		}
		#endregion 

		#region XML Serialization
        /// <summary>
        /// Writes a PKDLLInfoList root with one PKDLLInfo element per record, in list order,
        /// through each record's writer overload.
        /// </summary>
        public String GetSerialization()
        {
			StringBuilder md = new StringBuilder();
            XmlWriter textWriter = XmlWriter.Create(md, XmlSettingHelper.GetSettings());
			textWriter.WriteStartElement ( "PKDLLInfoList" );
            foreach (PKDLLInfoByVersion current in this)
            {
                current.GetSerialization(textWriter);
            }
			textWriter.WriteEndElement();
			// Flushing before reading the builder pushes any buffered output into it.
			textWriter.Flush();
			textWriter.Close();
			return md.ToString();
	    }

        /// <summary>
        /// Clears the list, then turns each child of the root element into a record. A non-element
        /// child such as an XML comment has no children of its own, so it still becomes a record
        /// with default fields.
        /// </summary>
        public void LoadSerialization(string sXML, bool loadHashTable)
        {
            this.Clear();
            var xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(sXML);
            foreach (XmlNode current in xmlDoc.DocumentElement.ChildNodes)
            {
                var pkInfo = new PKDLLInfoByVersion();
                pkInfo.LoadSerialization(current);
                Add(pkInfo);
            }
            // The dictionary is rebuilt only on request, so with false it keeps whatever it held
            // before the load.
            if (loadHashTable)
                this.LoadHashTable();
        }

        /// <summary>
        /// Never rebuilds the dictionary; use the two-argument overload with true when lookups are
        /// needed.
        /// </summary>
        public void LoadSerialization(string sXML)
        {
            this.Clear();
            this.LoadSerialization(sXML, false);
        }
		#endregion

		#region Binary Serialization
        protected override Int16 BinarySerializeVersion
		{
            get { return m_iBinarySerializeVersion; }
		}

        /// <summary>
        /// Names PKDLLInfoByVersion as the element type for the base list's binary handling.
        /// </summary>
        protected override Type ChildObjectType
        {
            get { return typeof(PKDLLInfoByVersion); }
        }

        /// <summary>
        /// Clears, lets the base class read the records, then rebuilds the dictionary so it matches
        /// what was loaded.
        /// </summary>
        protected override void  LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
		{
            Clear();
            base.LoadBinarySerialization(reader, CalledFromParent);
            LoadHashTable();
		}

        /// <summary>
        /// Rebuilds the dictionary from scratch. When two records share a base name and type, the
        /// first in list order keeps the key. A null BaseDLLName concatenates as empty, giving a
        /// key such as ":3".
        /// </summary>
        private void LoadHashTable()
        {
            m_alPKDLLInfoByBaseNameAndType.Clear();
            foreach (PKDLLInfoByVersion PKInfoByVersion in this)
            {
                string sDLLTypeAndBaseName = ( PKInfoByVersion.BaseDLLName + ":" + Convert.ToInt32( PKInfoByVersion.PKDLLType ).ToString()).ToLower();
                if (!m_alPKDLLInfoByBaseNameAndType.ContainsKey(sDLLTypeAndBaseName))
                {
                    m_alPKDLLInfoByBaseNameAndType.Add(sDLLTypeAndBaseName, PKInfoByVersion);
                }
            }
        }
		#endregion 
		#endregion
    }

    /// <summary>
    /// One DLL version record with XML and binary serialization. Its ID is derived from the
    /// versioned file name on first read and cached.
    /// </summary>
    public class PKDLLInfoByVersion : WELLERIABinarySerialization
    {
        private const int m_iBinarySerializeVersion = 1;

        #region Data Members
        private String m_sBaseDLLName;
        private String m_sVersionedDLLName;
        private PKDLLTypes m_ePKDLLType;
        private int m_iDLLPKVersion;
        private Int32 m_iBrandID;

        /// <summary>
        /// -1 marks "not computed yet" and is also what a failed parse returns, so a name without a
        /// usable number is re-parsed on every ID read.
        /// </summary>
        private Int32 m_iID = -1;
        #endregion		
		
		#region Properties
        public String BaseDLLName
        {
            get { return m_sBaseDLLName; }
            set { m_sBaseDLLName = value; }
        }

        public String VersionedDLLName
        {
            get { return m_sVersionedDLLName; }
            set { m_sVersionedDLLName = value; }
        }

        public PKDLLTypes PKDLLType
        {
            get { return m_ePKDLLType; }
            set { m_ePKDLLType = value; }
        }

        public int DLLPKVersion
        {
            get { return m_iDLLPKVersion; }
            set { m_iDLLPKVersion = value; }
        }

        public Int32 BrandID
        {
            get { return m_iBrandID; }
            set { m_iBrandID = value; }
        }

        /// <summary>
        /// The cached value is not reset when VersionedDLLName, DLLPKVersion or BrandID change
        /// later, so those must be set before ID is first read.
        /// </summary>
        public Int32 ID
        {
            get 
            { 
                if (m_iID == -1)
                {
                    m_iID = GetKeyFromFileName(this.VersionedDLLName, this.DLLPKVersion);
                }
                return m_iID; 
            }
        }
		#endregion 

        #region Clone
        /// <summary>
        /// Copies the five stored fields; the cached ID is not copied, so the clone recomputes it
        /// on first read.
        /// </summary>
        public PKDLLInfoByVersion Clone()
        {
            return new PKDLLInfoByVersion()
            {
                BaseDLLName = BaseDLLName,
                DLLPKVersion = DLLPKVersion,
                PKDLLType = PKDLLType,
                VersionedDLLName = VersionedDLLName,
                BrandID = BrandID
            };
        }
        #endregion 

        /// <summary>
        /// Collects the digits between a start index and the next '.', then parses them. With
        /// BrandID 3 and "ab.W12x.dll" the start is 3 and the end is 7, so "W12x" gives 12. With
        /// BrandID 0 and "W0042.dll" the span is 0 to 5, giving 42. No digits, or more digits than
        /// fit an Int32, make TryParse fail, so the result is -1.
        /// </summary>
        private Int32 GetKeyFromFileName(String fileName, int pkVersion)
        {
            var pkID = -1;
            var startingIndex = 0;
            if (BrandID > 0)
            {
                startingIndex = fileName.IndexOf('.') + 1; //None Paradigm versions have a brand prefix so the . is added to skip the prefix. 
            }
            // If no '.' follows the start, IndexOf returns -1 and the negative StringBuilder
            // capacity below throws ArgumentOutOfRangeException.
            var endingIndex = fileName.IndexOf('.', startingIndex); //No need to look past this point;
            var idString = new StringBuilder(endingIndex - startingIndex);
            for (var idIndex = startingIndex; idIndex < endingIndex; idIndex++)
            {
                var idCharAtIndex = fileName[idIndex];
                if (char.IsDigit(idCharAtIndex))
                    idString.Append(idCharAtIndex);
            }
            if (Int32.TryParse(idString.ToString(), out pkID))
                return pkID;
            return -1;
        }

        #region Serialization
        #region XML Serialization
		/// <summary>
		/// Writes PKDLLType as its integer value and writes BrandID only when it is above zero.
		/// Because a missing BrandID element leaves the field at 0 on load, a zero or negative
		/// brand reads back as 0.
		/// </summary>
		public void GetSerialization(XmlWriter myXmlTextWriter )
		{
			myXmlTextWriter.WriteStartElement ( "PKDLLInfo" );

				myXmlTextWriter.WriteStartElement ( "BaseDLLName" );
				myXmlTextWriter.WriteString ( BaseDLLName );
				myXmlTextWriter.WriteEndElement();
				
				myXmlTextWriter.WriteStartElement ( "VersionedDLLName" );
				myXmlTextWriter.WriteString ( VersionedDLLName );
				myXmlTextWriter.WriteEndElement();

				myXmlTextWriter.WriteStartElement ( "PKDLLType" );
				myXmlTextWriter.WriteString ( Convert.ToInt32( PKDLLType ).ToString() );
				myXmlTextWriter.WriteEndElement();

				myXmlTextWriter.WriteStartElement ( "DLLPKVersion" );
				myXmlTextWriter.WriteString ( DLLPKVersion.ToString() );
				myXmlTextWriter.WriteEndElement();

                if (BrandID > 0)
                {
                    myXmlTextWriter.WriteStartElement("BrandID");
                    myXmlTextWriter.WriteString(BrandID.ToString());
                    myXmlTextWriter.WriteEndElement();
                }
				
            myXmlTextWriter.WriteEndElement();
        
        }
        /// <summary>
        /// Standalone form: the PKDLLInfo element becomes the whole output string.
        /// </summary>
        public String GetSerialization()
        {
            StringBuilder md = new StringBuilder();
            XmlWriter myXmlTextWriter = XmlWriter.Create(md, XmlSettingHelper.GetSettings());
            GetSerialization(myXmlTextWriter);
            myXmlTextWriter.Flush();
            myXmlTextWriter.Close();
            return md.ToString();
        }

        public void LoadSerialization(String serialization)
        {
            XmlDocument xn = new XmlDocument();
            xn.LoadXml(serialization);
            XmlNode myInfo = xn.DocumentElement;
            this.LoadSerialization(myInfo);
        }

        /// <summary>
        /// Reads element children by name, ignoring unknown names and non-element nodes; an absent
        /// element leaves its field unchanged. PKDLLType and DLLPKVersion use Int32.Parse and throw
        /// FormatException on bad text, while a bad BrandID quietly becomes 0.
        /// </summary>
        public void LoadSerialization(XmlNode node)
        {
			foreach(XmlNode myNode in node.ChildNodes)
			{
                if (myNode.NodeType == XmlNodeType.Element)
				{
					string sElement = myNode.InnerText;
					switch (myNode.Name)
					{
                        case "BaseDLLName":
                            BaseDLLName = sElement;
							break;
                        case "VersionedDLLName":
							VersionedDLLName = sElement;
							break;
						case "PKDLLType":
                            PKDLLType = (PKDLLTypes)Int32.Parse(sElement);
							break;
						case "DLLPKVersion":
                            DLLPKVersion = Int32.Parse(sElement);
							break;
                        case "BrandID":
                            Int32.TryParse(sElement, out m_iBrandID);
                            break;
					}
				}
			}
		}
        #endregion

        #region Binary Serialization

        /// <summary>
        /// The field order here must match LoadBinarySerialization exactly: version, BaseDLLName,
        /// DLLPKVersion, type as an integer, VersionedDLLName, BrandID.
        /// </summary>
        protected override Byte[] GetBinarySerialization( SerializationWriter writer, bool CalledFromParent )
		{
			//Serialize the version
			writer.WriteOptimized((short)m_iBinarySerializeVersion);

			//Serialize the object data
            writer.Write(BaseDLLName);
            writer.WriteOptimized(DLLPKVersion);
            writer.WriteOptimized(Convert.ToInt32(PKDLLType));
            writer.Write(VersionedDLLName);
            writer.WriteOptimized(BrandID);
			return SerializationWriter.ReturnData(writer, CalledFromParent);

		}

		/// <summary>
		/// Load the serialized data into the PKDLLInfoByVersion object.
		/// </summary>
        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
		{
			//Load the Version
			if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

			//Load the other data and return
            BaseDLLName = reader.ReadString();
            DLLPKVersion = reader.ReadOptimizedInt32();
			PKDLLType = (PKDLLTypes)reader.ReadOptimizedInt32();
            VersionedDLLName = reader.ReadString();
            BrandID = reader.ReadOptimizedInt32();

            // The reader is closed only when CalledFromParent is false; otherwise it stays open
            // for the caller.
            if (!CalledFromParent)
            {
                reader.Close();
            }
		}
		#endregion  // Binary Serialization
		#endregion // Serialization

    }

    public static class PKDLLTypesStatic
    {
        /// <summary>
        /// Checks thirteen flags in a fixed order and appends the matching type for each one that
        /// is set and not already in the list. It never clears the list and ignores other bits. For
        /// Window|Common with the list already holding [Common], the result is [Common, Window]. A
        /// null list throws.
        /// </summary>
        public static void ConvertFlagsToList(PKDLLTypesFlags PKDLLTypesFlags, List<PKDLLTypes> OutputList)
        {
            if ((PKDLLTypesFlags & CommonLibrary.PKDLLTypesFlags.Window) == CommonLibrary.PKDLLTypesFlags.Window && !OutputList.Contains(PKDLLTypes.Window))
                OutputList.Add(PKDLLTypes.Window);
            if ((PKDLLTypesFlags & CommonLibrary.PKDLLTypesFlags.Windowset) == CommonLibrary.PKDLLTypesFlags.Windowset && !OutputList.Contains(PKDLLTypes.Windowset))
                OutputList.Add(PKDLLTypes.Windowset);
            if ((PKDLLTypesFlags & CommonLibrary.PKDLLTypesFlags.Common) == CommonLibrary.PKDLLTypesFlags.Common && !OutputList.Contains(PKDLLTypes.Common))
                OutputList.Add(PKDLLTypes.Common);
            if ((PKDLLTypesFlags & CommonLibrary.PKDLLTypesFlags.GrilleApp) == CommonLibrary.PKDLLTypesFlags.GrilleApp && !OutputList.Contains(PKDLLTypes.GrilleApp))
                OutputList.Add(PKDLLTypes.GrilleApp);
            if ((PKDLLTypesFlags & CommonLibrary.PKDLLTypesFlags.GrillePattern) == CommonLibrary.PKDLLTypesFlags.GrillePattern && !OutputList.Contains(PKDLLTypes.GrillePattern))
                OutputList.Add(PKDLLTypes.GrillePattern);
            if ((PKDLLTypesFlags & CommonLibrary.PKDLLTypesFlags.Library) == CommonLibrary.PKDLLTypesFlags.Library && !OutputList.Contains(PKDLLTypes.Library))
                OutputList.Add(PKDLLTypes.Library);
            if ((PKDLLTypesFlags & CommonLibrary.PKDLLTypesFlags.Parametric) == CommonLibrary.PKDLLTypesFlags.Parametric && !OutputList.Contains(PKDLLTypes.Parametric))
                OutputList.Add(PKDLLTypes.Parametric);
            if ((PKDLLTypesFlags & CommonLibrary.PKDLLTypesFlags.WindowGroup) == CommonLibrary.PKDLLTypesFlags.WindowGroup && !OutputList.Contains(PKDLLTypes.WindowGroup))
                OutputList.Add(PKDLLTypes.WindowGroup);
            if ((PKDLLTypesFlags & CommonLibrary.PKDLLTypesFlags.Wrap) == CommonLibrary.PKDLLTypesFlags.Wrap && !OutputList.Contains(PKDLLTypes.Wrap))
                OutputList.Add(PKDLLTypes.Wrap);
            if ((PKDLLTypesFlags & CommonLibrary.PKDLLTypesFlags.PKLibrary) == CommonLibrary.PKDLLTypesFlags.PKLibrary && !OutputList.Contains(PKDLLTypes.PKLibrary))
                OutputList.Add(PKDLLTypes.PKLibrary);
            if ((PKDLLTypesFlags & CommonLibrary.PKDLLTypesFlags.GrilleEngine) == CommonLibrary.PKDLLTypesFlags.GrilleEngine && !OutputList.Contains(PKDLLTypes.GrilleEngine))
                OutputList.Add(PKDLLTypes.GrilleEngine);
            if ((PKDLLTypesFlags & CommonLibrary.PKDLLTypesFlags.WorkStation) == CommonLibrary.PKDLLTypesFlags.WorkStation && !OutputList.Contains(PKDLLTypes.WorkStation))
                OutputList.Add(PKDLLTypes.WorkStation);
            if ((PKDLLTypesFlags & CommonLibrary.PKDLLTypesFlags.Database) == CommonLibrary.PKDLLTypesFlags.Database && !OutputList.Contains(PKDLLTypes.Database))
                OutputList.Add(PKDLLTypes.Database);

        }
    }
}
