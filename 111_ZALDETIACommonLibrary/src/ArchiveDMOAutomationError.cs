// ArchiveDMOAutomationError: 121 GetArchive... reads a row of the archive log into it.
using System;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// One archived automation-error row carried as bytes: the two overrides write and read the
    /// same seven properties in the same order, after a version number.
    /// </summary>
    public class ArchiveDMOAutomationError : WELLERIABinarySerialization
    {
        private const short m_iBinarySerializeVersion = 1;

        public int WarehouseID { get; set; }
        public string UserName { get; set; }
        public string Source { get; set; }
        public string ErrorMessage { get; set; }
        public DateTime OccurenceTime { get; set; }
        public string Command { get; set; }
        public string Notes { get; set; }

        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            // Version first, then WarehouseID as Int32, three strings, OccurenceTime as a
            // DateTime, and then Command and Notes.
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.Write(WarehouseID);
            writer.Write(UserName);
            writer.Write(Source);
            writer.Write(ErrorMessage);
            writer.Write(OccurenceTime);
            writer.Write(Command);
            writer.Write(Notes);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            // Any version other than 1 throws instead of loading. Changing the fields means
            // editing both methods in the same order and raising m_iBinarySerializeVersion.
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            WarehouseID = reader.ReadInt32();
            UserName = reader.ReadString();
            Source = reader.ReadString();
            ErrorMessage = reader.ReadString();
            OccurenceTime = reader.ReadDateTime();
            Command = reader.ReadString();
            Notes = reader.ReadString();
            // When CalledFromParent is true the reader is left open so the caller can keep reading
            // after these fields.
            if (!CalledFromParent)
                reader.Close();
        }
    }
}
