/*
 * Writes a windowset's state as nested XML elements, and rebuilds its windows and vertical mulls
 * from a standard's serialized XML. GetSerialization emits one "windowset" element whose content
 * depends on serParams: hashing for a hash code drops identity values, stock-unit hashing drops
 * descriptive fields, and the ByProducts hash method leaves out windows and subunits.
 * LoadStandardSerialization parses a string and may first size the layout from the window count.
 * It then detaches and clears the current windows, re-creates them on the grid, links them to
 * vmulls by position and restores mull fields from the same XML. It then reapplies each window's
 * standard under the old window IDs and disposes the windows it replaced. The LoadSerialization
 * overloads parse the string or fill in defaults, then forward to the six-argument overload.
 */
using System;
using System.Collections;
using System.Globalization;
using System.Xml;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.StockUnits;
using DorroTo.RenderControl;

namespace WeltaRia;

public partial class Windowset : AWindowset
{
	/// <summary>
	/// Writes everything inside a single "windowset" element on the caller's writer. Most optional
	/// elements are written only when their field differs from a default (tree id not -1, enum not
	/// zero, flag true), so an absent element means the field held that default when written. The
	/// element order here is fixed and is part of the hashed text, so reordering changes every
	/// hash.
	/// </summary>
	public override sealed void GetSerialization(PKSerializationParams serParams, XmlWriter myXmlTextWriter)
	{
		WindowClassLibTraceHelper.AddDebugTrace(this, "Windowset GetSerialzation");
		// forHashCode keeps the element structure but drops identity values; include is false for
		// stock-unit hashing and drops naming, display and layout-option elements entirely.
		bool forHashCode = serParams.ForHashCode;
		bool include = !serParams.ForStockUnitHashing;
		myXmlTextWriter.WriteStartElement("windowset");
		if (!forHashCode)
		{
			// The Version attribute is left out for hash codes, so the format version never
			// affects the hash.
			myXmlTextWriter.WriteAttributeString("Version", 2.ToString());
		}
		// wsid is written in every mode, so two windowsets of different types never hash alike.
		myXmlTextWriter.WriteStartElement("wsid");
		myXmlTextWriter.WriteAttributeString("Value", wsid.ToString());
		myXmlTextWriter.WriteEndElement();
		myXmlTextWriter.WriteStartElement("id");
		// For hash codes the "id" element is still written but without its Value, so the output
		// stays the same shape while the instance ID is ignored.
		if (!forHashCode)
		{
			myXmlTextWriter.WriteAttributeString("Value", ID.ToString());
		}
		myXmlTextWriter.WriteEndElement();
		// BackendID needs both conditions: it is absent both from hash-code output and from
		// stock-unit hashing.
		if (!forHashCode && include)
		{
			myXmlTextWriter.WriteStartElement("BackendID");
			myXmlTextWriter.WriteAttributeString("Value", m_gBackendID.ToString());
			myXmlTextWriter.WriteEndElement();
		}
		if (include)
		{
			if (!string.IsNullOrEmpty(m_sGroupName))
			{
				myXmlTextWriter.WriteStartElement("wsgroupname");
				myXmlTextWriter.WriteAttributeString("Value", m_sGroupName.ToString());
				myXmlTextWriter.WriteEndElement();
			}
			myXmlTextWriter.WriteStartElement("wsname");
			myXmlTextWriter.WriteAttributeString("Value", Name.ToString());
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("wsdisplayname");
			myXmlTextWriter.WriteAttributeString("Value", DisplayName.ToString());
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("seriesname");
			myXmlTextWriter.WriteAttributeString("Value", SeriesName.ToString());
			myXmlTextWriter.WriteEndElement();
		}
		// -1 marks no tree, and the element is omitted in that case.
		if (m_iTreeID != -1 && include)
		{
			myXmlTextWriter.WriteStartElement("treeid");
			myXmlTextWriter.WriteAttributeString("Value", m_iTreeID.ToString());
			myXmlTextWriter.WriteEndElement();
		}
		// The window counts across and up are written in every mode, since they define the layout
		// being hashed.
		myXmlTextWriter.WriteStartElement("numberwide");
		myXmlTextWriter.WriteAttributeString("Value", NumberWide.ToString());
		myXmlTextWriter.WriteEndElement();
		myXmlTextWriter.WriteStartElement("numberhigh");
		myXmlTextWriter.WriteAttributeString("Value", NumberHigh.ToString());
		myXmlTextWriter.WriteEndElement();
		// The enum is cast to int; its zero value is not written.
		if ((int)SourceAssessment != 0 && include)
		{
			myXmlTextWriter.WriteStartElement("SourceAssessment");
			myXmlTextWriter.WriteAttributeString("Value", Convert.ToInt32(SourceAssessment).ToString());
			myXmlTextWriter.WriteEndElement();
		}
		// Boolean flags are written only when true, and bool.ToString produces "True".
		if (bXOffSetOverRide && include)
		{
			myXmlTextWriter.WriteStartElement("xoffsetoverride");
			myXmlTextWriter.WriteAttributeString("Value", bXOffSetOverRide.ToString());
			myXmlTextWriter.WriteEndElement();
		}
		if (bYOffSetOverRide && include)
		{
			myXmlTextWriter.WriteStartElement("yoffsetoverride");
			myXmlTextWriter.WriteAttributeString("Value", bYOffSetOverRide.ToString());
			myXmlTextWriter.WriteEndElement();
		}
		// Only the referenced object's ID is written, not the object itself.
		if (oXOffSetRef != null && include)
		{
			myXmlTextWriter.WriteStartElement("xoffsetrefid");
			myXmlTextWriter.WriteAttributeString("Value", oXOffSetRef.ID.ToString());
			myXmlTextWriter.WriteEndElement();
		}
		if (bShowStartXInDec && include)
		{
			myXmlTextWriter.WriteStartElement("showstartxindec");
			myXmlTextWriter.WriteAttributeString("Value", bShowStartXInDec.ToString());
			myXmlTextWriter.WriteEndElement();
		}
		if (bShowStartYInDec && include)
		{
			myXmlTextWriter.WriteStartElement("showstartyindec");
			myXmlTextWriter.WriteAttributeString("Value", bShowStartYInDec.ToString());
			myXmlTextWriter.WriteEndElement();
		}
		if (include)
		{
			// Each grid position becomes its own gridposition element with col and row, so a
			// window covering two cells writes two entries.
			myXmlTextWriter.WriteStartElement("gridpositions");
			foreach (GridPosition gridposition in gridpositions)
			{
				myXmlTextWriter.WriteStartElement("gridposition");
				myXmlTextWriter.WriteStartElement("col");
				myXmlTextWriter.WriteAttributeString("Value", gridposition.Column.ToString());
				myXmlTextWriter.WriteEndElement();
				myXmlTextWriter.WriteStartElement("row");
				myXmlTextWriter.WriteAttributeString("Value", gridposition.Row.ToString());
				myXmlTextWriter.WriteEndElement();
				myXmlTextWriter.WriteEndElement();
			}
			myXmlTextWriter.WriteEndElement();
		}
		// SkipMulls is checked independently of include. For hash codes each mull still yields an
		// empty element, so the number of left and right mulls affects the output but their IDs do
		// not; two left mulls give two empty leftmull elements.
		if (!serParams.SkipMulls)
		{
			myXmlTextWriter.WriteStartElement("leftmulls");
			foreach (Mull leftmull in leftmulls)
			{
				myXmlTextWriter.WriteStartElement("leftmull");
				if (!forHashCode)
				{
					myXmlTextWriter.WriteAttributeString("Value", leftmull.MullID.ToString());
				}
				myXmlTextWriter.WriteEndElement();
			}
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("rightmulls");
			foreach (Mull rightmull in rightmulls)
			{
				myXmlTextWriter.WriteStartElement("rightmull");
				if (!forHashCode)
				{
					myXmlTextWriter.WriteAttributeString("Value", rightmull.MullID.ToString());
				}
				myXmlTextWriter.WriteEndElement();
			}
			myXmlTextWriter.WriteEndElement();
		}
		if (include)
		{
			if (TipToTipVisible)
			{
				myXmlTextWriter.WriteStartElement("tiptotipvisible");
				myXmlTextWriter.WriteAttributeString("Value", TipToTipVisible.ToString());
				myXmlTextWriter.WriteEndElement();
			}
			if (eTipToTipType != TipToTipTypes.None)
			{
				myXmlTextWriter.WriteStartElement("tiptotiptype");
				myXmlTextWriter.WriteAttributeString("Value", Convert.ToInt32(eTipToTipType).ToString());
				myXmlTextWriter.WriteEndElement();
			}
			// Unlike the neighbouring tip-to-tip flags, masonry, brick mould and RO visibility are
			// written only when false, so for these three an absent element means true.
			if (!bTipToTipMasonryVisible)
			{
				myXmlTextWriter.WriteStartElement("tiptotipmasonryvisible");
				myXmlTextWriter.WriteAttributeString("Value", bTipToTipMasonryVisible.ToString());
				myXmlTextWriter.WriteEndElement();
			}
			if (!bTipToTipBrickMouldVisible)
			{
				myXmlTextWriter.WriteStartElement("tiptotipbrickmouldvisible");
				myXmlTextWriter.WriteAttributeString("Value", bTipToTipBrickMouldVisible.ToString());
				myXmlTextWriter.WriteEndElement();
			}
			if (bTipToTipSashOpeningVisible)
			{
				myXmlTextWriter.WriteStartElement("tiptotipsashvisible");
				myXmlTextWriter.WriteAttributeString("Value", bTipToTipSashOpeningVisible.ToString());
				myXmlTextWriter.WriteEndElement();
			}
			if (bTipToTipGlassVisible)
			{
				myXmlTextWriter.WriteStartElement("tiptotipglassvisible");
				myXmlTextWriter.WriteAttributeString("Value", bTipToTipGlassVisible.ToString());
				myXmlTextWriter.WriteEndElement();
			}
			if (bTipToTipInsideJambVisible)
			{
				myXmlTextWriter.WriteStartElement("tiptotipinsidejambvisible");
				myXmlTextWriter.WriteAttributeString("Value", bTipToTipInsideJambVisible.ToString());
				myXmlTextWriter.WriteEndElement();
			}
			if (!bTipToTipROVisible)
			{
				myXmlTextWriter.WriteStartElement("tiptotiprovisible");
				myXmlTextWriter.WriteAttributeString("Value", bTipToTipROVisible.ToString());
				myXmlTextWriter.WriteEndElement();
			}
			if (bTipToTipScreenVisible)
			{
				myXmlTextWriter.WriteStartElement("TipToTipScreenVisible");
				myXmlTextWriter.WriteAttributeString("Value", bTipToTipScreenVisible.ToString());
				myXmlTextWriter.WriteEndElement();
			}
			if (bTipToTipGrilleVisible)
			{
				myXmlTextWriter.WriteStartElement("TipToTipGrilleVisible");
				myXmlTextWriter.WriteAttributeString("Value", bTipToTipGrilleVisible.ToString());
				myXmlTextWriter.WriteEndElement();
			}
			if (bTipToTipUpperSashOnlyVisible)
			{
				myXmlTextWriter.WriteStartElement("TipToTipUpperSashOnlyVisible");
				myXmlTextWriter.WriteAttributeString("Value", bTipToTipUpperSashOnlyVisible.ToString());
				myXmlTextWriter.WriteEndElement();
			}
			if (bTipToTipLowerSashOnlyVisible)
			{
				myXmlTextWriter.WriteStartElement("TipToTipLowerSashOnlyVisible");
				myXmlTextWriter.WriteAttributeString("Value", bTipToTipLowerSashOnlyVisible.ToString());
				myXmlTextWriter.WriteEndElement();
			}
			if (TipToTipCallSizeVisible)
			{
				myXmlTextWriter.WriteStartElement("TipToTipCallSizeVisible");
				myXmlTextWriter.WriteAttributeString("Value", TipToTipCallSizeVisible.ToString());
				myXmlTextWriter.WriteEndElement();
			}
		}
		if (bOverrideStandard && include)
		{
			myXmlTextWriter.WriteStartElement("overridestandard");
			myXmlTextWriter.WriteAttributeString("Value", bOverrideStandard.ToString());
			myXmlTextWriter.WriteEndElement();
		}
		// A null or empty overridden standard name is skipped.
		if (sOverriddenStandardName != null && sOverriddenStandardName.Length > 0 && include)
		{
			myXmlTextWriter.WriteStartElement("OverriddenStandardName");
			myXmlTextWriter.WriteAttributeString("Value", sOverriddenStandardName);
			myXmlTextWriter.WriteEndElement();
		}
		// facing is written as its integer value in every mode; FacingAnsweredBy is also written
		// regardless of include whenever it is not Default.
		myXmlTextWriter.WriteStartElement("facing");
		myXmlTextWriter.WriteAttributeString("Value", Convert.ToString((int)facing));
		myXmlTextWriter.WriteEndElement();
		if (FacingAnsweredBy != AnsweredBy.Default)
		{
			myXmlTextWriter.WriteStartElement("facingansweredby");
			myXmlTextWriter.WriteAttributeString("Value", Convert.ToString((int)FacingAnsweredBy));
			myXmlTextWriter.WriteEndElement();
		}
		if (include)
		{
			myXmlTextWriter.WriteStartElement("stackingtype");
			myXmlTextWriter.WriteAttributeString("Value", Convert.ToString((int)StackingType));
			myXmlTextWriter.WriteEndElement();
		}
		if (CustomMulling && include)
		{
			myXmlTextWriter.WriteStartElement("custommulling");
			myXmlTextWriter.WriteAttributeString("Value", CustomMulling.ToString());
			myXmlTextWriter.WriteEndElement();
		}
		// This element is written only when automatic start-Y calculation is off.
		if (!AutoCalculateWindowStartY && include)
		{
			myXmlTextWriter.WriteStartElement("autocalculatewindowstarty");
			myXmlTextWriter.WriteAttributeString("Value", bAutoCalculateWindowStartY.ToString());
			myXmlTextWriter.WriteEndElement();
		}
		if (bCustomMullsAdded && include)
		{
			myXmlTextWriter.WriteStartElement("custommullsadded");
			myXmlTextWriter.WriteAttributeString("Value", bCustomMullsAdded.ToString());
			myXmlTextWriter.WriteEndElement();
		}
		if (IsStandard && include)
		{
			myXmlTextWriter.WriteStartElement("isstandard");
			myXmlTextWriter.WriteAttributeString("Value", IsStandard.ToString());
			myXmlTextWriter.WriteEndElement();
		}
		if (include)
		{
			// GetStandardID is called only when include is true, and Guid.Empty is not written.
			Guid standardID = GetStandardID();
			if (standardID != Guid.Empty)
			{
				myXmlTextWriter.WriteStartElement("standardid");
				myXmlTextWriter.WriteAttributeString("Value", standardID.ToString());
				myXmlTextWriter.WriteEndElement();
			}
		}
		if (HideAlignedWithMull && include)
		{
			myXmlTextWriter.WriteStartElement("hidealignedwithmull");
			myXmlTextWriter.WriteAttributeString("Value", HideAlignedWithMull.ToString());
			myXmlTextWriter.WriteEndElement();
		}
		if (HideCommonFrameMull && include)
		{
			myXmlTextWriter.WriteStartElement("HideCommonFrameMull");
			myXmlTextWriter.WriteAttributeString("Value", HideCommonFrameMull.ToString());
			myXmlTextWriter.WriteEndElement();
		}
		if (include)
		{
			myXmlTextWriter.WriteStartElement("growsize");
			myXmlTextWriter.WriteAttributeString("Value", GrowSize.ToString());
			myXmlTextWriter.WriteEndElement();
		}
		// StartY and StartX are written in every mode when nonzero, formatted by
		// serParams.FloatToString rather than the current culture.
		if ((double)StartY != 0.0)
		{
			myXmlTextWriter.WriteStartElement("starty");
			myXmlTextWriter.WriteAttributeString("Value", serParams.FloatToString(StartY));
			myXmlTextWriter.WriteEndElement();
		}
		if ((double)StartX != 0.0)
		{
			myXmlTextWriter.WriteStartElement("startx");
			myXmlTextWriter.WriteAttributeString("Value", serParams.FloatToString(StartX));
			myXmlTextWriter.WriteEndElement();
		}
		if (include && !string.IsNullOrEmpty(VisualIndicator))
		{
			myXmlTextWriter.WriteStartElement("visualindicator");
			myXmlTextWriter.WriteAttributeString("Value", VisualIndicator);
			myXmlTextWriter.WriteEndElement();
		}
		if (bCenterStacked && include)
		{
			myXmlTextWriter.WriteStartElement("centerstacked");
			myXmlTextWriter.WriteAttributeString("Value", bCenterStacked.ToString());
			myXmlTextWriter.WriteEndElement();
		}
		// The availability enum is written as a byte and omitted for ShowBoth.
		if (include && FlankerCallSizeAvailability != FlankerCallSizeAvailability.ShowBoth)
		{
			myXmlTextWriter.WriteStartElement("FlankerCallSizeAvailability");
			myXmlTextWriter.WriteAttributeString("Value", Convert.ToByte(FlankerCallSizeAvailability).ToString());
			myXmlTextWriter.WriteEndElement();
		}
		// ProductListSelections serializes itself inside the wrapper element written here.
		if (include && ProductListSelections != null)
		{
			myXmlTextWriter.WriteStartElement("ProductListSelections");
			ProductListSelections.GetSerialization(serParams, myXmlTextWriter);
			myXmlTextWriter.WriteEndElement();
		}
		// Windowset dimensions, layout questions and vmulls go through the shared helper in every
		// mode. The tip-to-tip dimensions below go through it only when include is true.
		UnitConfigSerializationHelper.WriteDimensions(myXmlTextWriter, serParams, dimensions, UnitConfigSerializationHelper.DimensionSerializationLevel.Windowset, libraryobject);
		UnitConfigSerializationHelper.WriteQuestions(myXmlTextWriter, serParams, layoutQuestions, UnitConfigSerializationHelper.QuestionSerializationLevel.Layout);
		UnitConfigSerializationHelper.WriteMulls(myXmlTextWriter, serParams, vmulls, false, this.ParadigmPlusAppConfig, libraryobject);
		if (include)
		{
			UnitConfigSerializationHelper.WriteDimensions(myXmlTextWriter, serParams, m_oTipToTipDimensions, UnitConfigSerializationHelper.DimensionSerializationLevel.WindowsetTipToTip, libraryobject);
		}
		// Hashing by products skips the per-window and subunit XML. Otherwise every grid window
		// serializes itself with a false first argument, and a "subunits" element is written only
		// when the list is non-null and non-empty.
		if (serParams.StockUnitHashingMethod != StockUnitHashMethods.ByProducts)
		{
			myXmlTextWriter.WriteStartElement("windows");
			foreach (object window in grid.Windows)
			{
				((AWindow)window).GetSerialization(false, serParams, myXmlTextWriter);
			}
			myXmlTextWriter.WriteEndElement();
			if (m_SubUnits != null && ((ArrayList)m_SubUnits).Count != 0)
			{
				myXmlTextWriter.WriteStartElement("subunits");
				foreach (object subUnit in (ArrayList)m_SubUnits)
				{
					((AWindow)subUnit).GetSerialization(false, serParams, myXmlTextWriter);
				}
				myXmlTextWriter.WriteEndElement();
			}
		}
		// The library object appends its own windowset content before the outer element is closed,
		// so it must run before the final WriteEndElement.
		LibraryObject.GetWindowsetPKSerialization(this, myXmlTextWriter, false, forHashCode, serParams);
		myXmlTextWriter.WriteEndElement();
		WindowClassLibTraceHelper.EndDebugTrace(this);
	}

	public override PointList StackingConnectionPoints
	{
		get
		{
			return stackingconnectionpoints;
		}
		set
		{
			stackingconnectionpoints = value;
		}
	}

	/// <summary>
	/// Rebuilds the windows from a standard's XML while keeping this windowset's existing window
	/// IDs. The window nodes' order decides each window's vmull links and pairs it with its
	/// standard id and its old window. A missing required element (standardid, gridpositions, col,
	/// row, or the required mull fields) causes an exception partway through, leaving the windowset
	/// partly rebuilt.
	/// </summary>
	public override sealed void LoadStandardSerialization(string windowsetserialization, bool CreateMullWindowGroupsAfterCreatingWindows, Standard s)
	{
		WindowClassLibTraceHelper.AddDebugTrace(this, "Windowset LoadStandardSerialization");
		XmlDocument xmlDocument = new XmlDocument();
		xmlDocument.LoadXml(windowsetserialization);
		// Numbers default to invariant culture. A CultureInfo attribute on the root's first child
		// replaces it, and any exception while reading it, such as a bad culture name or a first
		// child with no attributes, is swallowed and leaves the provider unchanged.
		IFormatProvider provider = CultureInfo.InvariantCulture;
		XmlNode xmlNode = xmlDocument.DocumentElement.FirstChild;
		try
		{
			for (int i = 0; i < xmlNode.Attributes.Count; i++)
			{
				if (xmlNode.Attributes[i].Name == "CultureInfo")
				{
					provider = new CultureInfo(xmlNode.Attributes[i].Value, true);
				}
			}
		}
		catch
		{
		}
		// wsid comes from the root's wsid element, read through GetAttrValue.
		XmlNode xmlNode2 = xmlDocument.DocumentElement;
		XmlNode xmlNode3 = xmlNode2.SelectSingleNode("wsid");
		wsid = Convert.ToInt32(GetAttrValue(xmlNode3,0));
		XmlNode xmlNode4 = xmlNode2.SelectSingleNode("windows");
		int num = 0;
		ArrayList arrayList = new ArrayList();
		// NumberHigh of -1 means the layout has not been sized yet. Height becomes 1 and width
		// comes from the first NumberWide layout question: the answer whose FloatValue equals the
		// number of window nodes is selected. With three window nodes, the answer 3.0 is chosen
		// and NumberWide becomes 3; if none matches, NumberWide is unchanged.
		if (NumberHigh == -1)
		{
			NumberHigh = 1;
			foreach (Question layoutQuestion in layoutQuestions)
			{
				if (layoutQuestion.LayoutQuestionType != LayoutQuestionTypes.NumberWide)
				{
					continue;
				}
				foreach (Answer answer in layoutQuestion.Answers)
				{
					if ((double)answer.FloatValue == (double)xmlNode4.ChildNodes.Count)
					{
						layoutQuestion.CurrentAnswer = answer;
						NumberWide = Convert.ToInt32(answer.FloatValue);
						break;
					}
				}
				break;
			}
			ApplyLayoutChangesWrap();
			// With no vmulls yet, mulls are fetched from data access for this wsid and size. They
			// are initialized and validated only when a library object exists.
			if (vmulls.Count == 0)
			{
				mulls = (MullList)odataaccess.GetWindowSetVMulls(WSID, NumberWide, NumberHigh);
				if (libraryobject != null)
				{
					foreach (Mull vmull in vmulls)
					{
						libraryobject.InitializeMull(vmull, oParentWindowGroup, this);
						new MullHelper(vmull, oParentWindowGroup, this).EnsureValid(false);
					}
				}
			}
			FillWindowsWrap();
		}
		// The old windows' IDs and objects are kept by position for the ID and data restore below.
		// Each old window is first removed from its mulls' window lists, so the mulls keep no
		// reference to windows about to be cleared.
		ArrayList arrayList2 = new ArrayList();
		ArrayList arrayList3 = new ArrayList();
		foreach (AWindow window2 in Windows)
		{
			arrayList2.Add(window2.ID);
			arrayList3.Add(window2);
			foreach (Mull leftMull in window2.LeftMulls)
			{
				leftMull.RightWindows.Remove(window2);
			}
			foreach (Mull rightMull in window2.RightMulls)
			{
				rightMull.LeftWindows.Remove(window2);
			}
		}
		Windows.Clear();
		// Each window node becomes a new window placed on the grid at every listed cell. Its
		// standardid is recorded at the same index, for the standard application further down.
		foreach (XmlNode childNode in xmlNode4.ChildNodes)
		{
			AWindow windowFromDataAccess = Window.GetWindowFromDataAccess(childNode, odataaccess, this);
			Guid item = new Guid(childNode.SelectSingleNode("standardid").Attributes[0].Value);
			arrayList.Add(item);
			XmlNode xmlNode5 = childNode.SelectSingleNode("gridpositions");
			GridPosition[] array = new GridPosition[xmlNode5.ChildNodes.Count];
			int num2 = 0;
			foreach (XmlNode childNode2 in xmlNode5.ChildNodes)
			{
				array[num2] = new GridPosition();
				xmlNode3 = childNode2.SelectSingleNode("col");
				array[num2].Column = Convert.ToInt32(GetAttrValue(xmlNode3,0));
				xmlNode3 = childNode2.SelectSingleNode("row");
				array[num2].Row = Convert.ToInt32(GetAttrValue(xmlNode3,0));
				num2++;
			}
			grid.AddWindow(array, windowFromDataAccess);
			// Windows are chained to vmulls by position: the first gets only vmulls[0] on its
			// right, the last only vmulls[n-2] on its left, and middle window k gets vmulls[k-1]
			// and vmulls[k]. With NumberWide 3, window 1 sits between vmulls[0] and vmulls[1].
			// This expects NumberWide - 1 vmulls in node order.
			if (NumberWide > 1)
			{
				if (num == 0)
				{
					windowFromDataAccess.RightMull = vmulls[num];
					windowFromDataAccess.RightMull.LeftWindows.Add(windowFromDataAccess);
				}
				else if (num == NumberWide - 1)
				{
					windowFromDataAccess.LeftMull = vmulls[num - 1];
					windowFromDataAccess.LeftMull.RightWindows.Add(windowFromDataAccess);
				}
				else
				{
					windowFromDataAccess.RightMull = vmulls[num];
					windowFromDataAccess.RightMull.LeftWindows.Add(windowFromDataAccess);
					windowFromDataAccess.LeftMull = vmulls[num - 1];
					windowFromDataAccess.LeftMull.RightWindows.Add(windowFromDataAccess);
				}
			}
			num++;
		}
		// Mull nodes are matched to vmulls by position; nodes beyond the vmull count, or all nodes
		// when vmulls is null, are skipped.
		XmlNode xmlNode6 = xmlNode2.SelectSingleNode("mulls");
		num = 0;
		if (xmlNode6 != null)
		{
			foreach (XmlNode childNode3 in xmlNode6.ChildNodes)
			{
				if (vmulls == null || num >= ((ArrayList)vmulls).Count)
				{
					continue;
				}
				Mull mull = vmulls[num];
				// mullid, answeredby, mulltype, locked, value, startx, starty, width and height
				// are required. The other AnsweredBy values, visualindicator and currentanswerid
				// are read only when present.
				xmlNode3 = childNode3.SelectSingleNode("mullid");
				Guid mullID = new Guid(GetAttrValue(xmlNode3,0));
				mull.MullID = mullID;
				xmlNode3 = childNode3.SelectSingleNode("answeredby");
				mull.AnsweredBy = (AnsweredBy)Convert.ToInt32(GetAttrValue(xmlNode3,0));
				xmlNode3 = childNode3.SelectSingleNode("mullvalueansweredby");
				if (xmlNode3 != null)
				{
					mull.MullValueAnsweredBy = (AnsweredBy)Convert.ToInt32(GetAttrValue(xmlNode3,0));
				}
				xmlNode3 = childNode3.SelectSingleNode("mulltypeansweredby");
				if (xmlNode3 != null)
				{
					mull.MullTypeAnsweredBy = (AnsweredBy)Convert.ToInt32(GetAttrValue(xmlNode3,0));
				}
				xmlNode3 = childNode3.SelectSingleNode("mulloptionansweredby");
				if (xmlNode3 != null)
				{
					mull.MullOptionAnsweredBy = (AnsweredBy)Convert.ToInt32(GetAttrValue(xmlNode3,0));
				}
				xmlNode3 = childNode3.SelectSingleNode("mullmirroransweredby");
				if (xmlNode3 != null)
				{
					mull.MullMirrorAnsweredBy = (AnsweredBy)Convert.ToInt32(GetAttrValue(xmlNode3,0));
				}
				xmlNode3 = childNode3.SelectSingleNode("mulltype");
				mull.MullType = (MullTypes)Convert.ToInt32(GetAttrValue(xmlNode3,0));
				xmlNode3 = childNode3.SelectSingleNode("currentanswerid");
				Guid anyID = Guid.Empty;
				if (xmlNode3 != null)
				{
					anyID = new Guid(GetAttrValue(xmlNode3,0));
				}
				xmlNode3 = childNode3.SelectSingleNode("visualindicator");
				if (xmlNode3 != null)
				{
					mull.VisualIndicator = GetAttrValue(xmlNode3,0);
				}
				// An empty answer ID clears CurrentAnswer. A non-empty ID that matches none of the
				// mull's answers leaves CurrentAnswer as it was.
				if (anyID != Guid.Empty)
				{
					xmlNode3 = childNode3.SelectSingleNode("answername");
					if (xmlNode3 != null)
					{
						GetAttrValue(xmlNode3,0);
					}
					foreach (Answer answer2 in mull.Answers)
					{
						if (answer2.ID == anyID)
						{
							mull.CurrentAnswer = answer2;
							break;
						}
					}
				}
				else
				{
					mull.CurrentAnswer = null;
				}
				xmlNode3 = childNode3.SelectSingleNode("locked");
				mull.Locked = Convert.ToBoolean(GetAttrValue(xmlNode3,0));
				xmlNode3 = childNode3.SelectSingleNode("value");
				// Sizes and positions are parsed with the provider chosen above, so the decimal
				// separator follows the CultureInfo attribute.
				mull.Value = (float)Convert.ToDouble(GetAttrValue(xmlNode3,0), provider);
				xmlNode3 = childNode3.SelectSingleNode("startx");
				mull.StartX = (float)Convert.ToDouble(GetAttrValue(xmlNode3,0), provider);
				xmlNode3 = childNode3.SelectSingleNode("starty");
				mull.StartY = (float)Convert.ToDouble(GetAttrValue(xmlNode3,0), provider);
				xmlNode3 = childNode3.SelectSingleNode("visualindicator");
				if (xmlNode3 != null)
				{
					mull.VisualIndicator = GetAttrValue(xmlNode3,0);
				}
				xmlNode3 = childNode3.SelectSingleNode("width");
				mull.Width = (float)Convert.ToDouble(GetAttrValue(xmlNode3,0), provider);
				xmlNode3 = childNode3.SelectSingleNode("height");
				mull.Height = (float)Convert.ToDouble(GetAttrValue(xmlNode3,0), provider);
				// PreviousBox is set from the box just loaded, so it matches the restored
				// geometry.
				mull.PreviousBox = new ZALDETIARectangleF(mull.StartX, mull.StartY, mull.Width, mull.Height);
				// Extended mull data is read only when the app config enables it. A Custom mull
				// type clears the answer and selected option and marks the mull custom. Otherwise
				// the selected option is matched by MullID and falls back to the first option, but
				// only when a selectedmulloption element was present.
				if (m_oParadigmPlusAppConfig.UseExtendedMullDatabaseStructure)
				{
					xmlNode3 = childNode3.SelectSingleNode("MullCustomAnswer");
					if (xmlNode3 != null)
					{
						mull.MullCustomAnswer = (MullCustomAnswer)Convert.ToInt32(GetAttrValue(xmlNode3,0));
					}
					xmlNode3 = childNode3.SelectSingleNode("customvalue");
					if (xmlNode3 != null)
					{
						mull.IsCustom = bool.Parse(GetAttrValue(xmlNode3,0));
					}
					xmlNode3 = childNode3.SelectSingleNode("xmullquestions");
					if (xmlNode3 != null)
					{
						mull.LoadQuestionSerialization(xmlNode3);
					}
					if (mull.MullType != MullTypes.Custom)
					{
						xmlNode3 = childNode3.SelectSingleNode("selectedmulloption");
						if (xmlNode3 != null)
						{
							int id = Convert.ToInt32(GetAttrValue(xmlNode3,0));
							GetAttrValue(xmlNode3,1);
							foreach (MullOption mullOption in mull.MullOptions)
							{
								if (mullOption.MullID == id)
								{
									mull.SelectedMullOption = mullOption;
									break;
								}
							}
							if (mull.SelectedMullOption == null && mull.MullOptions.Count > 0)
							{
								mull.SelectedMullOption = mull.MullOptions[0];
							}
						}
					}
					else
					{
						mull.CurrentAnswer = null;
						mull.IsCustom = true;
						mull.SelectedMullOption = null;
					}
				}
				num++;
			}
		}
		// Mull window groups are recalculated on the parent only when the caller asked for it and
		// a parent exists.
		if (CreateMullWindowGroupsAfterCreatingWindows && ParentWindowGroup != null)
		{
			ParentWindowGroup.CalcMullWindowGroups(false);
		}
		// The i-th new window takes the i-th old window's ID and is synced from that old window.
		// When there are more new windows than old ones, the extras keep their own IDs and are not
		// synced; with 2 old and 3 new windows, only the third is left alone.
		for (int i = 0; i < Windows.Count; i++)
		{
			AWindow window = Windows[i];
			if (arrayList2.Count - 1 >= i)
			{
				window.ID = (Guid)arrayList2[i];
				SyncWindowSetObjects.SyncWindowData(ref window, (AWindow)arrayList3[i], true);
			}
			// Each window takes the first entry of ParentWrapping when the list is non-empty.
			if (((ArrayList)ParentWrapping).Count > 0)
			{
				window.ParentWrapping = ParentWrapping[0];
			}
			Standard preassignedStandard = null;
			// StandardsCouldBeNull is checked first, so a window without a standards list gets no
			// preassigned standard. Otherwise the standard whose ID matches this window's recorded
			// standardid is passed in as preassigned.
			if (window.StandardsCouldBeNull != null)
			{
				foreach (Standard standards in window.Standards)
				{
					if (standards.ID == (Guid)arrayList[i])
					{
						preassignedStandard = standards;
						break;
					}
				}
			}
			// The standard and its group ID are fetched from data access using the standardid
			// recorded for the same index, and applied with AnsweredBy.Standard.
			ApplyStandard applyStandard = new ApplyStandard();
			applyStandard.ApplyStandardToWindow(this, window, DataAccess.GetWindowStandard((Guid)arrayList[i]), DataAccess, false, false, DataAccess.GetWindowStandardGroupID((Guid)arrayList[i]), preassignedStandard, AnsweredBy.Standard);
		}
		// Windows are filled again after every standard has been applied.
		FillWindowsWrap();
		// The after-standard hooks and the status check run only when a Standard object was passed
		// in.
		if (s != null)
		{
			AfterStandardApplied(s);
			CheckStandardStatus();
		}
		// The old windows are disposed last, because the ID restore and data sync above still read
		// them.
		foreach (object item2 in arrayList3)
		{
			((AWindow)item2).Dispose();
		}
		WindowClassLibTraceHelper.EndDebugTrace(this);
	}

	/// <summary>
	/// Loads with no preferences list by forwarding to the three-argument string overload.
	/// </summary>
	public override sealed string LoadSerialization(string windowsetserialization, bool CheckPKUpdate)
	{
		return LoadSerialization(windowsetserialization, CheckPKUpdate, null);
	}

	/// <summary>
	/// Parses the string and forwards its root element to the six-argument overload with all three
	/// trailing flags false.
	/// </summary>
	public override sealed string LoadSerialization(string windowsetserialization, bool CheckPKUpdate, clsPreferencesList oPrefs)
	{
		XmlDocument xmlDocument = new XmlDocument();
		xmlDocument.LoadXml(windowsetserialization);
		return LoadSerialization(xmlDocument.DocumentElement, CheckPKUpdate, oPrefs, false, false, false);
	}

	/// <summary>
	/// Forwards the node with no preferences list and all three trailing flags false.
	/// </summary>
	public override sealed string LoadSerialization(XmlNode windowsetnode, bool CheckPKUpdate)
	{
		return LoadSerialization(windowsetnode, CheckPKUpdate, null, false, false, false);
	}
}
