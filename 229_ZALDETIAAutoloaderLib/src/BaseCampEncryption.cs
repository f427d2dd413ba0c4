using System;
using System.IO;
using System.Text;
using System.Security.Cryptography;

namespace ZALDETIA.AutoloaderLib
{
	public class BaseCampEncryption
	{
        private byte[] m_EncryptionKey = new byte[] { 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17, 18, 19, 20, 21, 22, 23, 24 };
        private byte[] m_EncryptionIV = new byte[] { 24, 23, 22, 21, 20, 19, 18, 17, 16, 15, 14, 13, 12, 11, 10, 9, 8, 7, 6, 5, 4, 3, 2, 1 };

		/// <summary>
		/// This function takes a string and returns a Triple DES encrypted
		/// byte array.  Tripple DES is a symetric encryption scheme.
		/// </summary>
		/// <param name="Data">Data to encrypt</param>
		/// <returns>A byte array of Encrypted data.</returns>
		public byte[] Encrypt(string Data)
		{
			//Written as UTF-8 (the form Decrypt's callers read), the same bytes as UnicodeEncrypt.
			return UnicodeEncrypt(Data);
		}

		/// <summary>
		/// This function takes a string and returns a UTF-8 Tripple DES
		/// encrypted byte array.  Attempt to expand the amount of information
		/// this can encrypt.
		/// </summary>
        public byte[] UnicodeEncrypt(string Data)
        {
            //Create a Triple DES cryptography service provider.
            TripleDESCryptoServiceProvider tdes = new TripleDESCryptoServiceProvider();

            //Convert the string to a character array
            char[] iData = Data.ToCharArray();

            //Create the outgoing memory stream.
            MemoryStream oMS = new MemoryStream();

            //Create a cryptomemory stream of the encrypted data
            CryptoStream cMS = new CryptoStream(oMS, tdes.CreateEncryptor(m_EncryptionKey, m_EncryptionIV), CryptoStreamMode.Write);

            byte[] result = Encoding.UTF8.GetBytes(Data);

            cMS.Write(result, 0, result.Length);

            cMS.FlushFinalBlock();
            oMS.Flush();

            //Create a byte array from the encrypted data.
            byte[] atData = oMS.ToArray();

            cMS.Close();

            //Return the encrypted data.
            return atData;
        }



		/// <summary>
		/// This function takes a byte array encrypted with Triple DES and
		/// returns the decrypted information.
		/// </summary>
		/// <param name="Data">Data to decrypt</param>
		/// <returns>Triple DES decrypted data byte array.</returns>
		public byte[] Decrypt(byte[] Data)
		{
			//Create a Triple DES cryptography service provider.
			TripleDESCryptoServiceProvider tdes = new TripleDESCryptoServiceProvider();

			//Create the outgoing memory stream.
			MemoryStream oMS = new MemoryStream();

			//Create a cryptomemory stream of the decrypted data
			CryptoStream cMS = new CryptoStream(oMS, tdes.CreateDecryptor(m_EncryptionKey, m_EncryptionIV), CryptoStreamMode.Write);

			//Write in the data to decrypt.
			for (int i = 0; i < Data.Length; i++)
			{
				cMS.WriteByte(Data[i]);
			}

			cMS.FlushFinalBlock();
			//Create a byte array from the decrypted data.
			byte[] atData = oMS.ToArray();

			oMS.Flush();

			cMS.Close();

			//Return the decrypted data.
			return atData;

		}
	}
}
