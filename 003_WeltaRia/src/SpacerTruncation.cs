using System;
using System.Collections;
using System.Drawing;

using ZALDETIA.CommonLibrary;
using DorroTo.RenderControl.Primes;
using DorroTo.RenderControl;
using System.Xml.Serialization;

namespace WeltaRia
{
	/// <summary>
	/// Truncation of the pieces of a spacer.
	/// </summary>
	public class SpacerTruncation : Truncation
	{
		private ASpacer oSpacer;

		/// <summary>
		/// Default constructor for the class
		/// </summary>
		public SpacerTruncation() : base()
		{	}

		///  <summary>
		///  specific constructor for this class 
		///  </summary>
		public SpacerTruncation(DorroTo.RenderControl.Primes.PrimeContainer oPC, DorroTo.RenderControl.RenderControl oRD, ExtendFrom Direction, bool ForceCloseBothEnds, TruncationPiece.ParentTypes ParentType )
		{
			SerializationVersion = 0;

			m_oID		= Guid.NewGuid();
			m_oRD		= oRD;			
			m_oPC = null;
			m_alPrimes	= new ArrayList();
			m_alPieceList	= new ArrayList();
			m_alGroupList	= new ArrayList();
			m_fWidth	= 0;
			m_dGap		= 0;

			m_oReferencePoint = new PointF(0, 0);
			m_sTag = "";

			// Intersection tolerance for super spacers; the non-super path uses 0.008 instead.
			m_fTolerance = 0.004f;

			// No Empty.. then we're making a new Truncation, if not, we're probably
			// just preforming an Undo or Redo
			if( oPC != null )
			{
				// A new truncation takes the container's ID, so the pieces built below carry it.
				m_oID = oPC.ID;
				m_oPC = oPC;

				m_oRD = oRD;

				// We'll only take the first layer
				LayerContainer oLC = (LayerContainer)oPC.oLayers[0];

				m_alPrimes = oLC.oPrimes;

				m_eRemovePair = RemovePair.Longest;
				m_eExtendFrom = Direction;

				// For now, this is the only way I can think of... needs to be absolute and cannot change!
				m_oReferencePoint = new PointF(oLC.Limits.X + oLC.Limits.Width/2, oLC.Limits.Y + oLC.Limits.Height/2);

				// So.. now we need to find all the pieces and group them together... let's first get all lines and arcs
				for( int i = 0; i < m_alPrimes.Count; i++)
				{
					// Add. If it's a line or arc and it won't be associated till later.
					if( m_alPrimes[i] is DrawLine || m_alPrimes[i] is DrawArc)
						this.m_alPieceList.Add(new TruncationPiece(this.m_oID, ParentType, m_alPrimes[i], m_oReferencePoint, Direction));
				}

				// Now Group all the pieces together
				this.GroupPieces();
			}


			#region Configuration
			// Forcing closed ends skips the app config read.
			if( ForceCloseBothEnds == true )
				m_bClosedEnds = true;
			else
			{
				ParadigmPlusAppConfig oAppConfig	= new ParadigmPlusAppConfig(string.Empty); 
				m_bClosedEnds				= oAppConfig.CloseEnds;
			}
			#endregion
		}

		/// <summary>
		/// Modify the primes in the list dependent on the shape of the window
		/// </summary>
		protected override void ModifyPieces()
		{
			WindowTypes oWindow = this.oSpacer.SG.WindowShape;

			switch(oWindow)
			{
				case WindowTypes.HCenter:
				{
					// Fewer than two pieces: a horizontal line through the middle, overhanging by
					// 10 on each side, splits the outline in half; the line itself is then dropped
					// so only the split pieces remain.
					if( this.m_alPieceList.Count < 2 )
					{
						float fH = this.PC.Limits.Y + this.PC.Limits.Height/2;
						DrawLine oDL = new DrawLine(-10, fH, this.PC.Limits.Width+10, fH, 0, System.Drawing.Color.White, 0);
						this.m_alPieceList.Add(new TruncationPiece(Guid.NewGuid(), TruncationPiece.ParentTypes.Visible, oDL, this.m_oReferencePoint, this.m_eExtendFrom));
						this.DivideOriginToSegments(0.5);

						// Remove the lines from the list
						for(int i = 0; i < this.m_alPieceList.Count; i++)
						{
							if( ((TruncationPiece)this.m_alPieceList[i]).GetPieceTypeS().EndsWith("Line") )
								this.m_alPieceList.RemoveAt(i--);
						}
					}
				}break;
				case WindowTypes.FullOval:
				{
					// Same as HCenter but vertical; the oval is split left and right when it has
					// fewer than six pieces.
					if( this.m_alPieceList.Count < 6 )
					{
						float fV = this.PC.Limits.X + this.PC.Limits.Width/2;
						
						DrawLine oDL = new DrawLine(fV, -10, fV, this.PC.Limits.Height+10, 0, System.Drawing.Color.White, 0);
						m_alPieceList.Add(new TruncationPiece(Guid.NewGuid(), TruncationPiece.ParentTypes.Visible, oDL, this.m_oReferencePoint, this.m_eExtendFrom));
						this.DivideOriginToSegments(0.5);
						// Remove the lines from the list
						for(int i = 0; i < this.m_alPieceList.Count; i++)
						{
							if( ((TruncationPiece)this.m_alPieceList[i]).GetPieceTypeS().EndsWith("Line") )
								this.m_alPieceList.RemoveAt(i--);
						}
					}
				}break;
			}
		}

		/// <summary>
		/// returns a deep copy of this class.
		/// </summary>
		/// <returns></returns>
		public override Object GetClone()
		{
			SpacerTruncation oSPTiles = new SpacerTruncation(this.m_oPC.GetClone() as DorroTo.RenderControl.Primes.PrimeContainer,
								this.m_oRD,
								this.m_eExtendFrom,
								false,
								TruncationPiece.ParentTypes.Default);
			oSPTiles.Parent = Parent;
			// Pieces built by the constructor are replaced by clones of this instance's pieces.
			CopyStateToClone(oSPTiles);

			return oSPTiles;
		}
		
		/// <summary>
		/// Get or set parent of this class.
		/// </summary>
		public override Object Parent
		{ 
			get{ return this.oSpacer; }
			// The spacer field is set only for an ASpacer, but m_oParent always takes the value.
			set{ if(value is ASpacer) this.oSpacer = (ASpacer)value; this.m_oParent = value;	}
		}


		/// <summary>Groups corner radius pieces to neighboring pieces</summary>
		private void GroupRadiusNeighbors()
		{
			DrawArc oArc = null;
            int Grp = 0;
			// Only the first arc found is used; every line with an end within 0.25 of either arc
			// end joins that arc's group.
			foreach(TruncationPiece tp in this.m_alPieceList)
			{
				if( tp.GetPieceTypeS().EndsWith("Arc") )
				{
					Grp = tp.Group;
					object o;
					tp.GetOrigin(out o); 
					oArc = (DrawArc)o;
					break;
				}
			}

			if( oArc != null )
			{
				foreach(TruncationPiece tp in this.m_alPieceList)
				{
					if( tp.GetPieceTypeS().EndsWith("Line") )
					{
						object o;
						tp.GetOrigin(out o); 
						DrawLine oLine = (DrawLine)o;
						float fCompare = 0.25f;
						if( Geometry.Distance(new PointF(oLine.X1, oLine.Y1), new PointF(oArc.X1, oArc.Y1)) < fCompare ||
							Geometry.Distance(new PointF(oLine.X1, oLine.Y1), new PointF(oArc.X2, oArc.Y2)) < fCompare ||
							Geometry.Distance(new PointF(oLine.X2, oLine.Y2), new PointF(oArc.X1, oArc.Y1)) < fCompare ||
							Geometry.Distance(new PointF(oLine.X2, oLine.Y2), new PointF(oArc.X2, oArc.Y2)) < fCompare )
						{
							tp.Group = Grp;
						}
					}
				}
			}
		}

		/// <summary>
		/// Finds and groups primes that are common to one another.
		/// </summary>
		protected override void PiecesGrouping()
		{
			// First, reset them all
			foreach(TruncationPiece tp in this.m_alPieceList)
				tp.Group = 0;

			// Next we assign groups to arcs
			int iLastGroup = 1;
			foreach(TruncationPiece tp in this.m_alPieceList)
			{
				// Consecutive arcs share a group number; each non-arc bumps the counter, so a run
				// of arcs that is broken by other pieces starts a new group.
				if( tp.GetPieceType().Equals(TruncationPiece.Type.Radius) == true )
				{
					tp.Group = iLastGroup;
				}
				else
					iLastGroup++;
			}

			// Next, let's add some lines
			this.GroupPieces();

			// Check if the corners are actually the same.
			// Let's see if it's contain 2 or more and that the first and last
			// is arc
			if( this.m_alGroupList.Count > 2 )
			{
				TruncationGroup tg = (TruncationGroup)this.m_alGroupList[0];
				TruncationGroup ntg = (TruncationGroup)this.m_alGroupList[this.m_alGroupList.Count-1];

				if( ((TruncationPiece)tg.Pieces[0]).GetPieceType().Equals(TruncationPiece.Type.Radius) )
				{
					if( ((TruncationPiece)ntg.Pieces[0]).GetPieceType().Equals(TruncationPiece.Type.Radius) )
					{
						tg.Number = ntg.Number;
					}
				}
			}

			// Now select the type and do the modification from there....
			WindowTypes oWin = ((WeltaRia.ASpacer)this.Parent).SG.WindowShape;
			switch( oWin)
			{
				case WindowTypes.VCenter:
				{
					if( this.IsSuperSpacer() )
						GroupRadiusNeighbors();
				}break;
				case WindowTypes.HalfRound:
				{
					GroupRadiusNeighbors();
				}break;
				case WindowTypes.FullOval:
				{
					// The centre line is moved 0.5 left so arcs lying right on the middle still
					// count as the right half, group 2.
					float fCL =  this.PC.Limits.X + this.PC.Limits.Width/2 - 0.5f;
					foreach(TruncationPiece tp in this.m_alPieceList)
					{
						tp.Group = 1;
						object o;
						tp.GetOrigin(out o);
						if( ((DrawArc)o).X1 > fCL && ((DrawArc)o).X2 > fCL)
							tp.Group = 2;
					}
				}break;
				case WindowTypes.HCenter:
				{
					if( this.IsSuperSpacer() == false  && this.m_alPieceList.Count == 2)
					{
						((TruncationPiece)this.m_alPieceList[0]).Group = 1;
						((TruncationPiece)this.m_alPieceList[1]).Group = 2;
					}
				}break;
				case WindowTypes.Diamond:		// Setting all of the group to 1 for diamond windows
				{
					if( this.IsSuperSpacer() )
					{
						foreach(TruncationPiece tp in this.m_alPieceList)
							tp.Group = 1;
					}
				}break;
			}

			// Finally do this again!
			this.GroupPieces();
		}

		/// <summary>
		/// Special truncation modification of the couples.
		/// </summary>
		protected override void ModifyCoupling()
		{
			WindowTypes oWin = ((WeltaRia.ASpacer)this.Parent).SG.WindowShape;

			switch( oWin)
			{
				case WindowTypes.Diamond:		// Just for super spacers
				{
					if( this.IsSuperSpacer() )
					{
						foreach(TruncationPiece tp in this.m_alPieceList)
						{
							// Pieces whose start or end lie within one spacer width of the top get
							// their couple added at pair index 1 or 2.
							if( tp.Y1 < this.Width )
								tp.AddCouples(1); // Assigned is the origin where couples[1] is the pair... because it's count = 0, index = 1
							else if(tp.Y2 < this.Width)
								tp.AddCouples(2);
						}
					}
				}break;
				case WindowTypes.Trapezoid:		// Just for super spacers... assuming that they are boxed scenarios
				{
					if( this.IsSuperSpacer() )
					{
						TruncationPiece HLine = null;
						TruncationPiece ELine = null;
						foreach(TruncationPiece tp in this.m_alPieceList)
						{
							if( Math.Abs(tp.X1 - tp.X2) < this.Width  && 
								Math.Abs(tp.Y1 - tp.Y2 - this.Width) < this.PC.Limits.Height )
								ELine = tp;
							if( Math.Abs(tp.X1-tp.X2) > this.Width  && 
								Math.Abs(tp.Y1-tp.Y2) > this.Width ) 
								HLine = tp;
							
							if( HLine != null && ELine != null)
								break;
						}

						if( HLine != null && ELine != null )
						{
							//Which is truely the left most line?
							int iM0 = 0;
							int iM1 = 1;
							DrawLine LineLeft = (DrawLine)ELine.Pair[iM0];
							DrawLine LineRight = (DrawLine)ELine.Pair[iM1];

							// The shorter member of the edge line's pair is taken as the left one.
							if( LineLeft.Length > LineRight.Length )
							{
								iM0 = 1;
								iM1 = 0;
								LineLeft = (DrawLine)ELine.Pair[iM0];
								LineRight = (DrawLine)ELine.Pair[iM1];
							}

							float fY0 = LineLeft.Y1 > LineLeft.Y2 ? LineLeft.Y1 : LineLeft.Y2;
							float fY1 = LineRight.Y1 > LineRight.Y2 ? LineRight.Y1 : LineRight.Y2;
							
							// Modify the edge line
							ELine.Pair[iM1] = new DrawLine(LineRight.X1, LineLeft.Y1,
								LineRight.X2, LineLeft.Y2,
								LineRight.LineWidth,
								LineRight.LineColor,
								LineRight.LineStyle);
							((DrawLine)ELine.Pair[iM1]).ID = LineRight.ID;
							((DrawLine)ELine.Pair[iM1]).Group = LineRight.Group;
							ELine.Couple.Clear();
							ELine.AddCouples(0);
							
							//Add the upper missing line
							DrawLine oDL2 = new DrawLine(LineRight.X1, fY0, LineRight.X2, fY1, LineRight.LineWidth,
															LineRight.LineColor,
															LineRight.LineStyle);
							
							//add the original
							foreach(DrawLine lc2 in HLine.Couple)
							{
								if( Math.Abs(lc2.Y1 - fY0) < this.Width ||
									Math.Abs(lc2.Y1 - fY1) < this.Width ||
									Math.Abs(lc2.Y2 - fY0) < this.Width ||
									Math.Abs(lc2.Y2 - fY1) < this.Width )
								{
									// Breaking right after Remove keeps the foreach from going on
									// over a changed collection; only the first match is removed.
									HLine.Couple.Remove(lc2);
									break;
								}
							}

							HLine.Couple.Add(oDL2);

							//end point coordinate
							HLine.Couple.Add(new DrawLine(LineLeft.X1, fY0, 
								LineRight.X2, fY0,
								LineRight.LineWidth,
								LineRight.LineColor,
								LineRight.LineStyle));
						}
					}
				}break;
			}
		}

		/// <summary>
		/// Adjust the pairs piece if needed.
		/// </summary>
		protected override void AdjustPairs()
		{
			if(!IsSuperSpacer())
			{
				foreach(TruncationPiece tp in this.m_alPieceList)
				{
					// For non-super spacers the E2-side member is kept, and the other member is
					// rebuilt at the spacer width from it and then replaced.
					int n2 = tp.PickPair(ExtendFrom.E2, this.ReferencePoint);
					ArrayList oNewList = new ArrayList();
					PrimeHelper.GetThicknessPairFromCenter(tp.Pair[n2], this.m_fWidth, ref oNewList);
					TruncationPiece oTPTemp = new TruncationPiece(Guid.Empty, tp.Pair[n2], this.ReferencePoint, ExtendFrom.E1);
					oTPTemp.Pair = oNewList;
					int n3 = oTPTemp.PickPair(ExtendFrom.E1, this.ReferencePoint);
					// Math.Abs(1-n2) picks the other index: n2=0 gives 1, n2=1 gives 0.
					tp.Pair[Math.Abs(1-n2)] = oTPTemp.Pair[n3];
				}
			}
		} //end_func_AdjustPairs

		/// <summary>
		/// See if this is a super spacer or not.
		/// </summary>
		/// <returns></returns>
		private bool IsSuperSpacer()
		{
			// Case-insensitive: a type string holding both "super" and "spacer" counts, for
			// example "Super Spacer".
			if(this.oSpacer.Type.ToLower().IndexOf("super")>=0 &&
				this.oSpacer.Type.ToLower().IndexOf("spacer")>=0)
				return true;

			return false;
		}

		/// <summary>
		/// Set the new info for the Truncation Pieces
		/// </summary>
		/// <param name="cpSelf"></param>
		/// <param name="cpFriend"></param>
		/// <param name="distance"></param>
		/// <param name="curPrimes2"></param>
		protected override object SetTruncationInfo(TruncationPiece cpSelf, TruncationPiece cpFriend, double distance, ref ArrayList curPrimes2, bool IgnoreIfIntersectBoth, bool TruncateClosestPoint)
		{
			float fArcCU = 0f;

			// A piece with no thickness pair cannot be cut.
			if( cpSelf.Pair.Count <= 0 || cpFriend.Pair.Count <= 0 )
				return null;

			if(IsSuperSpacer() )
			{
				// Super Spacers need to retain their shape!
				// Super Spacers MUST follow the convention of having every
				// drawn using an arc with join arcs (mouth pieces of window openings dont count)
				// even if its round shape, oval or diamond.

				///////////////////////////////////////
				// What are we truncating to? 
				///////////////////////////////////////
				IntersectPoint[,] iP = new IntersectPoint[2, 2];
				PointF[,,] pP = new PointF[2, 2, 2];

				float[,] fC = new float[2, 2];
				bool[] bSameCheck = new bool[2];
				
				// Get the information one at a time
				for(int i = 0; i < 2; i++)
				{
					object oObject = cpSelf.Pair[i];
					
					for(int j = 0; j < 2; j++)
					{
						iP[i, j] = PrimeHelper.DoTheyIntersect(oObject, cpFriend.Pair[j],
										out pP[i, j, 0], out pP[i, j, 1], out fC[i, j], this.m_fTolerance);
					}

					// True when pair member i meets the friend's first member but not its second;
					// only values at or below Cross count as a hit.
					bSameCheck[i] = iP[i, 0] <= IntersectPoint.OnBoth && !(iP[i, 1] > IntersectPoint.OnBoth);
				}
                  
				// a Cross means it hit in the middle of one of the truncation pieces, so we
				// need to truncate at both ends.
				if(		iP[0, 0] <= IntersectPoint.OnBoth &&
						iP[0, 1] <= IntersectPoint.OnBoth &&
						iP[1, 0] <= IntersectPoint.OnBoth &&
						iP[1, 1] <= IntersectPoint.OnBoth   )
				{
					// edge = point touching the edge, theoretically see through to the truncation piece
					// Cross = point within the bound of the truncation piece
					// Both = just touching a corner or two or three
					PointF oTPIS = pP[0, 0, (int)iP[0,0]].X<pP[0, 1, (int)iP[0,1]].X?pP[0, 0, (int)iP[0,0]]:pP[0, 1, (int)iP[0,1]];
					int iClosePoint = 0;
					PointF oTP2IS = new PointF(0, 0);
					DorroTo.RenderControl.Primes.PrimeHelper.FindClosestEnd(cpSelf.Pair[0], oTPIS, out oTP2IS, out iClosePoint);

					// Only truncate when that point lies within two thicknesses of an end;
					// otherwise fall through to the intended-truncation pass below.
					if( Math.Sqrt(Math.Pow(oTPIS.X - oTP2IS.X, 2) + Math.Pow(oTPIS.Y - oTP2IS.Y, 2)) < 2f * cpSelf.Width )
					{
						DorroTo.RenderControl.Primes.LayerContainer oLC3;
						oLC3 = (DorroTo.RenderControl.Primes.LayerContainer)this.PC.oLayers[0];
						// The friend is cut first when this piece spans the full layer width, when
						// an arc meets a line, or when the friend is the shorter piece and is not
						// itself full width.
						if( (Geometry.CompareFloat1(cpSelf.CenterLength,oLC3.Limits.Width,0.001f) == 0) ||
							(((cpFriend.GetPieceTypeS().EndsWith("DrawArc")) && (cpSelf.GetPieceTypeS().EndsWith("DrawLine"))) ||
							((cpFriend.CenterLength < cpSelf.CenterLength ) && (Geometry.CompareFloat1(cpFriend.CenterLength,oLC3.Limits.Width,0.001f)	!= 0 ) && ((!cpFriend.GetPieceTypeS().EndsWith("DrawLine")) || (!cpSelf.GetPieceTypeS().EndsWith("DrawArc")) ) ) ) )
						{
							for(int i1 = 0; i1 < 2; i1++)
							{
								// In the intersection grid the first index is this piece's pair
								// member, the second is the friend's pair member; the cast of iP
								// picks which of the two returned points to use (Edge gives index
								// 0, Cross gives index 1).
								PointF oMTPIS = pP[1, i1, (int)iP[1,i1]];
							
								// find out which point matters...
								if(cpFriend.Pair[i1] is DorroTo.RenderControl.Primes.DrawLine)
								{
									DorroTo.RenderControl.Primes.PrimeHelper.FindClosestEnd(cpFriend.Pair[i1], oMTPIS, out oTP2IS, out iClosePoint);
								}
								
								// first attempt
								cpFriend.SetTruncationInfo(i1, iClosePoint, oMTPIS, fC[1, i1], distance);
							}
							cpFriend.Truncate();
						}

						for(int i1 = 0; i1 < 2; i1++)
						{
							DorroTo.RenderControl.Primes.PrimeHelper.FindClosestEnd(cpSelf.Pair[i1], oTPIS, out oTP2IS, out iClosePoint);

							// Only ends falling outside the container limits are cut back, and
							// each is cut to whichever of its two hits lies nearer.
							if(!this.m_oPC.LimitsContains(oTP2IS, true))
							{
								double dTemp1IS=Math.Sqrt(Math.Pow(oTP2IS.X-pP[i1, 0, (int)iP[i1, 0]].X, 2)+Math.Pow(oTP2IS.Y-pP[i1, 0, (int)iP[i1, 0]].Y, 2));
								double dTemp2IS=Math.Sqrt(Math.Pow(oTP2IS.X-pP[i1, 1, (int)iP[i1, 1]].X, 2)+Math.Pow(oTP2IS.Y-pP[i1, 1, (int)iP[i1, 1]].Y, 2));
								
								int iU1IS = (dTemp1IS<dTemp2IS)?0:1;

								cpSelf.SetTruncationInfo(i1, iClosePoint, pP[i1, iU1IS, (int)iP[i1, iU1IS]], fC[i1, iU1IS], distance);
								cpSelf.Truncate();
							}								
						}
						return null;
					}

				}// end: if(iP[0][0] == IntersectPoint.Cross....
				else if( iP[0, 0] == IntersectPoint.OnBoth && iP[0, 1] == IntersectPoint.OnBoth &&
						 iP[1, 0] == IntersectPoint.OnBoth && iP[1, 1] == IntersectPoint.OnBoth)
				{
					///////////////////////////////////////
					// so... we can truncate now.
					// BUT!!!!!
					// we have to check if the truncation piece is a line or an arc.
					// We can't set the Pair indexes to 2 for both (if both are lines,
					// then we'll get into a problem).
					///////////////////////////////////////
					if( cpFriend.GetPieceTypeS().EndsWith("DrawArc") && cpSelf.GetPieceTypeS().EndsWith("DrawLine"))
					{
						int iArcClosePoint = 0;
						PointF oTP1IS = PointF.Empty;

						for(int i = 0; i < 2; i++)
						{
							for(int j = 0; j < 2; j++)
							{
								PointF oMTPIS1 = pP[1, i, j];
								DorroTo.RenderControl.Primes.PrimeHelper.FindClosestEnd(cpFriend.Pair[i], oMTPIS1, out oTP1IS, out iArcClosePoint);
								float oMM = 0.0f;
								// The arc parameter at the hit point is read back so the friend is
								// cut at its position along the arc rather than by the line value.
								DorroTo.RenderControl.Primes.PrimeHelper.IsPointOnArc((DrawArc)cpFriend.Pair[i], oMTPIS1, ref oMM, 0.004f);
								cpFriend.SetTruncationInfo(i, iArcClosePoint, oMTPIS1, oMM, distance);
							}
						}
						cpFriend.Truncate();

					} //end_if_cpSelf...

					return null;
				} //end_else_if_iP...

				/////////////////////////////////////////////
				// Phew!! if we arrived here, then we actually hit where we intended!
				/////////////////////////////////////////////

				///////////////////////////////////////////// 
				// Intended Truncations
				/////////////////////////////////////////////
				int[,] iVC = new int[2, 4];
				bool bStop = false;
				for(int i = 0; i <2; i++)
				{
					for(int j = 0; j < 2; j++)
					{
						int iPoint = 0;
						bool bSet = false;
						if( iP[i, j] == IntersectPoint.Fail ) // bassed on the definition... is it a point of the identity?
						{
							iPoint = 0;
							bSet = true;
						}
						if( iP[i, j] == IntersectPoint.OnBoth )
						{
							iPoint = 1;
							bSet = true;
						}

						// Let's set it up
						if( bSet )
						{
							iVC[i, 0] = 1; // Edge or Cross
							iVC[i, 1] = i;
							iVC[i, 2] = j;
							iVC[i, 3] = iPoint;
							bStop = true;
						}
					}
				}

				// otherwise stop since there is nothing to do...
				if( bStop == false )
					return null;

				/////////////////////////////////////////////
				// What Needs to be Truncated
				/////////////////////////////////////////////
				object oPiece;
				cpFriend.GetOrigin(out oPiece);
				PointF oOTP = new PointF(0, 0);
				int iPieceClosePoint = 0;
				PointF oEndPoint = new PointF(0, 0);
				bool[] TruncateFound = new bool[2]{false, false};
				for(int i = 0; i <2; i++)
				{
					for(int j = 0; j < 2; j++)
					{
						// Edge means touching or collinear, Cross means it hits within the piece... we need to truncate
						if( iP[i, j] <= IntersectPoint.OnBoth )
						{
							if( cpSelf.Pair[i] is DorroTo.RenderControl.Primes.DrawLine )
							{
								DorroTo.RenderControl.Primes.PrimeHelper.FindClosestEnd(cpSelf.Pair[i], pP[i, j, (int)iP[i, j]], out oEndPoint, out iPieceClosePoint);	
								cpSelf.SetTruncationInfo(i, iPieceClosePoint, pP[i, j, (int)iP[i, j]], fC[i, j], distance);	
							}
							else if(cpSelf.Pair[i] is DorroTo.RenderControl.Primes.DrawArc)
							{
								// Both branches pass the same arguments, so the result of
								// GetPointOnPiece only fills iPieceClosePoint and oOTP.
								if( this.GetPointOnPiece(cpSelf.Pair[i], cpFriend, out iPieceClosePoint, out oOTP) == true )
									cpSelf.SetTruncationInfo(false, true, i, iPieceClosePoint, pP[i, j, (int)iP[i, j]], fC[i, j], distance);
								else
									cpSelf.SetTruncationInfo(false, true, i, iPieceClosePoint, pP[i, j, (int)iP[i, j]], fC[i, j], distance);
		
							}
	
							iVC[i, 0] = 2; // Cross
							iVC[i, 1] = i;
							iVC[i, 2] = j;
							iVC[i, 3] = (int)iP[i, j];

							TruncateFound[i] = true;
						}
					}
				}

				if( TruncateFound[0] || TruncateFound[1])
				{
					return null;
				}

			}
			else
			{
				//not super spacer
				PointF oP1 = new PointF(0f, 0f);
				PointF oP2 = new PointF(0f, 0f);

				PointF oP = new PointF(0f, 0f);
				float fCU = 0f;
				int iClosePoint = 0;

				for(int i = 0; i < 2; i++)
				{
					object objTemp;
					cpFriend.GetOrigin(out objTemp);

					string sPieceType = cpSelf.Pair[i].GetType().ToString();
					object oPair = cpSelf.Pair[i];

                    // Each side of the thickness is compared against both sides of the friend,
                    // giving four checks per call.
                    for (int j = 0; j < 2; j++) //only compare the 2 pairs.
					{
						IntersectPoint oIP = PrimeHelper.DoTheyIntersect(oPair, cpFriend.Pair[j], 
															out oP1, out oP2, out fCU, 0.008f);
						System.Drawing.PointF toP = System.Drawing.PointF.Empty;
						System.Drawing.PointF toP2 = System.Drawing.PointF.Empty;
						// The piece type is matched by its full type name string, so any other
						// prime type is skipped.
						switch( sPieceType )
						{
							case "DorroTo.RenderControl.Primes.DrawLine":
							{
								if( oIP == IntersectPoint.Fail )
									toP = oP1;
								else if( oIP == IntersectPoint.OnBoth )
									toP = oP2;
								else if( oIP == IntersectPoint.OnBoth )
								{
									toP = oP1;
									toP2 = oP2;
								}
								else
									continue;
							}break;

							case "DorroTo.RenderControl.Primes.DrawArc":
							{
								if ( oIP == IntersectPoint.Fail )
									toP = oP1;
								else if( oIP == IntersectPoint.OnBoth )
									toP = oP2;
								else if( oIP == IntersectPoint.OnBoth )
								{
									toP = oP1;
									toP2 = oP2;
								}
								else
									continue;
							}break;

							default:
								continue;
						}

						DorroTo.RenderControl.Primes.PrimeHelper.FindClosestEnd(oPair, toP, out oP, out iClosePoint);
						// Arcs take the parameter measured along the arc; lines use the value
						// returned by the intersection test.
						if( sPieceType == "DorroTo.RenderControl.Primes.DrawArc" )
						{
							DorroTo.RenderControl.Primes.PrimeHelper.IsPointOnArc((DrawArc)oPair, toP, ref fArcCU, 0.004f);
							cpSelf.SetTruncationInfo(i, iClosePoint, toP, fArcCU, distance);
						}
						else
							cpSelf.SetTruncationInfo(i, iClosePoint, toP, fCU, distance);

						// A Both result gives a second point, and that end is cut too.
						if( !toP2.IsEmpty )
						{
							DorroTo.RenderControl.Primes.PrimeHelper.FindClosestEnd(oPair, toP2, out oP, out iClosePoint);					
							cpSelf.SetTruncationInfo(i, iClosePoint, toP2, fCU, distance);
						}
					}//end_cpSelf.Pair[J]...
				}//end_i...
			}
			return null;
		}//end_func_SetTruncationInfo...
	}//end_class_SpacerTruncation...
}//end_namespace_as...
