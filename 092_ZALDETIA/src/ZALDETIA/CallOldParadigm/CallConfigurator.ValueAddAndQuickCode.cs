using System;
using System.Collections.Generic;
using System.Windows.Forms;

using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.CentralizedProductFiltering;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.IDataAccess;
using WeltaRia;
using ZALDETIA.LocalDataAccess;
using WeltaRia.WebCommon;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.Preferences;

namespace ZALDETIA.CallOldParadigm
{
	public partial class CallConfigurator
	{
		/// <summary>
		/// The powerhouse behind the class... this one allows for all the switching of configurators.
		/// </summary>
		/// <param name="oIM">Information to pass to the Configurator or from the Configurator.</param>
		/// <param name="SwitchCount">Shouldn't ever be non-zero in outside calls... used to make sure we never have a runaway loop between configurators.</param>
		/// <param name="ForEdit">Are we editing the info or starting fresh (QuickCode)?</param>
		/// <param name="QuickCode">The QuickCode that if we are starting fresh, which is the config to use.</param>
		/// <returns>True if user completed, false if canceled</returns>
		private bool DoSwitchConfigurators(ref clsLineItemMaster oIM, int SwitchCount, bool ForEdit, string QuickCode, Guid gClientID, bool SpecialOrder)
		{
			// SwitchCount grows on each retry, so with the recursion below a call may switch
			// configurators at most twice before this throws (0, 1, 2 are allowed; 3 is refused).
			if (SwitchCount > 2)
			{
				throw new NotSupportedException("Unable to switch configurators more than twice.");
			}

			Cursor.Current = Cursors.WaitCursor;
			bool Ret_val = false;

			// A line item master without a configurator ID takes it from the configurator type of
			// its first line item, so LineItems must hold at least one clsLineItem here.
			if (Guid.Empty.Equals(oIM.ConfiguratorID))
			{
				oIM.ConfiguratorID = (oLDA ?? oDA).GetConfiguratorID(((clsLineItem)oIM.LineItems[0]).ConfiguratorType);
			}
			
			// The local data access is used when present, otherwise the shared one; the newest
			// version for this configurator ID picks which configurator is loaded.
			ConfiguratorStruct PCS = ObtainConfiguratorStruct((oLDA ?? oDA).GetNewestVersion(oIM.ConfiguratorID), m_bUseLatestPK, oIM.ConfiguratorClass); //'This is the current Active configurator Type for this Category

            IConfiguratorNoDomain oParadigmNoDomain;
            IConfigurator oParadigm;
            AppDomain oConfiguratorDomain;
			// Exactly one of oParadigm and oParadigmNoDomain is expected to be usable; every
			// branch below tests oParadigm first and falls back to the no-domain instance.
			RetrieveConfigurator(PCS, out oParadigmNoDomain, out oParadigm, out oConfiguratorDomain);

			ConfiguratorLineItemMasterParams PoPort = new ConfiguratorLineItemMasterParams();

			bool RequiresOldPK = false;
			bool RequiresNewPK = false;

			
			string configuratorErrorMessage = string.Empty;

			try
			{
				if (oParadigm != null)
				{
					SetupConfigurator(oParadigm, PCS, gClientID, SpecialOrder, ForEdit, ForEdit, !(ForEdit), oIM.UnitConfigLastModified, oIM.BrandID,
                        oIM.IsDealerQuoteLine, (oConfiguratorDomain != null), null, oIM);
				}
				else
				{
					SetupConfigurator(oParadigmNoDomain, PCS, gClientID, SpecialOrder, ForEdit, ForEdit, !(ForEdit), oIM.UnitConfigLastModified, oIM.BrandID,
                        oIM.IsDealerQuoteLine, false, null, oIM);
				}

				// An edit passes the existing master; a fresh start passes the quick code instead,
				// with no master to edit.
				if (ForEdit)

					SetLineItemMasterParams(PoPort,oIM,false);
				else
					SetLineItemMasterParams(PoPort,null ,oIM, QuickCode, string.Empty, false);


				Cursor.Current = Cursors.Default;

				ConfiguratorReturnCode returnCode;

				if (oParadigm != null)
				{
					// The domain-hosted configurator takes the parameters as a serialized string
					// and hands them back the same way, so the result must be loaded back into
					// PoPort before it is read.
					string sParams = PoPort.GetSerialization();

					if(ForEdit)
						Ret_val = oParadigm.EditLineItemMaster(ref sParams);
					else
						Ret_val = oParadigm.NewLineItemMasterFromQuickCode(ref sParams);

					PoPort.LoadSerialization(sParams);
								
					oIM = PoPort.LineItemMaster;
                    configuratorErrorMessage = oParadigm.ReturnCodeSupplement;
                    returnCode = oParadigm.ReturnCode;
				}
				else
				{

					if(ForEdit)
						Ret_val = oParadigmNoDomain.EditLineItemMaster(PoPort);
					else
						Ret_val = oParadigmNoDomain.NewLineItemMasterFromQuickCode(PoPort);
			
				// The no-domain configurator fills PoPort directly, so no serialization round trip
				// is needed here.
				oIM = PoPort.LineItemMaster;
                    configuratorErrorMessage = oParadigmNoDomain.ReturnCodeSupplement;
                    returnCode = oParadigmNoDomain.ReturnCode;
				}

				// A retry is only considered when the configurator handed back a master; a failed
				// call with a null master ends as a plain failure.
				if (oIM != null)
				{
					// ConfigurationNotFound asks for an older configurator and
					// ConfigurationVersionWrong for a newer one; both only count when the call
					// itself failed.
					RequiresOldPK = (!(Ret_val) && (returnCode == ConfiguratorReturnCode.ConfigurationNotFound));
					RequiresNewPK = (!(Ret_val) && (returnCode == ConfiguratorReturnCode.ConfigurationVersionWrong));
				}

			}
			finally
			{
				// Runs even when the configurator throws, so an app domain created for it is
				// always passed to cleanup.
				CleanupIfNeeded(oParadigmNoDomain, oParadigm, oConfiguratorDomain);
			}

			if (RequiresOldPK | RequiresNewPK)
			{
				// The retry opens as an edit only when a newer version is needed, and takes the
				// configurator's error text as its quick code. The counter goes up for an older
				// version or any edit; a fresh start switching to a newer version restarts at 1.
				// Example: SwitchCount 0 gives 1, then 2, and a third switch reaches 3 and throws.
				Ret_val = DoSwitchConfigurators(ref oIM, RequiresOldPK | ForEdit ? SwitchCount + 1 : 1, RequiresNewPK, configuratorErrorMessage, gClientID, SpecialOrder);
			}
			else
			{
				// A cancelled or failed call that still returned a master has its line items
				// refreshed and, when the quote has managed accessories, those applied again.
				if (!Ret_val && oIM != null)
				{
                    UpdateLIs(oIM, gClientID, false);

                    if (m_oQuote != null && m_oQuote.ManagedAccessories.Count > 0)
                    {
                        ZALDETIA.CommonLibrary.Quotation.ManagedAccessoryHelpers.SetMangedAccessories(oIM, m_oQuote.ManagedAccessories, m_oQuote);
                    }

				}
			}
			
			// Non-short-circuit &, so both sides are evaluated; the timestamp is only stamped on
			// success with a master present.
			if (oIM != null & Ret_val)
			{
				oIM.LastPKModification = GetCurrentTime();
			}

			return Ret_val;
		}
		

		/// <summary>
		/// This call shouldn't be done from outside 
		/// </summary>
		public bool AddValueAdd(ref clsLineItemMaster limSelected, ref clsLineItem liSelected, Guid gClientID, Guid QuoteID, bool SpecialOrder, bool AllowMultiSelect)
		{
			DisplayRemoteWarning();

			Cursor.Current = Cursors.WaitCursor;

			bool Ret_val = false;

			// remove service lines to be restored after adding the value added line
			List<clsLineItem> serviceLinesRemovedFromLIM = limSelected.RemoveServiceLines();
			var configuratorStruct = ObtainConfiguratorStruct(oCS, m_bUseLatestPK, limSelected.ConfiguratorClass);
			AppDomain configuratorDomain = null;

			// This path always needs the domain-hosted IConfigurator, because AllowMultiSelect and
			// the value-add parent serial are set on it.
			IConfigurator oValueAdded = RetrieveConfigurator(configuratorStruct, ref configuratorDomain);
			oValueAdded.AllowMultiSelect = AllowMultiSelect;

			// Configurators that do not implement IValueAdd throw on the cast; that is swallowed
			// and the call goes on without a parent serial.
			try
			{
				((IValueAdd)oValueAdded).ParentLineItemSerial = liSelected.GetSerialization();
			}
			catch
			{}

			SetupConfigurator(oValueAdded, configuratorStruct, gClientID, SpecialOrder, false, false, false, limSelected.UnitConfigLastModified, limSelected.BrandID, limSelected.IsDealerQuoteLine, configuratorDomain != null, null, limSelected);

			Cursor.Current = Cursors.Default;

			// if the call to the list/configurator is an add and one of the contents of the lis is an existing pre-finish
			// then we will be calling the edit even if it was an add because we are modifying an existing line that points to the parent
			// if the prefinish does not exist, then a new line will be inserted
			bool Prefinished = false;
			// Any single prefinishing child is enough to switch the call from a new line to an
			// edit of the existing master.
			foreach(clsLineItem oLineItem in liSelected.LineItems)
			{
				if(oLineItem.ConfiguratorType == ConfiguratorTypes.PrefinishingConfiguration)
				{
					Prefinished = true;
				}
			}

			ConfiguratorLineItemMasterParams PoPort = new ConfiguratorLineItemMasterParams();
			string sParams;

			if (Prefinished)
			{
				SetLineItemMasterParams(PoPort, limSelected, false);
				sParams = PoPort.GetSerialization();
				Ret_val = oValueAdded.EditLineItemMaster(ref sParams);
				}
			else
			{
				// An add starts from an empty master list and an empty master, so the configurator
				// can return several new masters.
				SetLineItemMasterParams(PoPort, new LineItemMasterList(), new clsLineItemMaster(), false);
				sParams = PoPort.GetSerialization();
				Ret_val = oValueAdded.NewLineItemMasterMulti(ref sParams);
			}

			PoPort.LoadSerialization(sParams);

			bool PreFinishFound = false;

			if (Ret_val)
				{
               

				int i=0;
				// Index loop so items can be removed while walking: after RemoveAt the same index
				// is checked again, otherwise it moves on.
				while(i<liSelected.LineItems.Count)
				{

					if (((clsLineItem)liSelected.LineItems[i]).ConfiguratorType == ConfiguratorTypes.PrefinishingConfiguration)
					{
						liSelected.LineItems.RemoveAt(i);
					}
					else
					{
						i++;
					}
				}

				// Every line item from every returned master is attached under the selected line,
				// replacing the prefinishing children removed above.
				foreach(clsLineItemMaster m in PoPort.LineItemMasterList)
				{
					foreach(clsLineItem l in m.LineItems)
					{
						liSelected.LineItems.Add(l);
						if(l.PreFinished == true)
						{
							PreFinishFound = true;
						}
					}

				}

				//if the Value Added Item is also a pre-finish set the pre-finish variable to true

				if((liSelected.CatalogItemType == "Pre-Finishing"))
				{
					PreFinishFound = true;
				}
			}

			// State is read back from the configurator before Cleanup releases it and its app
			// domain.
			UpdateStateAfterConfigurator(oValueAdded, false);
			Cleanup(oValueAdded, configuratorDomain);
			// PreFinished is only rewritten on success, so a cancel leaves the previous flag as it
			// was.
			if (Ret_val)
			{
				liSelected.PreFinished = PreFinishFound;
			}

			// restore service lines
			limSelected.RestoreServiceLines(serviceLinesRemovedFromLIM);
			
			return Ret_val;

		}

		public bool AddValueAdd(ref clsLineItemMaster limSelected, ref clsLineItem liSelected, Guid gClientID, Guid QuoteID, bool SpecialOrder)
		{
			// Entourage lines never take value-added items; this overload always allows
			// multi-select for everything else.
			if (liSelected.ConfiguratorType == ConfiguratorTypes.Entourage)
			{
				return false;
			}
			return AddValueAdd(ref limSelected, ref liSelected, gClientID, QuoteID, SpecialOrder, true);
		}

		public IConfiguratorNoDomain CreateCustomUseConfiguratorNoDomain(Guid clientID, int brandID, string overridePath, CentralizedProductFilterRuleSets overrideCPFRs)
		{
			// A null override path is treated as an empty one.
			if (overridePath == null)
			{
				overridePath = string.Empty;
			}

            OverrideCPFRs = overrideCPFRs;

			ConfiguratorStruct currentConfigurator = ObtainConfiguratorStruct(oCS, m_bUseLatestPK, new ConfiguratorClasses()); //'This is the current Active configurator Type for this Category
			// Only configurators with incremental PK can run without their own app domain; a type
			// of 0 is refused with an exception.
			if (currentConfigurator.IncrementalPKType == 0)
				{
				throw new ApplicationException("Cannot CreateCustomUseConfiguratorNoDomain for PK version " + currentConfigurator.PKVersion + " since that version predates incremental PK and thus requires a separate app domain.");
				}

            IConfiguratorNoDomain configurator = RetrieveConfigurator(currentConfigurator);

			SetupConfigurator(configurator, currentConfigurator, clientID, false, false, false, false, DateTime.MinValue, brandID,
                false, false, null, null);

            // The caller owns the returned configurator and must hand it back through
            // ReleaseCustomUseConfigurator.
            return configurator;
		}

        public void ReleaseCustomUseConfigurator(IConfiguratorNoDomain configurator)
		{
			Cleanup(configurator);
		}

		/// <summary>
		/// Instead of passing all the individual variables into the configurator we are passing simple class called CallConfiguratorNewParams which has all these variables as params
		/// All these variables are also returned in the same class object. 
		/// The Purpose is to obtain all instances of circullar calls to NewLineItemMasterFromQuickCode and replace it with calls CallParameter.NewLineItemMasterFromQuickCode
		///	so any intercepting of the call can be done uniformly across the business layer
		/// </summary>
		public bool NewLineItemMasterFromQuickCode(CallConfiguratorNewParams Params)
		{
			clsLineItemMaster oIM =  Params.LineItemMaster;
			bool SpecialOrder =  Params.SpecialOrder;
			string QuickCode =  Params.QuickCode;
			string ErrorMessage =  Params.ErrorMessage;
			bool isDealerQuoteLine =  Params.IsDealerQuoteLine;

			DisplayRemoteWarning();

			Cursor.Current = Cursors.WaitCursor;

			bool Ret_val = false;
 
			ConfiguratorStruct PCS = ObtainConfiguratorStruct(oCS, m_bUseLatestPK, oIM.ConfiguratorClass); //'This is the current Active configurator Type for this Category

			ConfiguratorLineItemMasterParams PoPort = new ConfiguratorLineItemMasterParams();

            IConfiguratorNoDomain oParadigmNoDomain;
            IConfigurator oParadigm;
            AppDomain oConfiguratorDomain;
			RetrieveConfigurator(PCS, out oParadigmNoDomain, out oParadigm, out oConfiguratorDomain);

			// Set before either branch, so both the serialized and the direct call carry the
			// purchase-view flag.
			PoPort.ConfiguratorCalledFromPurchaseView = Params.ConfiguratorCalledFromPurchaseView;
			try
			{
				if (oParadigm != null)
				{
					SetupConfigurator(oParadigm, PCS, GetQuoteClientID(), SpecialOrder, false, false, true, oIM.UnitConfigLastModified, oIM.BrandID, 
                        isDealerQuoteLine, (oConfiguratorDomain != null), null, oIM);
					oParadigm.ParentConfiguratorType = Params.ParentConfiguratorType;

					// The domain-hosted configurator takes preferences as XML; a null
					// configuration leaves its preferences unset.
					if(Params.PreferenceConfiguration != null)
						oParadigm.PreferenceGroupsConfigurationXML = Params.PreferenceConfiguration.GetSerialization();

					Params.SyncToLineItemMasterParams(PoPort);
					PoPort.ErrorMessage=ErrorMessage;
					string sParams = PoPort.GetSerialization();
					Cursor.Current = Cursors.Default;
					Ret_val = oParadigm.NewLineItemMasterFromQuickCode(ref sParams);
					PoPort.LoadSerialization(sParams);
								
					oIM = PoPort.LineItemMaster;
					Params.SyncFromLineItemMasterParams(PoPort);
					ErrorMessage=PoPort.ErrorMessage;
				}
				else
				{
					// Updated preferences reach only the no-domain path; the domain-hosted path
					// does not copy them onto PoPort.
					PoPort.UpdatedPreferences = Params.UpdatedPreferences;
					SetupConfigurator(oParadigmNoDomain, PCS, GetQuoteClientID(), SpecialOrder, false, false, true, oIM.UnitConfigLastModified, oIM.BrandID,
                        isDealerQuoteLine, false, null, oIM);
					oParadigmNoDomain.ParentConfiguratorType = Params.ParentConfiguratorType;
					oParadigmNoDomain.PreferenceGroupsConfiguration = Params.PreferenceConfiguration;
					Params.SyncToLineItemMasterParams(PoPort);
					PoPort.ErrorMessage=ErrorMessage;
					Cursor.Current = Cursors.Default;
					Ret_val = oParadigmNoDomain.NewLineItemMasterFromQuickCode(PoPort);
					oIM = PoPort.LineItemMaster;
					Params.SyncFromLineItemMasterParams(PoPort);
					ErrorMessage=PoPort.ErrorMessage;
				}

				// Called inside try so that state is read before the finally block releases the
				// configurator.
				UpdateStateAfterConfigurator(oParadigmNoDomain, oParadigm, false);

			}
			finally
			{
				CleanupIfNeeded(oParadigmNoDomain, oParadigm, oConfiguratorDomain);
			}

			if (oIM != null & Ret_val)
			{
				oIM.LastPKModification = GetCurrentTime();
			}

			// Runs whether the user completed or cancelled, so the line items are refreshed on
			// both outcomes.
			UpdateLIs(oIM, GetQuoteClientID(), false);

			if(m_oQuote!=null && m_oQuote.ManagedAccessories.Count > 0) {
				ZALDETIA.CommonLibrary.Quotation.ManagedAccessoryHelpers.SetMangedAccessories(oIM,m_oQuote.ManagedAccessories,m_oQuote);
            }

			// Results go back through Params, which is how callers receive the new master and any
			// error text.
			Params.LineItemMaster=oIM;
			Params.ErrorMessage= ErrorMessage;
			return Ret_val;
		}		

		/// <summary>
		/// Instead of passing all the individual variables into the configurator we are passing simple class called CallConfiguratorNewParams which has all these variables as params
		/// All these variables are also returned in the same class object. 
		/// The Purpose is to obtain all instances of circullar calls to NewLineItemMasterFromWindowSetID and replace it with calls CallParameter.NewLineItemMasterFromWindowSetID
		///	so any intercepting of the call can be done uniformly across the business layer
		/// </summary>
		public bool NewLineItemMasterFromWindowSetID(CallConfiguratorNewParams Params)
		{
			clsLineItemMaster oIM =  Params.LineItemMaster;
			bool SpecialOrder =  Params.SpecialOrder;
			string ErrorMessage =  Params.ErrorMessage;
			bool isDealerQuoteLine =  Params.IsDealerQuoteLine;

			DisplayRemoteWarning();

			Cursor.Current = Cursors.WaitCursor;

			bool Ret_val = false;
 
			ConfiguratorStruct PCS = ObtainConfiguratorStruct(oCS, m_bUseLatestPK, oIM.ConfiguratorClass); //'This is the current Active configurator Type for this Category

			ConfiguratorLineItemMasterParams PoPort = new ConfiguratorLineItemMasterParams();

            IConfiguratorNoDomain oParadigmNoDomain;
            IConfigurator oParadigm;
            AppDomain oConfiguratorDomain;
			RetrieveConfigurator(PCS, out oParadigmNoDomain, out oParadigm, out oConfiguratorDomain);

			// Same flow as the quick code path, but the configurator starts from a window set in
			// place of a quick code.
			PoPort.ConfiguratorCalledFromPurchaseView = Params.ConfiguratorCalledFromPurchaseView;
			try
			{
				if (oParadigm != null)
				{
					SetupConfigurator(oParadigm, PCS, GetQuoteClientID(), SpecialOrder, false, false, true, oIM.UnitConfigLastModified, oIM.BrandID,
                        isDealerQuoteLine, (oConfiguratorDomain != null), null, oIM);
					oParadigm.ParentConfiguratorType = Params.ParentConfiguratorType;

					if(Params.PreferenceConfiguration != null)
						oParadigm.PreferenceGroupsConfigurationXML = Params.PreferenceConfiguration.GetSerialization();


					Params.SyncToLineItemMasterParams(PoPort);
					PoPort.ErrorMessage=ErrorMessage;
					string sParams = PoPort.GetSerialization();
					Cursor.Current = Cursors.Default;
					Ret_val = oParadigm.NewLineItemMasterFromWindowSetID(ref sParams);
					PoPort.LoadSerialization(sParams);
								
					oIM = PoPort.LineItemMaster;
					Params.SyncFromLineItemMasterParams(PoPort);
					ErrorMessage=PoPort.ErrorMessage;
				}
				else
				{
					PoPort.UpdatedPreferences = Params.UpdatedPreferences;
					SetupConfigurator(oParadigmNoDomain, PCS, GetQuoteClientID(), SpecialOrder, false, false, true, oIM.UnitConfigLastModified, oIM.BrandID,
                        isDealerQuoteLine, false, null, oIM);
					oParadigmNoDomain.ParentConfiguratorType = Params.ParentConfiguratorType;
					oParadigmNoDomain.PreferenceGroupsConfiguration = Params.PreferenceConfiguration;
					Params.SyncToLineItemMasterParams(PoPort);
					PoPort.ErrorMessage=ErrorMessage;
					Cursor.Current = Cursors.Default;
					Ret_val = oParadigmNoDomain.NewLineItemMasterFromWindowSetID(PoPort);          
					oIM = PoPort.LineItemMaster;
					Params.SyncFromLineItemMasterParams(PoPort);
					ErrorMessage=PoPort.ErrorMessage;
				}

				UpdateStateAfterConfigurator(oParadigmNoDomain, oParadigm, false);


			}
			finally
			{
				CleanupIfNeeded(oParadigmNoDomain, oParadigm, oConfiguratorDomain);
			}

			if (oIM != null & Ret_val)
			{
				oIM.LastPKModification = GetCurrentTime();
			}

			// Runs on both outcomes, as in NewLineItemMasterFromQuickCode.
			UpdateLIs(oIM, GetQuoteClientID(), false);

			if(m_oQuote!=null && m_oQuote.ManagedAccessories.Count > 0) {
				ZALDETIA.CommonLibrary.Quotation.ManagedAccessoryHelpers.SetMangedAccessories(oIM,m_oQuote.ManagedAccessories,m_oQuote);
            }

			Params.LineItemMaster=oIM;
			Params.ErrorMessage= ErrorMessage;
			return Ret_val;
		}		

		/// <summary>
		/// To Save off the XML to be passed to the Vendor
		/// </summary>
		/// <param name="BomXML">XML that was set on MasterLine</param>
        /// <param name="LineItemID">Guid that identifies that line item</param>
		/// <returns>True if it modified a BOM, False if no BIL was changed</returns>
		public bool ModifyBOM(ref string BomXML, Guid LineItemID, int iBrandID)
		{
			Cursor.Current = Cursors.WaitCursor;
			bool Ret_val = false;
 
			ConfiguratorStruct PCS = ObtainConfiguratorStruct(oCS, m_bUseLatestPK, new ConfiguratorClasses()); //'This is the current Active configurator Type for this Category

            IConfiguratorNoDomain oParadigmNoDomain;
            IConfigurator oParadigm;
            AppDomain oConfiguratorDomain;
			RetrieveConfigurator(PCS, out oParadigmNoDomain, out oParadigm, out oConfiguratorDomain);

			try
			{
				if (oParadigm != null)
				{
					// BOM editing is tied to no client or quote line, hence the empty client ID
					// and the null master.
					SetupConfigurator(oParadigm, PCS, Guid.Empty, false, false, false, false, DateTime.MinValue, iBrandID, false, (oConfiguratorDomain != null), null, null);
					Cursor.Current = Cursors.Default;
					Ret_val = oParadigm.ModifyBom(ref BomXML, LineItemID);
				}
				else
				{
					SetupConfigurator(oParadigmNoDomain, PCS, Guid.Empty, false, false, false, false, DateTime.MinValue, iBrandID, false, false, null, null);
					Cursor.Current = Cursors.Default;
					Ret_val = oParadigmNoDomain.ModifyBom(ref BomXML, LineItemID);

				}
				UpdateStateAfterConfigurator(oParadigmNoDomain, oParadigm, false);

			}
			finally
			{
				CleanupIfNeeded(oParadigmNoDomain, oParadigm, oConfiguratorDomain);
			}

			return Ret_val;
		}

		/// <summary>
		/// Returns null only if the configurator call throws before assigning; whatever the
		/// configurator returns is cast to string[].
		/// </summary>
		public string[] GetBomItemNames(int brandID, ConfiguratorBomItemTypes itemType)
		{
			string[] Response_array=null;

            IConfiguratorNoDomain oParadigmNoDomain;
            IConfigurator oParadigm;
            AppDomain oConfiguratorDomain;
			RetrieveConfigurator(oCS, out oParadigmNoDomain, out oParadigm, out oConfiguratorDomain);

			try
			{
				if (oParadigm != null)
				{
					SetupConfigurator(oParadigm, oCS, Guid.Empty, false, false, false, false, DateTime.MinValue, brandID, false, (oConfiguratorDomain != null), null, null);

					Response_array=(string[])oParadigm.GetBomItemNames(itemType);
				}
				else
				{
					SetupConfigurator(oParadigmNoDomain, oCS, Guid.Empty, false, false, false, false, DateTime.MinValue, brandID, false, false, null, null);

					Response_array=(string[])oParadigmNoDomain.GetBomItemNames(itemType);
				}
			}
			finally
			{
				CleanupIfNeeded(oParadigmNoDomain, oParadigm, oConfiguratorDomain);
			}

			return Response_array;
		}


		/// <summary>
		/// Obtains the PK list.
		/// </summary>
		/// <param name="oIM">Information to pass to the configurator/where to obtain list.</param>
		/// <param name="namevalues">What information to return (namevalue pairs).</param>
		/// <returns>The returned name/value pairs, or null if the line data is not valid.</returns>
		public NameGuidValueList GetPKData(clsLineItemMaster oIM, NameGuidValueList namevalues)
		{
			Cursor.Current = Cursors.WaitCursor;
			// Serialized before the data check, so namevalues must not be null even when oIM turns
			// out not to be valid.
			string sParams = namevalues.GetSerialization();
			NameGuidValueList result = null;

			// Invalid line data skips the configurator entirely and the method returns null.
			if (ValidData(oIM))
			{
				// The version stored on the line picks the configurator, not the newest one, so
				// data matches how the line was built.
				ConfiguratorStruct PCS = ObtainConfiguratorStruct((oLDA ?? oDA).GetVersionInfo(oIM.ConfiguratorVersion), m_bUseLatestPK, oIM.ConfiguratorClass);
			
                IConfiguratorNoDomain oParadigmNoDomain;
                IConfigurator oParadigm;
                AppDomain oConfiguratorDomain;
				RetrieveConfigurator(PCS, out oParadigmNoDomain, out oParadigm, out oConfiguratorDomain);

				// Service lines are restored after the finally block, so an exception from the
				// configurator leaves them removed.
				List<clsLineItem> RemovedServiceLines = oIM.RemoveServiceLines();
				try
				{
					if (oParadigm != null)
					{
						SetupConfigurator(oParadigm, PCS, GetQuoteClientID(), false, true, true, false, oIM.UnitConfigLastModified, oIM.BrandID, 
                            oIM.IsDealerQuoteLine, (oConfiguratorDomain != null), null, oIM);
						string xml = oIM.GetSerialization();
						oParadigm.GetPKData(xml, ref sParams);
						result = new NameGuidValueList();
						result.LoadSerialization(sParams);
					}
					else
					{
						SetupConfigurator(oParadigmNoDomain, PCS, GetQuoteClientID(), false, true, true, false, oIM.UnitConfigLastModified, oIM.BrandID,
                            oIM.IsDealerQuoteLine, false, null, oIM);
						oParadigmNoDomain.GetPKData(oIM, ref sParams);
						result = new NameGuidValueList();
						result.LoadSerialization(sParams);
					}

					UpdateStateAfterConfigurator(oParadigmNoDomain, oParadigm, false);
				}
				finally
				{
					CleanupIfNeeded(oParadigmNoDomain, oParadigm, oConfiguratorDomain);
				}
				oIM.RestoreServiceLines(RemovedServiceLines);
			}
			Cursor.Current = Cursors.Default;
			return result;
		}

		/// <summary>
		/// This is the routine to call to get a line item cost
		/// </summary>
		/// <param name="oLIM">Information to pass to the Configurator or from the Configurator.</param>
		/// <param name="orderDate">Order Date used to generate costs</param>
		/// <returns>Always true.</returns>
		public bool GenerateCosting(clsLineItemMaster oLIM, DateTime orderDate)
		{
			Cursor.Current = Cursors.WaitCursor;

			clsLineItemMaster oLIM2 = null;

			if (ValidData(oLIM))
			{
				var Ret_val = false;
				List<clsLineItem> RemovedServiceLines = oLIM.RemoveServiceLines();

				ConfiguratorStruct PCS = ObtainConfiguratorStruct((oLDA ?? oDA).GetVersionInfo(oLIM.ConfiguratorVersion), m_bUseLatestPK, oLIM.ConfiguratorClass);   

				// Only IntelliQuote and BOM configurators regenerate the bill of material; PDF and
				// IntelliSpec reuse the line as it is, and any other type yields no costs.
				if(PCS.ConfiguratorType == (int)ConfiguratorTypes.IntelliQuote || PCS.ConfiguratorType == (int)ConfiguratorTypes.BOM)
				{
					AppDomain AD = null;

					IConfigurator oParadigm = RetrieveConfigurator(PCS, ref AD);
					SetupConfigurator(oParadigm, PCS, GetQuoteClientID(), false, true, true, false, oLIM.UnitConfigLastModified, oLIM.BrandID, oLIM.IsDealerQuoteLine, 
                        AD != null, null, oLIM);
					
					string Params = oLIM.GetSerialization();
					Ret_val = oParadigm.GenerateBOM(ref Params);

					if(Ret_val)
					{
						oLIM2 = new clsLineItemMaster();
						oLIM2.LoadSerialization(Params);
					}

					UpdateStateAfterConfigurator(oParadigm, false);
					Cleanup(oParadigm, AD);
				}

				else if(PCS.ConfiguratorType == (int)ConfiguratorTypes.PDF || PCS.ConfiguratorType == (int)ConfiguratorTypes.IntelliSpec)
				{
					// Copied through serialization so that costing reads a separate master and
					// cannot change oLIM.
					oLIM2 = new clsLineItemMaster();
					oLIM2.LoadSerialization(oLIM.GetSerialization());
					Ret_val = true;
				}

				if(Ret_val) {

					var costGeneratorInformation = new ZALDETIA.CommonLibrary.Inventory.MultiLevelBOMFlatListByLine();
					// GenerateCostInformation returns cost information based on gross qty, not net qty.
					ZALDETIA.CommonLibrary.Inventory.MultiLevelBOMFlatList.GenerateCostInformation(oLIM2, m_oAppConfig.SQLServerConnectionString, orderDate, costGeneratorInformation);
					foreach(var bomInfoByLine in costGeneratorInformation.BOMInfoByLine) {
						// Costs are written back onto the original master, keyed by line, not onto
						// the working copy.
						SetLineItemPartCost(oLIM, bomInfoByLine.Key, (bomInfoByLine.Value));
					}

				}
				oLIM.RestoreServiceLines(RemovedServiceLines);

				Cursor.Current = Cursors.Default;
			}		
		
			// Always returns true; invalid data or a failed BOM only means no costs are set.
			return true;
		}
	}
}
