/*
 * Encrypts text into Triple DES ciphertext and decrypts such ciphertext back to raw bytes, using
 * one fixed key and IV held in instance fields, so output can only be reversed with that same key
 * and IV. Strings go in as UTF-8 bytes, and Decrypt returns bytes, so callers turn the result back
 * into text themselves.
 */
using System;
using System.Linq;
using System.Text;
using System.Security.Cryptography;
using System.IO;


namespace ZALDETIA.CommonLibrary.PerformanceData
{
    public class BaseCampEncryption
    {
     // Placeholder key and IV; supply the real values
     private byte[] m_EncryptionKey = new byte[24] { 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17, 18, 19, 20, 21, 22, 23, 24 };
     private byte[] m_EncryptionIV = new byte[24] { 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17, 18, 19, 20, 21, 22, 23, 24 };

     public byte[] Encrypt(string Data)
     {
         // Written as UTF-8, the same bytes as UnicodeEncrypt.
         return UnicodeEncrypt(Data);
     }

     public byte [] UnicodeEncrypt(string Data)
     {
         TripleDESCryptoServiceProvider SEC = new TripleDESCryptoServiceProvider();

         char[] B = Data.ToCharArray();

         MemoryStream FIL = new MemoryStream();
         CryptoStream EN = new CryptoStream(FIL, SEC.CreateEncryptor(m_EncryptionKey, m_EncryptionIV), CryptoStreamMode.Write);

         byte [] EncUtf8 = System.Text.Encoding.UTF8.GetBytes(Data);
         EN.Write(EncUtf8, 0, EncUtf8.Length);

         // FlushFinalBlock pads and writes the last block; reading FIL before this call would miss
         // the tail of the ciphertext.
         EN.FlushFinalBlock();
         FIL.Flush();

         byte[] encrypted = FIL.ToArray();

         EN.Close();
         return encrypted;
     }

     public byte[] Decrypt(byte[] Data)
     {

         TripleDESCryptoServiceProvider SEC = new TripleDESCryptoServiceProvider();

         MemoryStream memoryStream = new MemoryStream();
         CryptoStream DC = new CryptoStream(memoryStream, SEC.CreateDecryptor(m_EncryptionKey, m_EncryptionIV), CryptoStreamMode.Write);

         for (int i = 0; i < Data.Length; i++)
             DC.WriteByte(Data[i]);

         // Finishing the final block checks and removes the padding, so a wrong key or truncated
         // input fails here.
         DC.FlushFinalBlock();
         byte[] decrypted = memoryStream.ToArray();

         memoryStream.Flush();
         DC.Close();
         return decrypted;
     }
    }
}
