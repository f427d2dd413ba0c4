/*
 * Window gathers the drawable prime containers for itself, its glass, its sub-units and its grille
 * pattern, and runs and collects limitation checks for the window, its grille pattern and its
 * grille app. It also maps Width and Height onto the window's dimension questions, and
 * StartX/StartY combine with them to give the window's extents and overlap tests. The remaining
 * members are BOM helpers, grille-answer loading and XML serialization into a string. Most other
 * members are plain accessors over fields shared with the rest of the partial class.
 */
using System;
using System.Collections;
using System.Text;
using System.Xml;
using ZALDETIA.CommonLibrary;
using DorroTo.RenderControl;
using DorroTo.RenderControl.Primes;
using ZALDETIA.PKError;

namespace WeltaRia;

public partial class Window : AWindow
{
	/// <summary>
	/// Builds one combined container, zT, which takes this window's own container ID. It absorbs
	/// the drawn glass, then this window's own container, then the grille pattern. Sub-unit
	/// containers are attached as children rather than absorbed. When ForGrilles is true, each
	/// bar's child grilles are split into separate single-item containers. Those containers come
	/// first in the list and zT is always appended last.
	/// </summary>
	private ArrayList GetPrimeContainers(bool ForGrilles, DrawingSection ds)
	{
		bool useGlasses = !ForGrilles;
		bool useTdlGlasses = ForGrilles;
		ArrayList pcNew = new ArrayList(1);
		PrimeContainer zT = new PrimeContainer();
		PrimeContainer primeContainer = GetPC(ds);
		zT.ID = primeContainer.ID;
		// DrawOrNot only controls the glass's own drawing, so TDL glasses of a hidden glass are
		// still absorbed when not collecting grilles.
		foreach (Glass item in (ArrayList)glass)
		{
			if (item.DrawOrNot)
			{
				zT.Absorb(item.GetPC(ds));
			}
			if (useGlasses)
			{
				foreach (TDLGlass item2 in (ArrayList)item.TDLGlass)
				{
					zT.Absorb(((Glass)item2).GetPC(ds));
				}
			}
		}
		foreach (AWindow item3 in (ArrayList)m_SubUnits)
		{
			// Sub-unit containers stay separate children, and they are selectable only when the
			// sub-unit is shown separately.
			foreach (PrimeContainer primeContainer2 in ForGrilles ? item3.GetGrillesPrimeContainers() : item3.GetPrimeContainers(ds))
			{
				primeContainer2.Selectable = item3.SubUnitShownSeparate;
				zT.AddChildPrimeContainer(primeContainer2);
			}
		}
		zT.Absorb(primeContainer);
		if (grillepattern != null)
		{
			zT.Absorb(grillepattern.GetPC(ds));
			foreach (GrilleBar grilleBar in (ArrayList)grillepattern.GrilleBars)
			{
				PrimeContainer primeContainer3 = grilleBar.GetPC(ds);
				// A bar whose container has neither primes nor layers is skipped entirely,
				// including any child grilles it has.
				if (primeContainer3.oPrimes.Count <= 0 && primeContainer3.oLayers.Count <= 0)
				{
					continue;
				}
				// For example, with ForGrilles true and a bar with two child grilles of 3 primes
				// and 1 layer each, eight containers with fresh GUIDs are added before zT.
				if (useTdlGlasses && grilleBar.ChildGrilles != null && ((ArrayList)grilleBar.ChildGrilles).Count > 0)
				{
					for (int i = 0; i < ((ArrayList)grilleBar.ChildGrilles).Count; i++)
					{
						PrimeContainer primeContainer4 = grilleBar.ChildGrilles[i].GetPC(ds);
						foreach (IDrawItems oPrime in primeContainer4.oPrimes)
						{
							PrimeContainer primeContainer5 = new PrimeContainer();
							primeContainer5.ID = Guid.NewGuid();
							primeContainer5.AddPrime(oPrime);
							pcNew.Add(primeContainer5);
						}
						foreach (LayerContainer oLayer in primeContainer4.oLayers)
						{
							PrimeContainer primeContainer6 = new PrimeContainer();
							primeContainer6.ID = Guid.NewGuid();
							// Layers are added as SmartClone copies, whereas primes above are
							// added as the same objects.
							primeContainer6.AddLayer(oLayer.SmartClone());
							pcNew.Add(primeContainer6);
						}
					}
				}
				else
				{
					zT.Absorb(primeContainer3);
				}
			}
		}
		pcNew.Add(zT);
		// A DrawingReferenceID of -1 is treated as unset and replaced by the window's own
		// reference.
		foreach (PrimeContainer item4 in pcNew)
		{
			if (item4.DrawingReferenceID == -1)
			{
				item4.DrawingReferenceID = DrawingReferenceID;
			}
		}
		return pcNew;
	}

	/// <summary>
	/// Appends every prime and layer from pcFrom to pcTo. AllowRotation is ANDed, so one container
	/// that forbids rotation makes the target forbid it.
	/// </summary>
	private void MergePrimeContainers(PrimeContainer pcFrom, PrimeContainer pcTo)
	{
		pcTo.AllowRotation &= pcFrom.AllowRotation;
		foreach (IDrawItems oPrime in pcFrom.oPrimes)
		{
			pcTo.AddPrime(oPrime);
		}
		foreach (LayerContainer oLayer in pcFrom.oLayers)
		{
			pcTo.AddLayer(oLayer);
		}
	}

	/// <summary>
	/// Empty in this class, so the PK wrapper below calls a no-op unless a subclass overrides it.
	/// </summary>
	public override void CalcLimitations()
	{
	}

	/// <summary>
	/// Passes any exception to clsPKError.HandleError and rethrows only when that returns false.
	/// Otherwise the error is swallowed so the caller can go on to the next part.
	/// </summary>
	private void RunCalcLimitationsPKLogicForThisWindow()
	{
		try
		{
			CalcLimitations();
		}
		catch (Exception ex)
		{
			if (!clsPKError.HandleError(ex))
			{
				throw;
			}
		}
	}

	private void RunCalcLimitationsPKLogicForThisWindowGrillePattern()
	{
		try
		{
			this.Grillepattern.CalcLimitations();
		}
		catch (Exception ex)
		{
			if (!clsPKError.HandleError(ex))
			{
				throw;
			}
		}
	}

	private void RunCalcLimitationsPKLogicForThisWindowGrilleApp()
	{
		try
		{
			grilleapp.CalcLimitations();
		}
		catch (Exception ex)
		{
			if (!clsPKError.HandleError(ex))
			{
				throw;
			}
		}
	}

	/// <summary>
	/// Runs the window, then the grille pattern, then the grille app, each only when present.
	/// Because each step is wrapped, a handled failure in one does not stop the others.
	/// </summary>
	public override sealed void CalcAllLimitationsRunPK()
	{
		RunCalcLimitationsPKLogicForThisWindow();
		if (this.Grillepattern != null)
		{
			RunCalcLimitationsPKLogicForThisWindowGrillePattern();
		}
		if (grilleapp != null)
		{
			RunCalcLimitationsPKLogicForThisWindowGrilleApp();
		}
	}

	/// <summary>
	/// Returns a new list of the window's errors, then the grille pattern's, then the grille app's.
	/// Each part is recalculated just before its errors are copied. With RunPKCalculations false,
	/// whatever errors are already stored are returned as they stand.
	/// </summary>
	public override sealed ArrayList CalcAllLimitations(bool RunPKCalculations)
	{
		WindowClassLibTraceHelper.AddDebugTrace(this, "Window CalcAllLimitations");
		ArrayList arrayList = new ArrayList();
		if (RunPKCalculations)
		{
			RunCalcLimitationsPKLogicForThisWindow();
		}
		foreach (Limitations limitationError in (ArrayList)LimitationErrors)
		{
			arrayList.Add(limitationError);
		}
		if (this.Grillepattern != null)
		{
			if (RunPKCalculations)
			{
				RunCalcLimitationsPKLogicForThisWindowGrillePattern();
			}
			foreach (Limitations limitationError2 in (ArrayList)this.Grillepattern.LimitationErrors)
			{
				arrayList.Add(limitationError2);
			}
		}
		if (grilleapp != null)
		{
			if (RunPKCalculations)
			{
				RunCalcLimitationsPKLogicForThisWindowGrilleApp();
			}
			foreach (Limitations limitationError3 in (ArrayList)grilleapp.LimitationErrors)
			{
				arrayList.Add(limitationError3);
			}
		}
		WindowClassLibTraceHelper.EndDebugTrace(this);
		return arrayList;
	}

	public override sealed ArrayList CalcAllLimitations()
	{
		// The parameterless overload always recalculates.
		return CalcAllLimitations(RunPKCalculations: true);
	}

	public override float ROHeight
	{
		get
		{
			return fROHeight;
		}
		set
		{
			fROHeight = value;
		}
	}

	public override float ROWidth
	{
		get
		{
			return fROWidth;
		}
		set
		{
			fROWidth = value;
		}
	}

	public override float InteriorFrameHeight
	{
		get
		{
			return fInteriorFrameHeight;
		}
		set
		{
			fInteriorFrameHeight = value;
		}
	}

	public override float InteriorFrameWidth
	{
		get
		{
			return fInteriorFrameWidth;
		}
		set
		{
			fInteriorFrameWidth = value;
		}
	}

	public override string WarehouseLocation
	{
		get
		{
			return sWarehouseLocation;
		}
		set
		{
			sWarehouseLocation = value;
		}
	}

	public override sealed StandardWindowLocations WindowLocation
	{
		get
		{
			return m_iLocation;
		}
		set
		{
			m_iLocation = value;
		}
	}

	public override sealed LimitationList LimitationErrors
	{
		get
		{
			return limitationerrors;
		}
		set
		{
			limitationerrors = value;
		}
	}

	public override sealed BOMGroupList BOM
	{
		get
		{
			return boms;
		}
		set
		{
			boms = value;
		}
	}

	public override sealed MultilevelBomList MultiLevelBOM
	{
		get
		{
			return oMultiLevelBOM;
		}
		set
		{
			oMultiLevelBOM = value;
		}
	}

	public override sealed MultilevelBom AddMultiLevelBom(string BomName, float BomValue)
	{
		return this.oMultiLevelBOM.AddMultiLevelBom(BomName, BomValue);
	}

	public override sealed BOMItem AddBomItem(string GroupName, string BomName, string BomValue)
	{
		WindowClassLibTraceHelper.AddDebugTrace(this, "Window AddBomItem");
		// A missing group is created by adding the group name to the BOM list, after which the
		// same indexer is expected to return the new group.
		if (this.BOM[GroupName] == null)
		{
			((ArrayList)this.BOM).Add(GroupName);
		}
		BOMItem bOMItem = new BOMItem(BomName, BomValue);
		((ArrayList)this.BOM[GroupName]).Add(bOMItem);
		WindowClassLibTraceHelper.EndDebugTrace(this);
		return bOMItem;
	}

	public override sealed MBOMItem AddMBomItem(string GroupName, string BomName, string Number, float Value)
	{
		WindowClassLibTraceHelper.AddDebugTrace(this, "Window AddMBomItem");
		MBOMItem result = null;
		// Returns null when either the group or the named item is missing, and unlike AddBomItem
		// it creates nothing.
		BOMItem bOMItem = this.BOM[GroupName]?[BomName];
		if (bOMItem != null)
		{
			result = bOMItem.addMBomItem(Number, Value);
		}
		WindowClassLibTraceHelper.EndDebugTrace(this);
		return result;
	}

	public override void InitDatabaseObjects()
	{
	}

	public override float BasePrice
	{
		get
		{
			return baseprice;
		}
		set
		{
			baseprice = value;
		}
	}

	public override sealed PricingModifierList PricingModifiers
	{
		get
		{
			return pricingmodifiers;
		}
		set
		{
			pricingmodifiers = value;
		}
	}

	public override GridPositionList GridPositions
	{
		get
		{
			return gridpositions;
		}
		set
		{
			gridpositions = value;
		}
	}

	public override int NumberOfUnits
	{
		get
		{
			return numberofunits;
		}
		set
		{
			numberofunits = value;
		}
	}

	/// <summary>
	/// Tries the cached dimension name first and keeps it only if that dimension still exists with
	/// the wanted MeasurementKind; otherwise the cache is cleared. It then scans for the first
	/// dimension of that kind and caches its BackendName. The result is null when no dimension
	/// matches.
	/// </summary>
	private Dimension FindHeightOrWidthDimension(bool IsWidth)
	{
		Dimension result = null;
		bool flag = true;
		MeasurementTypes measurementTypes = (IsWidth ? MeasurementTypes.Width : MeasurementTypes.Height);
		string text = (IsWidth ? m_sWidthDimensionName : m_sHeightDimensionName);
		if (text != null)
		{
			Dimension dimension = this.Dimensions[text];
			if (dimension != null && dimension.MeasurementKind == measurementTypes)
			{
				result = dimension;
				flag = false;
			}
			else if (IsWidth)
			{
				m_sWidthDimensionName = null;
			}
			else
			{
				m_sHeightDimensionName = null;
			}
		}
		if (flag)
		{
			foreach (Dimension dimension2 in (ZALDETIAArrayList3)this.Dimensions)
			{
				if (dimension2.MeasurementKind == measurementTypes)
				{
					string backendName = dimension2.BackendName;
					if (IsWidth)
					{
						m_sWidthDimensionName = backendName;
					}
					else
					{
						m_sHeightDimensionName = backendName;
					}
					result = dimension2;
					break;
				}
			}
		}
		return result;
	}

	/// <summary>
	/// FreeNumeric dimensions give their Value, and others give the current answer's FloatValue.
	/// The result is 0 when there is no such dimension or no current answer.
	/// </summary>
	private float FindHeightOrWidthDimensionValue(bool IsWidth)
	{
		Dimension dimension = FindHeightOrWidthDimension(IsWidth);
		float result = 0f;
		if (dimension != null)
		{
			if (dimension.QuestionType == QuestionTypes.FreeNumeric)
			{
				result = dimension.Value;
			}
			else if (dimension.CurrentAnswer != null)
			{
				result = dimension.CurrentAnswer.FloatValue;
			}
		}
		return result;
	}

	/// <summary>
	/// FreeNumeric takes the value directly. MultiChoiceNumeric selects the first answer whose
	/// FloatValue equals the value exactly, and changes nothing if none matches. Other question
	/// types are ignored. Only width changes set StickyWidth, and nothing here sets StickyHeight.
	/// </summary>
	private void SetHeightOrWidthDimensionValue(bool IsWidth, float value)
	{
		Dimension dimension = FindHeightOrWidthDimension(IsWidth);
		if (dimension == null)
		{
			return;
		}
		if (dimension.QuestionType == QuestionTypes.FreeNumeric)
		{
			dimension.SetValueAndAnsweredBy(value, AnsweredBy.Code);
			if (IsWidth)
			{
				StickyWidth = true;
			}
			return;
		}
		if (dimension.QuestionType != QuestionTypes.MultiChoiceNumeric)
		{
			return;
		}
		foreach (Answer answer in (ZALDETIAArrayList3)dimension.Answers)
		{
			if (answer.FloatValue == value)
			{
				dimension.SetCurrentAnswerAndAnsweredBy(answer, AnsweredBy.Code);
				if (!IsWidth)
				{
					break;
				}
				StickyWidth = true;
				break;
			}
		}
	}

	/// <summary>
	/// Width and Height are not stored; each read and write goes through the matching dimension, so
	/// EndX and EndY depend on the dimension answers.
	/// </summary>
	public override float Width
	{
		get
		{
			return FindHeightOrWidthDimensionValue(IsWidth: true);
		}
		set
		{
			SetHeightOrWidthDimensionValue(IsWidth: true, value);
		}
	}

	public override float Height
	{
		get
		{
			return FindHeightOrWidthDimensionValue(IsWidth: false);
		}
		set
		{
			SetHeightOrWidthDimensionValue(IsWidth: false, value);
		}
	}

	public override sealed SystemSettingList SystemSettings
	{
		get
		{
			return systemsettings;
		}
		set
		{
			systemsettings = value;
		}
	}

	public override sealed GlassList glass
	{
		get
		{
			return glglass;
		}
		set
		{
			// Glass in the new list that has no AppConfig inherits the library object's config
			// when one exists; glass that already has a config keeps it.
			glglass = value;
			foreach (Glass item in (ArrayList)glglass)
			{
				if (item.AppConfig == null && libraryobject != null && libraryobject.ParadigmPlusAppConfig != null)
				{
					item.AppConfig = (ParadigmPlusAppConfig)(object)libraryobject.ParadigmPlusAppConfig;
				}
			}
		}
	}

	public override sealed AStainedGlass StainedGlassObj
	{
		get
		{
			// Created on first read as an empty StainedGlass, so this getter does not return null.
			if (oStainedGlass == null)
			{
				oStainedGlass = new StainedGlass(new ArrayList());
			}
			return oStainedGlass;
		}
		set
		{
			oStainedGlass = value;
		}
	}

	public override sealed StandardList Standards
	{
		get
		{
			if (standards == null)
			{
				standards = new StandardList();
			}
			return standards;
		}
		set
		{
			standards = value;
		}
	}

	/// <summary>
	/// Returns the raw field, so unlike Standards it can be null and never creates a list.
	/// </summary>
	public override StandardList StandardsCouldBeNull => standards;

	public override sealed bool StickyWidth
	{
		get
		{
			return bStickyWidth;
		}
		set
		{
			bStickyWidth = value;
		}
	}

	public override sealed bool StickyHeight
	{
		get
		{
			return bStickyHeight;
		}
		set
		{
			bStickyHeight = value;
		}
	}

	public override sealed QuestionGroupList QuestionGroups
	{
		get
		{
			return questionGroups;
		}
		set
		{
			questionGroups = value;
		}
	}

	public override WindowTypes WindowType
	{
		get
		{
			return m_iShape;
		}
		set
		{
			// The setter goes through Shape rather than writing m_iShape directly, so any logic in
			// Shape runs on assignment.
			Shape = value;
		}
	}

	public override sealed Guid ID
	{
		get
		{
			return gID;
		}
		set
		{
			// The new ID is also pushed to oPC and to every cached container in m_lPCs, so drawn
			// containers keep matching the window.
			oPC.ID = value;
			gID = value;
			if (m_lPCs != null)
			{
				foreach (PrimeContainer value2 in m_lPCs.Values)
				{
					value2.ID = value;
				}
			}
		}
	}

	public override Guid BackendID
	{
		get
		{
			return gBackendID;
		}
		set
		{
			gBackendID = value;
		}
	}

	public override float StartX
	{
		get
		{
			return fStartX;
		}
		set
		{
			fStartX = value;
		}
	}

	/// <summary>
	/// Setting EndX moves StartX and keeps the width: with Width 36, setting EndX to 100 gives
	/// StartX 64. EndY works the same way with Height.
	/// </summary>
	public override sealed float EndX
	{
		get
		{
			return fStartX + Width;
		}
		set
		{
			fStartX = value - Width;
		}
	}

	public override float StartY
	{
		get
		{
			return fStartY;
		}
		set
		{
			fStartY = value;
		}
	}

	public override sealed float EndY
	{
		get
		{
			return fStartY + Height;
		}
		set
		{
			fStartY = value - Height;
		}
	}

	/// <summary>
	/// Compares this window's StartX..EndX span with the given range using
	/// GeneralMath.RangesOverlap; OverlapsY does the same vertically.
	/// </summary>
	public override sealed bool OverlapsX(float RangeStartX, float RangeEndX)
	{
		return GeneralMath.RangesOverlap(this.StartX, this.EndX, RangeStartX, RangeEndX);
	}

	public override sealed bool OverlapsY(float RangeStartY, float RangeEndY)
	{
		return GeneralMath.RangesOverlap(this.StartY, this.EndY, RangeStartY, RangeEndY);
	}

	public override sealed ZALDETIARectangleF PreviousBox { get; set; }

	public override sealed PerformanceRatingValueList PerformanceRatingValues { get; set; }

	public override sealed PerformanceDataVisibility DisplayPerformanceData { get; set; }

	public override sealed DimensionGroup DimensionGroup { get; set; }

	public override sealed DimensionList Dimensions
	{
		get
		{
			return dimensions;
		}
		set
		{
			dimensions = value;
		}
	}

	public override sealed WrappingQAGroup WrappingQAGroup { get; set; }

	/// <summary>
	/// Does nothing without glass grille data or a grille pattern. Each glass's grille data entries
	/// are matched to that glass's questions by name. Free questions get both the float and the
	/// string value, while multi-choice questions select the answer keyed by the string value.
	/// Entries with no matching question or answer are skipped. With clearData, each glass's grille
	/// data is emptied after it is applied.
	/// </summary>
	public override sealed void LoadGrilleData(bool initGrillePattern, bool clearData)
	{
		if (!HaveGlassGrilleData() || this.Grillepattern == null)
		{
			return;
		}
		if (initGrillePattern)
		{
			this.Grillepattern.Initialize();
		}
		foreach (Glass item in (ArrayList)glglass)
		{
			foreach (GrilleData item2 in (ZALDETIAArrayList3)item.GrilleData)
			{
				Question question = item.Questions[item2.Name];
				if (question == null)
				{
					continue;
				}
				switch (question.QuestionType)
				{
				case QuestionTypes.FreeNumeric:
				case QuestionTypes.FreeText:
					question.SetCurrentFloatValueAndAnsweredBy(item2.FloatValue, item2.AnsweredBy);
					question.SetCurrentStringValueAndAnsweredBy(item2.StringValue, item2.AnsweredBy);
					break;
				case QuestionTypes.MultiChoiceNumeric:
				case QuestionTypes.MultiChoiceText:
				{
					Answer answer = question.Answers[item2.StringValue];
					if (answer != null)
					{
						question.SetCurrentAnswerAndAnsweredBy(answer, item2.AnsweredBy);
					}
					break;
				}
				}
			}
			if (clearData)
			{
				((ZALDETIAArrayList3)item.GrilleData).Clear();
			}
		}
	}

	public override sealed string GetSerialization(bool ForStandard, bool forHashCode)
	{
		return GetSerialization(ForStandard, forHashCode, UseBoneyardMatching: false, 0, BoneyardIncludeMulls: false);
	}

	public override sealed string GetSerialization(bool ForStandard, bool forHashCode, bool UseBoneyardMatching, int iMatchingLevel, bool BoneyardIncludeMulls)
	{
		PKSerializationParams pKSerializationParams = new PKSerializationParams();
		pKSerializationParams.ForHashCode = forHashCode;
		// Stock-unit matching resolution comes from the Paradigm Plus app config, and it is false
		// when there is none.
		pKSerializationParams.ResolveADPStockUnitMatching = ((this.libraryobject.ParadigmPlusAppConfig != null) ? ((ParadigmPlusAppConfig)(object)this.libraryobject.ParadigmPlusAppConfig).ResolveADPStockUnitMatching : false);
		return this.GetSerialization(ForStandard, pKSerializationParams);
	}

	public override sealed string GetSerialization(bool ForStandard, PKSerializationParams SerParams)
	{
		StringBuilder stringBuilder = new StringBuilder();
		// Flush and Close come before ToString so that output buffered in the writer reaches the
		// StringBuilder.
		XmlWriter xmlWriter = XmlWriter.Create(stringBuilder, XmlSettingHelper.GetSettings());
		GetSerialization(ForStandard, SerParams, xmlWriter);
		xmlWriter.Flush();
		xmlWriter.Close();
		return stringBuilder.ToString();
	}
}
