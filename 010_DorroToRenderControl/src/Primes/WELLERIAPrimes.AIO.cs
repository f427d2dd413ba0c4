/*
 * Holds a tree of PrimeContainer items: each list's items own further lists through Children, and
 * the search methods recurse into them. The list can be written to XML, rebuilt from XML, and
 * hashed from its binary serialization while every item's GeneratingHashCode flag is switched on.
 * DrawingHashing turns a serialized drawing back into text and blanks the attributes of ID and
 * LayerID elements before passing it to the quote hash, so those values do not change the result.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Xml;
using System.Xml.Linq;
using System.IO;
using System.Drawing;
using System.Windows;
using System.Windows.Media.Media3D;
using System.Windows.Media.Animation;
using System.Windows.Controls;
using Microsoft.Win32;

using DorroTo.RenderControl;
using WeltaRia.WebCommon;
using WeltaRia.WebCommon.Encryption;

namespace DorroTo.RenderControl.Primes
{
    /// <summary>
    /// Adding any object that is not a PrimeContainer throws, so the casts to PrimeContainer in the
    /// loops below can rely on every stored item having that type.
    /// </summary>
    public class PrimeContainerList : WELLERIARenderControlBinarySerializationArrayList 
    {
        #region VariableDeclarations

        private const short m_iBinarySerializeVersion = 1;
        /// <summary>
        /// Mirrors the value last set on the items through GeneratingHashCode; it is false except
        /// while GenerateHashCode is running.
        /// </summary>
        private bool m_bGeneratingHashCode = false;
        #endregion

        #region constructors

        public PrimeContainerList() 
        {
        }

        public PrimeContainerList(int capacity) : base(capacity) 
        {
        }

        public PrimeContainerList(ICollection collection) : base(collection)
        {
        }

        #endregion

        #region Index overload

        public new PrimeContainer this[int indexin]
        {
            get
            {
                return (PrimeContainer)base[indexin];
            }
            set
            {
                // The type test rejects anything that is not a PrimeContainer before it reaches
                // the base list.
                if (value is PrimeContainer)
                {
                    PrimeContainer oPrime = (PrimeContainer)value;
                    base[indexin] = oPrime;
                    return;
                }

                throw new Exception("Exception occurred: Cannot add object of type " + value.GetType().ToString() + " to PrimeContainerList.");
            }
        }
        
        /// <summary>
        /// Overrides the object-typed Add so that base-class and deserialization paths are
        /// type-checked as well.
        /// </summary>
        public override int Add(object value)
        {
            if (value is PrimeContainer)
            {
                PrimeContainer oPrime = (PrimeContainer)value;
                return base.Add(oPrime);
            }   
            
            throw new Exception("Exception occurred: Cannot add object of type " + value.GetType().ToString() + " to PrimeContainerList.");
        }

        #endregion

        /// <summary>
        /// The writer is flushed but not closed, so the MemoryStream stays open and is returned
        /// with its position at the end; GetUnitDrawing resets Position to 0 before reading such a
        /// stream.
        /// </summary>
        public System.IO.Stream GetSerialization()
        {
            MemoryStream stream = new MemoryStream();
            XmlWriter textWriter = XmlWriter.Create(stream, XmlSettingHelper.GetSettings());
            // The root element gets a version attribute, and each item appends its own element
            // through the shared writer.
            textWriter.WriteStartElement("PrimeContainers");
            textWriter.WriteAttributeString("version", "1");
            for (int i = 0; i < this.Count; ++i)
            {
                this[i].GetSerialization(textWriter);
            }
            textWriter.WriteEndElement();
            textWriter.Flush();

            return stream;
        }

        /// <summary>
        /// Reads Length bytes in a single Read from the current position, so the stream should be
        /// at position 0; the new items are appended after any items already in the list.
        /// </summary>
        public void LoadSerialization(System.IO.Stream serializedData)
        {
            byte[] serializedValue = new byte[serializedData.Length];

            serializedData.Read(serializedValue, 0, (int)(serializedData.Length));

            //Convert the serialized value to a string

            string primeString = System.Text.Encoding.UTF8.GetString(serializedValue);

            //load the xml document with the string
            XmlDocument doc = new XmlDocument();
            // With no resolver, the document does not fetch external resources such as DTDs while
            // parsing.
            doc.XmlResolver = null;
            doc.LoadXml(primeString);

            XmlNode primeNode = doc.DocumentElement;

            // Every child of the root element becomes a new PrimeContainer, which loads its own
            // state from that node.
            for (int i = 0; i < primeNode.ChildNodes.Count; ++i)
            {
                XmlNode node = primeNode.ChildNodes[i];
                PrimeContainer prime = new PrimeContainer();

                prime.LoadSerialization(node);

                Add(prime);
            }
        }

        protected override short BinarySerializeVersion
        {
            get { return m_iBinarySerializeVersion; }
        }

        protected override Type ChildObjectType
        {
            get { return typeof(PrimeContainer); }
        }

        public bool GeneratingHashCode
        {
            get
            {
                return m_bGeneratingHashCode;
            }
            // Pushes the flag down to each contained item so that they all serialize in the same
            // mode.
            set
            {
                m_bGeneratingHashCode = value;

                foreach (object obj in this)
                {
                    PrimeContainer cont = (PrimeContainer) obj;
                    cont.GeneratingHashCode = value;
                }
            }
        }
        public uint GenerateHashCode()
        {
            return GenerateHashCode(true);
        }
        /// <summary>
        /// The flag is set only for the length of the binary serialization, and finally clears it
        /// to false even if serialization or hashing throws.
        /// </summary>
        public uint GenerateHashCode(bool ForDrawingHash)
        {
            try
            {
                GeneratingHashCode = ForDrawingHash;
                return HashCalculation.Hash(GetBinarySerialization());
            }
            finally
            {
                GeneratingHashCode = false;
            }
        }

        public bool ContainsImageRegion()
        {
            foreach (object o in this)
            {
                PrimeContainer pc = (PrimeContainer) o;
                if (pc.ContainsImageRegion())
                {
                    return true;
                }
            }
            return false;
        }
        /// <summary>
        /// Every element of primes is cast to PrimeContainer, so any other item type raises an
        /// InvalidCastException.
        /// </summary>
        public static bool Contains3DPrimes(ArrayList primes)
        {
            foreach (object o in primes)
            {
                PrimeContainer pc = (PrimeContainer) o;
                if(pc.Contains3DPrimes())
                {
                    return true;
                }
            }
            return false;
        }
        /// <summary>
        /// Depth-first hit test: a child match inside a container is preferred over that container
        /// itself. A container with no matching child is a candidate only when it is Selectable or
        /// OnlySelectable is false. Among candidates, higher SelectionOrder wins, and a tie goes to
        /// the smaller area. For example, A (order 1, area 100) loses to B (order 1, area 40), and
        /// both lose to C (order 2, area 500). When area is also equal, the first one found is
        /// kept.
        /// </summary>
        public PrimeContainer FindBestMatch(PointF pt, bool OnlySelectable)
        {
            PrimeContainer BestMatch = null;

            foreach (PrimeContainer o in this)
            {
                if (o.LimitsContains(pt, true))
                {
                    PrimeContainer oCurr = o.Children.FindBestMatch(pt, OnlySelectable);
                    if (oCurr == null)
                    {
                        if ((o.Selectable | (OnlySelectable == false)) == true)
                        {
                            oCurr = o;
                        }
                    }

                    if (oCurr != null)
                    {
                        if (BestMatch == null)
                        {
                            BestMatch = oCurr;
                        }
                        else
                        {
                            if (oCurr.SelectionOrder > BestMatch.SelectionOrder)
                            {
                                BestMatch = oCurr;
                            }
                            else if (oCurr.SelectionOrder == BestMatch.SelectionOrder)
                            {
                                double dWidthCurr = oCurr.Limits.Width * oCurr.Limits.Height;
                                double dWidthBestMatch = BestMatch.Limits.Width * BestMatch.Limits.Height;
                                if (dWidthCurr < dWidthBestMatch)
                                {
                                    BestMatch = oCurr;
                                }
                            }

                        }
                    }
                }
            }
            return BestMatch;
        }
        /// <summary>
        /// Returns the first top-level container that has a Draw3DMesh, among its own prims or its
        /// layers' prims, whose every position occurs exactly in hitMesh.Positions. A mesh with no
        /// positions matches at once, because TrueForAll is true for an empty list. Children are
        /// not searched.
        /// </summary>
        public PrimeContainer FindBestMatch3D(MeshGeometry3D hitMesh)
        {
            foreach (PrimeContainer o in this)
            {
                foreach (IDrawItems drawItem in o.oPrimes)
                {
                    if (drawItem.PrimeType == PrimeTypes.Draw3DMesh)
                    {
                        if ((drawItem as Draw3DMesh).Positions.TrueForAll(x => hitMesh.Positions.Contains(x)))
                        {
                            return o;
                        }
                    }
                }

                foreach (LayerContainer layer in o.oLayers)
                {
                    foreach (IDrawItems drawItem in layer.oPrimes)
                    {
                        if (drawItem.PrimeType == PrimeTypes.Draw3DMesh)
                        {
                            if ((drawItem as Draw3DMesh).Positions.TrueForAll(x => hitMesh.Positions.Contains(x)))
                            {
                                return o;
                            }
                        }
                    }
                }
            }
            return null;
        }
        public PrimeContainer FindByID(Guid ID)
        {
            // Guid.Empty never matches and returns null without walking the tree.
            if (ID != Guid.Empty)
            {
                // A container is checked before its children, so the first hit in depth-first
                // order is returned.
                foreach (PrimeContainer o in this)
                {
                    if (o.ID == ID)
                    {
                        return o;
                    }
                    else
                    {
                        PrimeContainer oCurr = o.Children.FindByID(ID);
                        if (oCurr != null)
                        {
                            return oCurr;
                        }
                    }
                }
            }
            return null;
        }
        /// <summary>
        /// Collects every match at every depth, so a parent and its child can both be returned.
        /// Repeated Guids in ID do not repeat results, and an empty ID list returns an empty list.
        /// </summary>
        public List<PrimeContainer> FindByID(List<Guid> ID)
        {
            List<PrimeContainer> oRetList = new List<PrimeContainer>();
            if (ID.Count > 0)
            {
                foreach (PrimeContainer o in this)
                {
                    if (ID.Contains(o.ID))
                    {
                        oRetList.Add(o);
                    }

                    List<PrimeContainer> chilPrimes = o.Children.FindByID(ID);
                    if (chilPrimes.Count > 0)
                    {
                        oRetList.AddRange(chilPrimes);
                    }
                }
            }
            return oRetList;
        }
        /// <summary>
        /// Searches depth-first for the container whose direct Children include oSearch. The result
        /// is null when oSearch is a top-level item of oList or is not in the tree.
        /// </summary>
        public static PrimeContainer FindParentPrimeContainer(PrimeContainer oSearch, PrimeContainerList oList)
        {
            PrimeContainer Parent = null;
            foreach (PrimeContainer prime in oList)
            {
                if (prime.Children.Contains(oSearch))
                {
                    Parent = prime;
                    break;
                }
                else
                {
                    Parent = FindParentPrimeContainer(oSearch, prime.Children);
                    if (Parent != null)
                    {
                        break;
                    }
                }
            }
            return Parent;
        }

        /// <summary>
        /// A layer stays visible only if its name exactly equals, case-sensitively, one of
        /// visibleLayers, so an empty sequence hides every layer. visibleLayers is enumerated again
        /// for each layer.
        /// </summary>
        public void SetLayersVisible(IEnumerable<string> visibleLayers)
        {
            foreach(var layer in GetAllLayers(this))
            {
                layer.Invisible = !visibleLayers.Any(x => x.Equals(layer.sLayerName));
            }
        }

        /// <summary>
        /// Gathers only the layers of the top-level containers, skipping containers whose oLayers
        /// is null; layers on child containers are not included.
        /// </summary>
        private static IEnumerable<LayerContainer> GetAllLayers(PrimeContainerList containerList)
        {
            List<LayerContainer> layers = new List<LayerContainer>();
            foreach(PrimeContainer primeContainer in containerList)
            {
                if (primeContainer.oLayers != null)
                {
                    foreach(LayerContainer layer in primeContainer.oLayers)
                    {
                        layers.Add(layer);
                    }
                }
            }
            return layers;
        }
    }

    internal static class XmlSettingHelper
    {
        /// <summary>
        /// Output is indented and has no XML declaration, so the serialized text starts directly
        /// with the root element.
        /// </summary>
        public static XmlWriterSettings GetSettings()
        {
            var xws = new XmlWriterSettings();
            xws.Indent = true;
            xws.OmitXmlDeclaration = true;
            return xws;
        }
    }
    internal static partial class HashCalculation 
    {
        // "m" and "r" are mixing constants generated offline.
        // They're not really "magic", they just happen to work well.
        private const uint m = 0x5bd1e995;
        private const int r = 24;

        /// <summary>
        /// Passes a constant second argument, so the result depends only on the bytes in data.
        /// </summary>
        public static uint Hash(byte[] data)
        {
            return Hash(data, 0xc58f1a7b);
        }
    }

    public class DrawingHashing 
    {
        /// <summary>
        /// A null or empty stream gives an empty drawing string, which is then hashed.
        /// </summary>
        public static string GetHashCodeForDrawing(Stream data, 
                                                    QuoteHashCodeType HashCodeType, 
                                                    QuoteHashCodeTypeVersion QuoteHashCodeTypeVersion)
        {
            return Hash.CalculateQuoteHashAsText(GetDrawingString(GetUnitDrawing(data)), 
                                                    HashCodeType, 
                                                    QuoteHashCodeTypeVersion);
        }
        /// <summary>
        /// CheckDigit is the length of the normalized drawing string; for example, a 1200-character
        /// string gives 1200.
        /// </summary>
        public static string GetHashCodeForDrawing(string sSerializedPrimes, out int CheckDigit, QuoteHashCodeType HashCodeType, QuoteHashCodeTypeVersion QuoteHashCodeTypeVersion)
        {
            string DrawingString = GetDrawingString(sSerializedPrimes);
            CheckDigit = DrawingString.Length;
            return Hash.CalculateQuoteHashAsText(DrawingString, 
                                                 HashCodeType,
                                                 QuoteHashCodeTypeVersion);
        }
        public static string GetUnitDrawing(Stream Primes)
        {
            string retstring = "";

            if (Primes != null)
            {
                if (Primes.Length > 0)
                {
                    byte[] serializedValue = null;

                    serializedValue = new byte[Primes.Length];

                    // Rewinding first makes streams returned by GetSerialization, which end
                    // positioned at their end, readable in full.
                    Primes.Position = 0;
                    Primes.Read(serializedValue, 0, (int)(Primes.Length));
                    //Convert the serialized value to a string
                    retstring = System.Text.Encoding.UTF8.GetString(serializedValue);
                }
            }
            return retstring;
        }
        /// <summary>
        /// Returns an empty string for null or empty input; otherwise the text must be well-formed
        /// XML, or Parse throws.
        /// </summary>
        public static string GetDrawingString(string Data)
        {
            string retstring = "";

            if (Data != null)
            {
                if (Data.Length > 0)
                {
                    //load the xml document with the string
                    XDocument doc = XDocument.Parse(Data, LoadOptions.PreserveWhitespace);

                    // Selects every attribute of elements named ID, not attributes named ID, so an
                    // element written as ID x="abc" becomes ID x="". The element itself and its
                    // position stay in place.
                    var IDAttributes = from a in doc.Descendants("ID").Attributes()
                                       select a;

                    foreach (var IDA in IDAttributes)
                    {
                        IDA.Value = string.Empty;
                    }

                    var LayerIDAttributes = from a in doc.Descendants("LayerID").Attributes()
                                            select a;

                    foreach (var LayerIDA in LayerIDAttributes)
                    {
                        LayerIDA.Value = string.Empty;
                    }

                    // Whitespace kept at parse time and written without reformatting means the
                    // output differs from the input only in the blanked attribute values and in
                    // any changes XDocument makes when it writes the document back out.
                    retstring = doc.ToString(SaveOptions.DisableFormatting);
                }
            }
            return retstring;
        }
    }
}
