/*
 * Groups truncation pieces that join end to end into numbered chains, and finds where drawn lines
 * and arcs meet. TruncationGroup keeps an ordered list of pieces and stamps its number onto each
 * of them. It sums the pieces' lengths, works out the two free ends of the chain from each piece's
 * line or arc, and writes or reads itself as XML that names pieces only by their Guid IDs. Node
 * collects, for one meeting point, the lines, arcs and group numbers whose ends fall there.
 * AddPoints builds the node list piece by piece, and IsSolderPoint then judges each node from what
 * it gathered.
 */
using System;
using System.Text;
using System.Xml;
using System.Drawing;
using DorroTo.RenderControl.Primes;
using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
    public class TruncationGroup
    {
        /// <summary>
        /// Pieces are held as untyped objects and cast to TruncationPiece wherever they are used,
        /// so any other object in this list throws InvalidCastException on first use.
        /// </summary>
        private System.Collections.ArrayList m_alPieces;
        public System.Collections.ArrayList Pieces
        {
            get { return m_alPieces; }
            set { m_alPieces = value; }
        }
        int m_num;
        public int Number
        {
            get { return m_num; }
            set
            {
                // Setting the number also rewrites Group on every piece already in the list;
                // pieces added afterwards keep whatever Group they had.
                m_num = value;
                foreach(object o in m_alPieces)
                {
                    ((TruncationPiece)o).Group = m_num;
                }
            }
        }
        PointF m_p1;
        public PointF P1
        {
            get
            {
                // P1 and P2 are computed together on first read and then cached; a cached value
                // equal to (0,0) counts as empty, so such an endpoint is recomputed on each read.
                if(!m_p1.IsEmpty)
                    return m_p1;
                PointF[] pts = GetEndPoints();
                m_p1 = pts[0];
                m_p2 = pts[1];
                return m_p1;
            }
        }
        PointF m_p2;
        public PointF P2
        {
            get
            {
                if (!m_p2.IsEmpty)
                    return m_p2;
                PointF[] pts = GetEndPoints();
                m_p1 = pts[0];
                m_p2 = pts[1];
                return m_p2;
            }
        }
        /// <summary>
        /// Walks the pieces in list order, growing a chain from the first piece: whenever a piece's
        /// end lies within 0.004 of a current chain end, that chain end moves to the piece's other
        /// end. For example, lines (0,1)-(2,1) then (2,1)-(2,5) give ends (0,1) and (2,5). A piece
        /// touching neither end is ignored, so pieces listed out of chain order can be dropped, and
        /// an empty list returns two empty points.
        /// </summary>
        public PointF[] GetEndPoints()
        {
            object o;
            PointF p1 = PointF.Empty;
            PointF p2 = PointF.Empty;
            PointF[] pts = {p1,p2};
            foreach (object o1 in m_alPieces)
            {
                ((TruncationPiece)o1).GetOrigin(out o);
                if (o is DrawLine)
                {
                    DrawLine dL = (DrawLine)o;
                    p1 = new PointF(dL.X1, dL.Y1);
                    p2 = new PointF(dL.X2, dL.Y2);
                }
                else if (o is DrawArc)
                {
                    DrawArc dA = (DrawArc)o;
                    p1 = new PointF(dA.X1, dA.Y1);
                    p2 = new PointF(dA.X2, dA.Y2);
                }
                // Both ends still being empty means no piece has been taken yet, so this piece
                // seeds the chain.
                if (pts[0].IsEmpty && pts[1].IsEmpty)
                {
                    pts[0] = p1;
                    pts[1] = p2;
                }
                else if (Geometry.Distance(pts[0], p1) < 0.004f)
                    pts[0] = p2;
                else if (Geometry.Distance(pts[0], p2) < 0.004f)
                    pts[0] = p1;
                else if (Geometry.Distance(pts[1], p1) < 0.004f)
                    pts[1] = p2;
                else if (Geometry.Distance(pts[1], p2) < 0.004f)
                    pts[1] = p1;
            }
            return pts;
        }
        /// <summary>
        /// Each of the three totals adds up the matching length of every piece and gives 0 for an
        /// empty group.
        /// </summary>
        public float TotalCenterLength
        {
            get
            {
                float fLen =0f;
                foreach (TruncationPiece piece in m_alPieces)
                    fLen += piece.CenterLength;
                return fLen;
            }
        }
        public float TotalLongLength
        {
            get
            {
                float fLen =0f;
                foreach (TruncationPiece piece in m_alPieces)
                    fLen += piece.LongLength;
                return fLen;
            }
        }
        public float TotalShortLength
        {
            get
            {
                float fLen =0f;
                foreach (TruncationPiece piece in m_alPieces)
                    fLen += piece.ShortLength;
                return fLen;
            }
        }
        public TruncationGroup()
        {
            m_alPieces = new System.Collections.ArrayList();
            m_p1 = PointF.Empty;
            m_p2 = PointF.Empty;
        }
        public TruncationGroup(int GroupNum)
        {
            m_alPieces = new System.Collections.ArrayList();
            m_num = GroupNum;
            m_p1 = PointF.Empty;
            m_p2 = PointF.Empty;
        }
        /// <summary>
        /// Writes only the number and each piece's ID, in list order; piece geometry is not part of
        /// this XML, so LoadSerialization needs the full piece list to rebuild the group.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder sbXml = new StringBuilder();

            XmlWriter xw = System.Xml.XmlWriter.Create(sbXml, XmlSettingHelper.GetSettings());

            xw.WriteStartElement("TruncationGroup");
                xw.WriteStartElement("Number");
                    xw.WriteAttributeString("Value", m_num.ToString());
                xw.WriteEndElement();
                xw.WriteStartElement("Pieces");
                foreach (TruncationPiece part in m_alPieces)
                {
                    xw.WriteStartElement("PieceID");
                        xw.WriteAttributeString("Value", part.ID.ToString());
                    xw.WriteEndElement();
                }
                xw.WriteEndElement();
            xw.WriteEndElement();
            xw.Flush();
            xw.Close();

            return sbXml.ToString();
        }
        public string LoadSerialization(System.Xml.XmlNode groupnode, System.Collections.ArrayList alPieceList)
        {
			try
			{
				// The number and every ID are each read from the first attribute of their element,
				// matching the single Value attribute that GetSerialization writes.
				XmlNode xNode = groupnode.SelectSingleNode("Number");
				// m_num is set directly rather than through Number, so the pieces' Group values
				// are left unchanged.
				m_num = int.Parse(MyUtility.GetAttrValue(xNode, 0));

				xNode = groupnode.SelectSingleNode("Pieces");
				// Each ID is matched against alPieceList by Guid and only the first match is
				// added; IDs with no match are skipped without error, so the group can come back
				// with fewer pieces than were saved.
				m_alPieces = new System.Collections.ArrayList();
				foreach (XmlNode pieceInfo in xNode.ChildNodes)
				{
					Guid PieceID = new System.Guid(MyUtility.GetAttrValue(pieceInfo, 0));
					foreach (TruncationPiece piece in alPieceList)
					{
						System.Guid guidTemp = piece.ID;
						if (guidTemp.Equals(PieceID))
						{
							m_alPieces.Add(piece);
							break;
						}
					}
				}
			}
			catch (System.Exception ex)
			{
				// Any failure, such as a missing element or a malformed Guid, is logged and its
				// text returned; an empty string means success.
				SGFunctions.Log(ex.ToString());
				return ex.ToString(); ;
			}
            return "";
        }
    }
    /// <summary>
    /// One meeting point of line and arc ends, holding the primes that end there and one group
    /// number per end added.
    /// </summary>
    public class Node
    {
        public PointF point;
        public System.Collections.ArrayList LinesPrime;
        public System.Collections.ArrayList ArcsPrime;
        public System.Collections.ArrayList GroupNums;
        /// <summary>
        /// When true, IsSolderPoint treats the node as a solder point whatever its ends are.
        /// </summary>
        public bool bOnAnotherLine;
        /// <summary>
        /// An end closer than 0.15 to an existing node joins that node; this is far looser than the
        /// 0.004 that GetEndPoints uses to chain pieces.
        /// </summary>
        static float fTolerance = 0.15f;
        public Node(PointF p)
        {
            this.point = p;
            bOnAnotherLine = false;
            LinesPrime = new System.Collections.ArrayList();
            ArcsPrime = new System.Collections.ArrayList();
            GroupNums = new System.Collections.ArrayList();
        }
        public int Arcs
        {
            get{ return ArcsPrime.Count; }
        }
        public int Lines
        {
            get{ return LinesPrime.Count; }
        }
        public int Ends
        {
            get{ return LinesPrime.Count + ArcsPrime.Count; }
        }
        /// <summary>
        /// Returns whichever end of the line is farther from this node, or the second end on a tie.
        /// </summary>
        private PointF FarEnd(DrawLine line)
        {
            PointF a = new PointF(line.X1, line.Y1);
            PointF b = new PointF(line.X2, line.Y2);
            return Geometry.Distance(point, a) > Geometry.Distance(point, b) ? a : b;
        }
        /// <summary>
        /// A node is a solder point unless it has exactly two ends, is not flagged bOnAnotherLine,
        /// and joins either two lines running straight on or two arcs. Even then, ends from
        /// different groups make it a solder point again. A line meeting an arc always counts as a
        /// solder point.
        /// </summary>
        public bool IsSolderPoint()
        {
            bool bIs = true;
            if (this.Ends == 2 && !bOnAnotherLine)
            {
                if (this.Lines == 2)
                {
                    DrawLine line1 = (DrawLine)LinesPrime[0];
                    DrawLine line2 = (DrawLine)LinesPrime[1];

                    // The distance is taken between the far ends of the two lines, so this
                    // law-of-cosines angle is the angle between the lines at this node.
                    double d = ZALDETIA.CommonLibrary.Geometry.Distance(FarEnd(line1), FarEnd(line2));

                    // For lines of length 3 and 4 whose far ends are 7 apart, num is 9 + 16 - 49 =
                    // -24 and denom is 24, giving acos(-1) = 180 degrees and a turn of 0, so the
                    // node is not a solder point. Far ends 5 apart give num 0, a 90 degree turn,
                    // and a solder point.
                    double num = Math.Pow(line1.Length, 2) + Math.Pow(line2.Length, 2) - Math.Pow(d, 2);
                    double denom = 2 * line1.Length * line2.Length;
                    // num/denom is held within [-1, 1] so rounding cannot make Acos give NaN; the
                    // angle is measured as the turn away from a straight joint.
                    double angle = 180 - PrimeHelper.ConvertRadiansToDegrees(Math.Acos(Math.Max(-1.0, Math.Min(1.0, num / denom))));

                    if (angle < 0.0002)
                         bIs = false;
                }
                else if (this.Arcs == 2)
                    bIs = false;
                
                // Only a mismatch matters here: the first group number that differs from the first
                // one forces true, even over a straight-line or two-arc result.
                int GroupNum=0;
                bool bFirst = true;
                foreach (int num in GroupNums)
                {
                    if (bFirst)
                    {
                        GroupNum = num;
                        bFirst = false;
                    }
                    else
                    {
                        if (GroupNum != num)
                        {
                            bIs = true;
                            break;
                        }
                    }
                }
            }
            return bIs;
        }

        /// <summary>
        /// Registers both ends of the piece's line or arc: each end joins the first node within
        /// fTolerance or starts a new node, and that node also records the piece's group. Origins
        /// that are neither line nor arc add nothing. A line whose two ends both fall within
        /// tolerance of one node is added to it twice, counting as two ends.
        /// </summary>
        public static void AddPoints(System.Collections.ArrayList alNodes, TruncationPiece oPiece)
        {
            object oLA;
            oPiece.GetOrigin(out oLA);
            if (oLA is DrawLine)
            {
                DrawLine dL = (DrawLine)oLA;
                PointF[] pts = { new PointF(dL.X1, dL.Y1), new PointF(dL.X2, dL.Y2) };
                for (int i = 0; i < 2; i++)
                {
                    bool bFound = false;
                    foreach (Node node in alNodes)
                    {
                        if (Geometry.Distance(node.point, pts[i]) < fTolerance)
                        {
                            node.LinesPrime.Add(dL);
                            node.GroupNums.Add(oPiece.Group);
                            bFound = true;
                            break;
                        }
                    }
                    if (!bFound)
                    {
                        Node tempNode = new Node(pts[i]);
                        tempNode.LinesPrime.Add(dL);
                        tempNode.GroupNums.Add(oPiece.Group);
                        alNodes.Add(tempNode);
                    }
                }
            }
            else if (oLA is DrawArc)
            {
                DrawArc dA = (DrawArc)oLA;
                PointF[] pts = { new PointF(dA.X1, dA.Y1), new PointF(dA.X2, dA.Y2) };
                for (int i = 0; i < 2; i++)
                {
                    bool bFound = false;
                    foreach (Node node in alNodes)
                    {
                        if (Geometry.Distance(node.point, pts[i]) < fTolerance)
                        {
                            node.ArcsPrime.Add(dA);
                            node.GroupNums.Add(oPiece.Group);
                            bFound = true;
                            break;
                        }
                    }
                    if (!bFound)
                    {
                        Node tempNode = new Node(pts[i]);
                        tempNode.ArcsPrime.Add(dA);
                        tempNode.GroupNums.Add(oPiece.Group);
                        alNodes.Add(tempNode);
                    }
                }
            }
        }
    }
}
