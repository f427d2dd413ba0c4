/*
 * Stores an InfoLinkDefaults as a version short followed by its icon URL, tooltip message and link
 * URL, and builds a new instance from those three strings.
 */
using WeltaRia.WebCommon;
using System;


namespace WeltaRia.BusinessLogic.SavedState
{
	internal static class InfoLinkDefaultsSerializer
	{
		private const short _binarySerializeVersion = 1;

		// IMPORTANT: Be careful with types saved here, once it hits production we can never change it again!
		public static void WriteSerialization(InfoLinkDefaults input, SerializationWriter writer)
		{
			short version = _binarySerializeVersion;
			writer.WriteOptimized(version);

			writer.Write(input.InfoLinkIconURL);
			writer.Write(input.InfoLinkToolTipMessage);
			writer.Write(input.InfoLinkURL); 
		}

		public static InfoLinkDefaults LoadSerialization(SerializationReader reader)
		{
			short version = reader.ReadOptimizedInt16();

			//version checking
			if (version > _binarySerializeVersion)
			{
				throw new ApplicationException(SerializationReader.GetVersionMismatchMessage());
			}

			// The three reads must stay in the same order as the writes in WriteSerialization,
			// because the stream carries no field names.
			InfoLinkDefaults infoLinkDefaults = new InfoLinkDefaults();
			infoLinkDefaults.InfoLinkIconURL = reader.ReadString(); 
			infoLinkDefaults.InfoLinkToolTipMessage = reader.ReadString(); 
			infoLinkDefaults.InfoLinkURL = reader.ReadString(); 

			return infoLinkDefaults;
		}
	}
}
