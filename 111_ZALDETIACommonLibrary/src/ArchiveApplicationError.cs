// ArchiveApplicationError: 121 GetArchive... reads a row of the archive log into it.
using System;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// One archived application-error row carried as bytes: the two overrides write and read the
    /// same eight properties in the same order, after a format version number.
    /// </summary>
    public class ArchiveApplicationError : WELLERIABinarySerialization
    {
        private const short m_iBinarySerializeVersion = 1;

        public int WarehouseID { get; set; }
        public string UserName { get; set; }
        public int ErrorNumber { get; set; }
        public int ErrorSeverity { get; set; }
        public int ErrorState { get; set; }
        public string ErrorMessage { get; set; }
        public DateTime OccurenceTime { get; set; }
        public string Notes { get; set; }

        /// <summary>
        /// Writes the version first, then each property in declaration order: WarehouseID and the
        /// three error codes as Int32, the strings as strings, and OccurenceTime as a DateTime.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.Write(WarehouseID);
            writer.Write(UserName);
            writer.Write(ErrorNumber);
            writer.Write(ErrorSeverity);
            writer.Write(ErrorState);
            writer.Write(ErrorMessage);
            writer.Write(OccurenceTime);
            writer.Write(Notes);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            // The read order must match GetBinarySerialization step for step. A version other than
            // 1 throws instead of loading, so a change to the field list has to be made in both
            // methods and m_iBinarySerializeVersion raised.
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            WarehouseID = reader.ReadInt32();
            UserName = reader.ReadString();
            ErrorNumber = reader.ReadInt32();
            ErrorSeverity = reader.ReadInt32();
            ErrorState = reader.ReadInt32();
            ErrorMessage = reader.ReadString();
            OccurenceTime = reader.ReadDateTime();
            Notes = reader.ReadString();
            // The reader is closed only when CalledFromParent is false; otherwise it stays open so
            // the caller can keep reading after these fields.
            if (!CalledFromParent)
                reader.Close();
        }
    }
}
