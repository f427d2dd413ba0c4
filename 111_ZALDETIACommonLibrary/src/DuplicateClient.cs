using System;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Extends the limited client data with a Match string and appends it, behind its own version
    /// number, after the base class's binary data.
    /// </summary>
    public class DuplicateClient : ParadigmPlus.WebCommon.ClientDataLimited, IWTSBinarySerialization
    {
        #region Constant fields
        const short m_iBinarySerializeVersion = 1;
        #endregion

        #region Constructors
        public DuplicateClient() { }
        #endregion

        #region Properties
        #region Match
        public string Match { get; set; }
        #endregion
        #endregion

        #region Methods
        #region Binary Serialization
        protected override byte[] GetBinarySerialization(ParadigmPlus.WebCommon.SerializationWriter writer, bool CalledFromParent)
        {
            // The base fields are written first with CalledFromParent set to true, so the base
            // leaves the stream open for the version and Match that follow.
            base.GetBinarySerialization(writer, true);

            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.Write(Match);

            return ParadigmPlus.WebCommon.SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(ParadigmPlus.WebCommon.SerializationReader reader, bool CalledFromParent)
        {
            // Reading mirrors the write order: base fields, then the version check, then Match.
            // Reading them in any other order would misalign the stream.
            base.LoadBinarySerialization(reader, true);

            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
                throw new Exception(ParadigmPlus.WebCommon.SerializationReader.GetVersionMismatchMessage());

            this.Match = reader.ReadString();

            if (!CalledFromParent)
                reader.Close();
        }
        #endregion
        #endregion
    }

    /// <summary>
    /// This list adds no serialization of its own; it supplies only its version and the
    /// DuplicateClient child type to the base list.
    /// </summary>
    public class DuplicateClientList : WELLERIABinarySerializationList<DuplicateClient>
    {
        private const short m_iBinarySerializeVersion = 1;
        protected override short BinarySerializeVersion
        {
            get { return m_iBinarySerializeVersion; }
        }
        protected override Type ChildObjectType
        {
            get { return typeof(DuplicateClient); }
        }
    }
}
