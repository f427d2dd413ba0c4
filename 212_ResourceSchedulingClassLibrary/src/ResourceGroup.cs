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
  /// Represents a grouping of contacts such that they can perform skilled labor at the same time.
  /// </summary>
  public class ResourceGroup : WELLERIABinarySerialization
  {
    private int m_iResourceGroupID;
    private string m_sGroupName = "";
    /// <summary>
    /// Only the time of day of the operation hours is used by CheckConstraints, so the date part
    /// set here from today carries no meaning.
    /// </summary>
    private DateTime m_dtOperationHoursStart = new DateTime(DateTime.Today.Year, DateTime.Today.Month, DateTime.Today.Day, 9, 0, 0);
    private DateTime m_dtOperationHoursEnd = new DateTime(DateTime.Today.Year, DateTime.Today.Month, DateTime.Today.Day, 17, 0, 0);
    /// <summary>
    /// Minutes; CheckConstraints compares these against the whole-minute length of End minus Start.
    /// </summary>
    private int m_iMinApptDuration = 15;
    private int m_iMaxApptDuration = 60;
    private int m_iTimeSlotSize;
    private int m_iSkillLevel;
    private List<ContactObject> m_alContacts = new List<ContactObject>();
    private List<Guid> m_alSecurityUsers = new List<Guid>();
    private List<DateTime> m_alUnavailableDates = new List<DateTime>();
    /// <summary>
    /// Written first in both binary paths; raising it makes LoadBinarySerialization throw on every
    /// stream written with the old value.
    /// </summary>
    private const short m_iBinarySerializeVersion = 1;

    //default constructor
    public ResourceGroup()
    {
    }

    #region Properties

    /// <summary>
    /// Gets or sets the skill level of this resource group.
    /// </summary>
    public int SkillLevel
    {
      get { return m_iSkillLevel; }
      set { m_iSkillLevel = value; }
    }

    /// <summary>
    /// Gets or sets the size of each time slot in minutes.
    /// </summary>
    public int TimeSlotSize
    {
      get { return m_iTimeSlotSize; }
      set { m_iTimeSlotSize = value; }
    }

    /// <summary>
    /// Gets or sets the resorce group ID.
    /// </summary>
    public int ResourceGroupID
    {
      get { return m_iResourceGroupID; }
      set { m_iResourceGroupID = value; }
    }

    /// <summary>
    /// Gets or sets the list of security users that can schedule ids.
    /// </summary>
    public List<Guid> SecurityUsers
    {
      get { return m_alSecurityUsers; }
      set { m_alSecurityUsers = value; }
    }

    /// <summary>
    /// Gets or sets the list of contacts.
    /// </summary>
    public List<ContactObject> Contacts
    {
      get { return m_alContacts; }
      set { m_alContacts = value; }
    }

    /// <summary>
    /// Gets or sets the name of the group.
    /// </summary>
    public string GroupName
    {
      get { return m_sGroupName; }
      set { m_sGroupName = value; }
    }

    /// <summary>
    /// Gets or sets the start time for the group.
    /// </summary>
    public DateTime OperationHoursStart
    {
      get { return m_dtOperationHoursStart; }
      set { m_dtOperationHoursStart = value; }
    }

    /// <summary>
    /// Gets or sets the end time for the group.
    /// </summary>
    public DateTime OperationHoursEnd
    {
      get { return m_dtOperationHoursEnd; }
      set { m_dtOperationHoursEnd = value; }
    }

    /// <summary>
    /// Gets or sets the shortest allowable amount of time for an apointment in minutes.
    /// </summary>
    public int MinApptDuration
    {
      get { return m_iMinApptDuration; }
      set { m_iMinApptDuration = value; }
    }

    /// <summary>
    /// Gets or sets the longest allowable amount of time for an apointment in minutes.
    /// </summary>
    public int MaxApptDuration
    {
      get { return m_iMaxApptDuration; }
      set { m_iMaxApptDuration = value; }
    }

    public List<DateTime> UnavailableDates
    {
      get { return m_alUnavailableDates; }
      set { m_alUnavailableDates = value; }
    }
    #endregion

    #region Public Methods

    /// <summary>
    /// Checks the applicable constraints given the criteria below.
    /// </summary>
    /// <param name="Start">Suggested start time.</param>
    /// <param name="End">Suggested end time.</param>
    /// <param name="SkillLevel">Minimum skill for service completion.</param>
    /// <param name="CrewSize">Crew size for service completion.</param>
    /// <param name="CanBackDateAppointment">If false, disallows back dated appointments.</param>
    /// <param name="CanExceedMaxApptDuration">If false, disallows appointments longer than the group's MaxApptDuration.</param>
    /// <param name="sErrorMessage">Out parameter with user display string if there are constraint violations.</param>
    /// <returns><see cref="ConstraintCheck"/> denoting success or failure.</returns>
    public ConstraintCheck CheckConstraints(DateTime Start, DateTime End, int SkillLevel, int CrewSize, bool CanBackDateAppointment, bool CanExceedMaxApptDuration, ref string sErrorMessage)
    {
      // Failures return at once with a single message, while warnings collect in sb so that one
      // call can report several of them.
      bool bWarning = false;
      StringBuilder sb = new StringBuilder("Warnings: " + Environment.NewLine + Environment.NewLine);
      TimeSpan ts = End.Subtract(Start);

      // TotalMinutes is fractional, so with a limit of 60 an appointment of 60.5 minutes counts as
      // over the limit.
      if (ts.TotalMinutes > MaxApptDuration)
      {
        // sErrorMessage is set before the permission test, so the same text serves as the failure
        // message or becomes the first warning line.
        sErrorMessage = "This appointment exceeds the maximum duration of " + MaxApptDuration + " minutes for the selected group.";
        if (!CanExceedMaxApptDuration)
        {
          return ConstraintCheck.Fail;
        }
        else
        {
          sb.AppendLine(sErrorMessage);
          sb.AppendLine();
          bWarning = true;
        }
      }
      // This test runs after the maximum test, so a warning from that test is dropped whenever
      // this one fails; an End before Start gives negative minutes and fails here.
      if (ts.TotalMinutes < MinApptDuration)
      {
        sErrorMessage = "This appointment is below the minimum duration of " + MinApptDuration + " minutes for the selected group.";
        return ConstraintCheck.Fail;
      }

      //time
      if (Start.TimeOfDay.CompareTo(OperationHoursStart.TimeOfDay) < 0)
      {
        sErrorMessage = "This appointment can not be before the operation start time.";
        return ConstraintCheck.Fail;
      }
      // End is also compared by time of day only, so an appointment running past midnight to 01:00
      // passes this test.
      if (End.TimeOfDay.CompareTo(OperationHoursEnd.TimeOfDay) > 0)
      {
        sErrorMessage = "This appointment can not be after the operation end time.";
        return ConstraintCheck.Fail;
      }

      //date
      if (!CanBackDateAppointment)
      {
        // don't care about the time, as we will obtain that information in the next check.
        if (Start.Date.CompareTo(DateTime.Today.Date) < 0)
        {
          sErrorMessage = "This appointment can not be saved on a day prior to today.";
          return ConstraintCheck.Fail;
        }
      }

      // This test also rejects an earlier time on today's date, which the date test above lets
      // through.
      if ( ! CanBackDateAppointment && Start.CompareTo(DateTime.Now) < 0 )
      {
        sErrorMessage = "This appointment can not be saved prior to the current time.";
        return ConstraintCheck.Fail;
      }

      //available days
      if (UnavailableDates.Contains(Start.Date) || UnavailableDates.Contains(End.Date))
      {
        sErrorMessage = "The resource group is unavailable to be scheduled on this day.";
        return ConstraintCheck.Fail;
      }

      //skill level
      if (this.SkillLevel < SkillLevel)
      {
        sb.Append("The resource group's skill level is below the required threshold to complete the service. ");
        sb.AppendLine("Required: " + SkillLevel.ToString() + ", Resource Group: " + this.SkillLevel.ToString());
        sb.AppendLine();
        bWarning = true;
      }

      //crew size
      if (Contacts.Count < CrewSize)
      {
        sb.Append("The number of users in this resource group is below the number required to complete the service. ");
        sb.AppendLine("Required: " + CrewSize.ToString() + ", Resource Group: " + Contacts.Count.ToString());
        sb.AppendLine();
        bWarning = true;
      }

      // Warnings return Warn only after every failure test has passed, so Fail always takes
      // priority.
      if (bWarning)
      {
        sErrorMessage = sb.ToString();
        return ConstraintCheck.Warn;
      }

      return ConstraintCheck.Pass;
    }

    #region Serialization

    /// <summary>
    /// Gets XML serialization of the class.
    /// </summary>
    /// <returns>The serialization as a <see cref="string"/>.</returns>
    public string GetSerialization()
    {
      // The element order below does not matter to LoadSerialization, which finds each child by
      // name.
      StringBuilder sb = new StringBuilder();
      XmlWriter xwOut = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

      xwOut.WriteStartElement("ResourceGroup");
        xwOut.WriteStartElement("ResourceGroupID");
        xwOut.WriteString(m_iResourceGroupID.ToString());
        xwOut.WriteEndElement();

        xwOut.WriteStartElement("GroupName");
        xwOut.WriteString(m_sGroupName);
        xwOut.WriteEndElement();

        xwOut.WriteStartElement("MinApptDuration");
        xwOut.WriteString(m_iMinApptDuration.ToString());
        xwOut.WriteEndElement();

        xwOut.WriteStartElement("MaxApptDuration");
        xwOut.WriteString(m_iMaxApptDuration.ToString());
        xwOut.WriteEndElement();

        xwOut.WriteStartElement("OperationHoursStart");
        // Dates are written with the invariant culture so that LoadSerialization, which reads them
        // the same way, parses them on any server culture.
        xwOut.WriteString(m_dtOperationHoursStart.ToString(CultureInfo.InvariantCulture));
        xwOut.WriteEndElement();

        xwOut.WriteStartElement("OperationHoursEnd");
        xwOut.WriteString(m_dtOperationHoursEnd.ToString(CultureInfo.InvariantCulture));
        xwOut.WriteEndElement();

        xwOut.WriteStartElement("TimeSlotSize");
        xwOut.WriteString(m_iTimeSlotSize.ToString());
        xwOut.WriteEndElement();

        xwOut.WriteStartElement("SkillLevel");
        xwOut.WriteString(m_iSkillLevel.ToString());
        xwOut.WriteEndElement();

        xwOut.WriteStartElement("Contacts");
          foreach (ContactObject contact in m_alContacts)
          {
            // WriteRaw puts the contact's XML in without escaping, so that XML has to be well
            // formed with a ContactObject root for LoadSerialization to find it.
            xwOut.WriteRaw(contact.GetSerialization());
          }
        xwOut.WriteEndElement();

        xwOut.WriteStartElement("SecurityUsers");
          foreach (Guid guid in m_alSecurityUsers)
          {
            xwOut.WriteStartElement("SecurityUserID");
            xwOut.WriteString(guid.ToString());
            xwOut.WriteEndElement();
          }
        xwOut.WriteEndElement();

        xwOut.WriteStartElement("UnavailableDates");
          foreach (DateTime d in UnavailableDates)
          {
            xwOut.WriteStartElement("UnavailableDate");
            xwOut.WriteString(d.ToString(CultureInfo.InvariantCulture));
            xwOut.WriteEndElement();
          }
        xwOut.WriteEndElement();

      xwOut.WriteEndElement();

      xwOut.Flush();
      xwOut.Close();
      return sb.ToString();
    }

    /// <summary>
    /// Loads an XML string serialization.
    /// </summary>
    public void LoadSerialization(string serialization)
    {
      XmlDocument xd = new XmlDocument();
      xd.LoadXml(serialization);
      LoadSerialization(xd.DocumentElement);
    }

    /// <summary>
    /// Loads an XML node serialization.
    /// </summary>
    public void LoadSerialization(XmlNode node)
    {
      XmlNode resourceGroupIDNode = node.SelectSingleNode("ResourceGroupID");
      if (resourceGroupIDNode != null)
      {
        this.m_iResourceGroupID = Convert.ToInt32(resourceGroupIDNode.InnerText);
      }

      XmlNode groupNameNode = node.SelectSingleNode("GroupName");
      if (groupNameNode != null)
      {
        this.m_sGroupName = groupNameNode.InnerText;
      }

      XmlNode minApptDuration = node.SelectSingleNode("MinApptDuration");
      if (minApptDuration != null)
      {
        this.m_iMinApptDuration = Convert.ToInt32(minApptDuration.InnerText);
      }

      XmlNode maxApptDuration = node.SelectSingleNode("MaxApptDuration");
      if (maxApptDuration != null)
      {
        this.m_iMaxApptDuration = Convert.ToInt32(maxApptDuration.InnerText);
      }

      XmlNode operationHoursStartNode = node.SelectSingleNode("OperationHoursStart");
      if (operationHoursStartNode != null)
      {
        this.m_dtOperationHoursStart = Convert.ToDateTime(operationHoursStartNode.InnerText, CultureInfo.InvariantCulture);
      }

      XmlNode operationHoursEndNode = node.SelectSingleNode("OperationHoursEnd");
      if (operationHoursEndNode != null)
      {
        this.m_dtOperationHoursEnd = Convert.ToDateTime(operationHoursEndNode.InnerText, CultureInfo.InvariantCulture);
      }

      XmlNode timeSlotSizeNode = node.SelectSingleNode("TimeSlotSize");
      if (timeSlotSizeNode != null)
      {
        this.m_iTimeSlotSize = Convert.ToInt32(timeSlotSizeNode.InnerText);
      }

      XmlNode skillLevelNode = node.SelectSingleNode("SkillLevel");
      if (skillLevelNode != null)
      {
        this.m_iSkillLevel = Convert.ToInt32(skillLevelNode.InnerText);
      }

      XmlNode contactsNode = node.SelectSingleNode("Contacts");
      if (contactsNode != null)
      {
        XmlNodeList contactObjects = contactsNode.SelectNodes("ContactObject");
        foreach (XmlNode contactObjectNode in contactObjects)
        {
          ContactObject contact = new ContactObject();
          contact.LoadSerialization(contactObjectNode);
          // Contacts, security users and unavailable dates are appended to the current lists, so
          // loading twice into one object duplicates their entries.
          m_alContacts.Add(contact);
        }
      }

      //see what the security users are
      XmlNode securityUsersNode = node.SelectSingleNode("SecurityUsers");
      if (securityUsersNode != null)
      {
        XmlNodeList securityUserIDNodes = securityUsersNode.SelectNodes("SecurityUserID");
        foreach (XmlNode securityIDNode in securityUserIDNodes)
        {
          Guid securityUserID = new Guid(securityIDNode.InnerText);
          m_alSecurityUsers.Add(securityUserID);
        }
      }

      //see what the block out days are
      XmlNode unavailableDatesNode = node.SelectSingleNode("UnavailableDates");
      if (unavailableDatesNode != null)
      {
        foreach (XmlNode unavailableDateNode in unavailableDatesNode.SelectNodes("UnavailableDate"))
        {
          DateTime date = Convert.ToDateTime(unavailableDateNode.InnerText, CultureInfo.InvariantCulture);
          UnavailableDates.Add(date);
        }
      }
    }
    #endregion

    #endregion

    #region WELLERIABinarySerialization

    /// <summary>
    /// Returns the binary serialization.
    /// </summary>
    /// <param name="writer">The <see cref="SerializationWriter"/> to which the serialization is written.</param>
    /// <param name="CalledFromParent">True if called from a parent object.</param>
    /// <returns>The serialized binary data.</returns>
    protected override byte[] GetBinarySerialization(WeltaRia.WebCommon.SerializationWriter writer, bool CalledFromParent)
    {
      // The field order here must match LoadBinarySerialization exactly, since the reader has no
      // field names to go by.
      writer.WriteOptimized(m_iBinarySerializeVersion);

      writer.WriteOptimized(m_iResourceGroupID);
      writer.Write(m_sGroupName);
      writer.WriteOptimized(m_iMinApptDuration);
      writer.WriteOptimized(m_iMaxApptDuration);
      writer.Write(m_dtOperationHoursStart);
      writer.Write(m_dtOperationHoursEnd);
      writer.WriteOptimized(m_iTimeSlotSize);
      writer.WriteOptimized(m_iSkillLevel);
      // The security users are written as one nested byte array, and the loader reads it back with
      // ReadByteArray.
      writer.Write(BaseSerializationHelper.GetBinarySerialization(m_alSecurityUsers));
      // The count goes first so that the loader knows how many contacts to read from the shared
      // stream.
      writer.WriteOptimized(m_alContacts.Count);
      foreach (ContactObject co in m_alContacts)
      {
        co.GetBinarySerialization(writer);
      }
      writer.Write(m_alUnavailableDates);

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

      m_iResourceGroupID = reader.ReadOptimizedInt32();
      m_sGroupName = reader.ReadString();
      m_iMinApptDuration = reader.ReadOptimizedInt32();
      m_iMaxApptDuration = reader.ReadOptimizedInt32();
      m_dtOperationHoursStart = reader.ReadDateTime();
      m_dtOperationHoursEnd = reader.ReadDateTime();
      m_iTimeSlotSize = reader.ReadOptimizedInt32();
      m_iSkillLevel = reader.ReadOptimizedInt32();
      // Unlike the contact list, this replaces the security user list instead of appending to it.
      m_alSecurityUsers = BaseSerializationHelper.LoadBinarySerialization(reader.ReadByteArray());
      int iContactCount = reader.ReadOptimizedInt32();
      for (int i = 0; i < iContactCount; i++)
      {
        ContactObject co = (ContactObject)Activator.CreateInstance(typeof(ContactObject));
        co.LoadBinarySerialization(reader);
        m_alContacts.Add(co);
      }

      m_alUnavailableDates = reader.ReadList<DateTime>();

      // Only the top-level caller closes the reader; nested objects share the parent's stream and
      // have to leave it open.
      if (!CalledFromParent)
        reader.Close();
    }

    #endregion
  }
}
