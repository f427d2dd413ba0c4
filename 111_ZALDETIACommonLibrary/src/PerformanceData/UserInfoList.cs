/*
 * A list of UserInfo entries that serializes to a UserInfoList XML document and stores it
 * encrypted in a file. WriteFile and LoadFromFile wrap GetSerialization and LoadSerialization with
 * encryption and file access, and each entry reads and writes its own UserInfo element.
 */
using System.Collections.Generic;
using System.Text;

using System.Xml;
using System.IO;

namespace ZALDETIA.CommonLibrary.PerformanceData
{
	public class UserInfoList : System.Collections.Generic.List<UserInfo>
	{
		/// <summary>
		/// The new list holds the same UserInfo objects, so changing an entry through the clone
		/// also changes it here.
		/// </summary>
		public UserInfoList Clone()
		{
			UserInfoList oList = new UserInfoList();
			foreach (UserInfo oInfo in this)
			{
				oList.Add(oInfo);
			}
			return oList;
		}
		public void WriteFile(string Path)
		{
			string sSerialization = this.GetSerialization();
			BaseCampEncryption oEncr = new BaseCampEncryption();
			byte[] bytes = oEncr.UnicodeEncrypt(sSerialization);
			BinaryWriter oWriter = new BinaryWriter(File.Open(Path, FileMode.Create));
			oWriter.Write(bytes);
			oWriter.Close();
			BaseCampSharedFunctions.SetFileSecurity(Path);
		}
		/// <summary>
		/// Does nothing when there is no file. Otherwise the file is read whole, decrypted, decoded
		/// as UTF-8 and appended to this list through LoadSerialization.
		/// </summary>
		public void LoadFromFile(string Path)
		{
			//File may not be there
			if (System.IO.File.Exists(Path))
			{
				BinaryReader oReader = new BinaryReader(File.Open(Path, FileMode.Open, FileAccess.Read, FileShare.Read));
				byte[] bytes = oReader.ReadBytes((int)oReader.BaseStream.Length);
				oReader.Close();
				BaseCampEncryption oEncr = new BaseCampEncryption();
				byte[] decryptedBytes = oEncr.Decrypt(bytes);
				Encoding oEncoding = new UTF8Encoding();
				string sSerialization = oEncoding.GetString(decryptedBytes);
				this.LoadSerialization(sSerialization);
			}
		}

		public string GetSerialization()
		{
			XmlWriterSettings oSettings = new XmlWriterSettings();
			oSettings.Indent = true;
			oSettings.OmitXmlDeclaration = true;
			oSettings.ConformanceLevel = ConformanceLevel.Auto;
			StringBuilder sbSerialization = new StringBuilder();
			XmlWriter oWriter = XmlWriter.Create(sbSerialization, oSettings);
			//Begin Element: UserInfoList
			oWriter.WriteStartElement(@"UserInfoList");
			foreach (UserInfo oInfo in this)
			{
				oInfo.GetSerialization(oWriter);
			}
			//End Element: UserInfoList
			oWriter.WriteEndElement();
			oWriter.Flush();
			oWriter.Close();
			return sbSerialization.ToString();
		}
		public void LoadSerialization(string sXML)
		{
			System.Xml.XmlDocument oDoc = new System.Xml.XmlDocument();
			oDoc.LoadXml(sXML);

			// Each child of the root becomes a new UserInfo appended after the existing entries,
			// so loading into a non-empty list keeps the old entries.
			foreach (System.Xml.XmlNode node in oDoc.DocumentElement.ChildNodes)
			{
				UserInfo oInfo = new UserInfo();
				oInfo.LoadSerialization(node);
				this.Add(oInfo);
			}
		}
	}
}
