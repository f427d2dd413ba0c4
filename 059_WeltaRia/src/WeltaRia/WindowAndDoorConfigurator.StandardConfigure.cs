using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.ABTesting;
using ZALDETIA.CommonLibrary.ConfiguratorAndEditor;
using ZALDETIA.CommonLibrary.PerformanceData;
using WeltaRia.BusinessLogic;
using WeltaRia.CommonQAManagement;
using WeltaRia.Data;
using WeltaRia.UI;
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Timers;
using System.Windows;
using System.Windows.Forms;
using System.Xml;

namespace WeltaRia
{
	public partial class WindowAndDoorConfigurator : MarshalByRefObject, IABTestConsumer, IABTestConsumerInAppDomain, IConfigurator, IWindowAndDoorConfigurator, IConfiguratorNoDomain
	{
		#region ConfigurationSession Interop

		public void UpdateState(ConfigurationSession session)
		{
			if (session == null) { throw new ArgumentNullException(); }

			// Output is preferred only when the list is non-null and holds at least one line item.
			// An empty list takes the same path as null: change tracking is cancelled and Normal
			// is reported rather than ReturnComplete.
			bool bPreferOutput = session.Parameters.OutputLineItemMasters != null &&
				                 session.Parameters.OutputLineItemMasters.Count > 0;

			if (bPreferOutput)
			{
				// the session object outputs tokens as they are created
				// but we need to pass the last line item added to the 
				// client so capture its enclosed token
				m_sToken = session.Parameters.Token;
				m_iToken = session.Parameters.TokenID;
				m_iNextMinorLineNumber = session.Parameters.NextMinorLineNumber;
				this.ForceQuoteSpecialOrderApproval = session.Parameters.ForceQuoteSpecialOrderApproval;

				// record the brand ids used by the output line items
				if (m_lsBrandIDsUsed != null)
				{
					foreach (ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster oOutputLine in session.Parameters.OutputLineItemMasters)
					{
						// Brand IDs are kept unique. When the list itself is null, no brands are
						// recorded at all.
						if (!m_lsBrandIDsUsed.Contains(oOutputLine.BrandID))
						{
							m_lsBrandIDsUsed.Add(oOutputLine.BrandID);
						}
					}
				}
			}
			else
			{
				if (m_oUserConfigurationChanges != null)
				{
					m_oUserConfigurationChanges.CancelTracking();
				}
			}

			// refresh WindowGroup property based on the session data
			windowgroup = (AWindowGroup)session.Parameters.WindowGroup;

			// sync back to the current brand
			if (windowgroup != null)
			{
				// SwitchCurrentBrand is called only when the group's brand differs from the
				// current one.
				if (windowgroup.DataAccess.CurrentBrandID != this.m_iCurrentBrandID)
				{
					// change the data access
					SwitchCurrentBrand(windowgroup.DataAccess);
				}
			}

			// nomenclature QA's - adders are based on the window as configured in
			// this configurator instance but cannot themselves change after additions
			// are tabulated
			if (m_bRunNomenclaturePKTesting && (session.Parameters.ReturnCode == ConfiguratorReturnCode.ReturnComplete))
			{
				// This tests the session's own return code before it is rewritten below. A Normal
				// session that has output lines is reported as ReturnComplete but never builds
				// nomenclature test data here.
				m_oNomenclaturePKTestData = BusinessLogicNomenclature.CreateNomenclaturePKTestData(m_dctDataAccess, this.m_ConfigAppObject, windowgroup);
			}

			// pass along return code, accounting for successful
			// closure of a window as completion
			if ((session.Parameters.ReturnCode == ConfiguratorReturnCode.Normal) ||
				(session.Parameters.ReturnCode == ConfiguratorReturnCode.ReturnComplete))
			{
				// Normal and ReturnComplete from the session are both mapped by whether output
				// exists. With output lines the caller sees ReturnComplete, without them Normal,
				// and any supplement is cleared in both cases.
				if (bPreferOutput)
				{
					m_iReturnCode = ConfiguratorReturnCode.ReturnComplete;
					m_sReturnCodeSupplement = null;
				}
				else
				{
					m_iReturnCode = ConfiguratorReturnCode.Normal;
					m_sReturnCodeSupplement = null;
				}
			}
			else
			{
				// Every other code is passed through unchanged together with its supplement text.
				m_iReturnCode = session.Parameters.ReturnCode;
				m_sReturnCodeSupplement = session.Parameters.ReturnCodeSupplement;
			}
		}


		#endregion

		#region Performance

		private bool isPerformanceDataRecorded()
		{
			return (this.m_ConfigAppObject != null && this.m_ConfigAppObject.RecordPerformanceData);
		}

		private bool hasAddPerformanceDataObject()
		{
			return (AddPerformanceDataStatic.AddPerformanceDataObject != null);
		}

		#endregion

		#region Misc Windowstandard tests

		public bool UpdateWindowStandard(ref string sXML, ref float Height, ref float Width, ref int HashCode, int WID)
		{
			throw new NotImplementedException("out of date, use UpdateWindowStandard2");
		}

		/// <summary>
		/// This will update a window standard attached to a window of a window set once it has been saved
		/// to the standard its GUID.  This handles the filtering of questions that may have been
		/// changed by the standard.
		/// </summary>
		/// <remarks>Webservices only</remarks>
		/// <param name="sXML">The windows standard serialized as a standard (new method)</param>
		/// <param name="Height"></param>
		/// <param name="Width"></param>
		/// <param name="HashCode">A HashCode that is calculated to identify who made the change</param>
		/// <param name="WID">The ID of the window being saved</param>
		/// <param name="GroupID">The ID of the Standard Group</param>
		/// <returns>True|False</returns>
		public bool UpdateWindowStandard2(ref string sXML, ref float Height, ref float Width, ref int HashCode, int WID, Guid GroupID)
		{
			var w = (AWindow)oDA.GetWindow(WID, null);
			string messages = w.LoadSerialization(sXML, false);  // serialization has to be sent as a valid XML document
			messages = "<messages>" + messages + "</messages>";
			var filter = new clsWindowStandardSerializeFilter(w, new ArrayList(), (StandardGroupQuestions)oDA.GetStandardGroup(GroupID));
			filter.Filter();
			// Only sXML and HashCode are written back. Height and Width keep their input values,
			// and the result is always true.
			sXML = w.GetSerialization(true, false);
			HashCode = w.CalculateWindowStandardHashCode(GroupID);
			return true;
		}

		/// <summary>
		/// This will update a window set standard attached to a window set once it has been saved
		/// to the standard its GUID.
		/// </summary>
		/// <remarks>Webservices only</remarks>
		/// <param name="sXML">The windows set standard serialized as a standard (new method)</param>
		/// <param name="Height"></param>
		/// <param name="Width"></param>
		/// <param name="HashCode">A HashCode that is calculated to identify who made the change</param>
		/// <param name="WSID">The ID of the window set being saved</param>
		/// <returns>True|False</returns>
		public bool UpdateWindowSetStandard(ref string sXML, ref float Height, ref float Width, ref int HashCode, int WSID)
		{
			var w = (AWindowset)oDA.GetWindowSet(WSID);
			w.LoadStandardSerialization(sXML, true, null);
			// As with windows, only sXML and HashCode are written back, and the result is always
			// true.
			sXML = w.GetStandardSerialization();
			HashCode = w.CalculateWindowSetStandardHashCode();
			return true;
		}

		#endregion

		#region Properties

		public string PerformanceInfo
		{
			get
			{
				// Returns null when no performance log exists.
				if (ppl != null)
				{
					return ppl.GetSerialization();
				}
				return null;
			}
		}

		public ConfiguratorReturnCode ReturnCode
		{
			get { return m_iReturnCode; }
		}

		public string ReturnCodeSupplement
		{
			get { return m_sReturnCodeSupplement; }
		}

		/// <summary>
		/// This property returns a serialized string representing the Quotation
		/// Object associated with this configurator session
		/// </summary>
		public string QuoteSerialized
		{
			get
			{
				return m_oQuote.GetSerialization(false);
			}
			set
			{
				// Each assignment replaces the quote with a fresh instance rather than loading
				// into the existing one.
				m_oQuote = new ZALDETIA.CommonLibrary.Quotation.clsQuotation();
				m_oQuote.LoadSerialization(value);
			}
		}

		public string Token
		{
			set { m_sToken = value; }
		}

		public bool AllowMultiSelect
		{
			get { return m_AllowMultiSelect; }
			set { m_AllowMultiSelect = value; }
		}

		public bool AllowChangeBrandOnEdit { get; set; }

		public bool UpdateAssessmentBasedOnConfiguration { get; set; }

		public bool TestMode
		{
			set { m_bTestMode = value; }
		}

		public PricingVersions PricingVersion
		{
			set { m_ePricingVersion = value; }
		}

		public double MaximumLineQuantity
		{
			get { return 0; }
			set { return; }
		}

		#endregion

		#region Serialization Support Routines

		/// <summary>
		/// Need a common OnError routine to return fatal error
		/// information to the client application.  Catches the
		/// more common setup errors, a filtered or missing windowset,
		/// and a missing series.
		/// </summary>
		/// <param name="e"></param>
		/// <returns></returns>
		protected string GenerateFatalErrorXML(Exception e)
		{
			// These three setup errors are reported as Error-level messages carrying their text.
			// Any other exception becomes fatal error XML.
			if (e is FilteredWindowsetException || e is MissingWindowsetException || e is MissingSeriesException)
			{
				return GenerateErrorXML(e.Message, PKConversionErrorLevels.Error, string.Empty);
			}

			return ConfiguratorUtilities.GenerateFatalErrorXml(e);
		}


		protected string GenerateErrorXML(string sValue, PKConversionErrorLevels eLevel, string sMessage)
		{
			// The level crosses between the two enums by its integer value, so both enums must
			// keep the same numeric value for each level.
			return ConfiguratorUtilities.GenerateErrorXml(sValue,
				(ZALDETIA.CommonLibrary.ConfiguratorAndEditor.PKConversionErrorLevelsCommonLibrary)Convert.ToInt32(eLevel), sMessage);
		}

		protected void ModfifyPkErrorXML(bool bData)
		{
			string sDArcXML = typeof(WindowAndDoorConfigurator).Assembly.Location;
			// PKError.config is looked for beside the assembly.
			sDArcXML = System.IO.Path.GetDirectoryName(sDArcXML) + "\\PKError.config";

			try
			{
				if (File.Exists(sDArcXML))
				{
					// Resetting the attributes clears read-only, so the Save below can overwrite
					// the file.
					File.SetAttributes(sDArcXML, FileAttributes.Normal);
					XmlDocument ErrorDoc = new XmlDocument();
					ErrorDoc.Load(sDArcXML);

					// Only the first child of the root element is changed.
					XmlNode ErrorNode = ErrorDoc.DocumentElement.ChildNodes[0];

					// Removing the attribute first keeps a single RunningOnServer attribute. Its
					// value is written as "True" or "False".
					ErrorNode.Attributes.RemoveNamedItem("RunningOnServer");

					XmlAttribute Running = ErrorDoc.CreateAttribute("RunningOnServer");
					Running.Value = bData.ToString();
					ErrorNode.Attributes.Append(Running);

					ErrorDoc.Save(sDArcXML);
				}
			}
			catch
			{
				//Nothing we can really do here, since we have a fatal error occuring within another fatal error.  Just eat it.
			}
		}


		protected int MessageCount(string sXML, PKConversionErrorLevels type)
		{
			XmlDocument MessageDoc = new XmlDocument();
			// LoadXml throws XmlException on malformed input. The count includes every child node
			// of the root element.
			MessageDoc.LoadXml(sXML);

			return MessageDoc.DocumentElement.ChildNodes.Count;
		}

		#endregion

		#region Quote Extensions
		public ArrayList GetPrimeContainers(string olom)
		{
			ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster LIM = new ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster();
			LIM.LoadSerialization(olom);
			return GetPrimeContainers(LIM);
		}
		public ArrayList GetPrimeContainers(string olomm, int DrawSection)
		{
			ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster LIM = new ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster();
			LIM.LoadSerialization(olomm);
			return GetPrimeContainers(LIM, DrawSection);
		}

		public bool ValidItemCode(string Code)
		{
			return false;
		}

		public virtual string GetLeadTime(string olom)
		{
			ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster LIM = new ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster();
			LIM.LoadSerialization(olom);
			return GetLeadTime(LIM);
		}

		public bool ApplyQuantityChange(ref string olom, float NewQuantity, ref string ErrorMessage)
		{
			ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster LIM = new ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster();
			LIM.LoadSerialization(olom);
			bool result = ApplyQuantityChange(ref LIM, NewQuantity, ref ErrorMessage);
			// The caller's string is replaced only on success, so a failed change leaves the
			// serialization exactly as it was passed in.
			if (result && LIM != null)
			{
				olom = LIM.GetSerialization();
			}
			return result;
		}
		public bool GetPKData(string olom, ref string Data)
		{
			ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster LIM = new ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster();
			LIM.LoadSerialization(olom);
			return GetPKData(LIM, ref Data);
		}
		public bool SetPKData(ref string olom, string Data)
		{
			ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster LIM = new ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster();
			LIM.LoadSerialization(olom);
			bool result = SetPKData(ref LIM, Data);
			if (result && LIM != null)
			{
				olom = LIM.GetSerialization();
			}
			return result;
		}

		/// <summary>
		/// Build support for generating the WindowGroup XML from an already existing LIM Item (For Copy / Paste)
		/// </summary>
		/// <param name="oLIMSerialization"></param>
		/// <returns></returns>
		public string GetWindowGroupReportingXML(string oLIMSerialization)
		{
			string sWindowGroupReportingXML = string.Empty;

			try
			{
				ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster oLIM = new ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster();

				// Unserialize the LIM
				oLIM.LoadSerialization(oLIMSerialization);

				// Convert it	
				AWindowGroup oWG = ConvertExistingLIMToWG(oLIM, false, TQWinAssessmentTypes.None, true);

				// now get the xml ....
				sWindowGroupReportingXML = oWG.CustomReportingXML();
			}
			catch 
			{
				// Any exception from loading, converting or building the reporting XML is
				// swallowed, and an empty string is returned.
				sWindowGroupReportingXML = string.Empty;
			}

			return sWindowGroupReportingXML;
		}

		#endregion

		#region Configurator Support

		/// <summary>
		/// Allows the configurator to set or retrieve the current window group
		/// </summary>
		public AWindowGroup Windowgroup
		{
			get
			{
				return windowgroup;
			}
			set
			{
				windowgroup = value;
			}
		}

		/// <summary>
		/// It is possible to create a configurator object without using the MultiBrandDataAccess
		/// code path, which means this CurrentDataAccess may not have the same RecProIDs as that
		/// contained in the Windowgroups or Options contained in the line item.  This property
		/// is for client applications wishing to manage this themselves using more elementary
		/// means of configuration.
		/// </summary>
		public IAppDataAccess CurrentDataAccess
		{
			get
			{
				return oDA;
			}
		}


		#endregion

		#region WindowStandardConfigure

		public bool NewWindowStandard(int WID, int? Series, int? ProductType, int? Shape, int? BaseProductType, int? ProductConfig, ref Guid StandardID, System.Collections.ArrayList oALAllowedGuids, Guid GroupID)
		{
			// Use Standard
			bool status = false;

            AWindowGroup wg = (AWindowGroup)GetWindowGroup();
			wg.Context = WindowGroupContexts.WebWindowSetStandardNew;
			ProductSelectionForm prd = new ProductSelectionForm(wg, false, this.ValidateSecurity("CreateCustomMulledUnit"), this.m_iToken, this.NumericDisplayParameters, this.m_ConfigAppObject, false, this.iconAppIcon, ParentWindowHandle);
			var ret = prd.ShowDialog();
			// A null or false result from the WPF dialog ends the call without saving, and false
			// is returned.
			if (ret.HasValue && ret.Value)
			{
				CommonQAManagement.Interrogator2Q.UpdateLegacyCommonStructures(wg, false, true);
				Form frm = (Form)CreateDec(null, wg, false, false, 0, false, false, false, iconAppIcon);

				// This is used to display the designer produced form. Required to get Labels to display their text.
				frm.ShowDialog();

				if (frm.DialogResult == System.Windows.Forms.DialogResult.OK)
				{
					// Grab our WS
					AWindowset ws = wg.WindowSets[0];
					AWindow firstWindow = ws.Windows[0];

					// Only the first window of the first window set is checked. Its WID must
					// always match. The other criteria count only when supplied, and a
					// ProductConfig of -1 accepts any configuration.
					bool isMatchingWindow = (firstWindow.WID == WID);

					// and if we have a series, check it too
					if (Series.HasValue)
					{
						isMatchingWindow &= (firstWindow.SeriesID == Series.Value);
					}

					// And ProductType
					if (ProductType.HasValue)
					{
						isMatchingWindow &= (firstWindow.ProductTypeID == ProductType.Value);
					}

					if (Shape.HasValue)
					{
						isMatchingWindow &= (firstWindow.ShapeID == Shape.Value);
					}

					if (BaseProductType.HasValue)
					{
						isMatchingWindow &= (firstWindow.BaseProductTypeID == BaseProductType.Value);
					}

					if (ProductConfig.HasValue)
					{
						isMatchingWindow &= (firstWindow.ProductConfigurationID == ProductConfig.Value || ProductConfig.Value == -1);
					}

					// On a mismatch nothing is saved and false is returned, even though the dialog
					// ended with OK.
					if (isMatchingWindow)
					{
						// filter please
						var filter = new clsWindowStandardSerializeFilter(firstWindow, oALAllowedGuids, (StandardGroupQuestions)oDA.GetStandardGroup(GroupID));
						filter.Filter();

						// get the serialzied window
						string sSerial = firstWindow.GetSerialization(true, false);
						// The hash is taken after filtering, so it covers the same answers as the
						// stored serialization.
						int HashCode = firstWindow.CalculateWindowStandardHashCode(GroupID);
						float fltWidth = firstWindow.Width;
						float fltHeight = firstWindow.Height;
						// The seed 100 is fixed, so Next(10000) returns the same number on every
						// call. Two standards made from the same window therefore get the same
						// name: WID 12 always gives "Display Name12 " followed by that one number.
						string Name = "Display Name" + firstWindow.WID.ToString() + " " + new Random(100).Next(10000);

						// and send it to the DB
						StandardID = oDA.AddWindowStandard(Guid.Empty, Name, fltHeight, fltWidth, sSerial, HashCode, firstWindow.WID, ws.WSID, GroupID);
						status = true;
					}
				}

				// close the form and finish up
				frm.Dispose();
			}

			return status;
		}



		public bool EditWindowStandard(int WID, int? Series, int? ProductType, int? Shape, int? BaseProductType, int? ProductConfig, Guid StandardID,System.Collections.ArrayList oALAllowedGuids, string Name, Guid GroupID)
		{
			// Use Standard
			bool status = false;

            AWindowGroup wg = (AWindowGroup)GetWindowGroup();
			wg.Context = WindowGroupContexts.WebWindowSetStandardEdit;
			// The window set is found through the WSID stored with the standard. If it cannot be
			// loaded, the user is told and false is returned without showing the editor.
			int WSID = oDA.GetStandardWSID(StandardID);
			var ws = (AWindowset)oDA.GetWindowSet(WSID);
			if (ws == null)
			{
				ZALDETIABox.Show(Strings.RequestedWindowsetCouldNotBeFound, Strings.MissingWindowset);
				return false;
			}

			// The set is added to the group and its windows are filled before Windows[0] is read
			// below.
			wg.WindowSets.Add(ws);
			ws.ApplyLayoutChangesWrap();
			ws.FillWindows();

			// find the standard attached to the first window
			Standard attachedStandard = null;
			// The attached standard stays null when the first window has no standards or none of
			// them carries StandardID.
			if (ws.Windows[0].StandardsCouldBeNull != null)
			{
				foreach (Standard candidate in ws.Windows[0].Standards)
				{
					if (candidate.ID == StandardID)
					{
						attachedStandard = candidate;
						break;
					}
				}
			}

			// Mull groups are calculated before the standard is applied; grilles are applied and
			// truncations loaded only after it.
			wg.CalcMullWindowGroups(false);
			string sStandard = oDA.GetWindowStandard(StandardID);
			new ApplyStandard().ApplyStandardToWindow(ws, ws.Windows[0], sStandard, oDA, false, true, GroupID, attachedStandard, AnsweredBy.QAAPI_RuleImportser);
			wg.GrilleEngine.ApplyGrilles();
			wg.LoadGrillesTruncations(false);

            CommonQAManagement.Interrogator2Q.UpdateLegacyCommonStructures(wg, false, true);
			Form frm = (Form)CreateDec(null, wg, false, false, 0, false, false, false, iconAppIcon);

			// This is used to display the designer produced form. Required to get Labels to display their text.
			frm.ShowDialog();

			if (frm.DialogResult == System.Windows.Forms.DialogResult.OK)
			{
				// Grab our window
				AWindow firstWindow = ws.Windows[0];

				bool isMatchingWindow = (firstWindow.WID == WID);

				if (Series.HasValue)
				{
					isMatchingWindow &= (firstWindow.SeriesID == Series.Value);
				}

				if (ProductType.HasValue)
				{
					isMatchingWindow &= (firstWindow.ProductTypeID == ProductType.Value);
				}

				if (Shape.HasValue)
				{
					isMatchingWindow &= (firstWindow.ShapeID == Shape.Value);
				}

				if (BaseProductType.HasValue)
				{
					isMatchingWindow &= (firstWindow.BaseProductTypeID == BaseProductType.Value);
				}

				if (ProductConfig.HasValue)
				{
					isMatchingWindow &= (firstWindow.ProductConfigurationID == ProductConfig.Value || ProductConfig.Value == -1);
				}

				if (isMatchingWindow)
				{
					// filter please
					var filter = new clsWindowStandardSerializeFilter(firstWindow, oALAllowedGuids, (StandardGroupQuestions)oDA.GetStandardGroup(GroupID));
					filter.Filter();
					string sSerial = firstWindow.GetSerialization(true, false);
					int HashCode = firstWindow.CalculateWindowStandardHashCode(GroupID);
					float fltWidth = firstWindow.Width;
					float fltHeight = firstWindow.Height;
					string fltName = Name;

					// and send it to the DB
					oDA.EditWindowStandard(StandardID, fltName, fltHeight, fltWidth, sSerial, HashCode, firstWindow.WID, ws.WSID, GroupID);
					status = true;

				}


			}

			// close the form and finish up
			frm.Dispose();

			return status;



		}

		#endregion





		#region WindowsetStandardConfigure


		public bool NewWindowsetStandardEDI(ref Guid ID, string EDIcode, string DBConnection, string Desc, string CustomerItemNumber)
		{

			// Use Standard
			bool status = false;

            AWindowGroup wg = (AWindowGroup)GetWindowGroup();
			wg.Context = WindowGroupContexts.WebWindowSetStandardNew;
			ProductSelectionForm prd = new ProductSelectionForm(wg, false, this.ValidateSecurity("CreateCustomMulledUnit"), this.m_iToken, this.NumericDisplayParameters, this.m_ConfigAppObject, false, this.iconAppIcon, ParentWindowHandle);
			var ret = prd.ShowDialog();
			if (ret.HasValue && ret.Value)
			{
				CommonQAManagement.Interrogator2Q.UpdateLegacyCommonStructures(wg, false, true);
				Form frm = (Form)CreateDec(null, wg, false, false, 0, false, false, false, iconAppIcon);

				// This is used to display the designer produced form. Required to get Labels to display their text.
				frm.ShowDialog();

				if (frm.DialogResult == System.Windows.Forms.DialogResult.OK)
				{
					// Grab our WS
					AWindowset ws = wg.WindowSets[0];

					// get the serialzied window
					string sSerial = wg.GetSerialization(true,true, wg.DataAccess.PKVersion);

					// The whole window group is serialized with the data access's PK version, not
					// only the window set. The ID returned replaces the one passed in.
					var result = oDA.AddEDIWindowset(ID, Desc, sSerial, ws.WSID, EDIcode, DBConnection, CustomerItemNumber, this.CurrentVersion);
					ID = result;
					status = true;
				}

				// close the form and finish up
				frm.Dispose();
			}


			return status;
		}

		public bool EditWindowsetStandardEDI(Guid ID, string EDIcode, string DBConnection, string Desc, int WSID, string Serialization,string CustomerItemNumber)
		{
			// Use Standard
			bool status = false;

            AWindowGroup wg = (AWindowGroup)GetWindowGroup();
			wg.Context = WindowGroupContexts.WebWindowSetStandardEdit;
			// The group is rebuilt from the serialization passed in.
			wg.LoadSerialization(Serialization, false);

			CommonQAManagement.Interrogator2Q.UpdateLegacyCommonStructures(wg, false, true);
			Form frm = (Form)CreateDec(null, wg, false, false, 0, false, false, false, iconAppIcon);

			// This is used to display the designer produced form. Required to get Labels to display their text.
			frm.ShowDialog();

			if (frm.DialogResult == System.Windows.Forms.DialogResult.OK)
			{
				// get the serialized group
				string sSerial = wg.GetSerialization(true, true, wg.DataAccess.PKVersion);

				// Grab our WS
				AWindowset ws = wg.WindowSets[0];

				// and send it to the DB
				oDA.AddEDIWindowset(ID, Desc, sSerial, ws.WSID, EDIcode, DBConnection, CustomerItemNumber, this.CurrentVersion);
				status = true;

			}

			// close the form and finish up
			frm.Dispose();

			return status;
		}


		public bool NewWindowsetStandard(int WSID, ref Guid StandardID, System.Collections.ArrayList oALAllowedGuids, Guid? GroupID)
		{
			// Use Standard
			bool status = false;
			ArrayList arral;

            AWindowGroup wg = (AWindowGroup)GetWindowGroup();
			wg.Context = WindowGroupContexts.WebWindowSetStandardNew;
			ProductSelectionForm prd = new ProductSelectionForm(wg, false, this.ValidateSecurity("CreateCustomMulledUnit"), this.m_iToken, this.NumericDisplayParameters, this.m_ConfigAppObject, false, this.iconAppIcon, ParentWindowHandle);
			var ret = prd.ShowDialog();
			if (ret.HasValue && ret.Value)
			{
				CommonQAManagement.Interrogator2Q.UpdateLegacyCommonStructures(wg, false, true);
				Form frm = (Form)CreateDec(null, wg, false, true, 0, false, false, false, iconAppIcon);

				// This is used to display the designer produced form. Required to get Labels to display their text.
				frm.ShowDialog();

				if (frm.DialogResult == System.Windows.Forms.DialogResult.OK)
				{
					// Grab our WS
					AWindowset ws = wg.WindowSets[0];
					// The standard is saved only when the set left by the dialog still has the
					// requested WSID.
					if (ws.WSID == WSID)
					{
						// With a group ID, only the hash, size and NumberWide are stored, with no
						// serialization. Without one, each window is first filtered against its
						// own standard's GUIDs and group, and then the whole set is serialized.
						if (GroupID.HasValue)
						{
							// get the serialzied window
							int HashCode = ws.CalculateWindowSetStandardHashCode(GroupID.Value, false);
							float fltWidth = ws.Width;
							float fltHeight = ws.Height;
							string Name = "Display Name" + ws.WSID.ToString() + " " + new Random(100).Next(10000).ToString();

							// and send it to the DB
							Guid newId = oDA.AddWindowSetStandard2(Guid.Empty, Name, fltHeight, fltWidth, HashCode, ws.WSID, ws.NumberWide, GroupID.Value);
							StandardID = newId;
							status = true;
						}
						else
						{
							foreach (AWindow ww in ws.Windows)
							{
								arral = oDA.GetWindowStandardGUIDS(ww.WID);

								// GroupID is reassigned for each window. If the lookup yields
								// null, GroupID.Value throws InvalidOperationException and nothing
								// is saved.
								GroupID = oDA.GetWindowStandardGroupID(ww.GetStandardID());
								var filter = new clsWindowStandardSerializeFilter(ww, arral, true, (StandardGroupQuestions)oDA.GetStandardGroup(GroupID.Value));
								filter.Filter();
							}


							// get the serialzied window
							string sSerial = ws.GetStandardSerialization();
							int HashCode = ws.CalculateWindowSetStandardHashCode(Guid.Empty, true);
							float fltWidth = ws.Width;
							float fltHeight = ws.Height;
							string Name = "Display Name" + ws.WSID.ToString() + " " + new Random(100).Next(10000).ToString();

							// and send it to the DB
							Guid newId = oDA.AddWindowSetStandard(System.Guid.Empty, Name, fltHeight, fltWidth, sSerial, HashCode, ws.WSID, ws.NumberWide);
							StandardID = newId;
							status = true;
						}
					}
				}

				// close the form and finish up
				frm.Dispose();
			}

			return status;
		}



		public bool EditWindowsetStandard(int WID, Guid StandardID, System.Collections.ArrayList oALAllowedGuids, string Name, Guid? GroupID)
		{
			// Use Standard
			bool status = false;
			ArrayList arral;

            AWindowGroup wg = (AWindowGroup)GetWindowGroup();
			wg.Context = WindowGroupContexts.WebWindowSetStandardEdit;
			// WID is used here as a window set ID, both for loading and for the check after the
			// dialog.
			int i = WID;
			var ws = (AWindowset)oDA.GetWindowSet(i);
			if (ws == null)
			{
				ZALDETIABox.Show(Strings.RequestedWindowsetCouldNotBeFound, Strings.MissingWindowset);
				return false;
			}

			wg.WindowSets.Add(ws);

			var applyStandard = new ApplyStandard();
			// A group ID selects the class-based standard; without one the stored serialized
			// standard is applied.
			if (GroupID.HasValue)
			{
				var sStandard = (Standard)oDA.GetWindowSetStandard2Class(StandardID);
				applyStandard.ApplyStandardToWindowSet(ws, oDA, sStandard, AnsweredBy.QAAPI_RuleImportser);
			}
			else
			{
				var sStandard = oDA.GetWindowSetStandard(StandardID);
				applyStandard.ApplyStandardToWindowSet(ws, sStandard, oDA, false, false, null);
			}

			CommonQAManagement.Interrogator2Q.UpdateLegacyCommonStructures(wg, false, true);
			Form frm = (Form)CreateDec(null, wg, false, !GroupID.HasValue, 0, false, false, false, iconAppIcon);

			// This is used to display the designer produced form. Required to get Labels to display their text.
			frm.ShowDialog();

			// WSID is no longer available to us.
			if (frm.DialogResult == System.Windows.Forms.DialogResult.OK && ws.WSID == WID)
			{

				if (GroupID.HasValue)
				{
					// get the serialzied window
					int HashCode = ws.CalculateWindowSetStandardHashCode(GroupID.Value, false);
					float fltWidth = ws.Width;
					float fltHeight = ws.Height;
					string fltName = Name;

					// and send it to the DB
					oDA.EditWindowSetStandard2(StandardID, fltName, fltHeight, fltWidth, HashCode, ws.WSID, ws.NumberWide, GroupID.Value);
					status = true;
				}
				else
				{
					foreach (AWindow ww in ws.Windows)
					{
						arral = oDA.GetWindowStandardGUIDS(ww.WID);

						GroupID = oDA.GetWindowStandardGroupID(ww.GetStandardID());
						var filter = new clsWindowStandardSerializeFilter(ww, arral, true, (StandardGroupQuestions)oDA.GetStandardGroup(GroupID.Value));
						filter.Filter();
					}

					// get the serialzied window
					string sSerial = ws.GetStandardSerialization();
					int HashCode = ws.CalculateWindowSetStandardHashCode(Guid.Empty, true);
					float fltWidth = ws.Width;
					float fltHeight = ws.Height;
					string fltName = Name;

					// and send it to the DB
					oDA.EditWindowSetStandard(StandardID, fltName, fltHeight, fltWidth, sSerial, HashCode, ws.WSID, ws.NumberWide);
					status = true;
				}

			}

			// close the form and finish up
			frm.Dispose();

			return status;


		}


		#endregion


		#region Private Utility Methods

		protected object GetWindowGroup()
		{
			return (AWindowGroup)oDA.GetWindowGroupStandardObject();
		}

		protected bool ValidateSecurity(string SecurityPermission)
		{
			bool Valid = false;
			// Without a user, every permission is denied.
			if (m_oUser != null)
			{
				Valid = m_oUser.ValidateSecurity(SecurityPermission);
			}

			return Valid;
		}

		/// <summary>
		/// listPrice and customerPrice are added onto the values passed in, while dealerPrice is
		/// overwritten. List 100 with modifiers 20 and -5 becomes 115, and discounts 10 and 5 then
		/// give a dealer price of 100. A customer price of 0 with a modifier of 12 becomes 12;
		/// customer price ignores discounts.
		/// </summary>
		public void CalculatePrice(ref float listPrice, ref float dealerPrice, ref float customerPrice, MIREVELCommon common)
		{
			foreach (ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible it in common.PricingModifiers)
			{
				// A value Convert.ToSingle cannot convert throws partway through, leaving the ref
				// arguments partly updated.
				listPrice = listPrice + Convert.ToSingle(it.Value);
			}

			float totalDiscount = 0;
			foreach (ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible it in common.Discounts)
			{
				totalDiscount = totalDiscount + Convert.ToSingle(it.Value);
			}

			dealerPrice = listPrice - totalDiscount;

			foreach (ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible it in common.CustomerPricingModifiers)
			{
				customerPrice = customerPrice + Convert.ToSingle(it.Value);
			}
		}

		/// <summary>
		/// Same arithmetic as the public overload, without a customer price.
		/// </summary>
		private void CalculatePrice(ref float listPrice, ref float dealerPrice, MIREVELCommon common)
		{
			foreach (ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible it in common.PricingModifiers)
			{
				listPrice = listPrice + Convert.ToSingle(it.Value);
			}

			float totalDiscount = 0;
			foreach (ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible it in common.Discounts)
			{
				totalDiscount = totalDiscount + Convert.ToSingle(it.Value);
			}

			dealerPrice = listPrice - totalDiscount;
		}

		private List<string> CopyToStringList(ArrayList list)
		{
			List<string> result = new List<string>();
			// Each element is cast to string. A non-string element throws InvalidCastException,
			// and null elements are copied.
			foreach (string s in list)
			{
				result.Add(s);
			}
			return result;
		}

		/// <summary>
		/// Support for displaying warranty information if it is available.
		/// </summary>
		/// <param name="LIM"></param>
		private void DisplayWarrantyInfo(ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster LIM)
		{
			// Warranty details are shown only for warranty child quotes with at least one line
			// item. No box appears when no line carries a warranty.
			if (this.m_oQuote == null || m_oQuote.ChildType != ZALDETIA.CommonLibrary.Quotation.ChildQuoteTypes.Warranty ||
				LIM == null || LIM.LineItems.Count == 0)
				return;

			string sMessage = string.Empty;
			foreach (ZALDETIA.CommonLibrary.Quotation.clsLineItem li in LIM.LineItems)
			{
				foreach (ZALDETIA.CommonLibrary.LineItemWarranty liw in li.Warranties)
				{
					sMessage = sMessage + Strings.Warranty + liw.Code + (liw.Payable ? Strings.Is : Strings.IsNot) + Strings.Payable + Environment.NewLine;
				}
			}

			if (!string.IsNullOrEmpty(sMessage))
				ZALDETIABox.Show(sMessage, Strings.WarrantyInformation);
		}


		/// <summary>
		/// Supports viewing the Stained Glass BOM from the client side launcher
		/// </summary>
		/// <param name="SG"></param>
		/// <param name="WindowID"></param>
		private void DisplaySGBOM(StainedGlass SG, Guid WindowID)
		{
			// Nothing is swapped or shown when there is no window group or SG is null.
			StainedGlass oldSG = null;

			// we'll need to intercept the SG so we can unwrap the 'globals' to use
			// the customizations from the client
			if (this.windowgroup != null && SG != null)
			{
				// first, toggle the current instance of SG to the tweak it
				foreach (AWindowset set in this.windowgroup.WindowSets)
				{
					foreach (AWindow win in set.Windows)
					{
						// The break leaves only the inner loop, so a matching window in every
						// window set is swapped. oldSG ends up as the last object replaced, and
						// every match is restored to it.
						if (win.ID == WindowID)
						{
							oldSG = (StainedGlass)win.StainedGlassObj;
							win.StainedGlassObj = SG;
							break;
						}
					}
				}

				// The redraw comes after the swap and before the BOM view.
				this.windowgroup.DrawMe();

				// display ...
				this.ViewBomMultiNew();

				// restore
				foreach (AWindowset set in this.windowgroup.WindowSets)
				{
					foreach (AWindow win in set.Windows)
					{
						if (win.ID == WindowID)
						{
							win.StainedGlassObj = oldSG;
							break;
						}
					}
				}
			}
		}

        #endregion
    }
}
