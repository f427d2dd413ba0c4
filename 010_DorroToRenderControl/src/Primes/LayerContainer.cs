using System;
using System.Runtime.Serialization;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Xml;
using System.Text;
using System.Globalization;

namespace DorroTo.RenderControl.Primes
{
    /// <summary>
    /// A series of primes and properties about the primes.
    /// </summary>
    [Serializable]
    public class LayerContainer : WELLERIARenderControlBinarySerialization,
        ISerializable, IComparable
    {
        #region Declarations...

        /// <summary>
        /// Written first by GetBinarySerialization. LoadBinarySerialization accepts any stored
        /// version from 1 up to this value and throws for a higher or non-positive one, so stored
        /// version 1 still loads while 3 is refused.
        /// </summary>
        const short m_iBinarySerializeVersion = 2;

        /// <summary>
        /// Backing field for GeneratingHashCode. While it is true, GetBinarySerialization writes no
        /// oLayerID, so the bytes depend on the layer's content and not on its per-instance Guid.
        /// </summary>
        private bool m_bGeneratingHashCode;

        /// <summary>
        /// A unique representation of this container in memory.
        /// </summary>
        public Guid oLayerID;

        /// <summary>
        /// A indentifier that can be read.
        /// </summary>
        public string sLayerName;

        /// <summary>
        /// Contains a string that can be used to display this layer's sLayerName
        /// in the User Interface.
        /// </summary>
        public string sDisplayName;

        /// <summary>
        /// The primes that make up this layer.
        /// </summary>
        public ArrayList oPrimes;

        /// <summary>
        /// This is a generic identifier. Theoretically the user of the class can
        /// assign anything to this property.
        /// </summary>
        public object Tag;

        /// <summary>
        /// The bounding rectangle of all the primes encapsulated in this container.
        /// </summary>
        public RectangleF Limits;

        /// <summary>
        /// The color that objects in the layer drawing should be drawn with if
        /// the primes' colors are not used.
        /// </summary>
        public Color color;

        /// <summary>
        /// This tells me to save the drawing Limits as a polygon.
        /// </summary>
        public bool bSaveAsPoly;

        /// <summary>
        /// This tells me to save the drawing Limits as a polygon and close
        /// the polygon.
        /// </summary>
        public bool bClosePoly;

        /// <summary>
        /// Should this layer be visible in drawings?
        /// </summary>
        public bool Invisible;

        /// <summary>
        /// Starts as DRAWORDER_NOTSET in the constructor. The binary writer always stores it, while
        /// the XML writer stores it only when it holds another value. InsertPrimeInOrder orders
        /// primes by each prime's own DrawOrder, not by this field.
        /// </summary>
        public  int DrawOrder;

        /// <summary>
        /// Sentinel for an unset draw order. GetSerialization omits the DrawOrder element when the
        /// field equals it, and the ISerializable and XML loaders restore it when the stored value
        /// is missing.
        /// </summary>
        public const int DRAWORDER_NOTSET = int.MaxValue;
        /// <summary>
        /// Null until the first successful add and set back to null by
        /// ClearCustomDrawingInformation, so every reader here checks for null first. SmartClone
        /// shares the same instance; GetClone gives the copy its own dictionary.
        /// </summary>
        private Dictionary<string, string> m_dctCustomDrawingInformation;
        #endregion

        #region Constructors...

        /// <summary>
        /// Create an empty container of primes.
        /// </summary>
        public LayerContainer() : this("")
        {
        }

        /// <summary>
        /// Create an empty container of primes with a LayerName or Tag.
        /// </summary>
        /// <param name="name"></param>
        public LayerContainer(string name)
        {
            // Each new layer gets a fresh Guid. GetClone then overwrites it with the source's
            // Guid, while SmartClone keeps the new one.
            this.oLayerID = Guid.NewGuid();
            // The parameterless constructor passes an empty string. Callers should not pass null,
            // because CompareTo and GetSerialization call methods on sLayerName.
            this.sLayerName = name;
            // The layer starts empty. color stays the default Color value, Limits is an empty
            // rectangle, and Tag, sDisplayName and the custom dictionary stay null.
            this.oPrimes = new ArrayList();
            this.bSaveAsPoly = false;
            this.bClosePoly = false;
            this.Invisible = false;
            DrawOrder = DRAWORDER_NOTSET;
        }
        #endregion

        #region CompareTo...
        /// <summary>
        /// Works as an equality test, not an ordering: it returns 0 only when names match ignoring
        /// case, ARGB values match, Invisible matches, both layers hold the same number of primes,
        /// and each prime of this layer finds some prime in the other layer that compares 0 with
        /// it; otherwise it returns -1, never a positive value. The lookup ignores position, so a
        /// layer holding {a, b} compares 0 with one holding {b, a}.
        /// </summary>
        public int CompareTo(object obj)
        {
            int returnCompareValue = 0;

            // A non-LayerContainer argument makes this cast throw InvalidCastException; a null
            // argument passes the cast and throws NullReferenceException on the next line.
            LayerContainer otherLC = (LayerContainer)obj;
            // ToUpper uses the current culture. ToArgb compares the packed channel values, so a
            // named color and an unnamed one with the same channels count as equal.
            if ((otherLC.sLayerName.ToUpper() == this.sLayerName.ToUpper()) &&
                (otherLC.color.ToArgb() == this.color.ToArgb()) &&
                (otherLC.Invisible == this.Invisible))
            {
                // Checking the counts first means the loop below only has to show that each of
                // this layer's primes has a match in the other list.
                if (this.oPrimes.Count == otherLC.oPrimes.Count)
                {
                    for (int iPrime = 0; iPrime < this.oPrimes.Count; iPrime++)
                    {
                        // Reset for each prime of this layer, so one unmatched prime is enough to
                        // give -1.
                        bool AreSame = false;

                        Object objThisPrime = this.oPrimes[iPrime];
                        // A prime that does not implement IComparable can never set AreSame, so
                        // its presence makes the whole comparison return -1.
                        if (objThisPrime is IComparable)
                        {
                            IComparable ThisPrime = (IComparable)objThisPrime;
                            // Scans the whole other list without stopping at the first hit, and
                            // any prime comparing 0 sets the flag.
                            for (int iIn = 0; iIn < otherLC.oPrimes.Count; iIn++)
                            {
                                Object objOtherPrime = otherLC.oPrimes[iIn];
                                if (objOtherPrime is IComparable)
                                {
                                    IComparable OtherPrime =
                                        (IComparable)objOtherPrime;
                                    if (ThisPrime.CompareTo(OtherPrime) == 0)
                                    {
                                        AreSame = true;
                                    }
                                }
                            }
                        }
                        // The first prime without a match ends the scan; the remaining primes are
                        // not checked.
                        if (AreSame == false)
                        {
                            returnCompareValue = -1;
                            break;
                        }
                    }
                }
                else
                {
                    returnCompareValue = -1;
                }
            }
            else
            {
                returnCompareValue = -1;
            }

            return returnCompareValue;
        }
        #endregion

        #region Constructors and serialization...

        /// <summary>
        /// Create an empty container of primes by deserializing the data passed
        /// in.
        /// </summary>
        /// <param name="info">Serialization info from the .NET Framework.</param>
        /// <param name="c">Serialization context from the .NET Framework.</param>
        private LayerContainer(SerializationInfo info, StreamingContext c)
        {
            // sLayerName, oPrimes, Tag and Limits are read with no try block, so data missing any
            // of these keys makes GetValue throw and deserialization fails. Each later key is read
            // inside its own try, so data written without it still loads and that field gets the
            // default shown in its catch.
            object obj = info.GetValue("sLayerName", typeof(string));
            this.sLayerName = (string)obj;
            obj = info.GetValue("oPrimes", typeof(ArrayList));
            this.oPrimes = (ArrayList)obj;
            obj = info.GetValue("Tag", typeof(object));
            this.Tag = obj;
            obj = info.GetValue("Limits", typeof(RectangleF));
            this.Limits = (RectangleF)obj;
            try
            {
                // GetObjectData stores the Guid as a string. A missing key or a string that does
                // not parse as a Guid both lead to a fresh Guid.
                obj = info.GetValue("LayerID", typeof(string));
                this.oLayerID = new Guid((string)obj);
            }
            catch
            {
                this.oLayerID = Guid.NewGuid();
            }
            try
            {
                // GetObjectData writes an int ARGB value; data holding a string is still read
                // through the string conversion.
                obj = info.GetValue("Color", typeof(object));
                if (obj is int)
                {
                    this.color = Color.FromArgb((int)obj);
                }
                else
                {
                    this.color = MyUtility.ConvertStringToColor((string)obj);
                }
            }
            catch
            {
                // Any failure, including a value that is neither an int nor a string, gives White.
                // A layer built by the constructor instead starts with the default Color value.
                this.color = Color.White;
            }
            try
            {
                obj = info.GetValue("SaveAsPoly", typeof(bool));
                this.bSaveAsPoly = (bool)obj;
            }
            catch
            {
                this.bSaveAsPoly = false;
            }
            try
            {
                obj = info.GetValue("Invisible", typeof(bool));
                this.Invisible = (bool)obj;
            }
            catch
            {
                this.Invisible = false;
            }
            try
            {
                // Data written without DrawOrder restores DRAWORDER_NOTSET.
                obj = info.GetValue("DrawOrder", typeof(int));
                this.DrawOrder = (int)obj;
            }
            catch
            {
                this.DrawOrder = DRAWORDER_NOTSET;
            }
            try
            {
                obj = info.GetValue("DisplayName", typeof(string));
                this.sDisplayName = (string)obj;
            }
            catch
            {
                // A missing DisplayName stays null, which matches a layer built by the
                // constructor.
                this.sDisplayName = null;
            }
            try
            {
                obj = info.GetValue("ClosePoly", typeof(bool));
                this.bClosePoly = (bool)obj;
            }
            catch
            {
                this.bClosePoly = false;
            }
            try
            {
                obj = info.GetValue("CustomDrawingInformation", typeof(Dictionary<string, string>));
                this.m_dctCustomDrawingInformation = (Dictionary<string, string>)obj;
            }
            catch
            {
                // Missing custom information leaves the field null, the same state as a layer that
                // never had any entries.
                this.m_dctCustomDrawingInformation = null;
            }
        }

        /// <summary>
        /// Serialize a container of primes.
        /// </summary>
        /// <param name="info">Serialization info from the .NET Framework.</param>
        /// <param name="context">Serialization context from the .NET Framework.
		/// </param>
        public void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // Each key written here is read back under the same name by the private constructor.
            // LayerID goes out as a string and Color as an int ARGB value, which are the forms
            // that constructor reads first.
            info.AddValue("sLayerName", this.sLayerName);
            // oPrimes and Tag are stored as object graphs, so the formatter needs every prime and
            // the Tag object to be serializable.
            info.AddValue("oPrimes", this.oPrimes);
            info.AddValue("Tag", this.Tag);
            info.AddValue("Limits", this.Limits);
            info.AddValue("LayerID", this.oLayerID.ToString());
			info.AddValue("Color", this.color.ToArgb());
            info.AddValue("SaveAsPoly", this.bSaveAsPoly);
            info.AddValue("Invisible", this.Invisible);
            info.AddValue("DrawOrder", this.DrawOrder);
            info.AddValue("DisplayName", this.sDisplayName);
            info.AddValue("ClosePoly", this.bClosePoly);
            // A null dictionary is stored as null and comes back as null.
            info.AddValue("CustomDrawingInformation", this.m_dctCustomDrawingInformation);
        }
        #endregion

        #region Convert Primes of a LayerContainer to a polyLine (arrayList of floats)...

        /// <summary>
        /// Builds LWPOLYLINE vertices as float[3] {x, y, bulge} from the lines and arcs in
        /// alDrawPrimes. After choosing a first prime and its direction, it keeps scanning the
        /// unused primes for one with an endpoint within Tolerance of currentPoint. On a hit it
        /// appends the joining point as a vertex and moves currentPoint to that prime's other end.
        /// Text primes are consumed without a vertex. Primes that never come within Tolerance are
        /// left out. Example: a single line (0,0)-(5,0), unsorted, gives vertices (5,0) then (0,0)
        /// when bClosePoly is false. The closing behavior reads this layer's bClosePoly, not
        /// anything in the list passed in.
        /// </summary>
        public ArrayList ConvertToPoly(ArrayList alDrawPrimes, double Tolerance, bool NeedSort)
        {
            // Zero or fewer primes returns an empty list without touching the state below.
            if (alDrawPrimes.Count <= 0)
            {
                return new ArrayList();
            }
            // alDrawnPrimes holds the indices, as boxed ints, of primes already used.
            // ArrayList.Contains compares them with Equals, so the int lookups below match.
            ArrayList alDrawnPrimes = new ArrayList();
            ArrayList alPolyLines = new ArrayList();
            PointF currentPoint = new PointF(0f, 0f);
            int iClosestPrime = 0;
            // bulge becomes the first vertex. For a line its third value stays 0, meaning a
            // straight segment.
            float[] bulge = new float[3];
            if (NeedSort == true)
            {
                // When sorting, the Tolerance argument is discarded and rebuilt as 75 percent of
                // the shortest line or arc Length. Example: lengths 4, 2 and 10 give a Tolerance
                // of 1.5.
                Tolerance = double.MaxValue;
                //find start point
                //Select the point with the greater y value as the starting point
                if (alDrawPrimes.Count > 0)
                {
                    // Seeds currentPoint with prime 0's first endpoint so the search for the
                    // highest Y starts from a real point. Any other type leaves it at (0,0).
                    // Matching on the full runtime type name means only exactly DrawLine and
                    // DrawArc are recognized, not subclasses.
                    switch (alDrawPrimes[0].GetType().ToString())
                    {
                        case "DorroTo.RenderControl.Primes.DrawLine":
                            currentPoint =
                                new PointF(((DrawLine)alDrawPrimes[0]).X1,
                                ((DrawLine)alDrawPrimes[0]).Y1);
                            break;
                        case "DorroTo.RenderControl.Primes.DrawArc":
                            currentPoint =
                                new PointF(((DrawArc)alDrawPrimes[0]).X1,
                                ((DrawArc)alDrawPrimes[0]).Y1);
                            break;
                    }
                }
                // Finds the endpoint with the greatest Y among all lines and arcs and remembers
                // the prime that owns it. The comparison is strict, so on equal Y the earlier
                // endpoint wins.
                for (int iOut = 0; iOut < alDrawPrimes.Count; iOut++)
                {
                    switch (alDrawPrimes[iOut].GetType().ToString())
                    {
                        case "DorroTo.RenderControl.Primes.DrawLine":
                            DrawLine extractedLLine;
                            extractedLLine = (DrawLine)alDrawPrimes[iOut];

                            if (extractedLLine.Length < Tolerance)
                            {
                                Tolerance = extractedLLine.Length;
                            }

                            if (currentPoint.Y < extractedLLine.Y1)
                            {
                                currentPoint =
                                    new PointF(extractedLLine.X1, extractedLLine.Y1);
                                iClosestPrime = iOut;
                            }

                            if (currentPoint.Y < extractedLLine.Y2)
                            {
                                currentPoint =
                                    new PointF(extractedLLine.X2, extractedLLine.Y2);
                                iClosestPrime = iOut;
                            }
                            break;
                        case "DorroTo.RenderControl.Primes.DrawArc":
                            DrawArc extractedLArc;
                            extractedLArc = (DrawArc)alDrawPrimes[iOut];

                            if (extractedLArc.Length < Tolerance)
                            {
                                Tolerance = extractedLArc.Length;
                            }

                            if (currentPoint.Y < extractedLArc.Y1)
                            {
                                currentPoint =
                                    new PointF(extractedLArc.X1, extractedLArc.Y1);
                                iClosestPrime = iOut;
                            }
                            if (currentPoint.Y < extractedLArc.Y2)
                            {
                                currentPoint =
                                    new PointF(extractedLArc.X2, extractedLArc.Y2);
                                iClosestPrime = iOut;
                            }
                            break;
                    }
                }
                // Scaling to 75 percent of the shortest segment keeps a prime from matching its
                // own far end or skipping past a short neighbor.
                Tolerance = Tolerance * .75;
                // Marks the starting prime as used so the chaining loop below cannot pick it
                // again.
                alDrawnPrimes.Add(iClosestPrime);
                switch (alDrawPrimes[iClosestPrime].GetType().ToString())
                {
                    case "DorroTo.RenderControl.Primes.DrawLine":
                        DrawLine firstLine;
                        firstLine = (DrawLine)alDrawPrimes[iClosestPrime];
                        // Picks the direction of the first line from the highest point. Example:
                        // X1,Y1 = (0,5), X2,Y2 = (3,1): both checks pass, so the vertex is (0,5)
                        // and the chain continues from (3,1). With (3,5) and (0,1) only the first
                        // check passes, so the vertex is (0,1) and the chain continues from (3,5).
                        if (currentPoint.X <= firstLine.X1)
                        {
                            currentPoint = new PointF(firstLine.X1, firstLine.Y1);
                            bulge[0] = firstLine.X2;
                            bulge[1] = firstLine.Y2;
                            bulge[2] = 0;
                        }
                        if (currentPoint.X <= firstLine.X2)
                        {
                            currentPoint = new PointF(firstLine.X2, firstLine.Y2);
                            bulge[0] = firstLine.X1;
                            bulge[1] = firstLine.Y1;
                            bulge[2] = 0;
                        }
                        break;
                    case "DorroTo.RenderControl.Primes.DrawArc":
                        DrawArc firstArc;
                        firstArc = (DrawArc)alDrawPrimes[iClosestPrime];
                        if (currentPoint.X <= firstArc.X1)
                        {
                            currentPoint = new PointF(firstArc.X1, firstArc.Y1);
                            bulge[0] = firstArc.X2;
                            bulge[1] = firstArc.Y2;
                        }
                        if (currentPoint.X <= firstArc.X2)
                        {
                            currentPoint = new PointF(firstArc.X2, firstArc.Y2);
                            bulge[0] = firstArc.X1;
                            bulge[1] = firstArc.Y1;
                        }
                        // The bulge is the tangent of a quarter of EndAngle taken in degrees and
                        // converted to radians, the DXF bulge form tan(angle / 4). Its sign here
                        // depends only on whether X1 is left of X2.
                        double derivative = Math.Abs(Math.Tan(PrimeHelper.ConvertDegreesToRadians(firstArc.EndAngle / 4.0)));
                        if (firstArc.X1 < firstArc.X2)
                        {
                            bulge[2] = Convert.ToSingle(derivative);
                        }
                        else
                        {
                            bulge[2] = -1 * Convert.ToSingle(derivative);
                        }
                        break;
                }
                // Adds the first vertex. The chaining loop always adds the joining point of each
                // later prime, so the first prime's far end is never added twice.
                alPolyLines.Add(bulge);
            }
            else
            {
                // Without sorting, the chain starts at the first line or arc (prime 0 when it is
                // one), and its orientation is chosen by whichever endpoint lies closer to prime 1.
                while (iClosestPrime < alDrawPrimes.Count - 1 &&
                    alDrawPrimes[iClosestPrime].GetType() != typeof(DrawLine) &&
                    alDrawPrimes[iClosestPrime].GetType() != typeof(DrawArc))
                {
                    // Stops at the last index even when no line or arc exists, so iClosestPrime is
                    // always a valid index.
                    iClosestPrime++;
                }
                // The starting index counts as used even when that prime is not a line or arc; it
                // then never adds a vertex.
                alDrawnPrimes.Add(iClosestPrime);
                // Both points stay (0,0) unless prime 1 is a line or arc. With a single prime, or
                // a different type at index 1, the choice below measures against the origin.
                PointF[] orgChkPt = new PointF[2];
                if (alDrawPrimes.Count > 1)
                {
                    if (alDrawPrimes[1] is DrawLine)
                    {
                        orgChkPt[0] = new PointF(((DrawLine)alDrawPrimes[1]).X1, ((DrawLine)alDrawPrimes[1]).Y1);
                        orgChkPt[1] = new PointF(((DrawLine)alDrawPrimes[1]).X2, ((DrawLine)alDrawPrimes[1]).Y2);
                    }
                    else if (alDrawPrimes[1] is DrawArc)
                    {
                        orgChkPt[0] = new PointF(((DrawArc)alDrawPrimes[1]).X1, ((DrawArc)alDrawPrimes[1]).Y1);
                        orgChkPt[1] = new PointF(((DrawArc)alDrawPrimes[1]).X2, ((DrawArc)alDrawPrimes[1]).Y2);
                    }
                }
                switch (alDrawPrimes[iClosestPrime].GetType().ToString())
                {
                    case "DorroTo.RenderControl.Primes.DrawLine":
                        DrawLine firstLine;
                        firstLine = (DrawLine)alDrawPrimes[iClosestPrime];
                        // Starts at X1 when X2 lies closer to prime 1's first endpoint, so the
                        // chain heads toward prime 1. Example: line (0,0)-(5,0) with prime 1
                        // starting at (5,1): distances 1 and about 5.1, so the vertex is (0,0) and
                        // the chain continues from (5,0). On equal distances the else branch
                        // starts at X2.
                        if (Math.Sqrt(Math.Pow((orgChkPt[0].X - firstLine.X2), 2) + Math.Pow((orgChkPt[0].Y - firstLine.Y2), 2)) <
                            Math.Sqrt(Math.Pow((orgChkPt[0].X - firstLine.X1), 2) + Math.Pow((orgChkPt[0].Y - firstLine.Y1), 2)))
                        {
                            currentPoint = new PointF(firstLine.X2, firstLine.Y2);
                            bulge[0] = firstLine.X1;
                            bulge[1] = firstLine.Y1;
                            bulge[2] = 0;
                        }
                        else
                        {
                            currentPoint = new PointF(firstLine.X1, firstLine.Y1);
                            bulge[0] = firstLine.X2;
                            bulge[1] = firstLine.Y2;
                            bulge[2] = 0;
                        }
                        break;
                    case "DorroTo.RenderControl.Primes.DrawArc":
                        DrawArc firstArc;
                        firstArc = (DrawArc)alDrawPrimes[iClosestPrime];
                        if (Math.Sqrt(Math.Pow((orgChkPt[0].X - firstArc.X2), 2) + Math.Pow((orgChkPt[0].Y - firstArc.Y2), 2)) <
                            Math.Sqrt(Math.Pow((orgChkPt[0].X - firstArc.X1), 2) + Math.Pow((orgChkPt[0].Y - firstArc.Y1), 2)))
                        {
                            currentPoint = new PointF(firstArc.X2, firstArc.Y2);
                            bulge[0] = firstArc.X1;
                            bulge[1] = firstArc.Y1;
                        }
                        else
                        {
                            currentPoint = new PointF(firstArc.X1, firstArc.Y1);
                            bulge[0] = firstArc.X2;
                            bulge[1] = firstArc.Y2;
                        }
                        // Bulge sign for the starting arc: when the vertex lies left of
                        // currentPoint the sign follows X1 < X2; when it lies right, or has the
                        // same X and a greater Y, the sign is flipped; otherwise it follows X1 <
                        // X2 again. Example: X1 = 0, X2 = 4, vertex at x = 0 and currentPoint at x
                        // = 4 gives a positive bulge.
                        double derivative = Math.Abs(Math.Tan(PrimeHelper.ConvertDegreesToRadians(firstArc.EndAngle / 4.0)));
                        if (bulge[0] < currentPoint.X)
                        {
                            if (firstArc.X1 < firstArc.X2)
                            {
                                bulge[2] = Convert.ToSingle(derivative);
                            }
                            else
                            {
                                bulge[2] = -1 * Convert.ToSingle(derivative);
                            }
                        }
                        else if (bulge[0] > currentPoint.X || bulge[1] > currentPoint.Y)
                        {
                            if (firstArc.X1 < firstArc.X2)
                            {
                                bulge[2] = -1 * Convert.ToSingle(derivative);
                            }
                            else
                            {
                                bulge[2] = Convert.ToSingle(derivative);
                            }
                        }
                        else
                        {
                            if (firstArc.X1 < firstArc.X2)
                            {
                                bulge[2] = Convert.ToSingle(derivative);
                            }
                            else
                            {
                                bulge[2] = -1 * Convert.ToSingle(derivative);
                            }
                        }
                        break;
                }
                // Only a line or arc start adds a vertex. Otherwise the list begins with chain
                // vertices and currentPoint is still (0,0) when chaining starts.
                if (alDrawPrimes[iClosestPrime].GetType() == typeof(DrawLine) ||
                    alDrawPrimes[iClosestPrime].GetType() == typeof(DrawArc))
                {
                    alPolyLines.Add(bulge);
                }
            }
            // previousPoint keeps the joining point of the latest match; it becomes that prime's
            // vertex.
            PointF previousPoint = new PointF(currentPoint.X, currentPoint.Y);
            // Makes at most one pass per prime, each pass scanning every unused prime, so primes
            // listed out of order still join within the limit. One pass can chain several primes
            // when they appear in order.
            for (int iSortLoop = 0; iSortLoop < alDrawPrimes.Count; iSortLoop++)
            {
                // Ends early once every index is used. Any type other than a line, arc or text is
                // never marked used, so with such a prime present all passes run.
                if (alDrawnPrimes.Count == alDrawPrimes.Count)
                {
                    break;
                }

                for (int iDraw = 0; iDraw < alDrawPrimes.Count; iDraw++)
                {
                    if (!alDrawnPrimes.Contains(iDraw))
                    {
                        bool bChained = false;
                        switch (alDrawPrimes[iDraw].GetType().ToString())
                        {
                            // Text primes are marked used without a vertex, so they do not block
                            // the early end.
                            case "DorroTo.RenderControl.Primes.DrawText":
                                alDrawnPrimes.Add(iDraw);
                                break;
                            case "DorroTo.RenderControl.Primes.DrawLine":
                                DrawLine line;
                                line = (DrawLine)alDrawPrimes[iDraw];
                                // Uses strict less-than against Tolerance; DrawDXFAsPoly passes
                                // 0.05. Example: currentPoint (1,1) and a line from (1,1.04) to
                                // (4,1): distance 0.04 joins, and currentPoint moves to (4,1).
                                // When only X2 is close, the prime is walked backwards and
                                // currentPoint moves to X1.
                                if (Math.Sqrt(Math.Pow((currentPoint.X - line.X1), 2) +
                                    Math.Pow((currentPoint.Y - line.Y1), 2)) < Tolerance)
                                {
                                    previousPoint = new PointF(currentPoint.X, currentPoint.Y);
                                    currentPoint = new PointF(line.X2, line.Y2);
                                    bChained = true;
                                }
                                else
                                {
                                    if (Math.Sqrt(Math.Pow((currentPoint.X - line.X2), 2) +
                                        Math.Pow((currentPoint.Y - line.Y2), 2)) < Tolerance)
                                    {
                                        previousPoint = new PointF(currentPoint.X, currentPoint.Y);
                                        currentPoint = new PointF(line.X1, line.Y1);
                                        bChained = true;
                                    }
                                }
                                break;
                            // Arcs join by the same endpoint distance test as lines.
                            case "DorroTo.RenderControl.Primes.DrawArc":
                                DrawArc arc;
                                arc = (DrawArc)alDrawPrimes[iDraw];
                                if (Math.Sqrt(Math.Pow((currentPoint.X - arc.X1), 2) +
                                    Math.Pow((currentPoint.Y - arc.Y1), 2)) < Tolerance)
                                {
                                    previousPoint = new PointF(currentPoint.X, currentPoint.Y);
                                    currentPoint = new PointF(arc.X2, arc.Y2);
                                    bChained = true;
                                }
                                else
                                {
                                    if (Math.Sqrt(Math.Pow((currentPoint.X - arc.X2), 2) +
                                        Math.Pow((currentPoint.Y - arc.Y2), 2)) < Tolerance)
                                    {
                                        previousPoint = new PointF(currentPoint.X, currentPoint.Y);
                                        currentPoint = new PointF(arc.X1, arc.Y1);
                                        bChained = true;
                                    }
                                }
                                break;
                        }

                        // The vertex added for a joined prime is the point where it meets the
                        // chain, with a bulge of 0 until the arc step below sets it. The far end
                        // waits to become the next joining point, or the final vertex after the
                        // loops.
                        if (bChained == true)
                        {
                            alDrawnPrimes.Add(iDraw);
                            float[] currentBulge = new float[3];
                            currentBulge[0] = previousPoint.X;
                            currentBulge[1] = previousPoint.Y;
                            currentBulge[2] = 0;
                            alPolyLines.Add(currentBulge);

                            switch (alDrawPrimes[iDraw].GetType().ToString())
                            {
                                // For an arc, the bulge of the vertex just added is set with the
                                // same sign rules used for an unsorted starting arc. The inner
                                // switch matches DrawArc again.
                                case "DorroTo.RenderControl.Primes.DrawArc":
                                    {
                                        switch (alDrawPrimes[iDraw].GetType().ToString())
                                        {
                                            case "DorroTo.RenderControl.Primes.DrawArc":
                                                DrawArc lArc = (DrawArc)alDrawPrimes[iDraw];
                                                // SortBulg is the array just added to alPolyLines,
                                                // and it is changed in place.
                                                float[] SortBulg = (float[])alPolyLines[alPolyLines.Count - 1];
                                                double derivative = Math.Abs(Math.Tan(PrimeHelper.ConvertDegreesToRadians(lArc.EndAngle / 4.0)));
                                                if (SortBulg[0] < currentPoint.X)
                                                {
                                                    if (lArc.X1 < lArc.X2)
                                                    {
                                                        SortBulg[2] = Convert.ToSingle(derivative);
                                                    }
                                                    else
                                                    {
                                                        SortBulg[2] = -1 * Convert.ToSingle(derivative);
                                                    }
                                                }
                                                else if (SortBulg[0] > currentPoint.X || SortBulg[1] > currentPoint.Y)
                                                {
                                                    if (lArc.X1 < lArc.X2)
                                                    {
                                                        SortBulg[2] = -1 * Convert.ToSingle(derivative);
                                                    }
                                                    else
                                                    {
                                                        SortBulg[2] = Convert.ToSingle(derivative);
                                                    }
                                                }
                                                else
                                                {
                                                    if (lArc.X1 < lArc.X2)
                                                    {
                                                        SortBulg[2] = Convert.ToSingle(derivative);
                                                    }
                                                    else
                                                    {
                                                        SortBulg[2] = -1 * Convert.ToSingle(derivative);
                                                    }
                                                }
                                                alPolyLines[alPolyLines.Count - 1] = SortBulg;
                                                break;
                                        }
                                    }
                                    break;
                            }
                        }
                    }
                }
            }
            // Runs once after all scan passes, so an open polyline gets the current end point
            // appended once. When bClosePoly is set, no closing vertex is added because the
            // closed flag (70 = 1) implies the last edge.
            if (!bClosePoly)
            {
                // The final point of an open chain is appended here, once, after all passes.
                float[] sbulge = new float[3];
                sbulge[0] = currentPoint.X;
                sbulge[1] = currentPoint.Y;
                sbulge[2] = 0;
                alPolyLines.Add(sbulge);
            }
            return alPolyLines;
        }
        #endregion

        //we will return an arrayList with the first element containing the text list and
        //succeeding elements containing polylines
        public ArrayList FindPolyGroups()
        {
            // Slot k of the result holds the lines and arcs whose PolyGroup is k. Every other
            // prime goes to slot 0, which lines and arcs with PolyGroup 0 share. Missing slots are
            // filled with empty lists, so group numbers 0 and 3 give four lists with slots 1 and 2
            // empty. A negative PolyGroup skips the while loop and its index then throws
            // ArgumentOutOfRangeException.
            ArrayList PolyGroupsAL = new ArrayList();
            // The foreach casts each element to IDrawItems, so an element that does not implement
            // it throws InvalidCastException.
            foreach (IDrawItems curLItem in oPrimes)
            {
                if (curLItem is DrawLine)
                {
                    DrawLine curLLine = (DrawLine)curLItem;
                    while (PolyGroupsAL.Count <= curLLine.PolyGroup)
                    {
                        PolyGroupsAL.Add(new ArrayList());
                    }
                    ((ArrayList)PolyGroupsAL[curLLine.PolyGroup]).Add(curLLine);
                }
                else if (curLItem is DrawArc)
                {
                    DrawArc curLArc = (DrawArc)curLItem;
                    while (PolyGroupsAL.Count <= curLArc.PolyGroup)
                    {
                        PolyGroupsAL.Add(new ArrayList());
                    }
                    ((ArrayList)PolyGroupsAL[curLArc.PolyGroup]).Add(curLArc);
                }
                else
                {
                    if (PolyGroupsAL.Count <= 0)
                    {
                        PolyGroupsAL.Add(new ArrayList());
                    }
                    ((ArrayList)PolyGroupsAL[0]).Add(curLItem);
                }
            }
            // An empty oPrimes gives an empty list, not a list holding one empty slot 0.
            return PolyGroupsAL;
        }

        #region DXF Output...

        /// <summary>
        /// Writes text primes as well, by passing true for bExportDrawText.
        /// </summary>
        public void DrawDXFAsPoly(ref StringBuilder sb, string LayerName, string sHandle,
        bool bExportDimensionLine)
        {
            DrawDXFAsPoly(ref sb, LayerName, sHandle, bExportDimensionLine, true);

        }


        /// <summary>
        /// Appends DXF entity text to sb. A non-empty LayerName replaces this layer's name in group
        /// 8 of the polylines and in each prime written through DrawThisPrimeDXF.
        /// </summary>
        public void DrawDXFAsPoly(ref StringBuilder sb, string LayerName, string sHandle,
			bool bExportDimensionLine, bool bExportDrawText)
        {
            //inits...
            string _sLayerName = this.sLayerName;
            if (LayerName.Length > 0)
            {
                _sLayerName = LayerName;
            }

            string sPrefix = "";
            ArrayList alPrimes;

            // With bClosePoly set, every prime in the layer is chained into one polygon, using the
            // unsorted start and a Tolerance of 0.05. Primes that never come within that distance
            // drop out of it.
            if (this.bClosePoly) //Just one polygon surrounding the entire image
            {
                alPrimes = ConvertToPoly(this.oPrimes, 0.05, false);

                //MAIN Polyline DXF Entity
                sPrefix = "  0\nLWPOLYLINE\n";
                sPrefix += "100\nAcDbEntity\n";
                sPrefix = sPrefix + "  8\n" + _sLayerName + "\n";
                sPrefix += "  6\nContinuous\n";
                sPrefix += "100\nAcDbPolyline\n";
                // Group 90 is the vertex count. It equals alPrimes.Count because the loop below
                // writes one 10/20 pair for each element.
                sPrefix = sPrefix + " 90\n      " + alPrimes.Count.ToString() + "\n";

                //70 Poly closed
                if (this.bClosePoly)
                {
                    // This branch only runs with bClosePoly true, so the closed flag is always
                    // written here.
                    sPrefix += " 70\n1\n";
                }

                //CLOSING Polyline DXF Entour
                sPrefix = sPrefix + " 62\n" + MyUtility.Color2ACI(this.color) + "\n";
                sb.Append(sPrefix);

                // Group 10 is X and 20 is Y, formatted with the invariant culture so the decimal
                // separator is always a period. Group 42 is written only for a nonzero bulge, so
                // straight segments carry none.
                foreach (float[] element in alPrimes)
                {
                    //10[f] 20[f]
                    sb.Append(" 10\n" + element[0].ToString(CultureInfo.InvariantCulture) + "\n");
                    sb.Append(" 20\n" + element[1].ToString(CultureInfo.InvariantCulture) + "\n");
                    //bulge 42[f] 
                    if (element[2] != 0)
                    {
                        sb.Append(" 42\n" + element[2].ToString(CultureInfo.InvariantCulture) + "\n");
                    }
                }

                //ensure that text gets printed
                if (bExportDrawText == true)
                {
                    // Only DrawText primes are written next to the closed polygon;
                    // bExportDimensionLine does not affect this branch.
                    for (int i = 0; i <= oPrimes.Count - 1; i++)
                    {
                        if (oPrimes[i] is DrawText)
                        {
                            ((IDrawItems)oPrimes[i]).DrawThisPrimeDXF(ref sb, _sLayerName);
                        }
                    }
                }
            }
            else
            {
                // Starts at group 1 because slot 0 holds the ungrouped primes. Lines and arcs with
                // PolyGroup 0 are in that slot, so they are written one by one through
                // DrawThisPrimeDXF below instead of as a polyline.
                ArrayList alGroup = this.FindPolyGroups();
                for (int igrp = 1; igrp < alGroup.Count; igrp++)
                {
                    ArrayList alCurrentGrp = (ArrayList)alGroup[igrp];
                    // Skips the empty slots that FindPolyGroups leaves for unused group numbers.
                    if (alCurrentGrp.Count > 0)
                    {
                        alPrimes = ConvertToPoly(alCurrentGrp, 0.05, false);

                        //MAIN Polyline DXF Entity
                        sPrefix = "  0\nLWPOLYLINE\n";
                        sPrefix += "100\nAcDbEntity\n";
                        sPrefix = sPrefix + "  8\n" + _sLayerName + "\n";
                        sPrefix += "  6\nContinuous\n";
                        sPrefix += "100\nAcDbPolyline\n";
                        sPrefix = sPrefix + " 90\n      " + alPrimes.Count.ToString() + "\n";

                        //70 Poly closed
                        if (this.bClosePoly)
                        {
                            // bClosePoly is false in this branch, so these group polylines never
                            // get the closed flag.
                            sPrefix += " 70\n1\n";
                        }

                        //CLOSING Polyline DXF Entour
                        sPrefix = sPrefix + " 62\n" + MyUtility.Color2ACI(this.color) + "\n";
                        sb.Append(sPrefix);

                        foreach (float[] element in alPrimes)
                        {
                            //10[f] 20[f]
                            sb.Append(" 10\n" + element[0].ToString(CultureInfo.InvariantCulture) + "\n");
                            sb.Append(" 20\n" + element[1].ToString(CultureInfo.InvariantCulture) + "\n");
                            //bulge 42[f] 
                            if (element[2] != 0)
                            {
                                sb.Append(" 42\n" + element[2].ToString(CultureInfo.InvariantCulture) + "\n");
                            }
                        }
                    }
                }
                // FindPolyGroups returns no groups when oPrimes is empty, and then nothing
                // ungrouped is written.
                if (alGroup.Count > 0)
                foreach (IDrawItems curLItem in (ArrayList)alGroup[0])
                {
                    // Leaves out dimension lines and text when their export flags are false and
                    // writes each remaining prime through its own DrawThisPrimeDXF.
                    if (!((curLItem is DrawDimensionLine) && (bExportDimensionLine == false)))
                    {
                        if (!((curLItem is DrawText) && (bExportDrawText == false)))
                        {
                            curLItem.DrawThisPrimeDXF(ref sb, _sLayerName);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Builds one LAYER table record: group 2 is the name, 70 the flags (0), 62 the value
        /// MyUtility.Color2ACI returns for color, and 6 the linetype. It always uses
        /// this.sLayerName, so entities written with a LayerName override in DrawDXFAsPoly refer to
        /// a layer this record does not describe unless the names match.
        /// </summary>
        public string DrawDXFLayerInfo()
        {
            string strcrlf = "\n";
            string strReturn = "";
            strReturn += "  0" + strcrlf + "LAYER" + strcrlf;
            strReturn += "100" + strcrlf + "AcDbSymbolTableRecord" + strcrlf;
            strReturn += "100" + strcrlf + "AcDbLayerTableRecord" + strcrlf;
            strReturn += "  2" + strcrlf + this.sLayerName + strcrlf;
            strReturn += " 70" + strcrlf + "0" + strcrlf;
            strReturn += " 62" + strcrlf +
                MyUtility.Color2ACI(this.color) + strcrlf;
            strReturn += "  6" + strcrlf + "Continuous" + strcrlf;

            return strReturn;
        }
        #endregion

        #region Container Management...
        /// <summary>
        /// Exclude all primes from this layer.
        /// </summary>
        public void ClearPrimes()
        {
            // An empty Limits pairs with the empty list, so the next AddPrime takes its rectangle
            // as the whole Limits instead of joining it to (0,0,0,0).
            this.Limits = new Rectangle(0, 0, 0, 0);
            this.oPrimes.Clear();
        }

        /// <summary>
        /// Add a prime to this layer taking care of the Limits as well.
        /// </summary>
        /// <param name="o">Primitive (shape) to add to this layer.</param>
        public void AddPrime(object o)
        {
            // A non-IDrawItems argument throws InvalidCastException here, before Limits or oPrimes
            // change.
            IDrawItems oDrawnoPrime = (IDrawItems)o;
            RectangleF PrimeRect = oDrawnoPrime.GetThisPrimeRect();

            // The first prime sets Limits outright, because a union with the empty starting
            // rectangle would stretch Limits to the origin. Example: a first prime at (10,10,5,5)
            // gives Limits (10,10,5,5), not (0,0,15,15).
            if (oPrimes.Count == 0)
            {
                Limits = PrimeRect;
            }
            else
            {
                Limits = RectangleF.Union(Limits, PrimeRect);
            }

            // Keeps oPrimes ordered by the primes' DrawOrder, which sets the sequence they are
            // drawn and exported in.
            InsertPrimeInOrder(oDrawnoPrime);
        }
        /// <summary>
        /// Scans from the end and inserts just after the last prime whose DrawOrder is not greater
        /// than the new one's, so primes with equal order keep insertion order. Example: orders
        /// [1,3,3,5] and a new 3 give index 3, after both 3s; a new 0 goes to index 0. The list
        /// stays sorted only if it was sorted before, and the loaders add primes in stored order.
        /// </summary>
        private void InsertPrimeInOrder(IDrawItems oNewPrime)
        {
            int iInsertAt = 0;
            for (int i = oPrimes.Count - 1; i >= 0; i--)
            {
                IDrawItems oTempPrime = (IDrawItems)oPrimes[i];
                if (oNewPrime.DrawOrder >= oTempPrime.DrawOrder)
                {
                    iInsertAt = i + 1;
                    break;
                }
            }

            oPrimes.Insert(iInsertAt, oNewPrime);

        }
        /// <summary>
        /// Create a copy of this layer only using references to contained objects
        /// instead of creating new objects in memory.
        /// </summary>
        /// <returns></returns>
        public LayerContainer SmartClone()
        {
            // Shares the same oPrimes list and custom dictionary with the source, so adding,
            // removing or clearing primes in either layer shows in both, while each keeps its own
            // Limits. The clone gets a fresh Guid from the constructor, and bClosePoly is not
            // copied, so it starts false.
            LayerContainer lc = new LayerContainer(this.sLayerName);

            lc.oPrimes = this.oPrimes;
            lc.Limits = this.Limits;
            lc.Tag = this.Tag;
            lc.Invisible = this.Invisible;
            lc.sLayerName = this.sLayerName;
            lc.Tag = this.Tag;
            lc.Limits = this.Limits;
            lc.color = this.color;
            lc.bSaveAsPoly = this.bSaveAsPoly;
            lc.DrawOrder = this.DrawOrder;
            lc.sDisplayName = this.sDisplayName;

            if (this.m_dctCustomDrawingInformation != null)
            {
                lc.m_dctCustomDrawingInformation = this.m_dctCustomDrawingInformation;
            }


            return lc;
        }
        /// <summary>
        /// Create a copy of this layer that contains new (ie copies of) primes.
        /// </summary>
        /// <returns></returns>
        public LayerContainer GetClone()
        {
            // Keeps the source's oLayerID, so both layers carry the same Guid. Each prime is
            // copied through PrimeHelper.GetClone, while Tag is the same object reference.
            LayerContainer lc = new LayerContainer();

            //copy the memebers
            lc.oLayerID = this.oLayerID;
            lc.sLayerName = this.sLayerName;
            lc.Tag = this.Tag;
            lc.sDisplayName = this.sDisplayName;
            RectangleF rect = new RectangleF(this.Limits.Location, this.Limits.Size);
            lc.Limits = rect;
            lc.DrawOrder = this.DrawOrder;
            lc.color = this.color;
            lc.bSaveAsPoly = this.bSaveAsPoly;
            lc.Invisible = this.Invisible;
            lc.bClosePoly = this.bClosePoly;
            lc.oPrimes = new ArrayList();

            //copy each prime
            for (int i = 0; i < this.oPrimes.Count; i++)
            {
                lc.oPrimes.Add(PrimeHelper.GetClone(this.oPrimes[i]));
            }

            if (this.m_dctCustomDrawingInformation != null)
            {
                // The copy holds the same string keys and values in a new dictionary, so later
                // adds or removes on one layer do not affect the other.
                lc.m_dctCustomDrawingInformation = new Dictionary<string, string>(
                    this.m_dctCustomDrawingInformation);
            }

            return lc;
        }
        #endregion





        #region Container serialization for write...
        /// <summary>
        /// Create an XML document from a XmlWriter.
        /// </summary>
        /// <returns>XML document that represents this layer and the primes and
		/// colors in the layer.</returns>
        public string GetSerialization()
        {
            // The XmlWriter writes into the StringBuilder, and Flush and Close run before ToString
            // so buffered output reaches the builder.
            StringBuilder myStringWriter = new StringBuilder();
            XmlWriter myXmlTextWriter =
                XmlWriter.Create(myStringWriter, XmlSettingHelper.GetSettings());
            GetSerialization(myXmlTextWriter);
            myXmlTextWriter.Flush();
            myXmlTextWriter.Close();
            return myStringWriter.ToString();
        }

        /// <summary>
        /// Create an XML document.
        /// </summary>
        /// <returns>XML document that represents this layer and the primes and
		/// colors in the layer.</returns>
        public void GetSerialization(XmlWriter myXmlTextWriter)
        {
            // Writes each scalar as a child element with a value attribute, then oPrimes, then
            // CustomInfoList only when the dictionary is not null. sDisplayName, bClosePoly and
            // Tag are not written, so a layer rebuilt by LoadSerialization keeps whatever values
            // it had for them.
            myXmlTextWriter.WriteStartElement("LayerContainer");
            myXmlTextWriter.WriteAttributeString("version", "1");
            IFormatProvider oCulture = CultureInfo.InvariantCulture;

            myXmlTextWriter.WriteStartElement("LayerID", null);
            myXmlTextWriter.WriteAttributeString("value", this.oLayerID.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("sLayerName", null);
            // Calling ToString on a null sLayerName throws NullReferenceException.
            myXmlTextWriter.WriteAttributeString("value", this.sLayerName.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Limits", null);
            myXmlTextWriter.WriteStartAttribute("value");
            // Limits is written into the open attribute using the invariant culture, which
            // LoadSerialization also uses unless the node carries a CultureInfo attribute.
            MyUtility.ConvertRectFToString(this.Limits, oCulture, myXmlTextWriter);
            myXmlTextWriter.WriteEndAttribute();
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("SaveAsPoly", null);
            // bool.ToString gives "True" or "False", which Boolean.Parse reads back in
            // LoadSerialization.
            myXmlTextWriter.WriteAttributeString("value", this.bSaveAsPoly.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Color", null);
            myXmlTextWriter.WriteAttributeString("value", MyUtility.ConvertColorToString(this.color));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Invisible", null);
            myXmlTextWriter.WriteAttributeString("value", this.Invisible.ToString());
            myXmlTextWriter.WriteEndElement();


            if (DrawOrder != DRAWORDER_NOTSET)
            {
                myXmlTextWriter.WriteStartElement("DrawOrder", null);
                myXmlTextWriter.WriteAttributeString("value", DrawOrder.ToString());
                myXmlTextWriter.WriteEndElement();
            }


            myXmlTextWriter.WriteStartElement("oPrimes", null);

            // Each prime writes its own element, and its element name is what
            // LoadPrimesListSerialization uses to pick the class to create.
            for (int i = 0; i < this.oPrimes.Count; i++)
            {
                ((IDrawItems)this.oPrimes[i]).GetSerialization(myXmlTextWriter);
            }

            myXmlTextWriter.WriteEndElement(); //close SPrimes tag



            //custom info
            if (this.m_dctCustomDrawingInformation != null)
            {
                myXmlTextWriter.WriteStartElement("CustomInfoList");

                foreach (KeyValuePair<string, string> objPair in this.m_dctCustomDrawingInformation)
                {
                    myXmlTextWriter.WriteStartElement("CustomInfo");
                    myXmlTextWriter.WriteElementString("name", objPair.Key);
                    myXmlTextWriter.WriteElementString("value", objPair.Value);
                    myXmlTextWriter.WriteEndElement(); //end customInfo
                }

                myXmlTextWriter.WriteEndElement(); //end CustomInfoList
            }

            myXmlTextWriter.WriteEndElement(); //close LayerContainer tag


        }
        #endregion

        #region Container serialization load...
        /// <summary>
        /// Load the serialization to this layer.
        /// </summary>
        /// <param name="serializedData">Serialized XML document containing
		/// an instance of this LayerContainer.</param>
        public void LoadSerialization(string serializedData)
        {
            // LoadXml throws XmlException for malformed text before any field of this layer is
            // changed.
            XmlDocument oXMLDoc = new XmlDocument();
            oXMLDoc.LoadXml(serializedData);

            XmlNode xmln = oXMLDoc.DocumentElement;
            LoadSerialization(xmln);
        }

        /// <summary>
        /// Load the serialization to this layer given a node object.
        /// </summary>
        /// <param name="node">Serialized XML document containing an instance
		/// of this LayerContainer.</param>
        public void LoadSerialization(XmlNode node)
        {
            // Fills this layer from a LayerContainer element; LayerID, SaveAsPoly, Invisible and
            // DrawOrder are optional and get defaults when missing.
            XmlNode tempNode;
            IFormatProvider oCulture = CultureInfo.InvariantCulture;

            if (node.Attributes != null)
            {
                tempNode = node.Attributes.GetNamedItem("CultureInfo");
                if (tempNode != null)
                {
                    // An optional CultureInfo attribute replaces the invariant culture for parsing
                    // Limits. GetSerialization never writes it, so this layer's own output is
                    // always read invariantly.
                    oCulture = new CultureInfo(tempNode.Value, true);
                }
            }


            // A missing LayerID gives a fresh Guid; a present but malformed one makes the Guid
            // constructor throw FormatException.
            tempNode = node.SelectSingleNode("LayerID");
            if (tempNode != null)
            {
                this.oLayerID = new Guid(MyUtility.GetAttrValue(tempNode, 0));
            }
            else
            {
                this.oLayerID = Guid.NewGuid();
            }

            // sLayerName and Limits are read with no presence check, unlike the optional elements
            // around them.
            tempNode = node.SelectSingleNode("sLayerName");
            this.sLayerName = MyUtility.GetAttrValue(tempNode, 0);


            tempNode = node.SelectSingleNode("Limits");
            this.Limits =
                    MyUtility.ConvertStringToRectF(
                        MyUtility.GetAttrValue(tempNode, 0), oCulture);

            tempNode = node.SelectSingleNode("SaveAsPoly");
            if (tempNode != null)
            {
                bSaveAsPoly = Boolean.Parse(MyUtility.GetAttrValue(tempNode, 0));
            }
            else
            {
                this.bSaveAsPoly = false;
            }

            // The current color is passed in along with the element name.
            this.color =
                MyUtility.LoadColorSerialization(node, this.color, "Color", null);

            tempNode = node.SelectSingleNode("Invisible");
            if (tempNode != null)
            {
                Invisible = Boolean.Parse(MyUtility.GetAttrValue(tempNode, 0));
            }
            else
            {
                this.Invisible = false;
            }

            tempNode = node.SelectSingleNode("DrawOrder");
            if (tempNode != null)
            {
                this.DrawOrder = int.Parse(MyUtility.GetAttrValue(tempNode, 0));
            }
            else
            {
                this.DrawOrder = DRAWORDER_NOTSET;
            }

            // The dictionary field is passed by ref so the helper can replace it, and the entries
            // are added to whatever the layer already holds.
            tempNode = node.SelectSingleNode("CustomInfoList");
            if (tempNode != null)
            {
                ADrawItems.AddCustomDrawingInformationFromXml(
                    tempNode, ref this.m_dctCustomDrawingInformation);
            }

            // Loaded primes are appended to the existing oPrimes without clearing it, and Limits
            // comes from the stored value rather than from the primes.
            tempNode = node.SelectSingleNode("oPrimes");

            LoadPrimesListSerialization(tempNode, this.oPrimes);
        }

        /// <summary>
        /// A null node loads nothing. Comments and whitespace are skipped by the node type check.
        /// An element name not listed below leaves thePrime null, and the LoadSerialization call
        /// then throws NullReferenceException.
        /// </summary>
        internal static void LoadPrimesListSerialization(XmlNode primesNode,
           ArrayList primes)
        {
            if (primesNode == null)
            {
                return;
            }

            foreach (XmlNode objNode in primesNode.ChildNodes)
            {
                if (objNode.NodeType != XmlNodeType.Element)
                {
                    continue;
                }
                IDrawItems thePrime = null;
                switch (objNode.Name)
                {
                    case "DrawArc":
                        thePrime = new DrawArc();
                        break;
                    case "DrawConnectionPoint":
                        thePrime = new DrawConnectionPoint();
                        break;
                    case "DrawDimensionLine":
                        thePrime = new DrawDimensionLine();
                        break;
                    case "DrawEllipse":
                        thePrime = new DrawEllipse();
                        break;
                    case "DrawGrid":
                        thePrime = new DrawGrid();
                        break;
                    case "DrawLine":
                        thePrime = new DrawLine();
                        break;
                    case "DrawRectangle":
                        thePrime = new DrawRectangle();
                        break;
                    case "DrawRegion":
                        thePrime = new DrawRegion();
                        break;
                    case "DrawText":
                        thePrime = new DrawText();
                        break;
                    case "DrawImage":
                        thePrime = new DrawImage(string.Empty);
                        break;
                    case "Draw3DMesh":
                        // Goes through NewDraw3DMesh so that this method itself does not mention
                        // the mesh type.
                        thePrime = NewDraw3DMesh();
                        break;
                }

                thePrime.LoadSerialization(objNode);

                primes.Add(thePrime);
            }
        }
        #endregion

        #region Properties...
        /// <summary>
        /// The setter pushes the value to every prime, casting each to ADrawItems, so a prime of
        /// another type makes it throw InvalidCastException partway through the list.
        /// </summary>
        public bool GeneratingHashCode
        {
            get
            {
                return m_bGeneratingHashCode;
            }
            set
            {
                m_bGeneratingHashCode = value;

                foreach (Object objPrime in this.oPrimes)
                {
                    ((ADrawItems)objPrime).GeneratingHashCode = value;
                }
            }
        }

        #endregion

        #region binary serialization write...

        /// <summary>
        /// The order of writes here is the binary format: LoadBinarySerialization must read the
        /// same fields in the same order. Each prime is preceded by its PrimeTypes value as an int
        /// so the reader can build the matching class.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer,
           bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);

            #region version 1 serialization
            if (this.GeneratingHashCode == false)
            {
                // With GeneratingHashCode set, the Guid is left out so identical content gives
                // identical bytes across layer instances.
                writer.Write(this.oLayerID);
            }
            writer.Write(this.sLayerName);
            writer.Write(this.Limits.X);
            writer.Write(this.Limits.Y);
            writer.Write(this.Limits.Width);
            writer.Write(this.Limits.Height);
            writer.Write(bSaveAsPoly);
            // The color is stored as the string MyUtility.ConvertColorToString returns.
            writer.Write(MyUtility.ConvertColorToString(this.color));
            writer.Write(this.Invisible);
            writer.Write(this.DrawOrder);

            // The count comes first so the reader knows how many type-and-data records follow.
            writer.Write(this.oPrimes.Count);

            for (int iDraw = 0; iDraw < this.oPrimes.Count; ++iDraw)
            {
                ADrawItems lItem = (ADrawItems)this.oPrimes[iDraw];
                writer.Write(Convert.ToInt32(lItem.PrimeType));

                lItem.GetBinarySerialization(writer);
            }

            bool bContainsCustomDrawingInformation =
                m_dctCustomDrawingInformation != null;
            // A boolean flag records whether a dictionary follows, so a null dictionary writes
            // only false.
            writer.Write(bContainsCustomDrawingInformation);
            if (bContainsCustomDrawingInformation == true)
            {
                writer.Write(this.m_dctCustomDrawingInformation);
            }

            #endregion


            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }
        #endregion

        #region binary serialization read...
        protected override void LoadBinarySerialization(SerializationReader reader,
           bool CalledFromParent)
        {
            // Accepts only stored versions 1 up to m_iBinarySerializeVersion. Example: 2 or 1
            // reads on, while 3 or 0 throws before any field is changed.
            Int16 iBinSerializeVersion = reader.ReadOptimizedInt16();
            if ((iBinSerializeVersion != m_iBinarySerializeVersion) &&
                (iBinSerializeVersion > m_iBinarySerializeVersion ||
                iBinSerializeVersion <= 0))
            {
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            }

            #region read of version 1 or higher serialization
            this.oLayerID = reader.ReadGuid();
            this.sLayerName = reader.ReadString();
            this.Limits = new RectangleF(reader.ReadSingle(), reader.ReadSingle(),
                reader.ReadSingle(), reader.ReadSingle());

            this.bSaveAsPoly = reader.ReadBoolean();
            // The color helper receives the stored version number along with the current color.
            this.color = MyUtility.LoadColorSerialization(
                reader, iBinSerializeVersion, this.color);
            this.Invisible = reader.ReadBoolean();
            this.DrawOrder = reader.ReadInt32();

            // Loaded primes are appended to the existing oPrimes, as in the XML path.
            LoadPrimesListSerialization(reader, this.oPrimes);

            if (reader.ReadBoolean() == true)
            {
                foreach (KeyValuePair<string, string> objPair in
                    reader.ReadDictionary<string, string>())
                {
                    // Each stored pair goes through AddCustomDrawingInformation, so a tag or value
                    // that fails validation returns false and is not added, and entries already in
                    // the layer stay.
                    AddCustomDrawingInformation(objPair.Key, objPair.Value);
                }
            }
            #endregion


            // The reader is closed only on a top-level call; when a parent is reading, it stays
            // open for the parent's remaining data.
            if (CalledFromParent == false)
            {
                reader.Close();
            }
        }

        // In its own method so that layers of 2D primes load where WPF (PresentationCore, which the mesh needs) is absent.
        private static ADrawItems NewDraw3DMesh()
        {
            return new Draw3DMesh();
        }

        internal static void LoadPrimesListSerialization(SerializationReader reader,
           ArrayList primes)
        {
            // Reads the count and then one PrimeTypes int per prime, matching what
            // GetBinarySerialization writes. A type value not handled below leaves oDrawPrime
            // null, and the LoadBinarySerialization call on it throws NullReferenceException.
            // DrawEllipticalArc is handled here but not in the XML overload.
            int iPrimesCount = reader.ReadInt32();
            for (int i = 0; i < iPrimesCount; ++i)
            {
                PrimeTypes iPrimeType = (PrimeTypes)reader.ReadInt32();
                ADrawItems oDrawPrime = null;
                switch (iPrimeType)
                {
                    case PrimeTypes.DrawArc:
                        oDrawPrime = new DrawArc();
                        break;
                    case PrimeTypes.DrawConnectionPoint:
                        oDrawPrime = new DrawConnectionPoint();
                        break;
                    case PrimeTypes.DrawDimensionLine:
                        oDrawPrime = new DrawDimensionLine();
                        break;
                    case PrimeTypes.DrawEllipse:
                        oDrawPrime = new DrawEllipse();
                        break;
                    case PrimeTypes.DrawEllipticalArc:
                        oDrawPrime = new DrawEllipticalArc();
                        break;
                    case PrimeTypes.DrawGrid:
                        oDrawPrime = new DrawGrid();
                        break;
                    case PrimeTypes.DrawLine:
                        oDrawPrime = new DrawLine();
                        break;
                    case PrimeTypes.DrawRectangle:
                        oDrawPrime = new DrawRectangle();
                        break;
                    case PrimeTypes.DrawRegion:
                        oDrawPrime = new DrawRegion();
                        break;
                    case PrimeTypes.DrawText:
                        oDrawPrime = new DrawText();
                        break;
                    case PrimeTypes.DrawImage:
                        oDrawPrime = new DrawImage(string.Empty);
                        break;
                    case PrimeTypes.Draw3DMesh:
                        oDrawPrime = NewDraw3DMesh();
                        break;
                }

                oDrawPrime.LoadBinarySerialization(reader);

                primes.Add(oDrawPrime);
            }
        }
        #endregion

        #region ContainsRegion...
        /// <summary>
        /// Returns the answer of the first DrawRegion found and does not look at later ones.
        /// Example: the first region holds no image region and the second does, and the result is
        /// false. No DrawRegion at all gives false.
        /// </summary>
        public bool ContainsImageRegion()
        {
            foreach (ADrawItems oDrawItems in this.oPrimes)
            {
                if (oDrawItems.PrimeType == PrimeTypes.DrawRegion)
                {
                    return ((DrawRegion)oDrawItems).ContainsRegion(
                        DrawRegion.RegionType.Image);
                }
            }
            return false;
        }
        #endregion

        #region Functions to manage Custom Drawing Information...
        //===========================================================================
        public bool CustomDrawingInformationContainsTag(string CustomInformationTag)
        {
            // A null dictionary means no tags, so this returns false.
            return ((m_dctCustomDrawingInformation != null) &&
                (m_dctCustomDrawingInformation.ContainsKey(CustomInformationTag)));
        }
        //===========================================================================
        public string GetCustomDrawingInformationValue(string CustomInformationTag)
        {
            // A missing tag and a null dictionary both give an empty string, so a caller that must
            // tell an absent tag from an empty value should call
            // CustomDrawingInformationContainsTag.
            if (m_dctCustomDrawingInformation != null &&
                m_dctCustomDrawingInformation.ContainsKey(CustomInformationTag))
            {
                return m_dctCustomDrawingInformation[CustomInformationTag];
            }

            return string.Empty;
        }
        //===========================================================================
        public bool AddCustomDrawingInformation(string CustomInformationTag,
            string CustomInformationValue)
        {
            // Both strings are validated before anything changes; && stops at the first failure.
            // The field goes by ref so the helper can create or replace the dictionary.
            return ADrawItems.ValidateCustomDrawingInformation(CustomInformationTag) &&
                ADrawItems.ValidateCustomDrawingInformation(CustomInformationValue) &&
                ADrawItems.PerformAddCustomDrawingInformation(CustomInformationTag,
                CustomInformationValue, ref m_dctCustomDrawingInformation);
        }
        //===========================================================================
        public bool UpdateCustomDrawingInformation(string CustomInformationTag,
            string CustomInformationValue)
        {
            return ADrawItems.ValidateCustomDrawingInformation(CustomInformationTag) &&
                ADrawItems.ValidateCustomDrawingInformation(CustomInformationValue) &&
                ADrawItems.PerformUpdateCustomDrawingInformation(CustomInformationTag,
                CustomInformationValue, ref m_dctCustomDrawingInformation);
        }
        //===========================================================================
        public bool AddOrUpdateCustomDrawingInformation(string CustomInformationTag,
            string CustomInformationValue)
        {
            // Tries an update first and falls back to an add only when the update returns false.
            // The result is false only when validation fails or both calls return false.
            return ADrawItems.ValidateCustomDrawingInformation(CustomInformationTag) &&
                ADrawItems.ValidateCustomDrawingInformation(CustomInformationValue) &&
            ((ADrawItems.PerformUpdateCustomDrawingInformation(CustomInformationTag,
                    CustomInformationValue, ref m_dctCustomDrawingInformation)) ||
                    (ADrawItems.PerformAddCustomDrawingInformation(CustomInformationTag,
                    CustomInformationValue, ref m_dctCustomDrawingInformation)));
        }
        //===========================================================================
        public bool RemoveCustomDrawingInformation(string CustomInformationTag)
        {
            // Validates the tag before removing. The field goes by ref so the helper can replace
            // the dictionary.
            return ADrawItems.ValidateCustomDrawingInformation(CustomInformationTag) &&
                ADrawItems.PerformRemoveCustomDrawingInformation(CustomInformationTag,
                ref m_dctCustomDrawingInformation);
        }
        //===========================================================================
        public bool ClearCustomDrawingInformation()
        {
            if (m_dctCustomDrawingInformation != null)
            {
                // all code enumerating this dictionary and dealing with custom info tags and values 
                // should expect this dictionary in a layer to be null or empty
                m_dctCustomDrawingInformation.Clear();
                // Clearing before dropping the reference also empties the dictionary for any layer
                // that shares it, such as one made by SmartClone. The method returns true whenever
                // a dictionary existed, even an empty one.
                m_dctCustomDrawingInformation = null;
                return true;
            }

            return false;
        }
        #endregion
    }
}
