using System;
using System.Text;
using System.Windows.Forms;
using System.Xml;
using ZALDETIA.CommonLibrary;
using ZALDETIA.IDataAccess;

namespace ZALDETIA.IDataAccess
{
    /// <summary>
    /// Outcome of a lock request: whether it succeeded and, on failure, who holds the conflicting
    /// lock.
    /// </summary>
    public class LockResult
    {
        public const string SerializationName = "AddLockOutputParams";
        public const int SerializationVersion = 1;

        /// <summary>
        /// Indicates whether or not the lock succeeded.
        /// </summary>
        public bool Succeeded { get; set; }

        /// <summary>
        /// ID of the lock. 
        /// </summary>
        public int ID { get; set; }

        /// <summary>
        /// Type of lock.
        /// </summary>
        public LockTypes Type { get; set; }

        /// <summary>
        /// User ID that locked the data.
        /// </summary>
        public Guid UserID { get; set; }

        /// <summary>
        /// User name of the user that locked the data.
        /// </summary>
        public String UserName { get; set; }

        /// <summary>
        /// Date & time of when the lock was acquired.
        /// </summary>
        public DateTime AcquiredDate { get; set; }


        /// <summary>
        /// Constructor for LockResult.
        /// </summary>
        public LockResult()
            : this(false, -1, LockTypes.NotSet, Guid.Empty, String.Empty, DateTime.Now)
        {
            // Do nothing else.
        }

        /// <summary>
        /// Constructor for LockResult.
        /// </summary>
        /// <param name="bSucceeded">Lock result status.</param>
        /// <param name="iID">ID of the lock.</param>
        /// <param name="eType">Type of lock.</param>
        /// <param name="gUserID">User ID that locked the data.</param>
        /// <param name="sUserName">User name of the user that locked the data.</param>
        /// <param name="dtAcquiredDate">Date & time of when the lock was acquired.</param>
        public LockResult(bool bSucceeded, int iID, LockTypes eType, Guid gUserID, string sUserName, DateTime dtAcquiredDate)
        {
            Succeeded = bSucceeded;
            ID = iID;
            Type = eType;
            UserID = gUserID;
            UserName = sUserName;
            AcquiredDate = dtAcquiredDate;
        }

        /// <summary>
        /// Clones the LockResult to a new object.
        /// </summary>
        /// <returns></returns>
        public LockResult Clone()
        {
            LockResult oClonedLockResult = new LockResult();
            oClonedLockResult.AcquiredDate = this.AcquiredDate;
            oClonedLockResult.ID = this.ID;
            oClonedLockResult.Succeeded = this.Succeeded;
            oClonedLockResult.Type = this.Type;
            oClonedLockResult.UserID = this.UserID;
            oClonedLockResult.UserName = this.UserName;

            return oClonedLockResult;
        }

        /// <summary>
        /// Displays a message that helps users figure out why they cannot enter the
        /// application they are trying to use.
        /// </summary>
        /// <param name="TopLevelErrorMessage">Optional top-level error message to give
        /// the user giving them a high-level idea of why the lock failed.</param>
        /// <returns>True if the message was displayed.</returns>
        public bool DisplayFailureMessage(String TopLevelErrorMessage)
        {
            // A succeeded result shows nothing and returns false, so callers may call this
            // unconditionally.
            if (Succeeded)
                return false;

            StringBuilder oMessageBuilder = new StringBuilder();
            // Null or empty message falls back to the default text about another user holding the
            // item.
            if (String.IsNullOrEmpty(TopLevelErrorMessage))
                TopLevelErrorMessage = "A lock on this item could not be obtained, because another user currently has this item locked.";
            oMessageBuilder.AppendLine(TopLevelErrorMessage);
            oMessageBuilder.AppendLine();
            oMessageBuilder.AppendLine("Lock information:");
            oMessageBuilder.AppendLine("\tLock ID: " + ID.ToString());
            oMessageBuilder.AppendLine("\tLock Type: " + Type.ToString());
            oMessageBuilder.AppendLine("\tUser ID: " + UserID.ToString());
            oMessageBuilder.AppendLine("\tUser Name: " + UserName);
            // "g" gives the culture's short date plus short time, for example 3/14/2024 2:05 PM in
            // en-US.
            oMessageBuilder.AppendLine("\tAcquired Date: " + AcquiredDate.ToString("g"));

            MessageBox.Show(oMessageBuilder.ToString(), "Lock Failed", MessageBoxButtons.OK);
            return true;
        }

        /// <summary>
        /// The root element is named AddLockOutputParams rather than after this class.
        /// </summary>
        public string GetSerialization()
        {
            XmlWriterSettings okSettings = XmlSettingHelper.GetSettings();
            StringBuilder sData = new StringBuilder();
            using (XmlWriter oklWriter = XmlWriter.Create(sData, okSettings))
            {
                oklWriter.WriteStartElement(SerializationName);

                // Succeeded is written only when true, so a reader must treat a missing element as
                // false.
                if (Succeeded)
                {
                    oklWriter.WriteStartElement("Succeeded");
                    oklWriter.WriteString(Succeeded.ToString());
                    oklWriter.WriteEndElement();
                }
                // ID 0 is omitted, but the default -1 is written, so a reader must treat a missing
                // ID as 0.
                if (ID != 0)
                {
                    oklWriter.WriteStartElement("ID");
                    oklWriter.WriteString(ID.ToString());
                    oklWriter.WriteEndElement();
                }
                // Type and AcquiredDate are always written; AcquiredDate uses the current
                // culture's default format.
                oklWriter.WriteStartElement("Type");
                oklWriter.WriteString(Type.ToString());
                oklWriter.WriteEndElement();

                if (UserID != Guid.Empty)
                {
                    oklWriter.WriteStartElement("UserID");
                    oklWriter.WriteString(UserID.ToString());
                    oklWriter.WriteEndElement();
                }

                // A null or empty UserName is omitted.
                if (!String.IsNullOrEmpty(UserName))
                {
                    oklWriter.WriteStartElement("UserName");
                    oklWriter.WriteString(UserName.ToString());
                    oklWriter.WriteEndElement();
                }

                oklWriter.WriteStartElement("AcquiredDate");
                oklWriter.WriteString(AcquiredDate.ToString());
                oklWriter.WriteEndElement();

                oklWriter.WriteEndElement(); // AddLockOutputParams
            }

            return sData.ToString();

        }
    }
}
