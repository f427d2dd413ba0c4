/*
 * Acts as a shared, process-wide context for a stained glass editor. It holds the current model
 * (oSG), the render control (oRD), the data access objects and the naming and visibility settings.
 * Callers must assign oSG, oRD and oDA before using the lookup, unit and refresh methods, and
 * Clear resets them. Display unit codes and unit lists are loaded lazily from oDA and cached.
 * Property-grid edits are tied to the model: names are resolved to IDs so the render control can
 * select them, layer values are summarized for display, and the render control is refreshed with a
 * chosen set of visible layers.
 */
using System;
using System.IO;
using System.Text;
using System.Text.RegularExpressions;
using System.Collections;
using System.Windows.Forms;
using System.Drawing.Drawing2D;

using System.Data;

using ZALRAZOResources = WeltaRia.DEC.DECResources;
using WeltaRia;
using WeltaRia.Data;
using DorroTo.PropControl;
using DorroTo.RenderControl.Primes;
using DorroTo.RenderControl.DrawDXF;
using DorroTo.RenderControl;
using ZALDETIA.CommonLibrary;

namespace WeltaRia.DEC
{
	/// <summary>
	/// Every field and method is static, so each caller shares one set of state; methods that
	/// dereference oSG, oRD or oDA throw while those are null.
	/// </summary>
	public class SGHelper
	{
		#region SGPartAttributeGroupLabels

		public const string sGlassType = "Glass Type";
		public const string sClusterType = "Cluster Type";
		public const string sSelectPartTerm = "Select Part"; 
		
		#endregion SGPartAttributeGroupLabels

		#region Parameters

		public static ParadigmPlusAppConfig oAppConfig = null;

		#region Glass Type resources
		public const string sCamingIDLayerName = "Caming Pieces ID";
		
		#endregion Glass Type resources 
		
		#region Data

		/// <summary>
		/// Model whose SGList, ClusterList, Spacer, Caming, Box and PrimeContainers are read by the
		/// lookups, the checks and RefreshRD.
		/// </summary>
		public static AStainedGlass oSG = null;
		/// <summary>
		/// Render control that receives PrimeContainers, layer visibility and the selected image
		/// ID.
		/// </summary>
		public static DorroTo.RenderControl.RenderControl oRD = null;
		/// <summary>
		/// Supplies display units, unit types and dimensions; its DebugMode setting decides whether
		/// swallowed errors are shown in a message box.
		/// </summary>
		public static IDataAccess oDA = null;
		public static IDataAccess oLocalDA = null;
		public static IDataAccess oSaveDA = null;

		#endregion Data

		#region Configuration attributes

		public static WeltaRia.SGConfigurationOptions ConfigurationOptions = new SGConfigurationOptions();

		/// <summary>
		/// Returned by the Check methods when pieces disagree, and also when no layer has the
		/// requested name.
		/// </summary>
		public static string sMixedAnswerLabel = DorroTo.PropControl.PropControlResources.Strings.AnswersDiffer;
		public static string sBoxChannel = "";

		#endregion Configuration attributes

		#region Config parameters
		/// <summary>
		/// Read by GetCorrectNameForm to reshape names.
		/// </summary>
		public static bool bAllNamesCapitalized = false;
		public static bool bUseUnderscore = false;
		/// <summary>
		/// Holds comma-separated entries, each made of space-separated regex terms; an empty value
		/// makes RefreshRD keep the current visibility instead of calling ViewDefaultLayers.
		/// </summary>
		public static string sDefaultVisibleLayers = "";

		/// <summary>
		/// Both lists are caches; a null or empty list makes the getter fetch it again.
		/// </summary>
		public static ArrayList alUnitTypes = null;
		public static ArrayList alTotalThickness = null;

		#endregion Config parameters
		#endregion Parameters

		/// <summary>
		/// Inch and SqIn are the base units that values are stored in; the other members only
		/// select a conversion in Text.
		/// </summary>
		public enum Unit : int
		{
			Inch = 0,
			SqIn = 1,
			Foot = 2,
			SqFt = 3,
			Meter = 4,
			SqMt = 5,
		}
		
		#region Clear
		/// <summary>
		/// ConfigurationOptions, the naming flags and sMixedAnswerLabel are not reset here.
		/// </summary>
		public static void Clear()
		{
			oAppConfig = null;
			oDA = null;
			oLocalDA = null;
			oSaveDA = null;
			oSG = null;
			oRD = null;
			
			alUnitTypes = null;
			alTotalThickness = null;
			// Nulling the cache makes the next GetDisplayUnit call reload it from oDA.
			hsDisplayUnits = null;
			
			sDefaultVisibleLayers = "";
			sBoxChannel = "";
		}
		#endregion Clear		

		/// <summary>
		/// Maps part-kind keys such as "BackerDisplayUnit" to boxed integer unit codes.
		/// </summary>
		static Hashtable hsDisplayUnits = null;
		public static void GetSGDisplayUnits()
		{
			hsDisplayUnits = oDA.GetSGDisplayUnits();
		}

		/// <summary>
		/// Only the base units are converted: Inch and SqIn become Foot/SqFt or Meter/SqMt, and any
		/// other unit passes through unchanged. For example, an SGBacker whose backer code is 2
		/// turns SqIn into SqMt.
		/// </summary>
		public static Unit GetDisplayUnit(object oSGDisplay, Unit unit)
		{
			if (hsDisplayUnits == null)
			{
				GetSGDisplayUnits();
			}
			
			// Code 0 leaves the unit as is, so objects of unlisted types keep the unit they were
			// given.
			int iDisplayUnit = 0;

			// A missing key makes the Hashtable return null, and unboxing that to int throws; the
			// catch then returns the unit unchanged.
			try
			{
			// The type checks run in order and the first match picks the key.
			if(oSGDisplay is SGBacker || oSGDisplay is ABacker)
				{iDisplayUnit = (int)hsDisplayUnits["BackerDisplayUnit"];}
			else if(oSGDisplay is SGSpacer || oSGDisplay is ASpacer)
				{iDisplayUnit = (int)hsDisplayUnits["SpacerDisplayUnit"];}
			else if(oSGDisplay is SGBox || oSGDisplay is ABox)
				{iDisplayUnit = (int)hsDisplayUnits["ChannelDisplayUnit"];}
			else if(oSGDisplay is SGCaming || oSGDisplay is ACaming)
				{iDisplayUnit = (int)hsDisplayUnits["CamingDisplayUnit"];}
			else if(oSGDisplay is SGGlassLayer || oSGDisplay is SGLayerList)
				{iDisplayUnit = (int)hsDisplayUnits["GlassDisplayUnit"];}
			
			switch(iDisplayUnit)
			{
				case 1: //English
					if(unit.Equals(Unit.Inch))
						{unit = Unit.Foot;}
					else if(unit.Equals(Unit.SqIn))
						{unit = Unit.SqFt;}
					break;
					
				case 2: //Metric
					if(unit.Equals(Unit.Inch))
						{unit = Unit.Meter;}
					else if(unit.Equals(Unit.SqIn))
						{unit = Unit.SqMt;}
					break;
					
				case 0: //Inch (no change)
				default:
					break;
			}
			}
			catch
			{
				// Outside debug mode the failure is silent.
				if(oDA != null && oDA.DebugMode)
					{ MessageBox.Show(oSGDisplay.ToString() + ZALRAZOResources.Strings.DisplayUnitNotRecognized); }
			}
			return unit;
		}
		
		/// <summary>
		/// Expects fValue in inches or square inches. For example, 30 with Foot gives 2.5 and
		/// "2.500 ft", 144 with SqFt gives "1.000 sq ft", and 10 with Meter gives 0.254 and "0.254
		/// m".
		/// </summary>
		public static string Text(float fValue, Unit eUnit)
		{
			// Any other enum value gets no suffix and no conversion.
			string sUnit = "";
			switch (eUnit)
			{
			case Unit.Inch:
				sUnit = " in";
				break;
			case Unit.SqIn:
				sUnit = " sq in";
				break;
			case Unit.Foot:
				fValue = fValue /12;
				sUnit = " ft";
				break;
			case Unit.SqFt:
				fValue = fValue/(12*12);
				sUnit = " sq ft";
				break;
			case Unit.Meter:
				fValue = fValue*0.0254f;
				sUnit = " m";
				break;
			case Unit.SqMt:
				fValue = fValue*0.0254f*0.0254f;
				sUnit = " sq m";
				break;
			}
			//Round to 3 digits.
			fValue = (float) System.Math.Round(fValue, 3);
			// The "0.000" format always prints three decimals, using the current culture's decimal
			// separator.
			return fValue.ToString("0.000") + sUnit;
		}

		/// <summary>
		/// An empty list returned by oDA is not treated as cached, so it is requested again on the
		/// next call.
		/// </summary>
		public static ArrayList GetUnitTypes()
		{
			if (alUnitTypes != null && alUnitTypes.Count > 0) return alUnitTypes;
			
			alUnitTypes = oDA.GetSGUnitTypes();

			return alUnitTypes;
		}
		
		/// <summary>
		/// The cached list is built only once it has items; because Split never returns zero parts,
		/// even an empty result from oDA caches a one-item list.
		/// </summary>
		public static ArrayList GetTotalThickness()
		{
			if (alTotalThickness != null && alTotalThickness.Count > 0) return alTotalThickness;

			alTotalThickness = new ArrayList();
			// The key name goes in through ref and the string left there after the call is what
			// gets split; for example, "0.125 0.25" yields two items. Consecutive spaces produce
			// empty items.
			string sTotalThickness = "TotalThickness";

			oDA.GetSGDimension(ref sTotalThickness);
			
			string[] sTotalThicknessArray = sTotalThickness.Split(" ".ToCharArray());

			for (int i = 0; i < sTotalThicknessArray.Length; ++i)
			{
				alTotalThickness.Add(sTotalThicknessArray[i]);
			}

			return alTotalThickness;
		}

		#region Procedures

		/// <summary>
		/// Returns true only for Yes; closing the dialog any other way returns false.
		/// </summary>
		public static bool YesNoDialog(string sMessage, string sCaption)
		{
			ZALDETIAMessageBox oAsksave = new ZALDETIAMessageBox(sMessage, sCaption, MessageBoxButtons.YesNo);

			DialogResult iRetValue = oAsksave.ShowDialog();
			
			if (iRetValue == DialogResult.Yes)
			{
				return true;
			}
			return false;
		}


		/// <summary>
		/// The bytes are decoded with the system default code page and written to tmp.dat beside
		/// the assembly. The file is then reopened as a reader for RenderDFXDrawingToLayers, which
		/// fills the returned list. The same file is overwritten on each call.
		/// </summary>
		public static System.Collections.ArrayList GetPCfromDXF(byte[] dxf)
		{
			System.Collections.ArrayList DXFLayerList = new System.Collections.ArrayList();
			RenderDXF oDXFer = new RenderDXF();

			string sPath = typeof(SGHelper).Assembly.Location;
			sPath = System.IO.Path.GetDirectoryName(sPath) + "\\tmp.dat";
			StreamReader MyReader = null;
			StreamWriter MyWriter = File.CreateText(sPath);

			MyWriter.Write (System.Text.Encoding.Default.GetString(dxf));
			// The writer is closed before reading so its content is flushed to disk.
			MyWriter.Close ();

			MyReader = File.OpenText(sPath);
			oDXFer.RenderDFXDrawingToLayers(MyReader, ref DXFLayerList, true);
			MyReader.Close();
			return DXFLayerList;
		}

		#region XPropControl
		
		/// <summary>
		/// Update attribute only if the specific attribute ID has not changed 
		/// if it is different, don't update anything
		/// </summary>
		/// <param name="oPropControl">the collection of attribute of the corresponding piece</param>
		/// <param name="idAttribute">the attribute ID</param>
		/// <param name="Piece">the actual sg pice</param>

		public static bool UpdateAttributes(PropControl oPropControl, Guid idAttribute, ASGPart Piece)
		{
			// Finds the first category that holds an item with idAttribute, then overwrites the
			// labeled items in that category from Piece. Returns false when Piece is null or no
			// item matches.
			bool bIsMatch = false;
            if (Piece == null)
                return bIsMatch;

            // Dispatch uses the exact runtime type name, so a subclass of a listed type gets only
            // the common Part Name, Part Number and Description labels.
            string sPieceType = Piece.GetType().ToString();
			foreach (PropCategoryItem oPropCategoryItem in oPropControl.Categories)
			{
				foreach (PropAttributeItem oPropAttributeItem in oPropCategoryItem.AttributePropItems)
				{	
					Guid idCurAttribute = oPropAttributeItem.ID;
					if (idCurAttribute.Equals(idAttribute))
					{
						bIsMatch = true;
						break;
					}
				}

                // Each item first gets the common labels, then the labels of its piece type.
                if (bIsMatch == true)
				{
					foreach (PropAttributeItem oPropAttributeItem in oPropCategoryItem.AttributePropItems)
					{						
						string sLabel = oPropAttributeItem.Label;
						switch (sLabel) 	
						{
							case "Part Name":
								oPropAttributeItem.Attribute = Piece.PartName;
								break;
							case "Part Number":
								oPropAttributeItem.Attribute = Piece.PartNumber;
								break;
							case "Description":
								oPropAttributeItem.Attribute = Piece.Description;
								break;
						}
						switch (sPieceType)	
						{
							case "WeltaRia.SGPiece":
							{
								SGPiece oPiece = (SGPiece) Piece;
								sLabel = oPropAttributeItem.Label;
								switch(sLabel)
								{
									case "Thickness": 
										oPropAttributeItem.Attribute = oPiece.Thickness;
										break;
									case "Has Bevel":
										oPropAttributeItem.Attribute = oPiece.CanBevel.ToString();
										break;
									case "Has Grain":
										oPropAttributeItem.Attribute = oPiece.HasGrain.ToString();
										break;
									case "Grain Direction":
										oPropAttributeItem.Attribute = oPiece.GrainDirection.ToString();
										break;
								}
								break;
							}
							case "WeltaRia.Backer":
							{
								Backer oPiece = (Backer) Piece;
								sLabel = oPropAttributeItem.Label;
								switch(sLabel)
								{
									case "Thickness": 
										oPropAttributeItem.Attribute = oPiece.Thickness;
										break;
									case "Type": 
										oPropAttributeItem.Attribute = oPiece.Type;
										break;
								}
								break;
							}
							case "WeltaRia.Spacer":
							{
								Spacer oPiece = (Spacer) Piece;
								sLabel = oPropAttributeItem.Label;
								switch(sLabel)
								{
									case "Width":
										oPropAttributeItem.Attribute = oPiece.WidthInch;
										break;
									case "Type":
										oPropAttributeItem.Attribute = oPiece.Type;
										break;
									case "Heartline":
										oPropAttributeItem.Attribute = oPiece.Heartline;
										break;
									case "ChannelType":
										oPropAttributeItem.Attribute = oPiece.ChannelType;
										break;
									case "Thickness": 
										oPropAttributeItem.Attribute = oPiece.Thickness;
										break;
								}
								break;
							}
							case "WeltaRia.Box":
							{
								Box oPiece = (Box) Piece;
								sLabel = oPropAttributeItem.Label;
								switch(sLabel)
								{
									case "Width": 
										oPropAttributeItem.Attribute = oPiece.WidthInch;
										break;
									case "Type": 
										oPropAttributeItem.Attribute = oPiece.Type;
										break;
									case "Material": 
										oPropAttributeItem.Attribute = oPiece.Material;
										break;
									case "Heartline Offset":
										oPropAttributeItem.Attribute = oPiece.HeartlineInch;
										break;
									case "Corner Keys Count":
										oPropAttributeItem.Attribute = oPiece.CountCornerKeys().ToString();
										break;
								}
								break;
							}
							case "WeltaRia.Caming":
							{
								Caming oPiece = (Caming)Piece;
								sLabel = oPropAttributeItem.Label;
								switch(sLabel)
								{
									case "Width": 
										oPropAttributeItem.Attribute = oPiece.WidthInch;
										break;
									case "Material": 
										oPropAttributeItem.Attribute = oPiece.Material;
										break;
									case "Heartline Offset":
										oPropAttributeItem.Attribute = oPiece.HeartlineInch;
										break;
								}
								break;
							}
						}
					}
					// Stops after the first matching category; other categories are left
					// untouched.
					break;
				}
			}
			return bIsMatch;
		}

		// A method to adjust the name form if the configuration revises the name requirement. 
		public static string GetCorrectNameForm( string Name )
		{
			// With both flags set, "Glass layer 1" becomes "GLASS_LAYER_1".
			string dumpstr = Name;

			if( bAllNamesCapitalized )
				dumpstr = dumpstr.ToUpper( );
			if( bUseUnderscore )
				dumpstr = dumpstr.Replace( " ", "_" );

			return dumpstr;
		}

		/// <summary>
		/// Sets PartNumber on every piece of the first layer with exactly this name and refreshes
		/// the render control. Returns false for an empty list or an unknown name.
		/// </summary>
		public static bool SetGlassLayerPartNumber(string LayerName, string PartNumber)
		{
            if(oSG.SGList.Count <= 0)
                return false;
			foreach (SGLayer oLayer in oSG.SGList)
			{
				if (oLayer.Name.Equals(LayerName))
				{
					foreach (SGPiece oPiece in oLayer.Pieces)
					{
						oPiece.PartNumber = PartNumber;
					}
                    //refresh the rendering control to update layer priority
                    ArrayList alvisible = (ArrayList)oRD.LayersVisibility.Clone();

                    oRD.PrimeContainers = oSG.PrimeContainers;

                    foreach (LayerTag oTag in alvisible)
                    {
                        oRD.SetLayerVisibility(oTag.sName, oTag.fVisible);
                    }
                    oRD.Refresh();
					return true;
				}
			}
            return false;
		}
		#endregion XPropControl
		
		/// <summary>
		/// Hides every layer, then shows each layer that matches an entry. For "glass, box
		/// channel", "glass" shows any name containing glass, ignoring case. " box channel" splits
		/// into "", "box" and "channel"; the empty term matches anything, so a name needs both box
		/// and channel.
		/// </summary>
		public static void ViewDefaultLayers()
		{
			if (sDefaultVisibleLayers.Equals("")) return;
			
			foreach (LayerTag oLayer in oRD.LayersVisibility)
			{
				oRD.SetLayerVisibility(oLayer.sName, false);				
			}
			
			// A term that is not a valid regular expression makes the Regex constructor throw
			// ArgumentException out of this method.
			string[] sDefaultLayers = (sDefaultVisibleLayers.Split(","[0]));
			
			foreach (string sDefaultLayer in sDefaultLayers)
			{
				string[] sDefaultLayerParts = sDefaultLayer.Split(" "[0]);
				
				// Several terms act as an AND: a layer is shown only if its name matches all of
				// them.
				if (sDefaultLayerParts.Length > 1)
				{
					ArrayList oRegexList = new ArrayList();
					
					foreach (string sDefaultLayerPart in sDefaultLayerParts)
					{
						oRegexList.Add(new Regex(sDefaultLayerPart.Trim(), RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace));
					}
					
					foreach (LayerTag oLayer in oRD.LayersVisibility)
					{
						bool bMatch = true;
						foreach (Regex oRegex in oRegexList)
						{
							if (!oRegex.IsMatch(oLayer.sName))
							{
								bMatch = false;
								break;
							}
						}
						
						if (bMatch) oRD.SetLayerVisibility(oLayer.sName, true);
					}
				}
				else
				{
					Regex oRegex = new Regex(sDefaultLayer.Trim(), 
						RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace);
					
					foreach (LayerTag oLayer in oRD.LayersVisibility)
					{
						if (oRegex.IsMatch(oLayer.sName))
						{
							oRD.SetLayerVisibility(oLayer.sName, true);
						}
					}
				}
			}
		}
		/// <summary>
		/// The visibility is saved first. The model's containers are passed by ref to
		/// PrimeHelper.SortLayers and the result is assigned. Then either the configured defaults
		/// replace the visibility, or the saved visibility is restored.
		/// </summary>
		public static void RefreshRD()
		{
			ArrayList alvisible = (ArrayList)oRD.LayersVisibility.Clone();

			ArrayList PrimeContainers = oSG.PrimeContainers;
			PrimeHelper.SortLayers(ref PrimeContainers, true);
			oRD.PrimeContainers = PrimeContainers;
		
			// Use the default visible layers only when the config record is not empty. 
			if( sDefaultVisibleLayers.Length > 0 )
				ViewDefaultLayers();
			else
			{
				foreach (LayerTag oTag in alvisible)
				{
					oRD.SetLayerVisibility(oTag.sName, oTag.fVisible);
				}
			}
			oRD.Refresh();
		}
		/// <summary>
		/// LayerName is set to each layer as the scan goes, so on failure it holds the last layer's
		/// name, or "" when there are no layers. Check the return value before using it.
		/// </summary>
		public static bool GetGlassLayerName(string PieceName, out string LayerName)
		{
			bool bIsFound = false;
			LayerName = "";
			foreach (SGLayer oLayer in oSG.SGList)
			{
			LayerName = oLayer.Name;
				foreach (SGPiece oPiece in oLayer.Pieces)
				{
                    if (oPiece.Name.Equals(PieceName))
					{
						bIsFound = true;
						break;
					}
				}
				if (bIsFound) break;
			}
			return bIsFound;			
		}

		/// <summary>
		/// Returns the shared part number, sMixedAnswerLabel if the pieces differ (A, A, B gives
		/// the label) or no layer matches, and "Empty" for a matching layer with no pieces. With
		/// duplicate names the scan continues, so a later matching layer's result replaces an
		/// earlier one.
		/// </summary>
		public static string CheckGlassPartNumber(string LayerName)
		{
            string sPartNum = sMixedAnswerLabel;

			foreach (SGLayer oLayer in oSG.SGList)
			{
				if (oLayer.Name.Equals(LayerName))
				{
					if (oLayer.Pieces.Count > 0)
					{
						sPartNum = ((SGPiece)oLayer.Pieces[0]).PartNumber;

						foreach (SGPiece oPiece in oLayer.Pieces)
						{
							if (sPartNum != oPiece.PartNumber) 
							{
                                sPartNum = sMixedAnswerLabel;
								break;
							}
						}
					}
					else return "Empty";
				}
			}
			return sPartNum;			
		}

		/// <summary>
		/// The reference direction is the first piece's, compared as text; only pieces with
		/// HasGrain are checked against it. If no such piece is found, or no layer matches, the
		/// result is "No grain".
		/// </summary>
		public static string CheckGlassGrainDirection(string LayerName)
		{
            string sGrainDir = sMixedAnswerLabel;
			bool bNoGrain = true;

			foreach (SGLayer oLayer in oSG.SGList)
			{
				if (oLayer.Name.Equals(LayerName) && oLayer.Pieces.Count > 0)
				{
					float fGrainDir = ((SGPiece)oLayer.Pieces[0]).GrainDirection;
					sGrainDir = fGrainDir.ToString();

					foreach (SGPiece oPiece in oLayer.Pieces)
					{
						if (oPiece.HasGrain) 
						{
							bNoGrain = false;
							if (sGrainDir != oPiece.GrainDirection.ToString())
							{
                                sGrainDir = sMixedAnswerLabel;
								break;
							}
						}
					}
				}
			}
			
			if (bNoGrain) sGrainDir = "No grain";
			
			return sGrainDir;
		}

		/// <summary>
		/// Cluster version of the glass part number check; with duplicate layer names, a later
		/// matching layer's result replaces an earlier one.
		/// </summary>
		public static string CheckClusterPartNumber(string LayerName)
		{
            string sPartNum = sMixedAnswerLabel;

			foreach (ClusterLayer oLayer in oSG.ClusterList)
			{
				if (oLayer.Name.Equals(LayerName))
				{
					// As in the glass check, an empty cluster layer returns "Empty".
					if (oLayer.Pieces.Count <= 0) return "Empty";
					sPartNum = ((ClusterPiece)oLayer.Pieces[0]).PartNumber;
					foreach (ClusterPiece oPiece in oLayer.Pieces)
					{
						if (sPartNum != oPiece.PartNumber) 
						{
                            sPartNum = sMixedAnswerLabel;
							break;
						}
					}
				}
			}
			return sPartNum;			
		}

		public static void NoImageSelected()
		{
			// Guid.Empty clears the selection; when oRD is null nothing happens.
			if (oRD != null) oRD.SelectedImageID = Guid.Empty;
		}
		
		/// <summary>
		/// Uses the attribute's Tag text as the name to resolve; a null Tag throws, and the catch
		/// shows a message only in debug mode.
		/// </summary>
		public static void HighlightImage(PropChangeEventArgs e)
		{
			if (e != null)
			{
				PropAttributeItem oAttr = e.Attribute;
				try
				{
					Guid idContainer;
					if (GetContainerID(oAttr.Tag.ToString(), out idContainer)) oRD.SelectedImageID = idContainer;
				}
				catch
				{
					if(oDA != null && oDA.DebugMode)
						{ MessageBox.Show(ZALRAZOResources.Strings.ErrorExpectedWhenGrainDirectionSelected); }
				}
			}
		}
		
		/// <summary>
		/// Each control that resolves a name overwrites SelectedImageID, so the last match in the
		/// list wins.
		/// </summary>
		public static void HighlightImage(PropChangeEventArgs e, ArrayList PropControls)
		{
			if (e != null)
			{
				foreach (PropControl PC in PropControls)
				{
					HighlightImage(e, PC);
				}
			}
		}

		/// <summary>
		/// The changed attribute's category label is the name that gets resolved.
		/// </summary>
		public static void HighlightImage(PropChangeEventArgs e, PropControl oPropControl)
		{
			if (e != null)
			{
				string sCat = FindCategoryName(e, oPropControl);
                Guid oContainerID = Guid.Empty;
                if (GetContainerID(sCat, out oContainerID))
                    oRD.SelectedImageID = oContainerID;
			}
		}

		/// <summary>
		/// Returns the label of the first category that holds an item with e.Attribute.ID, or ""
		/// when none does; GetContainerID returns false for "".
		/// </summary>
		public static string FindCategoryName(PropChangeEventArgs e, PropControl oPropControl)
		{
			string sCat = "";
			Guid idCurAttribute;

			if (e != null)
			{
				bool bIsMatch = false;
				
				foreach (PropCategoryItem oPropCategoryItem in oPropControl.Categories)
				{
					foreach (PropAttributeItem oPropAttributeItem in oPropCategoryItem.AttributePropItems)
					{	
						idCurAttribute = oPropAttributeItem.ID;
						if (idCurAttribute.Equals(e.Attribute.ID)) 
						{
							sCat = oPropCategoryItem.Label;
							bIsMatch = true;
							break;
						}
					}
					if (bIsMatch ) break;
				}
			}
			return sCat;
			
		}
		/// <summary>
		/// Search order is spacer, caming, box, then each glass layer followed by its pieces, then
		/// cluster layers the same way, and the first match wins. Layers return LayerID and pieces
		/// return ID. Null, empty or unknown names return false with Guid.Empty.
		/// </summary>
		public static bool GetContainerID(string sName, out Guid oID)
		{
			oID = Guid.Empty;
			if (sName == null || sName.Length <= 0)
				return false;

			if (oSG.Spacer != null && oSG.Spacer.Name.Equals(sName))
			{
				oID = oSG.Spacer.ID;
				return true;
			}
			
			if (oSG.Caming != null && oSG.Caming.Name.Equals(sName))
			{
				oID = oSG.Caming.ID;
				return true;
			}
			
			if (oSG.Box != null && oSG.Box.Name.Equals(sName))
			{
				oID = oSG.Box.ID;
				return true;
			}

			foreach (SGLayer oLayer in oSG.SGList)
			{
				if (sName.Equals(oLayer.Name))
				{
					oID = oLayer.LayerID;
					return true;
				}
				foreach (SGPiece oPiece in oLayer.Pieces)
				{
					if (sName.Equals(oPiece.Name))
					{
						oID = oPiece.ID;
						return true;
					}
				}
			}
			
			foreach (ClusterLayer oClusterLayer in oSG.ClusterList)
			{
				if (sName.Equals(oClusterLayer.Name))
				{
					oID = oClusterLayer.LayerID;
					return true;
				}
				foreach (ClusterPiece oClusterPiece in oClusterLayer.Pieces)
				{
					if (sName.Equals(oClusterPiece.Name))
					{
						oID = oClusterPiece.ID;
						return true;
					}
				}
			}

			return false;
		}
		#endregion Procedures
	}
}
