using System;
using System.Collections;
using System.Collections.Generic;
using System.Xml;
using System.Runtime.CompilerServices;
using ZALDETIA.CommonLibrary;
using WeltaRia.Data;
using ZALDETIA.CommonLibrary.Preferences;

namespace WeltaRia
{
	/// <summary>
	/// This is the class that handles all windows in PD1.  It implements the interface common
	/// to all AWindow decendents WindowsAndDoors and KnockDown.  This means that any functionality
	/// that is shared should be put into this module, because any changes to this module will
	/// affect both Windows and Doors, and KnockDown.
	/// </summary>
	public partial class Window : AWindow
	{
		/// <summary>
		/// Used to set the grille pattern object on the windwo object given
		/// a grille pattern selected from the grille pattern list.
		/// </summary>
		/// <param name="windownode">XMLNode object of the Window to load - passed to keep from re-loading the xml file</param>
		/// <param name="window">Window object to load with grille pattern</param>
		public static void LoadGrillePattern(XmlNode windownode, AWindow window, bool ApplyGrillePattern, bool bEDIImport, IFormatProvider format, clsPreferencesList oPrefs, PKConversionErrorList alErrors, bool CheckPKUpdate)
		{
			// The "gpi" child is read first so that its number can be matched against the pattern
			// list. Any unknown element names are ignored, so a save that adds extra children
			// still loads.
			XmlNode grillepatternnode = windownode.SelectSingleNode("grillepattern");
			XmlNode gpinode = null;
			XmlNode gbnode = null;
			XmlNode gbnodeOriginal = null;
			XmlNode gqnode = null;
			XmlNode gtruncationnode = null;
			XmlNode gpointnodes = null;

			if (grillepatternnode != null)
			{
				// This stays -1 when there is no "gpi" child. The match below then succeeds only
				// if some pattern in AllGrillePatterns has GPI -1.
				int gpi = -1;
				//put extra info in separate node - just makes life easier since the save function might add extra data
				foreach (XmlNode xn in grillepatternnode.ChildNodes) {
					if (xn.NodeType == XmlNodeType.Element) {
						switch (xn.Name) {
							case "gpi":
								gpinode = xn;
								gpi = Convert.ToInt32(GetAttrValue(gpinode));
								break;
							case "Points":
								gpointnodes = xn;
								break;
							case "questions":
								gqnode = xn;
								break;
							case "grillebars":
								gbnode = xn;
								break;
							case "grillebarsoriginal":
								gbnodeOriginal = xn;
								break;
							case "truncationhistory":
								gtruncationnode = xn;
								break;
						}
					}
				}

				//need to find the correct grillepattern in the list
				bool found = false;
				// When ApplyGrillePattern is false, the pattern already on the window is kept and
				// only its saved details are restored. This is why found is set to true without
				// any search.
				if (ApplyGrillePattern)
				{
					foreach (AGrillePattern gp in window.AllGrillePatterns)
					{
						if (gp.GPI == gpi)
						{
							// A normal load takes the pattern from the window's own lookup by
							// number. An EDI import instead applies the matched list entry through
							// the grille engine.
							if (!bEDIImport)
								window.Grillepattern = window.GetGrillePattern(gpi);
							else
								window.GrilleEngine.ApplyGrillePatternToWindow(window , gp);

							found = true;
							break;
						}
					}
				}
				else
					found = true;

				//set questions
				if (found && window.Grillepattern != null)
				{
					// Saved answers are loaded before the glass questions are merged, so the
					// clones a glass receives carry them.
					if (gqnode != null)
						LoadQuestions(gqnode , window.Grillepattern.Questions, window.Grillepattern, window.LibraryObject , alErrors, CheckPKUpdate, oPrefs, format);

					//Apply Missing Questions, OrderBulk will send missing questions we want those to be added
					foreach (Glass gl in window.glass){	
						// A glass with no questions receives clones of all the pattern's
						// questions. Glass that already has questions only gains clones
						// of the ones it is missing.
						if( gl.Questions.Count == 0)
						{
							foreach (Question gpq in window.Grillepattern.Questions)
								gl.Questions.Add(gpq.Clone());
						}
						else
						{
							// Questions are matched by BackendName, so answers already on the
							// glass are kept. Only names the glass does not yet have are added.
							foreach (Question gpq in window.Grillepattern.Questions)
							{
								bool blnFound = false;
								foreach	(Question glq in gl.Questions)
								{
									if (gpq.BackendName == glq.BackendName)
									{
										blnFound = true;
										break;
									}
								}
								if (!blnFound)
									gl.Questions.Add(gpq.Clone());
							}
						}
					}

					// An empty "Points" element is skipped, so any connection points already on
					// the pattern stay as they are.
					if (gpointnodes != null && gpointnodes.ChildNodes .Count > 0)
						window.Grillepattern.SelectedConnectionPoints.LoadSerialization(gpointnodes.OuterXml);
				}
			}

			// This block runs whenever a pattern exists and the node was present, even if no GPI
			// matched. In that case it fills in whatever pattern the window already held.
			if (window.Grillepattern != null && grillepatternnode != null)
			{
				// GrilleBars is always replaced. If the file has no "grillebars" element, the
				// pattern ends up with no bars.
				window.Grillepattern.GrilleBars = new GrilleBarList();
				if (gbnode != null)
				{
					foreach (XmlNode gbn in gbnode.ChildNodes)
					{
						GrilleBar gb = new GrilleBar();
						gb.LoadSerialization(gbn);
						window.Grillepattern.GrilleBars.Add(gb);
					}
				}

				// Saved originals are appended to the existing GrilleBarsOriginal list, which is
				// not cleared first.
				if (gbnodeOriginal != null)
				{
					foreach (XmlNode gbn in gbnodeOriginal.ChildNodes)
					{
						GrilleBar gb = new GrilleBar();
						gb.LoadSerialization(gbn);
						window.Grillepattern.GrilleBarsOriginal.Add(gb);
					}
				}
				else //for backwards compatibility, this code has been added
				{
					//in case the orginal is not part of the saved file, lets reset the original for future if needed.
					window.Grillepattern.GrilleBarsOriginal = new GrilleBarList();
					// This must run after GrilleBars is loaded above. Otherwise the originals
					// would be copied from an empty or stale list.
					window.Grillepattern.GrilleBarsOriginal.AddRange(window.Grillepattern.GrilleBars .ToArray()); 
				}

				// The history is rebuilt from scratch. It holds one ArrayList of ints per group,
				// in file order.
				window.Grillepattern.TruncationHistory = new ArrayList();
				//for backwards compatibility sake this node needs to be checked for existence.
				if (gtruncationnode != null)
				{
					// Each child of "truncationhistory" becomes one group. int.Parse throws if a
					// stored value is not an integer.
					foreach (XmlNode trunGrillbar in gtruncationnode.ChildNodes)
					{
						ArrayList alTrunNode = new ArrayList();
						//truncation grillebar node
						foreach (XmlNode gbn in trunGrillbar.ChildNodes)
						{
							//Check for Null because saved prior to IG2 8.2 might have null, sorry!
							if (gbn != null)
								alTrunNode.Add(int.Parse(GetAttrValue(gbn)));
						}
						// Groups are added even when empty, so group positions keep lining up with
						// the saved order.
						window.Grillepattern.TruncationHistory.Add(alTrunNode);
					}
				}
				else
				{
					//If it does not exist then add a group for every item in the grillbar list
					for (int gbIndex = 0  ; gbIndex < window.Grillepattern.GrilleBarsOriginal.Count ; gbIndex++)
						window.Grillepattern.TruncationHistory.Add(new ArrayList());
				}
			}
		}

		/// <summary>
		/// This restores the grille application from the "grilleapp" node. It mirrors
		/// LoadGrillePattern but carries no bars, points or history.
		/// </summary>
		public static void LoadGrilleApp(XmlNode windownode, AWindow window, bool ApplyGrilleApp, bool bEDIImport, IFormatProvider format, clsPreferencesList oPrefs, PKConversionErrorList alErrors, bool CheckPKUpdate)
		{
			bool found = false;
			XmlNode grilleappnode = windownode.SelectSingleNode("grilleapp");

			if (grilleappnode != null)
			{
				int gai = Convert.ToInt32(GetAttrValue(grilleappnode.SelectSingleNode("gai")));

				// As with patterns, false keeps the window's current grille app and only reloads
				// its answers onto it.
				if (ApplyGrilleApp)
				{
					foreach (AGrilleApp ga in window.AllGrilleApps)
					{
						if (ga.GAI == gai)
						{
							if (!bEDIImport)
								window.Grilleapp = window.GetGrilleApp(gai);
							else
								window.GrilleEngine.ApplyGrilleAppToWindow(window, ga);

							found = true;

							break;
						}
					}
				}
				else
					found = true;
				// Answers are loaded onto whichever grille app is now on the window. Nothing is
				// loaded if no GAI matched and no app was set.
				if (found && window.Grilleapp != null)
					LoadQuestions(grilleappnode.SelectSingleNode("questions"), window.Grilleapp .Questions, window.Grilleapp, window.LibraryObject, alErrors, CheckPKUpdate, oPrefs, format);
			}
		}

        /// <summary>
        /// The empty overrides below give subclasses hook points. DeleteGlass relies on CreateGlass
        /// being overridden to rebuild any glass.
        /// </summary>
        public override void QuestionChangeLogic(Question changedquestion, Question origquestion) {}

        public override void GrilleAppChange() {}

        public override void GrillePatternChange() {}

        public override void CreateGlass() { }
		public override sealed string ProductLine
		{
			get { return sProductLine; }
			set { sProductLine = value; }
		}
		#region "Properties for DemoMode"
		public override sealed bool Custom
		{
			get { return bCustom; }
			set { bCustom = value; }
		}
		#endregion
		#region "DeleteGlass Windowing Method"
		public override sealed bool DeleteGlassFlag
		{
			get
			{
				return bDeleteGlassFlag;
			}
			set
			{
				bDeleteGlassFlag = value;
			}
		}

		/// <summary>
		/// This function releases and then recreates the glass object for this window.
		/// Releasing the glass object is important because the release removes the singleton reference to the glass.  This
		/// in turn allows the window to get a refernce to another glass if the glass definition has changed due to a silverback
		/// setting in the window. Creating the glass after the release is paramount.  Because the window will not know that something
		/// it needs is gone when the screen code tries to grab the glass info from this window object.  This is basically a hack
		/// to fix a fairly tricky problem of data dependancy at the windowing level.
		/// </summary>
		public override sealed void DeleteGlass()
		{
			WindowClassLibTraceHelper.AddDebugTrace(this, "Window DeleteGlass");

			//check the deleteglassflag - if set to true go ahead and delete the glasslist.  
			//this is done so that the window will not change the glasses on you if you is
			//set to true because the silverback option is being used.
			if (this.bDeleteGlassFlag)
			{
				//create a new glass list
				glglass = new GlassList();
				//reset the glasspattern
				this.grillepattern = null;
				// Both grille selections are cleared before the glass is rebuilt. They belong to
				// the old glass list.
				this.grilleapp = null;

				// In this class CreateGlass does nothing. Without an override, the window is left
				// with an empty glass list.
				CreateGlass();
			}

			WindowClassLibTraceHelper.EndDebugTrace(this);
		}
		#endregion

		/// <summary>
		/// Used to determine if any questions on this and all subwindows are unanswered. Used when checking if
		/// a quote is ready for an order.
		/// </summary>
		/// <returns></returns>
		public override bool HasUnAnsweredQuestion()
		{
			// Checks run in this order: question groups, grille app, grille pattern, then glass.
			// The first unanswered question stops the search.
			bool bUnAnswered = false;

			foreach (QuestionGroup qs in questionGroups)
			{
				bUnAnswered = qs.HasUnAnsweredQuestion();
				if (bUnAnswered) break;
			}

			if (!bUnAnswered && this.Grilleapp != null)
			{
				foreach (Question q in this.grilleapp.Questions)
				{
					bUnAnswered = q.IsNotAnswered();

					if (bUnAnswered)
						break;
				}
			}

			if (!bUnAnswered && this.grillepattern != null)
			{
				foreach (Question q in this.grillepattern.Questions)
				{
					bUnAnswered = q.IsNotAnswered();

					if (bUnAnswered)
						break;
				}

				// Glass questions are only checked when a grille pattern is set. With no pattern,
				// unanswered glass questions are not reported.
				if (!bUnAnswered)
				{
					foreach (Glass glass in this.glass)
					{
						foreach (Question q in glass.Questions)
						{
							// Only questions that are both visible and flagged ShowInDEC count.
							// Hidden ones never block an order.
							if (q.ShowInDEC && q.Visible)
							{
								bUnAnswered = q.IsNotAnswered();

								if (bUnAnswered)
									break;
							}
						}

						if (bUnAnswered)
							break;
					}
				}
			}

			return bUnAnswered;
		}

		/// <summary>
		/// Provides an unanswered question check that can take into account sub units for hidden sub units
		/// that do not appear as their own line items in the bomb out.  This feature was added to support
		/// 7.3 internal config options.
		/// </summary>
		/// <param name="CheckHiddenSubunits"></param>
		/// <returns></returns>
		public override sealed bool HasUnAnsweredQuestion (bool CheckHiddenSubunits)
		{
			bool bUnAnswered = this.HasUnAnsweredQuestion();

			// The subunit check runs only when this unit itself is fully answered and the caller
			// asks for it.
			if (!bUnAnswered & CheckHiddenSubunits)
			{
				for (int iSubWindowIndex = 0; !bUnAnswered && iSubWindowIndex < this.m_SubUnits.Count; iSubWindowIndex++)
				{
					AWindow oSubWindow = this.m_SubUnits[iSubWindowIndex];

					// Subunits shown as their own line items are skipped, since they are checked
					// separately. Hidden subunits are checked with the parameterless form, so
					// their own hidden subunits are not examined.
					if (!oSubWindow.SubUnitShownSeparate)
						bUnAnswered = oSubWindow.HasUnAnsweredQuestion();
				}
			}
			return bUnAnswered;
		}


		/// <summary>
		/// This variable holds an XML string with the breakdown of the pricing of this window
		/// </summary>
		[Obsolete]
		public override string PricingBreakdownXML
		{
			get
			{
				// An empty string counts as unset, the same as null, and falls through to the
				// built XML.
				if (m_sPricingBreakdownXML != null && m_sPricingBreakdownXML.Length > 0)
					return m_sPricingBreakdownXML;
				else
					return "<Unit><WindowID>" + this.gID.ToString() + "</WindowID><BasePrice>" + this.baseprice.ToString("C") + "</BasePrice></Unit>";
			}
			set
			{
				m_sPricingBreakdownXML = value;
			}
		}

		#region lookup methods

		public override sealed string LookupAttrDim(string Code, string Group, float Width, float Height,
			ref PricingReturnCodes ReturnCode, RoundFirst roundFirst)
		{
			// Every lookup below forwards to the data layer. The int overloads turn their codes
			// into strings with ToString. Overloads without a price book pass 0.
			return this.odataaccess.LookupDimAttr(Code, Group, Width, Height, ref ReturnCode, roundFirst);
		}

		public override sealed string LookupAttrDim(string Code, string Group, float Width, float Height,
			ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, string bizSegment)
		{
			return this.odataaccess.LookupDimAttr(Code, Group, Width, Height, ref ReturnCode, roundFirst, bizSegment);
		}

		public override sealed string LookupAttrDim(int Code, int Group, float Width, float Height,
			ref PricingReturnCodes ReturnCode, RoundFirst roundFirst)
		{
			return this.odataaccess.LookupDimAttr(Code.ToString(), Group.ToString(), Width, Height, ref ReturnCode, roundFirst);
		}

		public override sealed string LookupAttrDim(int Code, int Group, float Width, float Height,
			ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, string bizSegment)
		{
			return this.odataaccess.LookupDimAttr(Code.ToString(), Group.ToString(), Width, Height, ref ReturnCode, roundFirst, bizSegment);
		}


		public override sealed string LookupAttrDim(string Code, string Group, float Width, float Height,
			ref PricingReturnCodes ReturnCode)
		{
			return odataaccess.LookupDimAttr(Code, Group, Width, Height, ref ReturnCode);
		}

		public override sealed string LookupAttrDim(string Code, string Group, float Width, float Height, 
			ref PricingReturnCodes ReturnCode, string bizSegment)
		{
            // With no rounding given but a business segment given, a default RoundFirst is
            // supplied, because the data-layer overload that takes a segment also needs a
            // rounding.
            return odataaccess.LookupDimAttr(Code, Group, Width, Height, ref ReturnCode, new RoundFirst(), bizSegment);
        }

		public override sealed string LookupAttrDim(int Code, int Group, float Width, float Height, ref PricingReturnCodes ReturnCode)
		{
			return this.odataaccess.LookupDimAttr(Code.ToString(), Group.ToString(), Width, Height, ref ReturnCode);
		}

		public override sealed string LookupAttrDim(int Code, int Group, float Width, float Height, 
			ref PricingReturnCodes ReturnCode, string bizSegment)
		{
			return this.odataaccess.LookupDimAttr(Code.ToString(), Group.ToString(), Width, Height, ref ReturnCode, new RoundFirst(), bizSegment);
		}

		public override sealed float LookupPricingDim(string PriceCode, string PriceGroup, float Width, float Height,
			ref PricingReturnCodes ReturnCode)
		{
			return odataaccess.LookupPricingDim(PriceCode, PriceGroup, Width, Height, ref ReturnCode, 0);
		}

		public override sealed float LookupPricingDim(string PriceCode, string PriceGroup, float Width, float Height,
			ref PricingReturnCodes ReturnCode, int priceBook)
		{
			return this.odataaccess.LookupPricingDim(PriceCode, PriceGroup, Width, Height, ref ReturnCode, priceBook);
		}

		public override sealed float LookupPricingDim(string PriceCode, string PriceGroup, float Width, float Height,
			ref PricingReturnCodes ReturnCode, int priceBook, string bizSegment)
		{
			return this.odataaccess.LookupPricingDim(PriceCode, PriceGroup, Width, Height, ref ReturnCode, priceBook, bizSegment);
		}

		public override sealed float LookupPricingDim(int PriceCode, int PriceGroup, float Width, float Height,
			ref PricingReturnCodes ReturnCode)
		{
			return LookupPricingDim(System.Convert.ToString(PriceCode), System.Convert.ToString(PriceGroup), Width, Height, ref ReturnCode, 0);
		}

		public override sealed float LookupPricingDim(int PriceCode, int PriceGroup, float Width, float Height,
			ref PricingReturnCodes ReturnCode, int priceBook)
		{
			return LookupPricingDim(System.Convert.ToString(PriceCode), System.Convert.ToString(PriceGroup), Width, Height, ref ReturnCode, priceBook);
		}

		public override sealed float LookupPricingDim(int PriceCode, int PriceGroup, float Width, float Height,
			ref PricingReturnCodes ReturnCode, int priceBook, string bizSegment)
		{
			return LookupPricingDim(System.Convert.ToString(PriceCode), System.Convert.ToString(PriceGroup), Width, Height, ref ReturnCode, priceBook, bizSegment);
		}

		public override sealed float LookupPricingDim(string PriceCode, string PriceGroup, float Width, float Height,
			ref PricingReturnCodes ReturnCode, RoundFirst roundFirst)
		{
			return odataaccess.LookupPricingDim(PriceCode, PriceGroup, Width, Height, ref ReturnCode, roundFirst, 0);
		}

		public override sealed float LookupPricingDim(string PriceCode, string PriceGroup, float Width, float Height,
			ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, int priceBook)
		{
			return odataaccess.LookupPricingDim(PriceCode, PriceGroup, Width, Height, ref ReturnCode, roundFirst, priceBook);
		}

		public override sealed float LookupPricingDim(string PriceCode, string PriceGroup, float Width, float Height,
			ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, int priceBook, string bizSegment)
		{
			return odataaccess.LookupPricingDim(PriceCode, PriceGroup, Width, Height, ref ReturnCode, roundFirst, priceBook, bizSegment);
		}

		public override sealed float LookupPricingDim(int PriceCode, int PriceGroup, float Width, float Height,
			ref PricingReturnCodes ReturnCode, RoundFirst roundFirst)
		{
			return odataaccess.LookupPricingDim(PriceCode.ToString()	, PriceGroup.ToString(), Width, Height, ref ReturnCode, roundFirst, 0);
		}

		public override sealed float LookupPricingDim(int PriceCode, int PriceGroup, float Width, float Height,
			ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, int priceBook)
		{
			return odataaccess.LookupPricingDim(PriceCode.ToString(), PriceGroup.ToString(), Width, Height, ref ReturnCode, roundFirst, priceBook);
		}

		public override sealed float LookupPricingDim(int PriceCode, int PriceGroup, float Width, float Height,
			ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, int priceBook, string bizSegment)
		{
			return odataaccess.LookupPricingDim(PriceCode.ToString(), PriceGroup.ToString(), Width, Height, ref ReturnCode, roundFirst, priceBook, bizSegment);
		}

		public override sealed float LookupPricingNonDim(string PriceCode, string PriceGroup)
		{
			return odataaccess.LookupPricingNonDim(PriceCode, PriceGroup, 0);
		}

		public override sealed float LookupPricingNonDim(string PriceCode, string PriceGroup, int priceBook)
		{
			return this.odataaccess.LookupPricingNonDim(PriceCode, PriceGroup, priceBook);
		}

		public override sealed float LookupPricingNonDim(string PriceCode, string PriceGroup, int priceBook, string bizSegment)
		{
			return this.odataaccess.LookupPricingNonDim(PriceCode, PriceGroup, priceBook, bizSegment);
		}
		public override sealed float LookupPricingNonDim(int PriceCode, int PriceGroup)
		{
            return this.LookupPricingNonDim(Convert.ToString(PriceCode), Convert.ToString(PriceGroup), 0);
        }

		public override sealed float LookupPricingNonDim(int PriceCode, int PriceGroup, int priceBook)
		{
            return this.LookupPricingNonDim(Convert.ToString(PriceCode), Convert.ToString(PriceGroup), priceBook);
		}

		public override sealed float LookupPricingNonDim(int PriceCode, int PriceGroup, int priceBook, string bizSegment)
		{
			return this.LookupPricingNonDim(Convert.ToString(PriceCode), Convert.ToString(PriceGroup), priceBook, bizSegment);
		}

		public override sealed string LookupAttribute(string Group, string Attr1, string Attr2, string Attr3)
		{
			// The data layer takes Group last, so the order is changed here. Attr1 to Attr3 keep
			// their relative order.
			return this.odataaccess.LookupAttribute(Attr1, Attr2, Attr3, Group);
		}

		public override sealed string LookupAttribute(int Group, string Attr1, string Attr2, string Attr3)
		{
			return this.odataaccess.LookupAttribute(Attr1, Attr2, Attr3, Group.ToString());
		}

		public override sealed float LookupPricingAttr(string PriceCode, string PriceGroup, string Attr1, string Attr2)
		{
			return this.odataaccess.LookupPricingAttr(PriceCode, PriceGroup, Attr1, Attr2, 0);
		}

		public override sealed float LookupPricingAttr(string PriceCode, string PriceGroup, string Attr1, string Attr2, int priceBook)
		{
			return this.odataaccess.LookupPricingAttr(PriceCode, PriceGroup, Attr1, Attr2, priceBook);
		}

		public override sealed float LookupPricingAttr(string PriceCode, string PriceGroup, string Attr1, string Attr2, int priceBook, string bizSegment)
		{
			return this.odataaccess.LookupPricingAttr(PriceCode, PriceGroup, Attr1, Attr2, priceBook, bizSegment);
		}

		public override sealed float LookupPricingAttr(int PriceCode, int PriceGroup, string Attr1, string Attr2)
		{
			return this.LookupPricingAttr(Convert.ToString(PriceCode), Convert.ToString(PriceGroup), Attr1, Attr2, 0);
		}

		public override sealed float LookupPricingAttr(int PriceCode, int PriceGroup, string Attr1, string Attr2, int priceBook)
		{
			return this.LookupPricingAttr(Convert.ToString(PriceCode), Convert.ToString(PriceGroup), Attr1, Attr2, priceBook);
		}

		public override sealed float LookupPricingAttr(int PriceCode, int PriceGroup, string Attr1, string Attr2, int priceBook, string bizSegment)
		{
			return this.LookupPricingAttr(Convert.ToString(PriceCode), Convert.ToString(PriceGroup), Attr1, Attr2, priceBook, bizSegment);
		}

		public override sealed float LookupPricingDim(string PriceCode, string PriceGroup, string Width, string Height,
			ref PricingReturnCodes ReturnCode, RoundFirst roundFirst)
		{
			return odataaccess.LookupPricingDim(PriceCode, PriceGroup, Width, Height, ref ReturnCode, roundFirst, 0);
		}

		public override sealed float LookupPricingDim(string PriceCode, string PriceGroup, string Width, string Height,
			ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, int priceBook)
		{
			return odataaccess.LookupPricingDim(PriceCode, PriceGroup, Width, Height, ref ReturnCode, roundFirst, priceBook);
		}

		public override sealed float LookupPricingDim(string PriceCode, string PriceGroup, string Width, string Height,
			ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, int priceBook, string bizSegment)
		{
			return odataaccess.LookupPricingDim(PriceCode, PriceGroup, Width, Height, ref ReturnCode, roundFirst, priceBook, bizSegment);
		}

		public override sealed float LookupPricingDim(int PriceCode, int PriceGroup, string Width, string Height,
			ref PricingReturnCodes ReturnCode, RoundFirst roundFirst)
		{
			return odataaccess.LookupPricingDim(PriceCode.ToString(), PriceGroup.ToString(), Width, Height, ref ReturnCode, roundFirst, 0);
		}

		public override sealed float LookupPricingDim(int PriceCode, int PriceGroup, string Width, string Height,
			ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, int priceBook)
		{
			return odataaccess.LookupPricingDim(PriceCode.ToString(), PriceGroup.ToString(), Width, Height, ref ReturnCode, roundFirst, priceBook);
		}

		public override sealed float LookupPricingDim(int PriceCode, int PriceGroup, string Width, string Height,
			ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, int priceBook, string bizSegment)
		{
			return odataaccess.LookupPricingDim(PriceCode.ToString(), PriceGroup.ToString(), Width, Height, ref ReturnCode, roundFirst, priceBook, bizSegment);
		}

		public override sealed float LookupPricingDim(string PriceCode, string PriceGroup, string Width, string Height,
			ref PricingReturnCodes ReturnCode)
		{
			return odataaccess.LookupPricingDim(PriceCode, PriceGroup, Width, Height, ref ReturnCode, 0);
		}

		public override sealed float LookupPricingDim(string PriceCode, string PriceGroup, string Width, string Height,
			ref PricingReturnCodes ReturnCode, int priceBook)
		{
			return odataaccess.LookupPricingDim(PriceCode, PriceGroup, Width, Height, ref ReturnCode, priceBook);
		}


		public override sealed float LookupPricingDim(int PriceCode, int PriceGroup, string Width, string Height,
			ref PricingReturnCodes ReturnCode)
		{
			return odataaccess.LookupPricingDim(PriceCode.ToString(), PriceGroup.ToString(), Width, Height, ref ReturnCode, 0);
		}

		public override sealed float LookupPricingDim(string PriceCode, string PriceGroup, string Width, string Height,
			ref PricingReturnCodes ReturnCode, int priceBook, string bizSegment)
		{
			return odataaccess.LookupPricingDim(PriceCode, PriceGroup, Width, Height, ref ReturnCode, priceBook, bizSegment);
		}
		public override sealed float LookupPricingDim(int PriceCode, int PriceGroup, string Width, string Height,
			ref PricingReturnCodes ReturnCode, int priceBook)
		{
			return odataaccess.LookupPricingDim(PriceCode.ToString(), PriceGroup.ToString(), Width, Height, ref ReturnCode, priceBook);
		}

		public override sealed float LookupPricingDim(int PriceCode, int PriceGroup, string Width, string Height,
			ref PricingReturnCodes ReturnCode, int priceBook, string bizSegment)
		{
			return odataaccess.LookupPricingDim(PriceCode.ToString(), PriceGroup.ToString(), Width, Height, ref ReturnCode, priceBook, bizSegment);
		}
		public override sealed string LookupAttrDim(string Code, string Group, string Width, string Height,
			ref PricingReturnCodes ReturnCode, RoundFirst roundFirst)
		{
			return odataaccess.LookupDimAttr(Code, Group, Width, Height, ref ReturnCode, roundFirst);
		}

		public override sealed string LookupAttrDim(string Code, string Group, string Width, string Height,
			ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, string bizSegment)
		{
			return odataaccess.LookupDimAttr(Code, Group, Width, Height, ref ReturnCode, roundFirst, bizSegment);
		}
		public override sealed string LookupAttrDim(int Code, int Group, string Width, string Height,
			ref PricingReturnCodes ReturnCode, RoundFirst roundFirst)
		{
			return this.odataaccess.LookupDimAttr(Code.ToString(), Group.ToString(), Width, Height, ref ReturnCode, roundFirst);
		}

		public override sealed string LookupAttrDim(int Code, int Group, string Width, string Height,
			ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, string bizSegment)
		{
			return this.odataaccess.LookupDimAttr(Code.ToString(), Group.ToString(), Width, Height, ref ReturnCode, roundFirst, bizSegment);
		}
		public override sealed string LookupAttrDim(string Code, string Group, string Width, string Height,
			ref PricingReturnCodes ReturnCode, string bizSegment)
		{
			return odataaccess.LookupDimAttr(Code, Group, Width, Height, ref ReturnCode, new RoundFirst(), bizSegment);
		}

		public override sealed string LookupAttrDim(string Code, string Group, string Width, string Height,
			ref PricingReturnCodes ReturnCode)
		{
			return odataaccess.LookupDimAttr(Code, Group, Width, Height, ref ReturnCode);
		}

		public override sealed string LookupAttrDim(int Code, int Group, string Width, string Height, 
			ref PricingReturnCodes ReturnCode, string bizSegment)
		{
			return this.odataaccess.LookupDimAttr(Code.ToString(), Group.ToString(), Width, Height, ref ReturnCode, new RoundFirst(), bizSegment);
		}

		public override sealed string LookupAttrDim(int Code, int Group, string Width, string Height, ref PricingReturnCodes ReturnCode)
		{
			return this.odataaccess.LookupDimAttr(Code.ToString(), Group.ToString(), Width, Height, ref ReturnCode);
		}
	#endregion

		#region questions answers and screens
		/// <summary>
		/// call the iwindowslib function for the window this window should be allowing showing and 
		/// hiding of screens due to some specific logic
		/// </summary>
		public override void ShowHideQuestionsAndAnswers()
		{}

		public override sealed void ShowHideQuestionsAndAnswersWrap()
		{
			WindowClassLibTraceHelper.AddDebugTrace(this, "Window ShowHideQuestionsAndAnswersWrap");

			try
			{
				this.ShowHideQuestionsAndAnswers();
			}
			catch(Exception err)
			{
				if(!ZALDETIA.PKError.clsPKError.HandleError(err))
					throw;
			}

			WindowClassLibTraceHelper.EndDebugTrace(this);
		}
		#endregion

		#region AssemblyType Properties
		public override sealed AssemblyTypes AssemblyType
		{
			get
			{
				return assemblyType;
			}
			set
			{
				assemblyType = value;
			}
		}
		#endregion

		#region Standard Code
		/// <summary>
		/// Determine the Standard ID associated with this specific window
		/// </summary>
		/// <returns></returns>
		public override Guid GetStandardID()
		{
			WindowClassLibTraceHelper.AddDebugTrace(this, "Window GetStandardID");

			int hashcode;
			float wdWidth;
			float wdHeight;
			bool bFoundStandard = false;

			Guid retID = Guid.Empty;
			
			// With no standards loaded, Guid.Empty is returned, which means custom. Keep these
			// matching rules in step with WhatIsTheStandardStatus.
			if (standards != null) 
			{
				List<Guid> standardgroups = standards.GetGroupIDs();

				foreach (Guid standardgroupguid in standardgroups )
				{
					// Each standard group has its own hash, based on that group's dimensions and
					// questions. The first group that finds a match wins.
					hashcode = CalculateWindowStandardHashCode(standardgroupguid);
					switch (standards.HashCodeCount(hashcode)) 
					{
						// No standard shares this hash, so this group is not a match and the next
						// group is tried.
						case 0:
							//These are Customs - No match on HashCode
							break;

						// A single standard has this hash, so size is not compared. If that
						// standard is not visible, this group gives no match.
						case 1:
							foreach (Standard s in standards) 
							{
								if (hashcode == s.HashCode && s.Visible)
								{
									retID = s.ID;
									bFoundStandard = true;
									break;
								}
							}
							break;

						// Several standards share the hash, so width and height must also match
						// exactly. This is plain float equality, so 36.0 matches 36.0 but not
						// 36.0001.
						default:
							wdWidth = Width;
							wdHeight = Height;
							foreach (Standard s in standards) 
							{
								if (s.HashCode == hashcode && s.Visible && s.Width == wdWidth && s.Height == wdHeight)
								{
									retID = s.ID;
									bFoundStandard = true;
									break;
								}
							}
							break;
					}
					
					if (bFoundStandard) 
						break;
				}
			}
			WindowClassLibTraceHelper.EndDebugTrace(this);
			return retID;
		}

		/// <summary>
		/// Evaluate whether a given window matches any of the defined standards
		/// </summary>
		/// <returns></returns>
		public override string  WhatIsTheStandardStatus()
		{
			WindowClassLibTraceHelper.AddDebugTrace(this, "Window WhatIsTheStandardStatus");

			int hashcode;
			float wdWidth;
			float wdHeight;
			bool bFoundStandard = false;
			// "Custom" is returned whenever no visible standard matches, including when standards
			// is null.
			string retname = "Custom";

			if (standards != null) 
			{
				List<Guid> standardgroups = standards.GetGroupIDs();

				foreach (Guid standardgroupguid in standardgroups )
				{
					// This uses the same per-group logic as GetStandardID, but returns the
					// standard's Name instead of its ID.
					hashcode = CalculateWindowStandardHashCode(standardgroupguid);

					switch (standards.HashCodeCount(hashcode)) 
					{
						case 0:
							//These are Customs - No match on HashCode
							break;

						case 1:
							foreach (Standard s in standards) 
							{
								if (hashcode == s.HashCode	&& s.Visible)
								{
									retname = s.Name;
									bFoundStandard = true;
									break;
								}
							}
							break;

						default:
							wdWidth = Width;
							wdHeight = Height;
							foreach (Standard s in standards) 
							{
								if (s.HashCode == hashcode
									&& s.Visible
									&& s.Width == wdWidth
									&& s.Height == wdHeight)
								{
									retname = s.Name;
									bFoundStandard = true;
									break;
								}
							}
							break;
					}
					
					if (bFoundStandard) 
						break;
				}
			}

			WindowClassLibTraceHelper.EndDebugTrace(this);
			return retname;
		}
		#endregion

		/// <summary>
		/// This function returns all subunit names if the window has a parent in the heirarchy.
		/// The names are simply appended together with no delimiter.
		/// </summary>
		/// <param name="oWindow">Window to check for a parent</param>
		/// <returns>Sub unit name of this window followed by the names of all parents in the hierarchy.</returns>
		private string GetParentSubUnitNames(AWindow oWindow)
		{
			// The names are joined with no separator, from child up to root. A subunit "B" under a
			// parent "A" gives "BA".
			string retName = oWindow.SubUnitName;

			if (oWindow.ParentWindow != null)
			{
				retName = retName + GetParentSubUnitNames(oWindow.ParentWindow);
			}

			return retName;
		}


		/// <summary>
		/// Special form of the hash code that adds in the IDs for the subunits.  Meant for
		/// standard identification in windows with subunits where subunits are added in a repeatable
		/// manner.
		/// </summary>
		/// <param name="oSG"></param>
		/// <returns></returns>
		private int CalculateSubUnitHashCode(StandardGroupQuestions oSG, AWindow oWindow)
		{
			// The hash is a sum, so the order of dimensions, questions and subunits does not
			// matter. The parent-name prefix is what keeps identical subunits at different
			// positions apart. The sum wraps on int overflow unless overflow checking is enabled
			// in the build.
			int retHashCode = 0;

			//Add in the subunit parent window names to the standard hash so that sub units
			//in order do not all become one standard type

			string SubUnitParentNames = GetParentSubUnitNames(oWindow);

			foreach (Dimension d in oWindow.Dimensions)
			{
                // Only dimensions and questions listed in the standard group count toward the
                // hash. All others leave it unchanged.
                if (oSG.Dimensions.Contains(d.DimensionID))
				{
					retHashCode = retHashCode + CalculateDimensionHashCode(d, SubUnitParentNames);
				}
			}

			foreach (QuestionGroup qg in oWindow.QuestionGroups) 
			{
				foreach (Question q in qg.Questions) 
				{
					if (oSG.Questions.Contains(q.QuestionID))
					{
						retHashCode = retHashCode + CalculateQuestionHashCode(q, SubUnitParentNames);
					}
				}
			}

			//recurse through all of the subunits that this unit has - only
			//do this if there are actually some subunits

			if ((oWindow.SubUnits != null) && (oWindow.SubUnits.Count > 0))
			{
				foreach (AWindow w in oWindow.SubUnits)
				{
					// The recursion adds each subunit's hash, and that hash carries the subunit's
					// own chain of parent names.
					retHashCode = retHashCode + CalculateSubUnitHashCode(oSG, w);
				}
			}
	
			return retHashCode;
		}
	}
}
