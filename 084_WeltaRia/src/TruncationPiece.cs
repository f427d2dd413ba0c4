/*
 * Builds and trims a two-sided outline around a single DrawLine or DrawArc. SetOrigin records the
 * centre prime. SetWidth then offsets it into a two-member Pair, either both offsets or the origin
 * copy plus the one offset PickPair chooses, and seeds a TruncationInfo with that pair's endpoints
 * or angles. SetTruncationInfo moves single endpoints or angles inside that info, and Truncate
 * rebuilds the Pair from it, so these calls must run in that order and a later SetWidth discards
 * earlier cuts. AddCouples joins matching ends of the pair with straight lines, and
 * GetSerialization and LoadSerialization store pair and couple members by ID and resolve them
 * against supplied prime lists.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Drawing.Drawing2D;
using DorroTo.RenderControl;
using DorroTo.RenderControl.Primes;
using ZALDETIA.CommonLibrary;
using System.Text;
using System.Xml;

namespace WeltaRia
{
	//
	//Takes a prime of Straight or Radius type and thickens line based on width provided
	//
	public class TruncationPiece
	{
		/// <summary>
		/// Shape of the origin prime. It stays Empty until SetOrigin receives a DrawLine or
		/// DrawArc, and most geometry members switch on it to decide which casts to use.
		/// </summary>
		public enum Type
		{
			Empty,
			Straight,
			Radius
		}

		/// <summary>
		/// Kind of owner the piece belongs to. Here it is only stored, copied and serialized as its
		/// integer value.
		/// </summary>
		public enum ParentTypes
		{
			Default,
			Channel,
			Caming,
			Spacer,
			Butt,
			Casing,
			LayerContainer,
			Visible
		}

		/// <summary>
		/// Chooses which setting PickPair consults: Extend reads the ExtendFrom value and Remove
		/// reads the RemovePair value. Heavier has no case there and yields -1.
		/// </summary>
		public enum PickType
		{
			Extend,
			Remove,
			Heavier
		}
		
		/// <summary>
		/// Written as the Version attribute of the serialized element; LoadSerialization does not
		/// read it back.
		/// </summary>
		private int SerializationVersion;

		private System.Guid m_oParentID;
		private ParentTypes m_eParentType;
		/// <summary>
		/// Copied from the origin prime's ID by SetOrigin, and used by LoadSerialization to find
		/// that origin again among the supplied primes.
		/// </summary>
		private System.Guid m_oID;

		private Type m_tType;
		/// <summary>
		/// Full type name of the origin prime, set alongside m_tType. SetTruncationInfo switches on
		/// this string rather than on m_tType, so the two must stay in step.
		/// </summary>
		private string m_sType;

		/// <summary>
		/// Only the origin field that matches m_tType is meaningful; the X1 to Y2 properties check
		/// the arc field first.
		/// </summary>
		private DrawLine m_alOriginLine;
		private DrawArc m_alOriginArc;
		/// <summary>
		/// The two offset primes built by SetWidth or restored by LoadSerialization, of the same
		/// class as the origin. Indexes 0 and 1 are what PickPair, Truncate, AddCouples and the
		/// length properties address.
		/// </summary>
		private ArrayList m_alPair;
		/// <summary>
		/// Straight DrawLines joining ends of the two pair members, built by AddCouples.
		/// </summary>
		private ArrayList m_alCouple;

		/// <summary>
		/// Working cut state. SetWidth replaces it with the pair's current endpoints or angles,
		/// SetTruncationInfo edits it, and Truncate applies it.
		/// </summary>
		private TruncationInfo m_oInfo;
		/// <summary>
		/// Point that PickPair measures distances from when it decides which pair member lies on
		/// which side.
		/// </summary>
		private PointF m_oReferencePoint;

		/// <summary>
		/// Whether the outline is centred on the origin or grows to one side; this decides how
		/// SetWidth builds the pair and which index PickPair returns.
		/// </summary>
		private ExtendFrom m_eExtendFrom;
		/// <summary>
		/// Side named by PickPair(PickType.Remove). A value other than Inside or Outside makes that
		/// call return -1.
		/// </summary>
		private RemovePair m_eRemovePair;
		private float m_fWidth;
		/// <summary>
		/// Copied from the origin prime's Group by SetOrigin, and overridden by the stored value on
		/// load.
		/// </summary>
		private int m_iGroup;

		/// <summary>
		/// ID starts empty and is overwritten by SetOrigin when a prime is given. The pair stays
		/// empty until SetWidth runs, so a new piece has no outline yet.
		/// </summary>
		public TruncationPiece(Guid ParentID, ParentTypes ParentType, object oPrime, PointF ReferencePoint, ExtendFrom Direction)
		{
			m_oID = System.Guid.Empty;
			m_oParentID = ParentID;
			m_tType = Type.Empty;
			m_sType = "";
			m_alPair = new ArrayList();
			m_alCouple = new ArrayList();
			m_oReferencePoint = ReferencePoint;
			m_eExtendFrom = Direction;
			m_eRemovePair = RemovePair.None;

			m_oInfo = new TruncationInfo();
			m_eParentType = ParentType;

			if (oPrime == null)
			{
				return;
			}
			this.SetOrigin(oPrime);
		}

		/// <summary>
		/// Produces a piece with no origin and a centred extension. Type-dependent members report
		/// Empty, NaN or zero until SetOrigin or LoadSerialization fills it.
		/// </summary>
		public TruncationPiece()
			: this(System.Guid.Empty, ParentTypes.Default, null, new PointF(0, 0), ExtendFrom.Center)
		{ }

		/// <summary>
		/// Same as the main constructor, with the parent type fixed to Default.
		/// </summary>
		public TruncationPiece(Guid ParentID, object oPrime, PointF ReferencePoint, ExtendFrom Direction)
			: this(ParentID, ParentTypes.Default, oPrime, ReferencePoint, Direction)
		{ }

		#region Properties
		/// <summary>
		/// Start X of the origin prime, preferring the arc field. It is NaN when neither origin
		/// field is set; Y1, X2 and Y2 below use the same lookup.
		/// </summary>
		public Single X1
		{
			get
			{
				if (this.m_alOriginArc != null)
					return this.m_alOriginArc.X1;
				else if (this.m_alOriginLine != null)
					return this.m_alOriginLine.X1;
				else return float.NaN;
			}
		}
		public Single Y1
		{
			get
			{
				if (this.m_alOriginArc != null)
					return this.m_alOriginArc.Y1;
				else if (this.m_alOriginLine != null)
					return this.m_alOriginLine.Y1;
				else return float.NaN;
			}
		}
		public Single X2
		{
			get
			{
				if (this.m_alOriginArc != null)
					return this.m_alOriginArc.X2;
				else if (this.m_alOriginLine != null)
					return this.m_alOriginLine.X2;
				else return float.NaN;
			}
		}
		public Single Y2
		{
			get
			{
				if (this.m_alOriginArc != null)
					return this.m_alOriginArc.Y2;
				else if (this.m_alOriginLine != null)
					return this.m_alOriginLine.Y2;
				else return float.NaN;
			}
		}

		#endregion
		#region Methods

		/// <summary>
		/// Coordinates are rounded to four decimals, and an Empty piece yields an empty string.
		/// </summary>
		public override string ToString()
		{
			string sReturn = "";
			if (this.m_tType == Type.Straight)
				sReturn += "Line\t" + Math.Round(this.m_alOriginLine.X1, 4).ToString() + "," + Math.Round(this.m_alOriginLine.Y1, 4).ToString() + " to " + Math.Round(this.m_alOriginLine.X2, 4).ToString() + "," + Math.Round(this.m_alOriginLine.Y2, 4).ToString();
			else if (this.m_tType == Type.Radius)
				sReturn += "Arc\t" + Math.Round(this.m_alOriginArc.X1, 4).ToString() + "," + Math.Round(this.m_alOriginArc.Y1, 4).ToString() + " to " + Math.Round(this.m_alOriginArc.X2, 4).ToString() + "," + Math.Round(this.m_alOriginArc.Y2, 4).ToString();
			return sReturn;
		}

		/// <summary>
		/// Pieces of different type never match. Otherwise a non-negative ComparePointsTo result on
		/// the two origin primes counts as the same origin.
		/// </summary>
		public bool IsSameOrigin(TruncationPiece piece2)
		{
			if (this.m_tType != piece2.GetPieceType())
				return false;

			bool bReturn = false;

			object me, them;
			this.GetOrigin(out me);
			piece2.GetOrigin(out them);

			if (this.m_tType == Type.Radius)
			{
				if ((me as DrawArc).ComparePointsTo(them as DrawArc) >= 0)
					bReturn = true;
			}
			else if (this.m_tType == Type.Straight)
			{
				if ((me as DrawLine).ComparePointsTo(them as DrawLine) >= 0)
					bReturn = true;
			}

			return bReturn;
		}

        /// <summary>
        /// Each member is read in its own try block, so a pair with one member or none still
        /// returns whatever could be formatted.
        /// </summary>
        public string PairToString()
        {
            string output = "";
            if (m_tType == Type.Straight)
            {
                try
                {
                    DrawLine l1 = (DrawLine)m_alPair[0];
                    output += "\tL1, " + Math.Round(l1.X1, 4) + "," + Math.Round(l1.Y1, 4) + " to " + Math.Round(l1.X2, 4) + "," + Math.Round(l1.Y2, 4);
                }
                catch (Exception) { }
                try
                {
                    DrawLine l2 = ((DrawLine)m_alPair[1]);
                    output += "\tL2, " + Math.Round(l2.X1, 4) + "," + Math.Round(l2.Y1, 4) + " to " + Math.Round(l2.X2, 4) + "," + Math.Round(l2.Y2, 4);
                }
                catch (Exception) { }
            }
            else if (m_tType == Type.Radius)
            {
                try
                {
                    DrawArc a1 = (DrawArc)m_alPair[0];
                    output += "\tA1, " + Math.Round(a1.X1, 4) + "," + Math.Round(a1.Y1, 4) + " to " + Math.Round(a1.X2, 4) + "," + Math.Round(a1.Y2, 4);
                }
                catch (Exception) { }
                try
                {
                    DrawArc a2 = (DrawArc)m_alPair[1];
                    output += "\tA2, " + Math.Round(a2.X1, 4) + "," + Math.Round(a2.Y1, 4) + " to " + Math.Round(a2.X2, 4) + "," + Math.Round(a2.Y2, 4);
                }
                catch (Exception) { }
            }
            return output;
        }

		/// <summary>
		/// The clone shares this piece's origin prime object, which is passed by reference into the
		/// constructor. Its ID and Group come from that origin through SetOrigin rather than from
		/// this piece's fields.
		/// </summary>
		public TruncationPiece GetClone()
		{
			object oPrime;
			GetOrigin(out oPrime);
			TruncationPiece CloneP = new TruncationPiece(this.m_oParentID, oPrime, this.m_oReferencePoint, this.m_eExtendFrom);
			CloneP.Extend = this.m_eExtendFrom;
			CloneP.Remove = this.m_eRemovePair;
			CloneP.Width = this.m_fWidth;
			CloneP.ParentType = this.m_eParentType;
			
			// TruncationInfo is copied through its own Clone, so later cuts on either piece do not
			// touch the other's info object.
			if ( this.m_oInfo != null )
			{
				CloneP.TInfo = this.m_oInfo.Clone() ;
			}

			// Pair and couple members get their own copies from PrimeHelper.GetClone, keyed by
			// each member's runtime type name. They are appended to the empty lists the
			// constructor created, keeping index order.
			for ( int iPIndex = 0 ; iPIndex < this.m_alPair.Count ; iPIndex++ )
			{
				CloneP.Pair.Add( PrimeHelper.GetClone ( this.m_alPair[ iPIndex ].GetType().ToString() , this.m_alPair[ iPIndex ] ) );
			}

			for ( int iCIndex = 0 ; iCIndex < this.m_alCouple.Count ; iCIndex++ )
			{
				CloneP.Couple.Add( PrimeHelper.GetClone ( this.m_alCouple[ iCIndex ].GetType().ToString() , this.m_alCouple[ iCIndex ] ) );
			}

			return CloneP;
		}

		#endregion
		#region Properties

		public System.Guid ID
		{
			get { return this.m_oID; }
			set { this.m_oID = value; }
		}

		public System.Guid ParentID
		{
			get { return this.m_oParentID; }
			set { this.m_oParentID = value; }
		}

		public ParentTypes ParentType
		{
			get { return this.m_eParentType; }
			set { this.m_eParentType = value; }
		}

		public PointF ReferencePoint
		{
			get { return this.m_oReferencePoint; }
			set { this.m_oReferencePoint = value; }
		}

		public ExtendFrom Extend
		{
			get { return this.m_eExtendFrom; }
			set { this.m_eExtendFrom = value; }
		}

		public RemovePair Remove
		{
			get { return this.m_eRemovePair; }
			set { this.m_eRemovePair = value; }
		}

		public float Width
		{
			get { return this.m_fWidth; }
			set { this.m_fWidth = value; }
		}

		public int Group
		{
			get { return this.m_iGroup; }
			set { this.m_iGroup = value; }
		}

		public TruncationInfo TInfo
		{
			get { return this.m_oInfo; }
			set { this.m_oInfo = value; }
		}

		/// <summary>
		/// Length of the origin prime; 0 for an Empty piece.
		/// </summary>
		public float CenterLength
		{
			get
			{
				switch (this.m_tType)
				{
					case Type.Straight:
                        return (float)this.m_alOriginLine.Length;
					case Type.Radius:
                        return (float)this.m_alOriginArc.Length;
				}
				return 0;
			}
		}

		/// <summary>
		/// Length of the shorter of the two pair members; 0 before any pair has been built.
		/// </summary>
		public float ShortLength
		{
			get
			{
				if (this.m_alPair.Count > 0)
				{
					switch (this.m_tType)
					{
						case Type.Straight:
							DrawLine l0 = (DrawLine)this.m_alPair[0];
							DrawLine l1 = (DrawLine)this.m_alPair[1];
							if (l0.Length < l1.Length)
                                return (float)l0.Length;
							else
                                return (float)l1.Length;
						case Type.Radius:
							DrawArc a0 = (DrawArc)this.m_alPair[0];
							DrawArc a1 = (DrawArc)this.m_alPair[1];
							if (a0.Length < a1.Length)
                                return (float)a0.Length;
							else
                                return (float)a1.Length;
					}
				}
				return 0;
			}
		}

		/// <summary>
		/// Length of the longer of the two pair members; 0 before any pair has been built.
		/// </summary>
		public float LongLength
		{
			get
			{
				if (this.m_alPair.Count > 0)
				{
					switch (this.m_tType)
					{
						case Type.Straight:
							DrawLine l0 = (DrawLine)this.m_alPair[0];
							DrawLine l1 = (DrawLine)this.m_alPair[1];
							if (l0.Length > l1.Length)
                                return (float)l0.Length;
							else
                                return (float)l1.Length;
						case Type.Radius:
							DrawArc a0 = (DrawArc)this.m_alPair[0];
							DrawArc a1 = (DrawArc)this.m_alPair[1];
							if (a0.Length > a1.Length)
                                return (float)a0.Length;
							else
                                return (float)a1.Length;
					}
				}
				return 0;
			}
		}

		/// <summary>
		/// Converts an arc length into degrees on the chosen pair arc, taking half its bounding
		/// Height as the radius. Example: distance 5 on radius 10 gives 5*360/(2*pi*10), about
		/// 28.65 degrees.
		/// </summary>
		private float GetAngleAtDistance(int whichPair, double distance)
		{
			float fLineRadius = ((DrawArc)this.m_alPair[whichPair]).Height / 2.0f;
			return Convert.ToSingle((distance * 360) / (2 * Math.PI * fLineRadius));
		}

        /// <summary>
        /// Steps back from IntersectPoint by distance along the line's direction, away from
        /// TruncatedEnd and toward TheOtherEnd. Example: TruncatedEnd (10,0), TheOtherEnd (0,0),
        /// IntersectPoint (8,0) and distance 1 give theta 0, so the result is (7,0).
        /// </summary>
        private PointF GetPointAtDistance(PointF TruncatedEnd, PointF TheOtherEnd, PointF IntersectPoint, double distance)
        {
            float deltaX = TruncatedEnd.X - TheOtherEnd.X;
            double theta = Math.Atan2(TruncatedEnd.Y - TheOtherEnd.Y, deltaX);
            float fChangeX = Convert.ToSingle(distance * Math.Cos(theta));
            float fChangeY = Convert.ToSingle(distance * Math.Sin(theta));
            PointF pf = new PointF();
            pf = IntersectPoint;
            pf.X = IntersectPoint.X - fChangeX;
            pf.Y = IntersectPoint.Y - fChangeY;
            return pf;
        }

		/// <summary>
		/// SetTruncationInfo sets all the parameters of the TInfo member
		/// </summary>
		/// <param name="WhichPair">Which piece of the pair are you going to truncate?</param>
		/// <param name="WhichPoint">Which point of that piece are you going to truncate?</param>
		/// <param name="IntersectPoint">The intersecting point of the target</param>
		/// <param name="IntersectAngle">The intersecting angle based off the intersecting point</param>
		/// <param name="distance">How far do you want to move in?</param>
		public void SetTruncationInfo(int WhichPair, int WhichPoint, PointF IntersectPoint, float IntersectAngle, double distance)
		{
			// Arcs cut the end nearest the target angle, and the cut may not run past the second
			// piece of the pair.
			SetTruncationInfo(false,false,WhichPair,WhichPoint,IntersectPoint,IntersectAngle,distance);
		}
		/// <param name="UsePassedArcPoint">true: you are truncating the arc point of Arc-Line Gap and want to use the WhichPoint value to cut the piece.  false: for Arcs you cut the point closest to the target angle.</param>
		/// <param name="WhichPair">Which piece of the pair are you going to truncate?</param>
		/// <param name="WhichPoint">Which point of that piece are you going to truncate?</param>
		/// <param name="IntersectPoint">The intersecting point of the target</param>
		/// <param name="IntersectAngle">The intersecting angle based off the intersecting point</param>
		/// <param name="distance">How far do you want to move in?</param>
		public void SetTruncationInfo(bool UsePassedArcPoint, int WhichPair, int WhichPoint, PointF IntersectPoint, float IntersectAngle, double distance)
		{
			SetTruncationInfo(UsePassedArcPoint, false, WhichPair, WhichPoint, IntersectPoint, IntersectAngle, distance);
		}
		/// <param name="UsePassedArcPoint">true: you are truncating the arc point of Arc-Line Gap and want to use the WhichPoint value to cut the piece.  false: for Arcs you cut the point closest to the target angle.</param>
		/// <param name="CanExtend">Can the piece cut go past the second piece of the pair</param>
		/// <param name="WhichPair">Which piece of the pair are you going to truncate?</param>
		/// <param name="WhichPoint">Which point of that piece are you going to truncate?</param>
		/// <param name="IntersectPoint">The intersecting point of the target</param>
		/// <param name="IntersectAngle">The intersecting angle based off the intersecting point</param>
		/// <param name="distance">How far do you want to move in?</param>
		public void SetTruncationInfo(bool UsePassedArcPoint, bool CanExtend, int WhichPair, int WhichPoint, PointF IntersectPoint, float IntersectAngle, double distance)
		{
			// Cut is set before any check, so Truncate rebuilds the pair even when neither case
			// below moves a point.
			m_oInfo.Cut = true;

			switch (this.m_sType)
			{
				case "DorroTo.RenderControl.Primes.DrawLine":
					// Maps point 0 to 1 and point 1 to 0.
					int OtherPoint = Math.Abs(WhichPoint - 1);
					PointF ptTempPoint = this.GetPointAtDistance(m_oInfo.LinePoints[WhichPair, WhichPoint], m_oInfo.LinePoints[WhichPair, OtherPoint], IntersectPoint, distance);
					double OriginalLength = (double)Math.Sqrt((double)Math.Pow(m_oInfo.LinePoints[WhichPair, WhichPoint].X - m_oInfo.LinePoints[WhichPair, OtherPoint].X, 2.0) + (double)Math.Pow(m_oInfo.LinePoints[WhichPair, WhichPoint].Y - m_oInfo.LinePoints[WhichPair, OtherPoint].Y, 2.0));
					double TempLength = (double)Math.Sqrt((double)Math.Pow(ptTempPoint.X - m_oInfo.LinePoints[WhichPair, OtherPoint].X, 2.0) + (double)Math.Pow(ptTempPoint.Y - m_oInfo.LinePoints[WhichPair, OtherPoint].Y, 2.0));
					// Without CanExtend, the point is moved only if it ends nearer the fixed end
					// than before, so the line can only get shorter. With the GetPointAtDistance
					// example, the new length 7 is less than 10 and the cut is kept.
					if (CanExtend || TempLength < OriginalLength)
					{
						//confirmed that you're not moving the point past the center line
						m_oInfo.CutPoints[WhichPair, WhichPoint] = true;
						m_oInfo.LinePoints[WhichPair, WhichPoint] = ptTempPoint;
					}
					break;
				case "DorroTo.RenderControl.Primes.DrawArc":
					//only move for arcs.
					Single d = this.GetAngleAtDistance(WhichPair, distance);
					Single NewArcAnglePlus = IntersectAngle + d;
					Single NewArcAngleMinus = IntersectAngle - d;
					Single NewArcAngleSelected = IntersectAngle;
					float arc0 = m_oInfo.ArcAngles[WhichPair, 0];
					float arc1 = m_oInfo.ArcAngles[WhichPair, 1];
					bool FirstPoint = false;
					bool SecondPoint = false;

					//check to make sure you're not going past the second line.
					//If CanExtend == false then the second point of the pair needs to be looked at.
					if (CanExtend == false)
					{
						// When arc0 <= arc1, the cut stops if the window [IntersectAngle-d,
						// IntersectAngle+d] lies wholly after arc1 or wholly before arc0. When
						// arc0 > arc1, it stops only if both hold. The break leaves the switch
						// with Cut already true but with no angle changed.
						if (arc0 > arc1)
						{
							if (NewArcAngleMinus > arc1 && arc0 > NewArcAnglePlus)
							{
								//we've found that the piece you are moving is completely
								//off the second arc
								break;
							}
						}
						else
						{
							if (NewArcAngleMinus > arc1 ||
								arc0 > NewArcAnglePlus)
							{
								//we've found that the piece you are moving is completely
								//off the second arc
								break;
							}
						}
					}

					//Research to find the closest point
					if (UsePassedArcPoint == true)
					{
						//Uh, nothing to research, just set it.
						if (WhichPoint == 0) //You're trimming the first position
							FirstPoint = true;
						else
							SecondPoint = true;
					}
					else
					{
						// The nearest end is found by raw angle difference, and a tie goes to the
						// second end. Example: arc0 10, arc1 80 and IntersectAngle 30 give
						// distances 20 and 50, so the first end moves.
						float dist1 = Math.Abs(arc0 - NewArcAngleSelected);
						float dist2 = Math.Abs(arc1 - NewArcAngleSelected);

						if (dist1 < dist2)
							FirstPoint = true;
						else //same distance or dist2 is closer
							SecondPoint = true;
					}

					//we've found the closest point that we aren't going to move past the second arc
					//OR we've checked and the piece doesn't go past the second arc.
					//set the angle.
					if( (FirstPoint == true && CanExtend == true && m_oInfo.CutPoints[WhichPair, 0] == false ) ||
					    (FirstPoint == true && CanExtend == false ) )
					{
						// The first end takes IntersectAngle+d and the second takes
						// IntersectAngle-d. With CanExtend, an end already marked as cut is left
						// alone, so repeated calls do not move it twice.
						m_oInfo.CutPoints[WhichPair, 0] = true;
						m_oInfo.ArcAngles[WhichPair, 0] = NewArcAnglePlus;
					}
					if( (SecondPoint == true && CanExtend == true && m_oInfo.CutPoints[WhichPair, 1] == false ) ||
						(SecondPoint == true && CanExtend == false ) )
					{
						m_oInfo.CutPoints[WhichPair, 1] = true;
						m_oInfo.ArcAngles[WhichPair, 1] = NewArcAngleMinus;
					}
					break;
			}
		}

		/// <summary>
		/// Rebuilds both pair members from m_oInfo, keeping each member's pen width, colour and
		/// style, and for arcs its centre and its radius (half of Height). Nothing happens unless
		/// SetTruncationInfo has marked a cut. New objects replace the list entries, so anyone
		/// holding the old members still sees their old geometry.
		/// </summary>
		public void Truncate()
		{
			if (this.m_oInfo.Cut == false)
				return;

			switch (this.m_tType)
			{
				case Type.Straight:
					DrawLine l1 = (DrawLine)this.m_alPair[0];
					DrawLine newl1 = new DrawLine(m_oInfo.Line1Point1.X, m_oInfo.Line1Point1.Y, m_oInfo.Line1Point2.X, m_oInfo.Line1Point2.Y, l1.LineWidth, l1.LineColor, l1.LineStyle);
					m_alPair[0] = newl1;

					DrawLine l2 = (DrawLine)this.m_alPair[1];
					DrawLine newL2 = new DrawLine(m_oInfo.Line2Point1.X, m_oInfo.Line2Point1.Y, m_oInfo.Line2Point2.X, m_oInfo.Line2Point2.Y, l2.LineWidth, l2.LineColor, l2.LineStyle);
					m_alPair[1] = newL2;
					break;
				case Type.Radius:
					DrawArc a1 = (DrawArc)this.m_alPair[0];
					DrawArc newa1 = new DrawArc(a1.CenterX, a1.CenterY, a1.Height/2, m_oInfo.Arc1StartAngle, m_oInfo.Arc1EndAngle, a1.LineWidth, a1.LineColor, a1.LineStyle);
					m_alPair[0] = newa1;

					DrawArc a2 = (DrawArc)this.m_alPair[1];
					DrawArc newa2 = new DrawArc(a2.CenterX, a2.CenterY, a2.Height/2, m_oInfo.Arc2StartAngle, m_oInfo.Arc2EndAngle, a2.LineWidth, a2.LineColor, a2.LineStyle);
					m_alPair[1] = newa2;
					break;
			}
		}

		/// <summary>
		/// Clears previous couples, then joins matching ends of the two pair members with straight
		/// lines in pair[0]'s pen. WhichEnd 0 adds both start-to-start and end-to-end, 1 adds only
		/// the start ends, 2 adds only the far ends, and any other value leaves the list empty.
		/// Arcs are joined by DrawLines too, and with fewer than two members nothing is added.
		/// </summary>
		public void AddCouples(int WhichEnd)
		{
			this.m_alCouple.Clear();
			ArrayList pair = this.m_alPair;
			if (pair.Count < 2) { return; }

			switch (this.m_tType)
			{
				case Type.Straight:
					{
						DrawLine l0 = (DrawLine)pair[0];
						DrawLine l1 = (DrawLine)pair[1];

						if (WhichEnd == 0) //start
						{
							m_alCouple.Add(new DrawLine(l0.X1, l0.Y1, l1.X1, l1.Y1, l0.LineWidth, l0.LineColor, l0.LineStyle));
							m_alCouple.Add(new DrawLine(l0.X2, l0.Y2, l1.X2, l1.Y2, l0.LineWidth, l0.LineColor, l0.LineStyle));
						}
						else if (WhichEnd == 1) //first point
						{
							m_alCouple.Add(new DrawLine(l0.X1, l0.Y1, l1.X1, l1.Y1, l0.LineWidth, l0.LineColor, l0.LineStyle));
						}
						else if (WhichEnd == 2) //second point
						{
							m_alCouple.Add(new DrawLine(l0.X2, l0.Y2, l1.X2, l1.Y2, l0.LineWidth, l0.LineColor, l0.LineStyle));
						}
						break;
					}
				case Type.Radius:
					{
						DrawArc a0 = (DrawArc)pair[0];
						DrawArc a1 = (DrawArc)pair[1];

						if (WhichEnd == 0) //start
						{
							m_alCouple.Add(new DrawLine(a0.X1, a0.Y1, a1.X1, a1.Y1, a0.LineWidth, a0.LineColor, a0.LineStyle));
							m_alCouple.Add(new DrawLine(a0.X2, a0.Y2, a1.X2, a1.Y2, a0.LineWidth, a0.LineColor, a0.LineStyle));
						}
						else if (WhichEnd == 1) //first point
						{
							m_alCouple.Add(new DrawLine(a0.X1, a0.Y1, a1.X1, a1.Y1, a0.LineWidth, a0.LineColor, a0.LineStyle));
						}
						else if (WhichEnd == 2) //second point
						{
							m_alCouple.Add(new DrawLine(a0.X2, a0.Y2, a1.X2, a1.Y2, a0.LineWidth, a0.LineColor, a0.LineStyle));
						}
						break;
					}
			}
		}

		/// <summary>
		/// Returns the direction from StartPoint to EndPoint in radians within [0, 2*pi), adding pi
		/// or 2*pi to Atan by quadrant. Example: (0,0) to (-1,1) gives atan(-1)+pi = 3*pi/4, and
		/// (0,0) to (1,-1) gives -pi/4+2*pi = 7*pi/4. A vertical segment divides by zero, and Atan
		/// of the resulting infinity still gives pi/2 or 3*pi/2.
		/// </summary>
		public double CalculateVectorDirection(PointF StartPoint, PointF EndPoint)
		{
			double dDirection = 0;
			double dDeltaX = EndPoint.X - StartPoint.X;
			double dDeltaY = EndPoint.Y - StartPoint.Y;
			if (dDeltaX < 0 && dDeltaY >= 0)
			{
				dDirection = Math.Atan(dDeltaY / dDeltaX) + Math.PI;
			}
			else if (dDeltaX < 0 && dDeltaY < 0)
			{
				dDirection = Math.Atan(dDeltaY / dDeltaX) + Math.PI;
			}
			else if (dDeltaX >= 0 && dDeltaY < 0)
			{
				dDirection = Math.Atan(dDeltaY / dDeltaX) + (2 * Math.PI);
			}
			else
			{
				dDirection = Math.Atan(dDeltaY / dDeltaX);
			}
			return dDirection;
		}

		[Obsolete("This method is no longer used.  It's functionality may be out of date.")]
		public int IsPointLeftOrRightOfLine(PointF StartPoint, PointF EndPoint, PointF TestPoint)
		{
			// Uses the sign of the cross product of End-Start and Test-Start: a magnitude under
			// 0.001 gives -1, positive gives 0 and negative gives 1. Example: Start (0,0), End
			// (1,0) and Test (0,1) give a cross product of 1, so the result is 0.
			if (Math.Abs(0 - ((EndPoint.X - StartPoint.X) * (TestPoint.Y - StartPoint.Y) - (TestPoint.X - StartPoint.X) * (EndPoint.Y - StartPoint.Y))) < 0.001)
			{
				return -1; //it is on a shared centerline, this should never happen, because you are generating in collinear mode.
			}
			else if (((EndPoint.X - StartPoint.X) * (TestPoint.Y - StartPoint.Y) - (TestPoint.X - StartPoint.X) * (EndPoint.Y - StartPoint.Y)) > 0)
			{
				return 0;  //left side
			}
			else if (((EndPoint.X - StartPoint.X) * (TestPoint.Y - StartPoint.Y) - (TestPoint.X - StartPoint.X) * (EndPoint.Y - StartPoint.Y)) < 0)
			{
				return 1;  //right side
			}
			return -1;  //probably not used.
		}

		[Obsolete("This method is no longer used.  It's functionality may be out of date.")]
		public TruncationPiece GenerateReversePiece()
		{
			// For arcs, the clone is replaced by a fresh piece built from an arc with start and
			// end angles swapped, which has no pair, width or remove setting. For lines, the plain
			// clone is returned.
			TruncationPiece NewTP = this.GetClone();
			switch (this.m_tType)
			{
				case Type.Straight:
					break;
				case Type.Radius:
					DrawArc a = new DrawArc(this.m_alOriginArc.CenterX, this.m_alOriginArc.CenterY, this.m_alOriginArc.Radius, this.m_alOriginArc.EndAngleRaw, this.m_alOriginArc.StartAngleRaw, this.m_alOriginArc.LineWidth, this.m_alOriginArc.LineColor, this.m_alOriginArc.LineStyle);
					NewTP = new TruncationPiece(this.ParentID, this.ParentType, a, this.ReferencePoint, this.Extend);
					break;
			}
			return NewTP;
		}

		/// <summary>
		/// Pairs each end of pair[0] with the same end of the origin prime as a straight DrawLine
		/// in pair[0]'s pen. An Empty piece returns an empty list.
		/// </summary>
		public ArrayList GetInnerToCenterLine()
		{
			ArrayList alReturn = new ArrayList();
			switch (this.m_tType)
			{
				case Type.Straight:
					DrawLine l1 = (DrawLine)this.m_alPair[0];
					DrawLine l2 = this.m_alOriginLine;

					alReturn.Add(new DrawLine(l1.X1, l1.Y1, l2.X1, l2.Y1, l1.LineWidth, l1.LineColor, l1.LineStyle));
					alReturn.Add(new DrawLine(l1.X2, l1.Y2, l2.X2, l2.Y2, l1.LineWidth, l1.LineColor, l1.LineStyle));
					break;
				case Type.Radius:
					DrawArc a1 = (DrawArc)this.m_alPair[0];
					DrawArc a2 = this.m_alOriginArc;

					alReturn.Add(new DrawLine(a1.X1, a1.Y1, a2.X1, a2.Y1, a1.LineWidth, a1.LineColor, a1.LineStyle));
					alReturn.Add(new DrawLine(a1.X2, a1.Y2, a2.X2, a2.Y2, a1.LineWidth, a1.LineColor, a1.LineStyle));
					break;
			}
			return alReturn;
		}

		/// <summary>
		/// Heavier returns -1, and so does Remove when RemovePair is neither Inside nor Outside.
		/// </summary>
		public int PickPair(PickType type)
		{
			switch (type)
			{
				case PickType.Extend:
					return PickPair(this.m_eExtendFrom);
				case PickType.Remove:
					switch (this.m_eRemovePair)
					{
						case RemovePair.Inside:
							return PickPair(ExtendFrom.Inside);
						case RemovePair.Outside:
							return PickPair(ExtendFrom.Outside);
					}
					break;
			}
			return -1;
		}

		private int PickPair(ExtendFrom TheOne)
		{
			return PickPair(TheOne, this.m_oReferencePoint);
		}

		/// <summary>
		/// First finds the normal member of the pair; Inside then returns it and Outside returns
		/// the other index. Center returns 0, as does a pair with fewer than two members.
		/// </summary>
		public int PickPair(ExtendFrom TheOne, PointF ReferencePoint)
		{
			//At check first to make sure there are two primes
			if (this.m_alPair.Count < 2) { return 0; }

			int iNormalIndex = -1;
			int iWhichPair = 0;
			Type tType = this.m_tType;
			ArrayList pair = this.m_alPair;

			if (tType == Type.Radius) //Pick pair1 if stretching out pair1, pair2 if stretching out pair2
			{
				// Each arc's start point is rotated about its centre by half of EndAngle. The
				// member whose rotated point lies farthest from ReferencePoint becomes the normal
				// member, and on a tie the earlier index is kept.
				double dtempDistance = -1;
				for (int n = 0; n < pair.Count; n++)
				{
					DrawArc PrimeArc = (DrawArc)pair[n];
					System.Drawing.PointF spotOnCircle = new System.Drawing.PointF(PrimeArc.X1, PrimeArc.Y1);
					PointF test = new PointF(PrimeArc.CenterX, PrimeArc.CenterY); ;

					PrimeHelper.Rotate(ref spotOnCircle, (float)PrimeArc.EndAngle / 2, test);
					double dTempDistance2 = PrimeHelper.GetDistanceBetweenPoints(ReferencePoint, spotOnCircle);
					if (dTempDistance2 > dtempDistance)
					{
						dtempDistance = dTempDistance2;
						iNormalIndex = n;
					}
				}
			}
			else if (tType == Type.Straight) //Pick pair1 if stretching out pair1 and pair2 MAY only go up to the pair1
			{
				// A midpoint within 0.04 of the origin line marks that member as lying on the
				// origin. If both midpoints do, index 1 wins because it is checked last.
				DrawLine l0 = ((DrawLine)pair[0]);
				float l0x = (l0.X1 + l0.X2) /2.0f;
				float l0y = (l0.Y1 + l0.Y2) /2.0f;
				if (PrimeHelper.IsPointOnLine(this.m_alOriginLine, new PointF(l0x, l0y), 0.04f))
					iNormalIndex = 0;

				DrawLine l1 = ((DrawLine)pair[1]);
				float l1x = (l1.X1 + l1.X2) / 2.0f;
				float l1y = (l1.Y1 + l1.Y2) / 2.0f;
				if( PrimeHelper.IsPointOnLine( this.m_alOriginLine, new PointF( l1x, l1y ), 0.04f ) )
					iNormalIndex = 1;

				// When neither member lies on the origin, the member whose midpoint is nearer
				// ReferencePoint is the normal one, and equal distances choose 1.
				if (iNormalIndex == -1)
				{
					double dDistance0 = Math.Sqrt(Math.Pow(l0x - ReferencePoint.X, 2) + Math.Pow(l0y - ReferencePoint.Y, 2));
					double dDistance1 = Math.Sqrt(Math.Pow(l1x - ReferencePoint.X, 2) + Math.Pow(l1y - ReferencePoint.Y, 2));
					if (dDistance0 < dDistance1)
						iNormalIndex = 0;
					else
						iNormalIndex = 1;
				}
			}
			// Example: a normal index of 0 gives 1 for Outside and 0 for Inside.
			if (TheOne == ExtendFrom.Outside)
				iWhichPair = Math.Abs(iNormalIndex - 1);
			else if (TheOne == ExtendFrom.Inside)
				iWhichPair = iNormalIndex;

			return iWhichPair;
		}

        [Obsolete("This method is no longer used.  It's functionality may be out of date.", true)]
		public int SortedPickPair(PickType Type)
		{
			switch (Type)
			{
				case PickType.Extend:
					return SortedPickPair(this.m_eExtendFrom);
				case PickType.Remove:
					switch (this.m_eRemovePair)
					{
						case RemovePair.Inside:
							return SortedPickPair(ExtendFrom.Inside);
						case RemovePair.Outside:
							return SortedPickPair(ExtendFrom.Outside);
					}
					break;
			}

			return -1;
		}

		[Obsolete("This method is no longer used.  It's functionality may be out of date.", true)]
		public int SortedPickPair(ExtendFrom ExtensionType)
		{
			int WhichPair = 0;
			switch (this.m_tType)
			{
				case Type.Straight:
					for (int n = 0; n < this.m_alPair.Count; n++)
					{
						PointF myPoint = new PointF(((DrawLine)this.m_alPair[n]).X1, ((DrawLine)this.m_alPair[n]).Y1);
						if (ExtensionType == ExtendFrom.Outside)
						{
							if (IsPointLeftOrRightOfLine(new PointF(X1, Y1), new PointF(X2, Y2), myPoint) == 1)
								return n;
						}
						else if (ExtensionType == ExtendFrom.Inside)
						{
							if (IsPointLeftOrRightOfLine(new PointF(X1, Y1), new PointF(X2, Y2), myPoint) == 0)
								return n;
						}
					}
					break;
				case Type.Radius:
					for (int n = 0; n < this.m_alPair.Count; n++)
					{
						if (this.m_alOriginArc.EndAngleRaw - this.m_alOriginArc.StartAngleRaw > 0)
						{
							if (ExtensionType == ExtendFrom.Outside && ((DrawArc)this.m_alPair[n]).Radius > this.m_alOriginArc.Radius)
								return n;
							else if (ExtensionType == ExtendFrom.Inside && ((DrawArc)this.m_alPair[n]).Radius < this.m_alOriginArc.Radius)
								return n;
						}
						else
						{
							if (ExtensionType == ExtendFrom.Outside && ((DrawArc)this.m_alPair[n]).Radius < this.m_alOriginArc.Radius)
								return n;
							else if (ExtensionType == ExtendFrom.Inside && ((DrawArc)this.m_alPair[n]).Radius > this.m_alOriginArc.Radius)
								return n;
						}
					}
					break;
			}
			return WhichPair;
		}

		/// <summary>
		/// Rebuilds the pair with the stored width.
		/// </summary>
		public void SetWidth()
		{
			SetWidth(this.m_fWidth);
		}

		/// <summary>
		/// Always starts a new, empty pair list, so earlier Pair references keep the old list, and
		/// a zero-length or missing origin leaves the pair empty. Inside and Outside pass the full
		/// width to GetThicknessPairFromCenter and keep the origin plus one returned member, while
		/// Center passes half the width and keeps both returned members.
		/// </summary>
		public void SetWidth(float width)
		{
			this.m_fWidth = width;
			this.m_alPair = new ArrayList();

			Type tType = this.m_tType;
			switch (tType)
			{
				case Type.Straight:
					if (this.m_alOriginLine != null)
					{
						if (this.m_alOriginLine.Length == 0) //not implemented yet, make sure you prime the data correctly
						{
							break;
						}
						switch (this.m_eExtendFrom)
						{
							case ExtendFrom.Outside:
							case ExtendFrom.Inside:
								PrimeHelper.GetThicknessPairFromCenter(this.m_alOriginLine, width, ref this.m_alPair);

								// PickPair runs on the two freshly generated members before slot 0
								// is overwritten. Slot 1 then takes the chosen member and slot 0
								// takes a copy of the origin.
								int iWhichOne = PickPair(PickType.Extend);
								if (this.m_alPair.Count > 1) { this.m_alPair[1] = this.m_alPair[iWhichOne]; }
								if (this.m_alPair.Count > 0)
								{
									DrawLine line = this.m_alOriginLine;
									this.m_alPair[0] = new DrawLine(line.X1, line.Y1, line.X2, line.Y2, line.LineWidth, line.LineColor, line.LineStyle);
								}
								break;
							case ExtendFrom.Center:
								PrimeHelper.GetThicknessPairFromCenter(this.m_alOriginLine, width / 2.0f, ref this.m_alPair);
								break;
						}

						// m_oInfo is replaced with the new endpoints, discarding any cut set
						// earlier.
						if (this.m_alPair.Count > 1)
						{
							DrawLine line0 = (DrawLine)this.m_alPair[0];
							DrawLine line1 = (DrawLine)this.m_alPair[1];
							this.m_oInfo = new TruncationInfo(new PointF(line0.X1, line0.Y1),
															  new PointF(line0.X2, line0.Y2),
															  new PointF(line1.X1, line1.Y1),
															  new PointF(line1.X2, line1.Y2));
						}
					}
					break;
				case Type.Radius:
					if (this.m_alOriginArc != null)
					{
						if (this.m_alOriginArc.Length == 0) //not implemented yet, make sure you prime the data correctly
						{
							break;
						}
						switch (this.m_eExtendFrom)
						{
							case ExtendFrom.Outside:
							case ExtendFrom.Inside:
								PrimeHelper.GetThicknessPairFromCenter(this.m_alOriginArc, width, ref this.m_alPair);

								// Same selection as for lines: the chosen generated arc goes to
								// slot 1 and a copy of the origin arc, with its bounds recomputed,
								// goes to slot 0.
								int iWhichOne = PickPair(PickType.Extend);
								if (this.m_alPair.Count > 1) { this.m_alPair[1] = this.m_alPair[iWhichOne]; }
								if (this.m_alPair.Count > 0)
								{
									DrawArc a0 = this.m_alOriginArc;
									DrawArc a1 = new DrawArc(a0.CenterX, a0.CenterY, a0.Height / 2.0f, a0.StartAngleRaw, a0.EndAngleRaw, a0.LineWidth, a0.LineColor, a0.LineStyle);
									a1.RectF = new PrimeHelper().GetArcBounds(a1);
									this.m_alPair[0] = a1;
								}
								break;
							case ExtendFrom.Center:
								PrimeHelper.GetThicknessPairFromCenter(this.m_alOriginArc, width / 2.0f, ref this.m_alPair);
								break;
						}

						// m_oInfo is replaced with the raw start and end angles of both arcs,
						// discarding any cut set earlier.
						if (this.m_alPair.Count > 1)
						{
							DrawArc a0 = (DrawArc)this.m_alPair[0];
							DrawArc a1 = (DrawArc)this.m_alPair[1];
							this.m_oInfo = new TruncationInfo(a0.StartAngleRaw,
															  a0.EndAngleRaw,
															  a1.StartAngleRaw,
															  a1.EndAngleRaw);
						}
					}
					break;
			}
		}

		/// <summary>
		/// Primes that are neither DrawLine nor DrawArc are ignored. Group and ID are copied from
		/// the prime, and the other origin field is not cleared, so the X1 to Y2 properties may
		/// still see an earlier arc.
		/// </summary>
		public void SetOrigin(object oPrime)
		{
			if (oPrime == null)
				return;
			else if (oPrime is DrawLine)
			{
				this.m_tType = Type.Straight;
				this.m_sType = "DorroTo.RenderControl.Primes.DrawLine";
				this.m_alOriginLine = (DrawLine)oPrime;
				this.m_iGroup = this.m_alOriginLine.Group;
				this.m_oID = this.m_alOriginLine.ID;
			}
			else if (oPrime is DrawArc)
			{
				this.m_tType = Type.Radius;
				this.m_sType = "DorroTo.RenderControl.Primes.DrawArc";
				this.m_alOriginArc = (DrawArc)oPrime;
				this.m_iGroup = this.m_alOriginArc.Group;
				this.m_oID = this.m_alOriginArc.ID;
			}
		}

		public Type GetPieceType()
		{
			return this.m_tType;
		}

		public string GetPieceTypeS()
		{
			return this.m_sType;
		}

		/// <summary>
		/// Returns the type name and hands back the origin through oPrime. An Empty piece yields
		/// null and an empty string.
		/// </summary>
		public string GetOrigin(out object oPrime)
		{
			oPrime = null;
			switch (this.m_tType)
			{
				case Type.Straight:
					oPrime = this.m_alOriginLine;
					return this.m_sType;
				case Type.Radius:
					oPrime = this.m_alOriginArc;
					return this.m_sType;
			}
			return "";
		}

		#endregion
		#region Properties

		/// <summary>
		/// Exposes the live list. GetClone and LoadSerialization append to it directly, and
		/// SetWidth swaps in a new one.
		/// </summary>
		public ArrayList Pair
		{
			get { return this.m_alPair; }
			set { this.m_alPair = value; }
		}

		public ArrayList Couple
		{
			get { return this.m_alCouple; }
			set { this.m_alCouple = value; }
		}

		#endregion

		/// <summary>
		/// Writes one TruncationPiece element whose children each carry a single Value attribute.
		/// Floats use the invariant culture, enums use their integer value, and pair and couple
		/// members are stored only by ID, so loading needs the primes themselves from elsewhere.
		/// </summary>
		public string GetSerialization()
		{
			StringBuilder sbSerial = new StringBuilder();
			XmlWriter serialWriter = XmlWriter.Create(sbSerial, XmlSettingHelper.GetSettings());

			serialWriter.WriteStartElement("TruncationPiece");
			serialWriter.WriteAttributeString("Version", this.SerializationVersion.ToString());

			System.IFormatProvider MyProvider = System.Globalization.CultureInfo.InvariantCulture;

			serialWriter.WriteStartElement("ParentID");
			serialWriter.WriteAttributeString("Value", this.m_oParentID.ToString());
			serialWriter.WriteEndElement();
			
			serialWriter.WriteStartElement("ID");
			serialWriter.WriteAttributeString("Value", this.m_oID.ToString());
			serialWriter.WriteEndElement();

			serialWriter.WriteStartElement("ParentType");
			serialWriter.WriteAttributeString("Value", ((int)this.m_eParentType).ToString());
			serialWriter.WriteEndElement();

			serialWriter.WriteStartElement("tType");
			serialWriter.WriteAttributeString("Value", ((int)this.m_tType).ToString());
			serialWriter.WriteEndElement();

			serialWriter.WriteStartElement("sType");
			serialWriter.WriteAttributeString("Value", this.m_sType.ToString());
			serialWriter.WriteEndElement();
			
			serialWriter.WriteStartElement("Pair");
			// The element name follows the piece type, but LoadSerialization reads every child of
			// Pair by its attribute value alone, whatever its name.
			for (int n = 0; n < this.m_alPair.Count; n++)
			{
				switch (this.m_tType)
				{
					case Type.Straight:
						serialWriter.WriteStartElement("primeStraight");
						serialWriter.WriteAttributeString("Value", ((DrawLine)this.m_alPair[n]).ID.ToString());
						serialWriter.WriteEndElement();
						break;
					case Type.Radius:
						serialWriter.WriteStartElement("primeRadius");
						serialWriter.WriteAttributeString("Value", ((DrawArc)this.m_alPair[n]).ID.ToString());
						serialWriter.WriteEndElement();
						break;
				}
			}
			serialWriter.WriteEndElement();

			serialWriter.WriteStartElement("Couple");
			// Every couple member is cast to DrawLine, matching what AddCouples builds.
			for (int n = 0; n < this.m_alCouple.Count; n++)
			{
				serialWriter.WriteStartElement("prime");
				serialWriter.WriteAttributeString("Value", ((DrawLine)this.m_alCouple[n]).ID.ToString());
				serialWriter.WriteEndElement();
			}
			serialWriter.WriteEndElement();

			serialWriter.WriteStartElement("ReferencePointX");
			serialWriter.WriteAttributeString("Value", this.m_oReferencePoint.X.ToString(MyProvider));
			serialWriter.WriteEndElement();
			serialWriter.WriteStartElement("ReferencePointY");
			serialWriter.WriteAttributeString("Value", this.m_oReferencePoint.Y.ToString(MyProvider));
			serialWriter.WriteEndElement();
			
			serialWriter.WriteStartElement("Width");
			serialWriter.WriteAttributeString("Value", this.m_fWidth.ToString(MyProvider));
			serialWriter.WriteEndElement();

			serialWriter.WriteStartElement("Group");
			serialWriter.WriteAttributeString("Value", this.m_iGroup.ToString());
			serialWriter.WriteEndElement();

			serialWriter.WriteStartElement("ExtendFrom");
			serialWriter.WriteAttributeString("Value", ((int)this.m_eExtendFrom).ToString());
			serialWriter.WriteEndElement();

			serialWriter.WriteStartElement("RemovePair");
			serialWriter.WriteAttributeString("Value", ((int)this.m_eRemovePair).ToString());
			serialWriter.WriteEndElement();

			serialWriter.WriteEndElement();
			serialWriter.Flush();
			serialWriter.Close();
			return sbSerial.ToString();
		}
		/// <summary>
		/// Restores fields from an element written by GetSerialization, resolving the origin by ID
		/// in alOriginPrimes and pair and couple members by ID in alPrimes. It returns an empty
		/// string on success, or the logged exception text on failure; fields read before the
		/// failure keep their new values.
		/// </summary>
		public string LoadSerialization(XmlNode truncationpiecenode, ArrayList alOriginPrimes, ArrayList alPrimes)
		{
			try
			{
				XmlNode xnSingle;
                System.IFormatProvider MyProvider = System.Globalization.CultureInfo.InvariantCulture;
				// An optional CultureInfo attribute replaces the invariant culture for parsing the
				// float values below.
				if (truncationpiecenode.Attributes != null)
				{
					xnSingle = truncationpiecenode.Attributes.GetNamedItem("CultureInfo");
					if ( xnSingle != null )
                        MyProvider = new System.Globalization.CultureInfo( xnSingle.Value, true );
				}

				xnSingle = truncationpiecenode.SelectSingleNode("ParentID");
				this.m_oParentID = new System.Guid( MyUtility.GetAttrValue( xnSingle, 0 ) );

				xnSingle = truncationpiecenode.SelectSingleNode("ID");
				this.m_oID = new System.Guid( MyUtility.GetAttrValue( xnSingle, 0 ) );
				
				xnSingle = truncationpiecenode.SelectSingleNode("ParentType");
                if (xnSingle != null) //old nodes may not have this value
					this.m_eParentType = (ParentTypes)int.Parse(MyUtility.GetAttrValue(xnSingle, 0));

				xnSingle = truncationpiecenode.SelectSingleNode("tType");
				this.m_tType = (Type)int.Parse( MyUtility.GetAttrValue(xnSingle, 0));

				xnSingle =  truncationpiecenode.SelectSingleNode("sType");
				this.m_sType = MyUtility.GetAttrValue(xnSingle, 0);
				
				int n;
				// Primes are matched by type-name suffix and ID, and SetOrigin then overwrites
				// m_tType, m_sType, ID and Group from the found prime. With no match, the origin
				// fields keep their previous values.
				for (n = 0; n < alOriginPrimes.Count; n++) //OriginPrime
				{
					string sTempType = alOriginPrimes[n].GetType().ToString();
					if (sTempType.EndsWith("DrawArc"))
					{
						Guid Temp = ((DrawArc)alOriginPrimes[n]).ID;
						if ( Temp.Equals( this.m_oID ) )
						{
							this.SetOrigin(alOriginPrimes[n]);
							break;
						}
					}
					else if (sTempType.EndsWith("DrawLine"))
					{
						Guid Temp = ((DrawLine)alOriginPrimes[n]).ID;
						if (Temp.Equals(this.m_oID))
						{
							this.SetOrigin(alOriginPrimes[n]);
							break;
						}
					}
				}

				// Found members are appended to the existing list rather than replacing it. Empty
				// GUIDs and IDs absent from alPrimes are skipped, so the pair can end up with
				// fewer than two members.
				xnSingle = truncationpiecenode.SelectSingleNode("Pair");
				foreach (XmlNode commonXMLNode in xnSingle.ChildNodes)
				{
					Guid guidTemp = new Guid(MyUtility.GetAttrValue(commonXMLNode, 0));
					if (guidTemp != System.Guid.Empty)
					{
						for (n = 0; n < alPrimes.Count; n++)
						{
							string sTempType = alPrimes[n].GetType().ToString();
							if (sTempType.EndsWith("DrawArc"))
							{
								Guid Temp = ((DrawArc)alPrimes[n]).ID;
								if (Temp.Equals(guidTemp))
								{
									this.m_alPair.Add(alPrimes[n]);
									break;
								}
							}
							else if (sTempType.EndsWith("DrawLine"))
							{
								Guid Temp = ((DrawLine)alPrimes[n]).ID;
								if (Temp.Equals(guidTemp))
								{
									this.m_alPair.Add(alPrimes[n]);
									break;
								}
							}
						}
					}
				}
				
				// Couples are resolved the same way, against the same alPrimes list, and are
				// appended to the existing couple list.
				xnSingle = truncationpiecenode.SelectSingleNode("Couple");
				foreach (XmlNode commonXMLNode in xnSingle.ChildNodes)
				{
					Guid guidTemp = new Guid(MyUtility.GetAttrValue(commonXMLNode, 0));
					if (guidTemp != System.Guid.Empty)
					{
						for (n = 0; n < alPrimes.Count; n++)
						{
							string sTempType = alPrimes[n].GetType().ToString();
							if (sTempType.EndsWith("DrawArc"))
							{
								Guid Temp = ((DrawArc)alPrimes[n]).ID;
								if (Temp.Equals(guidTemp))
								{
									this.m_alCouple.Add(alPrimes[n]);
									break;
								}
							}
							else if (sTempType.EndsWith("DrawLine"))
							{
								Guid Temp = ((DrawLine)alPrimes[n]).ID;
								if (Temp.Equals(guidTemp))
								{
									this.m_alCouple.Add(alPrimes[n]);
									break;
								}
							}
						}
					}
				}

				// Cut state is not stored, so a fresh TruncationInfo replaces the current one; it
				// is rebuilt only when SetWidth runs again.
				this.m_oInfo = new TruncationInfo();

				xnSingle = truncationpiecenode.SelectSingleNode("Width");
				this.m_fWidth = Convert.ToSingle(MyUtility.GetAttrValue(xnSingle, 0), MyProvider);
				
				xnSingle = truncationpiecenode.SelectSingleNode("ReferencePointX");
				float RefX = Convert.ToSingle(MyUtility.GetAttrValue(xnSingle, 0), MyProvider);

				xnSingle = truncationpiecenode.SelectSingleNode("ReferencePointY");
				float RefY = Convert.ToSingle(MyUtility.GetAttrValue(xnSingle, 0), MyProvider);
				this.ReferencePoint = new PointF(RefX, RefY);

				// Read after SetOrigin, so the stored group overrides the origin prime's group.
				xnSingle = truncationpiecenode.SelectSingleNode("Group");
				this.m_iGroup = int.Parse(MyUtility.GetAttrValue(xnSingle, 0));

				xnSingle = truncationpiecenode.SelectSingleNode("ExtendFrom");
				this.m_eExtendFrom = (ExtendFrom)int.Parse(MyUtility.GetAttrValue(xnSingle, 0));

				xnSingle = truncationpiecenode.SelectSingleNode("RemovePair");
				this.m_eRemovePair = (RemovePair)int.Parse(MyUtility.GetAttrValue(xnSingle, 0));
				
				return "";
			}
			catch (Exception e)
			{
                SGFunctions.Log(e.ToString());
				return e.ToString();
			}

		}
	}
}
