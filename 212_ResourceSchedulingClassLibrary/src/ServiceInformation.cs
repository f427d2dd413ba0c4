using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text;
using System.Xml;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary;
using WeltaRia.WebCommon;

namespace ResourceSchedulingClassLibrary
{
  /// <summary>
  /// Enum of possible appointment types.
  /// </summary>
  public enum AppointmentType
  {
    AdHoc,
    Install,
    Service,
    Renovation,
    Return,
    HeldItems,
    SiteMeasurement,
    Project,
  }

  /// <summary>
  /// Enum of possible appointment statuses.
  /// </summary>
  public enum AppointmentStatus
  {
    Scheduled,
    Completed,
    Cancelled,
    Confirmed,
    // Named by 152's helpers (ZALDETIA.HelperClasses).
    Active = 4
  }

  /// <summary>
  /// Column names used to read service data from query results.
  /// </summary>
  public static class SharedConstants
  {
    public const string RUSH_COLUMN = "RushTiny";
    public const string QUOTE_NUMBER_COLUMN = "QuoteNumber";
    public const string QUOTE_NUMBER_DISPLAY_COLUMN = "QuoteNumberDisplay";
    public const string QUOTE_STATUS_COLUMN = "QuoteStatus";
    public const string QUOTE_MANUFACTURING_STATUS_COLUMN = "ManufacturingStatus";
    public const string QUOTE_WEIGHT_COLUMN = "Weight";
    public const string DATE_REQUESTED_COLUMN = "DateRequested";
    public const string APPOINTMENT_TYPE_COLUMN = "ServiceType";
    public const string CLIENT_NAME_COLUMN = "ClientName";
    public const string CLIENT_INTEGRATION_ID_COLUMN = "ClientIntegrationID";
    public const string APPOINTMENT_DATE_COLUMN = "AppointmentDate";
    public const string MAX_CREW_COLUMN = "MaxCrew";
    public const string MAX_SKILL_COLUMN = "MaxSkill";
    public const string TOUCH_TIME_COLUMN = "TouchTime";
    public const string HELD_ITEMS_COLUMN = "UnscheduledHeldItems";
    public const string SCHEDULED_TIME_COLUMN = "ScheduledTime";
    public const string COMPLETED_TIME_COLUMN = "CompletedTime";
    public const string SHIP_DATE_COLUMN = "ShipDate";
    public const string HAS_PURCHASED_PARTS_COLUMN = "HasPurchasedParts";
    public const string SHIPPING_ZONE_COLUMN = "ShippingZone";
    public const string SHIPPING_BRANCH_COLUMN = "ShippingBranch";
    public const string SHIPPING_NAME_COLUMN = "ShippingName";
    public const string SHIPPING_ADDRESS1_COLUMN = "ShippingAddress1";
    public const string SHIPPING_CITY_COLUMN = "ShippingCity";
    public const string CONTACT_NAME_COLUMN = "ShippingName1";
    public const string CONTACT_PHONE_COLUMN = "ShippingPhone";
    public const string CONTACT_FAX_COLUMN = "ShippingFax";
    public const string CONTACT_CUSTOM3_COLUMN = "ShippingCustom3";
    public const string USERNAME_COLUMN = "UserName";
    public const string QUOTE_NOTE_1_COLUMN = "QuoteNote1";
    public const string QUOTE_NOTE_2_COLUMN = "QuoteNote2";
    public const string QUOTE_NOTE_3_COLUMN = "QuoteNote3";
    public const string QUOTE_NOTE_4_COLUMN = "QuoteNote4";
    public const string QUOTE_NOTE_5_COLUMN = "QuoteNote5";
    public const string QUOTE_NOTE_6_COLUMN = "QuoteNote6";
    public const string TIME_REMAINING_COLUMN = "TimeRemaining";
    public const string COMPLETED_TOUCH_TIME_COLUMN = "CompletedTouchTime";
  }

  /// <summary>
  /// Represents additional lookup information about a service for the Service Scheduler form.
  /// </summary>
  public class ServiceInformation : WELLERIABinarySerialization
  {
    private const short m_iBinarySerializeVersion = 1;
    
    /// <summary>
    /// Constructor which takes all required parameters for this object. Additionally, some parameters may be NULL.
    /// </summary>
    /// <param name="Quote">Quote containing this service.</param>
    /// <param name="ServiceType">Service type.</param>
    /// <param name="ClientName">Name of the service client.</param>
    /// <param name="ClientID">Integration ID of the service client.</param>
    /// <param name="MaxSkill">The maximum skill level of all line items in the service.</param>
    /// <param name="MaxCrew">The maximum crew of all line items in the service.</param>
    /// <param name="TouchTime">The sum of all the touch times for line items in the service.</param>
    /// <param name="ScheduledTime">The amount of time needed to complete this service based on its type.</param>
    /// <param name="CompletedTime">The amount of time taken to complete this service.</param>
    /// <param name="ShipDate">The ship date to the client location.</param>
    public ServiceInformation(QuoteInformation Quote,
      Nullable<AppointmentType> ServiceType,
      string ClientName,
      string ClientID,
      int MaxSkill,
      int MaxCrew,
      int TouchTime,
      int ScheduledTime,
      int CompletedTime,
      Nullable<DateTime> ShipDate)
    {
      this.Quote = Quote;
      this.ServiceType = ServiceType;
      this.MaxSkill = MaxSkill;
      this.MaxCrew = MaxCrew;
      this.TouchTime = TouchTime;
      this.ScheduledTime = ScheduledTime;
      this.CompletedTime = CompletedTime;
      this.ClientName = ClientName;
      this.ClientID = ClientID;
      this.ShipDate = ShipDate;
      // -1 marks an object with no workflow task ID; the summary of QuoteWFTaskID says it is used
      // only by Ad Hoc and Held Item services.
      this.QuoteWFTaskID = -1;
      this.CompletedTouchTime = 0;
    }

    //default constructor
    public ServiceInformation()
      : this(new QuoteInformation(), null, null, null, 0, 0, 0, 0, 0, null)
    {
    }

    #region Properties

    public string ClientID { get; set; }

    /// <summary>
    /// Gets or sets the client's name.
    /// </summary>
    public string ClientName { get; set; }

    /// <summary>
    /// Gets or sets the time (in minutes) taken to complete this service.
    /// </summary>
    public int CompletedTime { get; set; }

    /// <summary>
    /// Gets or sets the maximum crew for this service.
    /// </summary>
    public int MaxCrew { get; set; }

    /// <summary>
    /// Gets or sets the maximum skill for this service.
    /// </summary>
    public int MaxSkill { get; set; }

    /// <summary>
    /// Gets or sets the <see cref="QuoteInformation"/> for this service.
    /// </summary>
    public QuoteInformation Quote { get; set; }

    /// <summary>
    /// Gets or sets the time (in minutes) scheduled to complete this service.
    /// </summary>
    public int ScheduledTime { get; set; }

    /// <summary>
    /// Gets or sets the <see cref="AppointmentType"/> of this service.
    /// </summary>
    public Nullable<AppointmentType> ServiceType { get; set; }

    /// <summary>
    /// Gets or sets the ship date for this service.
    /// </summary>
    public Nullable<DateTime> ShipDate { get; set; }

    /// <summary>
    /// Gets or sets the minutes required to touch every item in this service.
    /// </summary>
    public int TouchTime { get; set; }

    /// <summary>
    /// Only used for Ad Hoc and Held Item services.  Contains the Quote WF Task ID.
    /// </summary>
    public int QuoteWFTaskID { get; set; }

    /// <summary>
    /// The touch time completed for this service.
    /// </summary>
    public int CompletedTouchTime { get; set; }
    #endregion

    #region Public Methods

    /// <summary>
    /// Returns a long description of the service information without notes.
    /// </summary>
    public string GetLongDescription()
    {
      // Passing null configurations makes AddNotesToDescription skip every note.
      return GetLongDescription(null, ResourceSchedulingAppointmentNoteFields.None, ResourceSchedulingAppointmentNoteFields.None);
    }

    /// <summary>
    /// Returns a long description of the service information.
    /// </summary>
    /// <param name="NoteConfigs">
    /// Defines the names and display properties of the the various notes attached to quotes and line items in the database.
    /// </param>
    /// <param name="QuoteNoteFields">Notes from the quote level to include in the description.</param>
    /// <param name="LineNoteFields">Notes from the line item level to include in the description.</param>
    public string GetLongDescription(IReadOnlyList<QuoteNoteConfiguration> NoteConfigs, ResourceSchedulingAppointmentNoteFields QuoteNoteFields, ResourceSchedulingAppointmentNoteFields LineNoteFields)
    {
      StringBuilder sbOut = new StringBuilder();
      sbOut.AppendLine(GetShortDescription() + Environment.NewLine);
      
      AddNotesToDescription(sbOut, NoteConfigs, QuoteNoteFields, Quote.QuoteNotes, true);

      sbOut.AppendLine("Service Line Descriptions:");
      // A line item ID that repeats in Quote.LineItems is written only once, and line items
      // without a ServiceType are left out.
      List<Guid> lEvaluatedItems = new List<Guid>();
      foreach (LineItemInformation li in Quote.LineItems)
      {
        if (li.ServiceType.HasValue)
        {
          Guid uidLineItemID = li.LineItemID;
          if (lEvaluatedItems.IndexOf(uidLineItemID) == -1)
          {
            lEvaluatedItems.Add(uidLineItemID);
            sbOut.AppendLine(li.LineItemNumber + ":  " + li.Description + Environment.NewLine);
            AddNotesToDescription(sbOut, NoteConfigs, LineNoteFields, li.LineNotes, false);
          }
        }
      }

      return sbOut.ToString();
    }

    private void AddNotesToDescription(StringBuilder DescriptionBuilder, IReadOnlyList<QuoteNoteConfiguration> NoteConfigs, ResourceSchedulingAppointmentNoteFields NoteFields, string NotesXml, bool IsQuoteLevelNote)
    {
      // An empty notes string or an empty configuration list skips the parsing; otherwise NotesXml
      // has to be valid XML or LoadXml throws.
      if (NoteConfigs != null && NoteConfigs.Count > 0 && !string.IsNullOrEmpty(NotesXml))
      {
        bool isAnyNotePresent = false;
        XmlDocument xmlNotesDoc = new XmlDocument();
        xmlNotesDoc.LoadXml(NotesXml);

        foreach (ResourceSchedulingAppointmentNoteFields currentField in Enum.GetValues(typeof(ResourceSchedulingAppointmentNoteFields)))
        {
          if (currentField != ResourceSchedulingAppointmentNoteFields.None && (NoteFields & currentField) == currentField)
          {
            // The flag value minus one is used as the index into NoteConfigs, so a flag value of 4
            // reads NoteConfigs[3]; NoteConfigs has to hold enough entries for every flag that is
            // requested.
            int configIndex = (int)currentField - 1;
            if ((IsQuoteLevelNote && NoteConfigs[configIndex].VisibleAtQuoteLevel) ||
                (!IsQuoteLevelNote && NoteConfigs[configIndex].VisibleAtLineItemLevel))
            {
              // The element is looked up under notes by the lower-cased enum member name, so
              // renaming a member changes which XML element is read.
              XmlNode xmlNode = xmlNotesDoc.SelectSingleNode("notes/" + currentField.ToString().ToLower());
              string noteContents = xmlNode != null ? xmlNode.InnerText : string.Empty;
              if (!string.IsNullOrEmpty(noteContents))
              {
                DescriptionBuilder.AppendLine(NoteConfigs[configIndex].Name + ":  " + noteContents);
                isAnyNotePresent = true;
              }
            }
          }
        }

        if (isAnyNotePresent)
          DescriptionBuilder.AppendLine();
      }
    }

    /// <summary>
    /// Returns a short description of the service information.
    /// </summary>
    public string GetShortDescription()
    {
      StringBuilder sb = new StringBuilder();

      // HeldItems gets a spaced display name; every other type prints its enum member name, and a
      // null ServiceType prints nothing.
      if (ServiceType == AppointmentType.HeldItems)
        sb.Append("Held Items");
      else if (ServiceType.HasValue)
        sb.Append(Enum.GetName(typeof(AppointmentType), ServiceType.Value));

      sb.Append(" For Quote: ");
      sb.Append(Quote.QuoteNumber);

      return sb.ToString();
    }

    public override string ToString()
    {
      return GetShortDescription();
    }

    #region Serialization

    /// <summary>
    /// Gets the XML serialization of this class.
    /// </summary>
    /// <returns>The serialization as a <see cref="string"/>.</returns>
    public string GetSerialization()
    {
      StringBuilder sb = new StringBuilder();
      XmlWriter xwOut = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

      xwOut.WriteStartElement("ServiceInformation");

      xwOut.WriteStartElement("ClientID");
      // A null ClientID or ClientName writes an empty element, and loading it back gives an empty
      // string, not null.
      xwOut.WriteString(ClientID);
      xwOut.WriteEndElement();

      xwOut.WriteStartElement("ClientName");
      xwOut.WriteString(ClientName);
      xwOut.WriteEndElement();

      xwOut.WriteStartElement("CompletedTime");
      xwOut.WriteString(CompletedTime.ToString());
      xwOut.WriteEndElement();

      xwOut.WriteStartElement("MaxCrew");
      xwOut.WriteString(MaxCrew.ToString());
      xwOut.WriteEndElement();

      xwOut.WriteStartElement("MaxSkill");
      xwOut.WriteString(MaxSkill.ToString());
      xwOut.WriteEndElement();

      // The quote's XML is inserted raw, and the loader looks for a QuoteInformation child
      // element, so Quote has to serialize under that root name; a null Quote throws here.
      xwOut.WriteRaw(Quote.GetSerialization());

      xwOut.WriteStartElement("ScheduledTime");
      xwOut.WriteString(ScheduledTime.ToString());
      xwOut.WriteEndElement();

      xwOut.WriteStartElement("ServiceType");
      // A null ServiceType is written as 0, so it loads back as AdHoc.
      xwOut.WriteString(Convert.ToInt32(ServiceType).ToString());
      xwOut.WriteEndElement();

      xwOut.WriteStartElement("ShipDate");
      // DateTime.MinValue stands for no ship date, and the loader turns it back into null.
      xwOut.WriteString(ShipDate.GetValueOrDefault(DateTime.MinValue).ToString(CultureInfo.InvariantCulture));
      xwOut.WriteEndElement();

      xwOut.WriteStartElement("TouchTime");
      xwOut.WriteString(TouchTime.ToString());
      xwOut.WriteEndElement();

      xwOut.WriteStartElement("QuoteWFTaskID");
      xwOut.WriteString(QuoteWFTaskID.ToString());
      xwOut.WriteEndElement();

      xwOut.WriteStartElement("CompletedTouchTime");
      xwOut.WriteString(CompletedTouchTime.ToString());
      xwOut.WriteEndElement();

      xwOut.WriteEndElement();

      xwOut.Flush();
      xwOut.Close();
      return sb.ToString();
    }

    /// <summary>
    /// Loads an XML string serialization.
    /// </summary>
    /// <param name="serialization">The <see cref="string"/> serialization to load.</param>
    public void LoadSerialization(string serialization)
    {
      XmlDocument xd = new XmlDocument();
      xd.LoadXml(serialization);
      LoadSerialization(xd.DocumentElement);
    }

    /// <summary>
    /// Loads an XML node serialization.
    /// </summary>
    /// <param name="node">The <see cref="XmlNode"/> serialization to load.</param>
    public void LoadSerialization(XmlNode node)
    {
      XmlNode clientIDNode = node.SelectSingleNode("ClientID");
      if (clientIDNode != null)
      {
        ClientID = clientIDNode.InnerText;
      }

      XmlNode clientNameNode = node.SelectSingleNode("ClientName");
      if (clientNameNode != null)
      {
        this.ClientName = clientNameNode.InnerText;
      }

      XmlNode completedTimeNode = node.SelectSingleNode("CompletedTime");
      if (completedTimeNode != null)
      {
        this.CompletedTime = Convert.ToInt32(completedTimeNode.InnerText);
      }

      XmlNode maxCrewNode = node.SelectSingleNode("MaxCrew");
      if (maxCrewNode != null)
      {
        this.MaxCrew = Convert.ToInt32(maxCrewNode.InnerText);
      }

      XmlNode maxSkillNode = node.SelectSingleNode("MaxSkill");
      if (maxSkillNode != null)
      {
        MaxSkill = Convert.ToInt32(maxSkillNode.InnerText);
      }

      XmlNode quoteNode = node.SelectSingleNode("QuoteInformation");
      if (quoteNode != null)
      {
        QuoteInformation qi = new QuoteInformation();
        qi.LoadSerialization(quoteNode);
        this.Quote = qi;
      }

      XmlNode scheduledTimeNode = node.SelectSingleNode("ScheduledTime");
      if (scheduledTimeNode != null)
      {
        ScheduledTime = Convert.ToInt32(scheduledTimeNode.InnerText);
      }

      XmlNode serviceTypeNode = node.SelectSingleNode("ServiceType");
      if (serviceTypeNode != null)
      {
        ServiceType = (AppointmentType)Convert.ToInt32(serviceTypeNode.InnerText);
      }

      XmlNode shipDateNode = node.SelectSingleNode("ShipDate");
      if (shipDateNode != null)
      {
        DateTime shipDate = Convert.ToDateTime((shipDateNode.InnerText), CultureInfo.InvariantCulture);
        if (shipDate == DateTime.MinValue)
        {
          ShipDate = null;
        }
        else
        {
          ShipDate = shipDate;
        }
      }

      XmlNode touchTimeNode = node.SelectSingleNode("TouchTime");
      if (touchTimeNode != null)
      {
        TouchTime = Convert.ToInt32(touchTimeNode.InnerText);
      }

      XmlNode quoteWFTaskIDNode = node.SelectSingleNode("QuoteWFTaskID");
      if (quoteWFTaskIDNode != null)
      {
        this.QuoteWFTaskID = Convert.ToInt32(quoteWFTaskIDNode.InnerText);
      }

      XmlNode completedTouchTimeNode = node.SelectSingleNode("CompletedTouchTime");
      if (completedTouchTimeNode != null)
      {
        this.CompletedTouchTime = Convert.ToInt32(completedTouchTimeNode.InnerText);
      }
    }
    #endregion

    #endregion

    #region WELLERIABinarySerialization

    /// <summary>
    /// Binary serializes the important elements of this object.
    /// </summary>
    /// <param name="writer">Serialization writer</param>
    /// <returns>Binary array representing this object</returns>
    protected override byte[] GetBinarySerialization(WeltaRia.WebCommon.SerializationWriter writer, bool CalledFromParent)
    {
      writer.WriteOptimized(m_iBinarySerializeVersion);

      writer.Write(ClientID);
      writer.Write(ClientName);
      writer.WriteOptimized(CompletedTime);
      writer.WriteOptimized(MaxCrew);
      writer.WriteOptimized(MaxSkill);
      // A boolean flag written before each optional value tells the reader whether that value
      // follows.
      if (Quote != null)
      {
        writer.Write(true);
        Quote.GetBinarySerialization(writer);
      }
      else
      {
        writer.Write(false);
      }
      writer.WriteOptimized(ScheduledTime);
      // A null or negative ServiceType is written as absent, and the loader then leaves the
      // current value unchanged.
      if (ServiceType == null || (int)ServiceType < 0)
      {
        writer.Write(false);
      }
      else
      {
        writer.Write(true);
        writer.WriteOptimized((int)ServiceType);
      }
      if (ShipDate == null)
      {
        writer.Write(false);
      }
      else
      {
        writer.Write(true);
        writer.Write(ShipDate.Value);
      }
      writer.WriteOptimized(TouchTime);
      writer.WriteOptimized(QuoteWFTaskID);
      writer.WriteOptimized(CompletedTouchTime);

      return WeltaRia.WebCommon.SerializationWriter.ReturnData(writer, CalledFromParent);
    }

    /// <summary>
    /// Loads the binary serialization.
    /// </summary>
    /// <param name="reader">The <see cref="SerializationReader"/> from which the serialization is read.</param>
    /// <param name="CalledFromParent">True if called from a parent object.</param>
    /// <exception cref="Exception">Throws whenever the reader's version does not match this class' version.</exception>
    protected override void LoadBinarySerialization(WeltaRia.WebCommon.SerializationReader reader, bool CalledFromParent)
    {
      if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
        throw new Exception(WeltaRia.WebCommon.SerializationReader.GetVersionMismatchMessage());

      ClientID = reader.ReadString();
      ClientName = reader.ReadString();
      CompletedTime = reader.ReadOptimizedInt32();
      MaxCrew = reader.ReadOptimizedInt32();
      MaxSkill = reader.ReadOptimizedInt32();

      // When a flag is false the property keeps its current value; it is not reset to null.
      if (reader.ReadBoolean())
      {
        Quote = (QuoteInformation)Activator.CreateInstance(typeof(QuoteInformation));
        Quote.LoadBinarySerialization(reader);
      }
      ScheduledTime = reader.ReadOptimizedInt32();
      if (reader.ReadBoolean())
      {
        ServiceType = (AppointmentType)reader.ReadOptimizedInt32();
      }
      if (reader.ReadBoolean())
      {
        ShipDate = reader.ReadDateTime();
      }
      TouchTime = reader.ReadOptimizedInt32();
      QuoteWFTaskID = reader.ReadOptimizedInt32();
      CompletedTouchTime = reader.ReadOptimizedInt32();

      if (!(CalledFromParent))
        reader.Close();
    }
    #endregion
  }
}
