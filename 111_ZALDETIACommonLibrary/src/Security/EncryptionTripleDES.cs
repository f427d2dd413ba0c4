using System;
using System.IO;
using System.Text;
using System.Security.Cryptography;

namespace ZALDETIA.CommonLibrary.Security
{
    public class EncryptionTripleDES
    {
        private EncryptionTripleDES()
        {
        }

        public static byte[] EnCrypt(string DataToEncrypt, byte[] EncryptionKey, byte[] EncryptionIV)
        {
            //Declare a encryption Service
            var DES = new TripleDESCryptoServiceProvider();

            //Get the data as a UTF-8 byte array
            var plaintext = Encoding.UTF8.GetBytes(DataToEncrypt);

            //Define memory stream which will be used to hold encrypted data.
            var objStream = new MemoryStream();

            //Creates a CryptoStream
            //Allows data to be ecrypted
            var encStream = new CryptoStream(
                objStream, 
                DES.CreateEncryptor(EncryptionKey, EncryptionIV), 
                CryptoStreamMode.Write);

            encStream.Write(plaintext, 0, plaintext.Length);

            encStream.FlushFinalBlock();
            objStream.Flush();

            byte[] ret = objStream.ToArray();

            encStream.Close();

            return ret;
        }


        public static string DeCrypt(string DataToDecrypt, byte[] EncryptionKey, byte[] EncryptionIV)
        {
            return DeCrypt(Convert.FromBase64String(DataToDecrypt), EncryptionKey, EncryptionIV);
        }

        public static string DeCrypt(byte[] DataToDecrypt, byte[] EncryptionKey, byte[] EncryptionIV)
        {
            var DES = new TripleDESCryptoServiceProvider();
            var objStream = new MemoryStream();
            var encStream = new CryptoStream(
                objStream,
                DES.CreateDecryptor(EncryptionKey, EncryptionIV),
                CryptoStreamMode.Write);

            //Write the decrypted data to a memory stream and return string
            for (int i = 0; i < DataToDecrypt.Length; i++)
            {
                encStream.WriteByte(DataToDecrypt[i]);
            }

            encStream.FlushFinalBlock();
            byte[] ret = objStream.ToArray();

            objStream.Flush();
            encStream.Close();

            return Encoding.UTF8.GetString(ret);
        }
    }
}
