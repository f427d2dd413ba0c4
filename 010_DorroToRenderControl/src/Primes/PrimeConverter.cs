/*
 * Converts lists of prime containers to and from XML text or streams, falls back to reading older
 * BinaryFormatter data, and renders containers to a Base64 PNG. Writers emit a "PrimeContainers"
 * root holding each container's own serialization. Readers load the document and build one
 * container per child node of that root. When XML loading fails, the same stream is rewound and
 * deserialized, with type resolution limited by the nested binder, so readers need a seekable
 * stream.
 */
using System;
using System.Collections;
using System.Text;
using System.Xml;
using System.Drawing.Drawing2D;
using System.Drawing;
using System.Drawing.Imaging;
using System.Reflection;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Formatters.Binary;
using System.IO;
namespace DorroTo.RenderControl.Primes
{
    /// <summary>
    /// This is a static class, that all it does is returns Xml with the given containers
    /// and gets in Xml and returns the prime containers.
    /// </summary>
    public class PrimeConverter
    {
        #region Prime Container ArrayList Conversions

        /// <summary>
        /// Every element of lPCs must be a PrimeContainer or the cast throws; an empty list yields
        /// only the empty root element.
        /// </summary>
        public static string ConvertPrimeToString(ArrayList lPCs)
        {
            StringBuilder SB = new StringBuilder();
            XmlWriter W = XmlWriter.Create(SB, XmlSettingHelper.GetSettings());
            W.WriteStartElement("PrimeContainers");
            foreach (object oPC in lPCs)
            {
                PrimeContainer PC = (PrimeContainer)oPC;
                PC.GetSerialization(W);
            }
            W.WriteEndElement();
            // Flush pushes any buffered output into SB before it is turned into the returned
            // string.
            W.Flush();
            W.Close();

            return SB.ToString();
        }
        public static MemoryStream ConvertStringToMemoryStream(string str)
        {
            // The string is encoded as UTF-8 and the returned stream starts at position 0.
            return new MemoryStream(Encoding.UTF8.GetBytes(str));
        }

        public Stream ConvertPrimeToStream(ArrayList oP)
        {
            MemoryStream ms = new MemoryStream();
            // A null encoding makes the writer produce UTF-8.
            XmlTextWriter oTextXML = new XmlTextWriter(ms, null);
            oTextXML.Formatting = System.Xml.Formatting.Indented;

            oTextXML.WriteStartElement("PrimeContainers");
            for (int i = 0; i < oP.Count; i++)
            {
                PrimeContainer oPC = (PrimeContainer)oP[i];
                // WriteRaw inserts the container's text unescaped, so that text must already be
                // well-formed XML for the result to load.
                oTextXML.WriteRaw(oPC.GetSerialization());
            }
            oTextXML.WriteEndElement();
            oTextXML.Flush();

            // The stream is returned positioned at its end and the writer is not closed;
            // ConvertStreamToPrimes seeks to 0 before reading, so the two pair without an extra
            // rewind.
            return ms;
        }
        /// <summary>
        /// The xml data structure is compatible for XmlDocument,
        /// and the classes/structures can be compatible with serialization.
        /// This is for anything that has a top level Root XML Element of "PrimeContainers"
        /// etc.
        /// </summary>
        /// <param name="oS"></param>
        /// <returns></returns>
        public ArrayList ConvertStreamToPrimes(Stream oS)
        {
            // Stays null for a null stream, and also for an empty stream, which fails XML loading
            // and then skips the binary path.
            ArrayList oAL = null;

            if (oS != null)
            {
                oS.Seek(0, SeekOrigin.Begin);
                try
                {
                    XmlDocument oXD = new XmlDocument();
                    oXD.Load(oS);

                    XmlElement oXE = oXD.DocumentElement;
                    oAL = new ArrayList();
                    // Every child node of the root, not only elements, is handed to a new
                    // container.
                    foreach (XmlNode oXN in oXE)
                    {
                        PrimeContainer oPC = new PrimeContainer();
                        oPC.LoadSerialization(oXN);
                        oAL.Add(oPC);
                    }
                }
                //If there is a problem loading the data , see if the data is the BINARY stuff!  We do
                //have to check for some more consistant problems in the data to see if it is binary, but this is
                //pretty unlikely.
                catch (Exception eX)
                {
                    try
                    {
                        if (oS != null)
                        {
                            if (oS.Length > 0)
                            {
                                BinaryFormatter oBF = new BinaryFormatter();
                                oBF.Binder = new PrimeSerializationBinder();
                                // The failed XML load moved the position, so the stream is rewound
                                // before the binary read.
                                oS.Seek(0, SeekOrigin.Begin);
                                oAL = (ArrayList)oBF.Deserialize(oS);
                            }
                        }

                    }
                    catch (Exception eX2)
                    {
                        // The XML failure's message, source and stack trace become the message
                        // text, with the binary failure kept as the inner exception.
                        throw new System.Exception(eX.Message + Environment.NewLine + eX.Source + Environment.NewLine + eX.StackTrace, eX2);
                    }
                }
            }

            return oAL;
        }

        #endregion

        #region XML PrimeContainerList

        public Stream ConvertXmlPrimeToStream(PrimeContainerList oPCList)
        {
            return oPCList.GetSerialization();
        }

        public PrimeContainerList ConvertStreamToXmlPrimes(Stream oS)
        {
            // Unlike ConvertStreamToPrimes, a null stream gives an empty list rather than null,
            // and binary failures propagate unwrapped.
            PrimeContainerList oPCList = new PrimeContainerList();
            if (oS != null)
            {
                oS.Seek(0, SeekOrigin.Begin);
                try
                {
                    oPCList.LoadSerialization(oS);
                }
                catch
                {
                    ArrayList oAL = null;
                    BinaryFormatter oBF = new BinaryFormatter();
                    oBF.Binder = new PrimeSerializationBinder();
                    oS.Seek(0, SeekOrigin.Begin);
                    // The binary data must hold an ArrayList whose items are all PrimeContainers,
                    // or a cast throws.
                    oAL = (ArrayList)oBF.Deserialize(oS);
                    for (int i = 0; i < oAL.Count; i++)
                    {
                        PrimeContainer PC = (PrimeContainer)oAL[i];
                        oPCList.Add(PC);
                    }
                }
            }
            return oPCList;
        }

        #endregion

        #region Primes to 64 Bit Base

        public string PrimesToBase64(ArrayList oPCS, int ResolutionWidth, int ResolutionHeight)
        {
            //FIFO: all conversion of 64 bit data is done in primes to XML - no control pars needed, user has full control in Prime Converstion
            RenderDrawing oRD = new RenderDrawing();
            oRD.PrimeContainers = oPCS;
            string sRetVal = string.Empty;
            // Both resolution values must be positive or the Bitmap constructor throws.
            using (Bitmap bmp = new Bitmap(ResolutionWidth, ResolutionHeight))
            {
                using (Graphics g = Graphics.FromImage(bmp))
                {
                    oRD.DrawOnMe(g, bmp.Width, bmp.Height, true, true);
                    using (Image NewImage = bmp)
                    {
                        using (MemoryStream ms = new MemoryStream())
                        {
                            // PNG keeps the bitmap's alpha channel, so areas left undrawn stay
                            // transparent in the result.
                            NewImage.Save(ms, ImageFormat.Png);
                            sRetVal = Convert.ToBase64String(ms.ToArray());
                        }
                    }
                }
            }
            return sRetVal;
        }
        #endregion

        /// <summary>
        /// Restricts the legacy binary data to the types that prime containers are made of.
        /// </summary>
        private sealed class PrimeSerializationBinder : SerializationBinder
        {
            public override Type BindToType(string assemblyName, string typeName)
            {
                // Only the simple assembly name is compared, so version, culture or key
                // differences in the stored data still match.
                string sSimpleName = new AssemblyName(assemblyName).Name;
                Assembly oAssembly = null;
                if (sSimpleName == typeof(PrimeContainer).Assembly.GetName().Name)
                    oAssembly = typeof(PrimeContainer).Assembly;
                else if (sSimpleName == typeof(Image).Assembly.GetName().Name)
                    oAssembly = typeof(Image).Assembly;
                else if (sSimpleName == typeof(object).Assembly.GetName().Name)
                    oAssembly = typeof(object).Assembly;

                // throwOnError is false, so a type name not found in the chosen assembly gives
                // null and is rejected below.
                Type oType = (oAssembly != null) ? oAssembly.GetType(typeName, false) : null;
                // Delegates and delegate holders are refused, and core-library types pass only
                // from System, System.Collections or System.Collections.Generic; for example
                // System.Collections.ArrayList passes but System.IO.FileInfo is refused.
                if (oType == null || typeof(Delegate).IsAssignableFrom(oType) ||
                    typeName.StartsWith("System.DelegateSerializationHolder", StringComparison.Ordinal) ||
                    (oAssembly == typeof(object).Assembly && oType.Namespace != "System" &&
                     oType.Namespace != "System.Collections" && oType.Namespace != "System.Collections.Generic"))
                {
                    // This exception ends Deserialize; ConvertStreamToPrimes wraps it as the inner
                    // exception, while ConvertStreamToXmlPrimes lets it propagate.
                    throw new SerializationException("Type not allowed: " + typeName);
                }
                return oType;
            }
        }
    }
}
