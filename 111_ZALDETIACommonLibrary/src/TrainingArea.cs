using System;
using System.IO;
using System.Collections.Generic;
using System.Data.Common;
using System.Data.SqlClient;
using System.Text;
using System.Xml;
using WeltaRia.WebCommon;
using System.Globalization;

namespace ZALDETIA.CommonLibrary
{
   //----------------------------------------------------------------------------
   //*** TRAINING AREA
   //----------------------------------------------------------------------------
   public class TrainingArea: WELLERIABinarySerialization, IComparable<TrainingArea>
   {
      // ***** Properties ***********************************************************************

      #region Properties

      public int AreaID { get; set; }

      public int CustomAreaID { get; set; }

      public string Name { get; set; }

      public string Code { get; set; }

      public int? SortOrder { get; set; }

      public TrainingStatus Status { get; set; }

      public TrainingGroupList Groups { get; set; }

      #endregion

      // ***** Methods **************************************************************************

      #region Data Methods

      /// <summary>
      /// Determines if the Training Area has associated data that is required to be displayed.
      /// </summary>
      /// <returns>If data is available; otherwise, false.</returns>
      public bool HasDataForDisplay()
      {
         // A training area is included in the results only if it is a parent or a child has data to display.
         
         // If the area is inactive; we know either it contains NOTHING to display or something has gone wrong.  In that
         // case we suppress the area.
         if (this.Status != TrainingStatus.Inactive && this.Groups != null && this.Groups.HasDataForDisplay())
            return true;
         else
            return false;
      }


      /// <summary>
      /// Determines if the Training Area has more than just an ID.
      /// </summary>
      /// <returns>If data properties have values; otherwise, false.</returns>
      public bool HasData()
      {
         // A training area is included only if we have data that can be stored/manipulated.  Otherwise, 
         // there's no reason to hold it.

         if (!String.IsNullOrEmpty(this.Name))
            return true;
         else if (!String.IsNullOrEmpty(this.Code))
            return true;
         else if (this.Status != TrainingStatus.None)
            return true;
         else if (this.SortOrder.HasValue)
            return true;

         // An object holding only IDs, with no name, code, status or sort order, reports no data;
         // Groups are not considered.
         return false;
      }


      /// <summary>
      /// Loads values from database into member variables.
      /// </summary>
      /// <param name="DbReader">Database reader containing result set from database procedure.</param>
      public void SetStandardData(DbDataReader DbReader)
      {
         // A null reader is ignored so callers need not check; columns with DBNull keep their
         // current values.
         if (DbReader == null)
            return;

         // Get basic tables.
         if (DbReader["AreaID"] != DBNull.Value)
            this.AreaID = Convert.ToInt32(DbReader["AreaID"]);

         if (DbReader["Name"] != DBNull.Value)
            this.Name = Convert.ToString(DbReader["Name"]);

         if (DbReader["Code"] != DBNull.Value)
            this.Code = Convert.ToString(DbReader["Code"]);

         if (DbReader["SortOrder"] != DBNull.Value)
            this.SortOrder = Convert.ToInt32(DbReader["SortOrder"]);

         if (DbReader["Status"] != DBNull.Value)
            this.Status = (TrainingStatus)Convert.ToInt32(DbReader["Status"]);

      }

      /// <summary>
      /// For Customized data. The Customization TrainingArea instance has member variables.
      /// Setting values for a custom instance indicates we are setting override values.
      /// </summary>
      public TrainingArea Customization { get; set; }

      /// <summary>
      /// If no custom data we get inherited data.
      /// </summary>
      public string CustomName
      {
         get
         {
            // An empty custom name counts as no override, so an override can never blank out the
            // inherited name.
            return this.Customization != null && !String.IsNullOrEmpty(this.Customization.Name) ? this.Customization.Name : this.Name;
         }
         set
         {
            // Setting a value equal to the inherited one clears the override instead of storing a
            // duplicate; setting a different value creates the Customization object on demand.
            if (value != this.Name)
            {
               if (this.Customization == null)
                  this.InitializeCustomization();

               this.Customization.Name = value;
            }
            else if (this.Customization != null)
               this.Customization.Name = null;
         }
      }

      /// <summary>
      /// If no custom data we get inherited data.
      /// </summary>
      public string CustomCode
      {
         get
         {
            return this.Customization != null && !String.IsNullOrEmpty(this.Customization.Code) ? this.Customization.Code : this.Code;
         }
         set
         {
            if (value != this.Code)
            {
               if (this.Customization == null)
                  this.InitializeCustomization();

               this.Customization.Code = value;
            }
            else if (this.Customization != null)
               this.Customization.Code = null;
         }
      }

      /// <summary>
      /// If no custom data we get inherited data.
      /// </summary>
      public int? CustomSortOrder
      {
         get
         {
            // Overrides are chosen per field: a custom sort order with an inherited name is
            // allowed.
            return this.Customization != null && this.Customization.SortOrder.HasValue ? this.Customization.SortOrder : this.SortOrder;
         }
         set
         {
            if (value != this.SortOrder)
            {
               if (this.Customization == null)
                  this.InitializeCustomization();

               this.Customization.SortOrder = value;
            }
            else if (this.Customization != null)
               this.Customization.SortOrder = null;
         }
      }

      /// <summary>
      /// If no custom data we get inherited data.
      /// </summary>
      public TrainingStatus CustomStatus
      {
         get
         {
            // None marks "no override" for status, so status None itself can never be forced
            // through a customization.
            return this.Customization != null && this.Customization.Status != TrainingStatus.None ? this.Customization.Status : this.Status;
         }
         set
         {
            // Assigning the inherited status resets the override to None rather than storing it
            // again.
            if (value != this.Status)
            {
               if (this.Customization == null)
                  this.InitializeCustomization();

               this.Customization.Status = value;
            }
            else if (this.Customization != null)
               this.Customization.Status = TrainingStatus.None;
         }
      }

      /// <summary>
      /// A positive ID attaches or updates the override object; zero or negative discards the whole
      /// Customization and every override it held.
      /// </summary>
      public void UpdateCustomID(int CustomID)
      {
         this.CustomAreaID = CustomID;

         if (CustomID > 0)
         {
            if (this.Customization == null)
               this.InitializeCustomization();

            this.Customization.CustomAreaID = CustomID;
         }

         else
            this.Customization = null;
      }

      /// <summary>
      /// Initializes a custom (override data) object.
      /// </summary>
      private void InitializeCustomization()
      {
         this.Customization = new TrainingArea();
         // The override copy carries the same IDs so it can be saved against the same area; its
         // Groups stay null.
         this.Customization.AreaID = this.AreaID;
         this.Customization.CustomAreaID = this.CustomAreaID;
      }

      /// <summary>
      /// Loads values from database into the Customization member variable.
      /// </summary>
      /// <param name="DbReader">Database reader containing result set from database procedure.</param>
      public void SetCustomData(DbDataReader DbReader)
      {
         if (DbReader == null)
            return;

         if (this.Customization == null)
            this.InitializeCustomization();
         
         // IDs are recopied even when Customization already existed, keeping it in step if AreaID
         // or CustomAreaID changed after it was created.
         this.Customization.AreaID = this.AreaID;
         this.Customization.CustomAreaID = this.CustomAreaID;

         // Get basic tables.
         if (DbReader["CustomName"] != DBNull.Value)
            this.Customization.Name = Convert.ToString(DbReader["CustomName"]);
         if (DbReader["CustomCode"] != DBNull.Value)
            this.Customization.Code = Convert.ToString(DbReader["CustomCode"]);
         if (DbReader["CustomStatus"] != DBNull.Value)
            this.Customization.Status = (TrainingStatus)Convert.ToInt32(DbReader["CustomStatus"]);
         if (DbReader["CustomSortOrder"] != DBNull.Value)
            this.Customization.SortOrder = Convert.ToInt32(DbReader["CustomSortOrder"]);
      }

      #endregion



      #region Sort Methods

      public int CompareTo(TrainingArea Other)
      {
         // A null sort order is treated as 0, so unordered items sort among items with order 0,
         // then by name. Example: orders null, 2, -1 sort as -1, null, 2.
         int iComp = ((int)(this.CustomSortOrder??0)).CompareTo((int)(Other.CustomSortOrder??0));

         // Ties fall back to a culture-sensitive string comparison of the effective (overridden)
         // names; a null name counts as an empty string and sorts first.
         if (iComp == 0)
            iComp = (this.CustomName ?? String.Empty).CompareTo(Other.CustomName ?? String.Empty);
      
         return iComp;
      }

      #endregion


      #region XML Serialization

      // Serializes this object's data and stores it in an XmlWriter
      // Using your own XmlTextWriter allows you to add structure semantic to how you want the data formatted
      // Then use your own classes to parse the XML
      public string GetSerialization()
      {
         // Set up XMLTextWriter IO
         StringBuilder sb = new StringBuilder();
         XmlWriterSettings settings = new XmlWriterSettings();
         
         settings.Indent = true;
         settings.OmitXmlDeclaration = true;
         XmlWriter myXmlTextWriter = XmlWriter.Create(sb, settings);

         GetSerialization(myXmlTextWriter);

         // Flush and close the stream
         myXmlTextWriter.Flush();
         myXmlTextWriter.Close();

         return sb.ToString();
      }


      public void GetSerialization(XmlWriter myXmlTextWriter)
      {
         myXmlTextWriter.WriteStartElement("TrainingArea");

         // Zero or negative IDs are not written, so they read back as whatever the target object
         // already holds (0 for a new object).
         if (this.AreaID > 0)
         {
            myXmlTextWriter.WriteStartElement("AreaID");
            myXmlTextWriter.WriteString(this.AreaID.ToString());
            myXmlTextWriter.WriteEndElement();
         }

         if (this.CustomAreaID > 0)
         {
            myXmlTextWriter.WriteStartElement("CustomAreaID");
            myXmlTextWriter.WriteString(this.CustomAreaID.ToString());
            myXmlTextWriter.WriteEndElement();
         }

         if (!String.IsNullOrEmpty(this.Name))
         {
            myXmlTextWriter.WriteStartElement("Name");
            myXmlTextWriter.WriteString(this.Name);
            myXmlTextWriter.WriteEndElement();
         }

         if (!String.IsNullOrEmpty(this.Code))
         {
            myXmlTextWriter.WriteStartElement("Code");
            myXmlTextWriter.WriteString(this.Code);
            myXmlTextWriter.WriteEndElement();
         }

         if (this.SortOrder.HasValue)
         {
            myXmlTextWriter.WriteStartElement("SortOrder");
            myXmlTextWriter.WriteString(this.SortOrder.ToString());
            myXmlTextWriter.WriteEndElement();
         }

         // Status is written as its integer value; None is omitted so it reads back as the
         // default.
         if (this.Status != TrainingStatus.None)
         {
            myXmlTextWriter.WriteStartElement("Status");
            myXmlTextWriter.WriteString(((int)this.Status).ToString());
            myXmlTextWriter.WriteEndElement();
         }

         if (this.Groups != null && this.Groups.Count > 0)
            this.Groups.GetSerialization(myXmlTextWriter);

         // The override object is written inside this element after Groups, which is where
         // LoadSerialization looks for the nested TrainingArea.
         if (this.Customization != null)
            this.Customization.GetSerialization(myXmlTextWriter);

         // End TrainingArea tag
         myXmlTextWriter.WriteEndElement();

      }



      // Loads data from serialized XML
      public void LoadSerialization(string serialization)
      {
         XmlDocument doc = new XmlDocument();
         doc.LoadXml(serialization);

         this.LoadSerialization(doc.DocumentElement);
      }


      public void LoadSerialization(XmlNode Root)
      {
         // Convert.ToInt32 calls below use the current culture; this CultureInfo is not passed to
         // them.
         CultureInfo oLoadSerCI = CultureInfo.InvariantCulture;
         XmlNode n;
         
         // Each element is optional because GetSerialization omits zero IDs, empty strings, null
         // SortOrder and a None status; an absent element leaves the current value untouched.
         n = Root.SelectSingleNode("AreaID");
         if (n != null)
            this.AreaID = Convert.ToInt32(n.InnerText);

         n = Root.SelectSingleNode("CustomAreaID");
         if (n != null)
            this.CustomAreaID = Convert.ToInt32(n.InnerText);

         n = Root.SelectSingleNode("Name");
         if (n != null)
            this.Name = n.InnerText;

         n = Root.SelectSingleNode("Code");
         if (n != null)
            this.Code = n.InnerText;

         n = Root.SelectSingleNode("SortOrder");
         if (n != null)
            this.SortOrder = Convert.ToInt32(n.InnerText);

         n = Root.SelectSingleNode("Status");
         if (n != null)
            this.Status = (TrainingStatus)Convert.ToInt32(n.InnerText);

         // Groups is replaced here rather than merged, unlike the binary load which reuses an
         // existing list.
         n = Root.SelectSingleNode("TrainingGroupList");
         if (n != null)
         {
            this.Groups = new TrainingGroupList();
            this.Groups.LoadSerialization(n);
         }

         // The override object is stored as a nested TrainingArea element directly under this one;
         // SelectSingleNode takes only the first, so one level of customization is read.
         n = Root.SelectSingleNode("TrainingArea");
         if (n != null)
         {
            this.Customization = new TrainingArea();
            this.Customization.LoadSerialization(n);
         }
      }
      #endregion

      #region Binary Serialization


      private const Int16 m_iBinarySerializeVersion = 1;

      /// <summary>
      /// The byte order written here (version, bit container, six fields, then Groups, then
      /// Customization) must match LoadBinarySerialization exactly; reordering or adding a field
      /// without changing the version makes older data read into the wrong members.
      /// </summary>
      protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
      {
         writer.WriteOptimized(m_iBinarySerializeVersion);

         // Create bit container to determine what child objects will be sent
         FENMEROBitContainerCollection bits = this.CreateTrainingAreaBits();
         // An empty Groups list is treated the same as null, so after a round trip an area with
         // zero groups comes back with Groups still null if it was not already set.
         bits["Groups"] = this.Groups != null && this.Groups.Count > 0;
         bits["Customization"] = this.Customization != null;

         // Write the container
         bits.GetBinarySerialization(writer);

         // Write the data
         writer.WriteOptimized(this.AreaID);
         writer.WriteOptimized(this.CustomAreaID);
         writer.Write(this.Name);
         writer.Write(this.Code);
         writer.WriteNullable(this.SortOrder);         
         writer.WriteOptimized((int)this.Status);

         // Write the child objects (if they exist)
         if (bits["Groups"])
            this.Groups.GetBinarySerialization(writer);

         // The Customization is written with its own version and bit container, recursively, and
         // its own Groups/Customization bits are normally false.
         if (bits["Customization"])
            this.Customization.GetBinarySerialization(writer);

         return SerializationWriter.ReturnData(writer, CalledFromParent);
      }


      // Need to create a place we can store a bit container
      private FENMEROBitContainerCollection CreateTrainingAreaBits()
      {
         return new FENMEROBitContainerCollection(new List<string> 
         {
            "Groups",
            "Customization"
         });
      }



      protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
      {
         Int16 iVersion = reader.ReadOptimizedInt16();

         // Any version other than 1 is rejected outright rather than read partially, so bumping
         // m_iBinarySerializeVersion makes all previously stored binary data unreadable by this
         // class.
         if (iVersion != m_iBinarySerializeVersion)
            throw new Exception(SerializationReader.GetVersionMismatchMessage());

         // Create container and load data
         FENMEROBitContainerCollection bits = this.CreateTrainingAreaBits();
         bits.LoadBinarySerialization(reader);

         // Load all data regardless of if it exists or not
         this.AreaID = reader.ReadOptimizedInt32();
         this.CustomAreaID = reader.ReadOptimizedInt32();
         this.Name = reader.ReadString();
         this.Code = reader.ReadString();
         this.SortOrder = reader.ReadNullableInt32();
         this.Status = (TrainingStatus)reader.ReadOptimizedInt32();

         // Now check bit container to determine child objects by seeing what to create
         // and what to load
         if (bits["Groups"])
         {
            if (this.Groups == null)
               this.Groups = new TrainingGroupList();
            
            this.Groups.LoadBinarySerialization(reader);
         }

         if (bits["Customization"])
         {
            // A fresh Customization replaces any existing one, whereas Groups above is reused if
            // already set, so loading into a populated object appends to its groups but discards
            // its old overrides.
            this.Customization = new TrainingArea();
            this.Customization.LoadBinarySerialization(reader);
         }

         // Only the outermost call closes the reader; nested children pass CalledFromParent so the
         // shared stream stays open for the parent's remaining fields.
         if (!CalledFromParent)
            reader.Close();
      }






      #endregion
   }


   //----------------------------------------------------------------------------
   //*** TRAINING GROUP LIST
   //----------------------------------------------------------------------------
   /// <summary>
   /// Represents a collection of training groups.
   /// </summary>
   public class TrainingGroupList : WELLERIABinarySerializationList<TrainingGroup>
   {
      #region Data Methods

      /// <summary>
      /// Determines if the collection of Training Groups has associated data to display.
      /// </summary>
      /// <returns>If data is available; otherwise, false.</returns>
      public bool HasDataForDisplay()
      {
         // Returns true on the first group with something to show; an empty list shows nothing,
         // which hides the parent area.
         if (this.Count > 0)
            foreach (TrainingGroup oGrp in this)
            {
               if (oGrp.HasDataForDisplay())
                  return true;
            }

         return false;
      }

      #endregion

      #region XML Serialization

      // Serializes this collection's data and stores it in an XmlWriter
      // Using your own XmlTextWriter allows you to add structure semantic to how you want the data formatted
      // Then use your own classes to parse the XML
      public string GetSerialization()
      {
         // Set up XMLTextWriter IO
         StringBuilder sb = new StringBuilder();
         XmlWriterSettings settings = new XmlWriterSettings();

         settings.Indent = true;
         settings.OmitXmlDeclaration = true;
         XmlWriter myXmlTextWriter = XmlWriter.Create(sb, settings);

         GetSerialization(myXmlTextWriter);

         // Flush and close the stream
         myXmlTextWriter.Flush();
         myXmlTextWriter.Close();

         return sb.ToString();
      }


      public void GetSerialization(XmlWriter myXmlTextWriter)
      {
         myXmlTextWriter.WriteStartElement("TrainingGroupList");
         
         foreach (TrainingGroup oGrp in this)
            oGrp.GetSerialization(myXmlTextWriter);

         // End root tag
         myXmlTextWriter.WriteEndElement();

      }

      public void LoadSerialization(String sXML)
      {
         // A null or empty string leaves the list unchanged instead of throwing from LoadXml.
         if (String.IsNullOrEmpty(sXML)) return;

         XmlDocument doc = new XmlDocument();
         doc.LoadXml(sXML);
         XmlNode Root = doc.DocumentElement;

         this.LoadSerialization(Root);
      }



      // Loads data from serialized XML
      public void LoadSerialization(XmlNode Node)
      {
         if (Node == null) return;

         // Every child node becomes a group, including whitespace or comment nodes if present;
         // items are appended to existing entries, not replacing them.
         foreach (XmlNode n in Node.ChildNodes)
         {
            TrainingGroup oGrp = new TrainingGroup();
            oGrp.LoadSerialization(n);
            this.Add(oGrp);
         }
      }
      #endregion



      #region Binary Serialization

      /// <summary>
      /// The base list class uses this version and ChildObjectType to write and read its elements;
      /// changing either breaks existing binary data.
      /// </summary>
      protected override short BinarySerializeVersion
      {
         get { return m_iBinarySerializeVersion; }
      }

      protected override Type ChildObjectType
      {
         get { return typeof (TrainingGroup); }
      }

      private const Int16 m_iBinarySerializeVersion = 1;
      #endregion

   }

   //----------------------------------------------------------------------------
   //*** TRAINING GROUP
   //----------------------------------------------------------------------------
   public class TrainingGroup: WELLERIABinarySerialization, IComparable<TrainingGroup>
   {
      // ***** Properties ***********************************************************************

      #region Properties

      public int GroupID { get; set; }

      public int CustomGroupID { get; set; }

      public string Name { get; set; }

      public int? SortOrder { get; set; }

      public TrainingStatus Status { get; set; }

      public TrainingLinkList Links { get; set; }

      #endregion

      // ***** Methods **************************************************************************

      #region Data Methods

      /// <summary>
      /// Determines if the Training Group has associated data that is required to be displayed.
      /// </summary>
      /// <returns>If data to display available; otherwise, false.</returns>
      public bool HasDataForDisplay()
      {
         // A training group is included in the results only if it is a parent or a child has data to display.

         // If the group is inactive; we know either it contains NOTHING to display or something has gone wrong.  In that
         // case we suppress the group.
         if (this.Status != TrainingStatus.Inactive && this.Links != null && this.Links.HasDataForDisplay())
            return true;
         else
            return false;
      }


      /// <summary>
      /// Determines if the Training Group has more than just an ID.
      /// </summary>
      /// <returns>If data properties have values; otherwise, false.</returns>
      public bool HasData()
      {
         // A training group is included only if we have data that can be stored/manipulated.  Otherwise, 
         // there's no reason to hold it.

         if (!String.IsNullOrEmpty(this.Name))
            return true;
         else if (this.Status != TrainingStatus.None)
            return true;
         else if (this.SortOrder.HasValue)
            return true;

         return false;
      }


      /// <summary>
      /// Loads values from database into member variables.
      /// </summary>
      /// <param name="DbReader">Database reader containing result set from database procedure.</param>
      public void SetStandardData(DbDataReader DbReader)
      {
         if (DbReader == null)
            return;

         // Get basic tables.
         if (DbReader["GroupID"] != DBNull.Value)
            this.GroupID = Convert.ToInt32(DbReader["GroupID"]);

         if (DbReader["Name"] != DBNull.Value)
            this.Name = Convert.ToString(DbReader["Name"]);

         if (DbReader["SortOrder"] != DBNull.Value)
            this.SortOrder = Convert.ToInt32(DbReader["SortOrder"]);

         if (DbReader["Status"] != DBNull.Value)
            this.Status = (TrainingStatus)Convert.ToInt32(DbReader["Status"]);

      }

      /// <summary>
      /// For Customized data. The Customization TrainingGroup instance has member variables.
      /// Setting values for a custom instance indicates we are setting override values.
      /// </summary>
      public TrainingGroup Customization { get; set; }

      /// <summary>
      /// If no custom data we get inherited data.
      /// </summary>
      public string CustomName
      {
         get
         {
            // As with areas, an empty custom name falls back to the inherited name.
            return this.Customization != null && !String.IsNullOrEmpty(this.Customization.Name) ? this.Customization.Name: this.Name;
         }
         set
         {
            // Equal values clear the override; different values create the Customization on
            // demand.
            if (value != this.Name)
            {
               if (this.Customization == null)
                  this.InitializeCustomization();

               this.Customization.Name = value;
            }
            else if (this.Customization != null)
               this.Customization.Name = null;
         }
      }

      /// <summary>
      /// If no custom data we get inherited data.
      /// </summary>
      public int? CustomSortOrder
      {
         get
         {
            return this.Customization != null && this.Customization.SortOrder.HasValue ? this.Customization.SortOrder : this.SortOrder;
         }
         set
         {
            if (value != this.SortOrder)
            {
               if (this.Customization == null)
                  this.InitializeCustomization();

               this.Customization.SortOrder = value;
            }
            else if (this.Customization != null)
               this.Customization.SortOrder = null;
         }
      }

      /// <summary>
      /// If no custom data we get inherited data.
      /// </summary>
      public TrainingStatus CustomStatus
      {
         get
         {
            // None means "not overridden" here too.
            return this.Customization != null && this.Customization.Status != TrainingStatus.None ? this.Customization.Status : this.Status;
         }
         set
         {
            if (value != this.Status)
            {
               if (this.Customization == null)
                  this.InitializeCustomization();

               this.Customization.Status = value;
            }
            else if (this.Customization != null)
               this.Customization.Status = TrainingStatus.None;
         }
      }

      public void UpdateCustomID(int CustomID)
      {
         this.CustomGroupID = CustomID;

         // Zero or negative drops the whole override object.
         if (CustomID > 0)
         {
            if (this.Customization == null)
               this.InitializeCustomization();

            this.Customization.CustomGroupID = CustomID;
         }

         else
            this.Customization = null;
      }

      /// <summary>
      /// Initializes a custom (override data) object.
      /// </summary>
      private void InitializeCustomization()
      {
         this.Customization = new TrainingGroup();
         this.Customization.GroupID = this.GroupID;
         this.Customization.CustomGroupID = this.CustomGroupID;
      }


      /// <summary>
      /// Loads values from database into the Customization member variable.
      /// </summary>
      /// <param name="DbReader">Database reader containing result set from database procedure.</param>
      public void SetCustomData(DbDataReader DbReader)
      {
         if (DbReader == null)
            return;

         if (this.Customization == null)
            this.InitializeCustomization();

         // IDs are refreshed even on an existing override; DBNull columns below keep earlier
         // values.
         this.Customization.GroupID = this.GroupID;
         this.Customization.CustomGroupID = this.CustomGroupID;

         // Get basic tables.
         if (DbReader["CustomName"] != DBNull.Value)
            this.Customization.Name = Convert.ToString(DbReader["CustomName"]);
         if (DbReader["CustomStatus"] != DBNull.Value)
            this.Customization.Status = (TrainingStatus)Convert.ToInt32(DbReader["CustomStatus"]);
         if (DbReader["CustomSortOrder"] != DBNull.Value)
            this.Customization.SortOrder = Convert.ToInt32(DbReader["CustomSortOrder"]);
      }

      #endregion


      #region Sort Methods

      public int CompareTo(TrainingGroup Other)
      {
         // Null sort order counts as 0, then effective name decides; null names sort as empty
         // strings.
         int iComp = ((int)(this.CustomSortOrder??0)).CompareTo((int)(Other.CustomSortOrder??0));

         if (iComp == 0)
            iComp = (this.CustomName ?? String.Empty).CompareTo(Other.CustomName?? String.Empty);

         return iComp;
      }
      #endregion

      #region XML Serialization

      // Serializes this object's data and stores it in an XmlWriter
      // Using your own XmlTextWriter allows you to add structure semantic to how you want the data formatted
      // Then use your own classes to parse the XML
      public string GetSerialization()
      {
         // Set up XMLTextWriter IO
         StringBuilder sb = new StringBuilder();
         XmlWriterSettings settings = new XmlWriterSettings();

         settings.Indent = true;
         settings.OmitXmlDeclaration = true;
         XmlWriter myXmlTextWriter = XmlWriter.Create(sb, settings);

         GetSerialization(myXmlTextWriter);

         // Flush and close the stream
         myXmlTextWriter.Flush();
         myXmlTextWriter.Close();

         return sb.ToString();
      }


      public void GetSerialization(XmlWriter myXmlTextWriter)
      {
         myXmlTextWriter.WriteStartElement("TrainingGroup");

         if (this.GroupID > 0)
         {
            myXmlTextWriter.WriteStartElement("GroupID");
            myXmlTextWriter.WriteString(this.GroupID.ToString());
            myXmlTextWriter.WriteEndElement();
         }

         if (this.CustomGroupID > 0)
         {
            myXmlTextWriter.WriteStartElement("CustomGroupID");
            myXmlTextWriter.WriteString(this.CustomGroupID.ToString());
            myXmlTextWriter.WriteEndElement();
         }

         if (!String.IsNullOrEmpty(this.Name))
         {
            myXmlTextWriter.WriteStartElement("Name");
            myXmlTextWriter.WriteString(this.Name);
            myXmlTextWriter.WriteEndElement();
         }


         if (this.SortOrder.HasValue)
         {
            myXmlTextWriter.WriteStartElement("SortOrder");
            myXmlTextWriter.WriteString(this.SortOrder.ToString());
            myXmlTextWriter.WriteEndElement();
         }

         if (this.Status != TrainingStatus.None)
         {
            myXmlTextWriter.WriteStartElement("Status");
            myXmlTextWriter.WriteString(((int)this.Status).ToString());
            myXmlTextWriter.WriteEndElement();
         }

         if (this.Links != null && this.Links.Count > 0)
            this.Links.GetSerialization(myXmlTextWriter);

         if (this.Customization != null)
            this.Customization.GetSerialization(myXmlTextWriter);

         // End TrainingGroup tag
         myXmlTextWriter.WriteEndElement();

      }



      // Loads data from serialized XML
      public void LoadSerialization(string serialization)
      {
         XmlDocument doc = new XmlDocument();
         doc.LoadXml(serialization);

         this.LoadSerialization(doc.DocumentElement);
      }


      public void LoadSerialization(XmlNode Root)
      {
         CultureInfo oLoadSerCI = CultureInfo.InvariantCulture;
         XmlNode n;
         
         n = Root.SelectSingleNode("GroupID");
         if (n != null)
            this.GroupID = Convert.ToInt32(n.InnerText);

         n = Root.SelectSingleNode("CustomGroupID");
         if (n != null)
            this.CustomGroupID = Convert.ToInt32(n.InnerText);

         n = Root.SelectSingleNode("Name");
         if (n != null)
            this.Name = n.InnerText;

         n = Root.SelectSingleNode("SortOrder");
         if (n != null)
            this.SortOrder = Convert.ToInt32(n.InnerText);

         n = Root.SelectSingleNode("Status");
         if (n != null)
            this.Status = (TrainingStatus)Convert.ToInt32(n.InnerText);

         n = Root.SelectSingleNode("TrainingLinkList");
         if (n != null)
         {
            this.Links = new TrainingLinkList();
            this.Links.LoadSerialization(n);
         }

         // The override is a nested TrainingGroup element; only the first is read.
         n = Root.SelectSingleNode("TrainingGroup");
         if (n != null)
         {
            this.Customization = new TrainingGroup();
            this.Customization.LoadSerialization(n);
         }
      }
      #endregion

      #region Binary Serialization


      private const Int16 m_iBinarySerializeVersion = 1;

      /// <summary>
      /// Field order must match LoadBinarySerialization exactly; groups have no Code, so the layout
      /// differs from TrainingArea.
      /// </summary>
      protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
      {
         writer.WriteOptimized(m_iBinarySerializeVersion);

         // Create bit container to determine what child objects will be sent
         FENMEROBitContainerCollection bits = this.CreateTrainingGroupBits();
         // Empty Links is not written, so it reads back as null on a fresh object.
         bits["Links"] = this.Links != null && this.Links.Count > 0;
         bits["Customization"] = this.Customization != null;

         // Write the container
         bits.GetBinarySerialization(writer);

         // Write the data
         writer.WriteOptimized(this.GroupID);
         writer.WriteOptimized(this.CustomGroupID);
         writer.Write(this.Name);
         writer.WriteNullable(this.SortOrder);         
         writer.WriteOptimized((int)this.Status);

         // Write the child objects (if they exist)
         if (bits["Links"])
            this.Links.GetBinarySerialization(writer);

         if (bits["Customization"])
            this.Customization.GetBinarySerialization(writer);

         return SerializationWriter.ReturnData(writer, CalledFromParent);

      }


      // Need to create a place we can store a bit container
      private FENMEROBitContainerCollection CreateTrainingGroupBits()
      {
         return new FENMEROBitContainerCollection(new List<string> 
         {
            "Links",
            "Customization"
         });
      }



      protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
      {
         Int16 iVersion = reader.ReadOptimizedInt16();

         // Only version 1 is accepted; anything else throws.
         if (iVersion != m_iBinarySerializeVersion)
            throw new Exception(SerializationReader.GetVersionMismatchMessage());

         // Create container and load data
         FENMEROBitContainerCollection bits = this.CreateTrainingGroupBits();
         bits.LoadBinarySerialization(reader);

         // Load all data regardless of if it exists or not
         this.GroupID = reader.ReadOptimizedInt32();
         this.CustomGroupID = reader.ReadOptimizedInt32();
         this.Name = reader.ReadString();
         this.SortOrder = reader.ReadNullableInt32();
         this.Status = (TrainingStatus)reader.ReadOptimizedInt32();

         // Now check bit container to determine child objects by seeing what to create
         // and what to load
         if (bits["Links"])
         {
            if (this.Links == null)
               this.Links = new TrainingLinkList();
            
            this.Links.LoadBinarySerialization(reader);
         }

         if (bits["Customization"])
         {
            // A new override replaces any existing one, while Links is reused and appended to.
            this.Customization = new TrainingGroup();
            this.Customization.LoadBinarySerialization(reader);
         }

         // Only the top-level reader closes the stream.
         if (!CalledFromParent)
            reader.Close();
      }






      #endregion








   }




   //----------------------------------------------------------------------------
   //*** TRAINING LINK LIST
   //----------------------------------------------------------------------------
   /// <summary>
   /// Represents a collection of training links.
   /// </summary>
   public class TrainingLinkList: WELLERIABinarySerializationList<TrainingLink>
   {
      #region Data Methods

      /// <summary>
      /// Determines if the collection of Training Links has associated data to display.
      /// </summary>
      /// <returns>If data is available; otherwise, false.</returns>
      public bool HasDataForDisplay()
      {
         // One displayable link is enough; an empty list hides the parent group.
         if (this.Count > 0)
            foreach (TrainingLink oLink in this)
            {
               if (oLink.HasDataForDisplay())
                  return true;
            }

         return false;
      }

      #endregion

      #region XML Serialization

      // Serializes this collection's data and stores it in an XmlWriter
      // Using your own XmlTextWriter allows you to add structure semantic to how you want the data formatted
      // Then use your own classes to parse the XML
      public string GetSerialization()
      {
         // Set up XMLTextWriter IO
         StringBuilder sb = new StringBuilder();
         XmlWriterSettings settings = new XmlWriterSettings();

         settings.Indent = true;
         settings.OmitXmlDeclaration = true;
         XmlWriter myXmlTextWriter = XmlWriter.Create(sb, settings);

         GetSerialization(myXmlTextWriter);

         // Flush and close the stream
         myXmlTextWriter.Flush();
         myXmlTextWriter.Close();

         return sb.ToString();
      }


      public void GetSerialization(XmlWriter myXmlTextWriter)
      {
         myXmlTextWriter.WriteStartElement("TrainingLinkList");
         
         foreach (TrainingLink oLink in this)
            oLink.GetSerialization(myXmlTextWriter);

         // End root tag
         myXmlTextWriter.WriteEndElement();

      }

      public void LoadSerialization(String sXML)
      {
         if (String.IsNullOrEmpty(sXML)) return;

         XmlDocument doc = new XmlDocument();
         doc.LoadXml(sXML);
         XmlNode Root = doc.DocumentElement;

         this.LoadSerialization(Root);
      }



      // Loads data from serialized XML
      public void LoadSerialization(XmlNode Node)
      {
         if (Node == null) return;

         // Every child node becomes a link and is appended to current entries.
         foreach (XmlNode n in Node.ChildNodes)
         {
            TrainingLink oLink = new TrainingLink();
            oLink.LoadSerialization(n);
            this.Add(oLink);
         }
      }
      #endregion



      #region Binary Serialization

      protected override short BinarySerializeVersion
      {
         get { return m_iBinarySerializeVersion; }
      }

      protected override Type ChildObjectType
      {
         get { return typeof (TrainingLink); }
      }

      private const Int16 m_iBinarySerializeVersion = 1;
      #endregion

   }



}
