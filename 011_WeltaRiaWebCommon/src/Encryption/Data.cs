// Bytes handed to and from the encryption engines.
using System;
using System.Text;

namespace WeltaRia.WebCommon.Encryption
{
    public class Data
    {
        public static readonly Encoding CODE_PAGE_1252 = Encoding.GetEncoding(1252);

        public Data(byte[] bytes) { Bytes = bytes; }

        public Data(string text) : this(text, Encoding.UTF8) { }

        public Data(string text, Encoding encoding) : this(encoding.GetBytes(text)) { }

        public byte[] Bytes { get; set; }

        /// <summary>The bytes read as UTF-8.</summary>
        public string Text { get { return GetText(Encoding.UTF8); } }

        public string Base64 { get { return Convert.ToBase64String(Bytes); } }

        public string GetText(Encoding encoding) { return encoding.GetString(Bytes); }

        /// <summary>The bytes as hexadecimal digits, two a byte (100's binary SQL literals).</summary>
        public string ToHex() { return BitConverter.ToString(Bytes).Replace("-", ""); }
    }
}
