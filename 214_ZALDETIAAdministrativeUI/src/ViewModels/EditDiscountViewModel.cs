/*
 * Backs a form for editing one discount assigned either to a client or to one of the client's
 * shipping addresses. The constructor loads the choosable discounts, the preset discounts and the
 * effective date ranges through the remote data access object. It then decides whether the default
 * is a plain percent or a preset. While m_bIsLoading is set, these setup assignments do not mark
 * the model dirty. Afterwards, user edits through the property setters and the two date-range
 * commands set IsDirty. SaveDiscount validates, writes the discount and its date ranges through
 * the same object, and then clears IsDirty.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.WPF;
using ZALDETIA.IDataAccess;
using System.ComponentModel;
using System.Windows.Input;
using System.Windows;
using ZALDETIA.HelperClasses;
using ZALDETIA.AdministrativeUI.AdministrativeUIresources;

namespace ZALDETIA.AdministrativeUI.ViewModels
{
	public class EditDiscountViewModel : BaseViewModel
	{
		#region Data Elements

		private Guid m_gClientID;
		private Guid m_gDiscountID;
		/// <summary>
		/// Only assigned when a non-empty shipping address id is passed in; m_bForShipAddr records
		/// that choice and picks the ship-address data calls everywhere.
		/// </summary>
		private Guid m_gClientShipID;
		/// <summary>
		/// The percent shown to the user; while a preset is selected it mirrors that preset's
		/// DiscountPercent.
		/// </summary>
		private float m_dDefaultValue;
		/// <summary>
		/// Stays Guid.Empty unless a preset default is passed in, and an empty value makes the
		/// default a plain percent.
		/// </summary>
		private Guid m_gDefaultPresetDiscountID;
		private ARemoteDataAccessSQL m_RDA;
		/// <summary>
		/// When true, a blank discount is offered, every discount already assigned is excluded from
		/// the choices, and no effective dates are loaded.
		/// </summary>
		private bool m_bAddNew;
		private bool m_bForShipAddr;

		//Preset discounts
		private PresetDiscount m_oBlankPreset;
		private PresetDiscount m_oSelectedPresetDiscount;
		private PresetDiscountList m_lPresetDiscounts;

		//Discounts
		private Discounts m_oBlankDiscount;
		private Discounts m_oSelectedDiscount;
		private DiscountsList m_lDiscounts;
		private bool m_bIsDefaultPercent;

		/// <summary>
		/// Always replaced with a new list rather than edited in place, so the setter raises the
		/// change notification the bound view relies on.
		/// </summary>
		private ClientDiscountEffectiveDateList m_oClientDiscountEffectiveDates;

		//UI-specific data
		private bool m_bDirty;
		/// <summary>
		/// True only while the constructor runs; the setters check it so that loading does not
		/// count as a user edit.
		/// </summary>
		private bool m_bIsLoading;

		#endregion

		#region C'tor

		public EditDiscountViewModel(Guid clientID,
			Guid clientShippingAddrID,
			Guid discountID,
			Guid defaultPresetDiscountID,
			float defaultPercent,
			Boolean addNew,
			ARemoteDataAccessSQL RDA)
		{
			// Set before any property is assigned, so the setters called during loading leave
			// IsDirty alone.
			m_bIsLoading = true;
			m_RDA = RDA;
			m_gClientID = clientID;
			// An empty shipping address id means the discount belongs to the client itself.
			if (clientShippingAddrID == Guid.Empty)
			{
				m_bForShipAddr = false;
			}
			else
			{
				m_gClientShipID = clientShippingAddrID;
				m_bForShipAddr = true;
			}
			m_gDiscountID = discountID;
			m_bAddNew = addNew;
			if (defaultPresetDiscountID != Guid.Empty)
			{
				m_gDefaultPresetDiscountID = defaultPresetDiscountID;
			}

			NewDateRangeCommand = new RelayCommand(NewDateRange);
			DeleteDateRangeCommand = new RelayCommand(DeleteDateRange);

			//Setup for types of discounts that can be given to a client
			PresetDiscounts = new PresetDiscountList();
			ClientDiscountEffectiveDates = new ClientDiscountEffectiveDateList();

			//Blank preset discount
			m_oBlankPreset = new PresetDiscount();
			m_oBlankPreset.PresetDiscountID = Guid.Empty;
			m_oBlankPreset.PresetDiscountName = "";

			//Blank discount
			m_oBlankDiscount = new Discounts();
			m_oBlankDiscount.DiscountID = Guid.Empty;
			m_oBlankDiscount.DiscountName = "";

			// LoadDiscounts and LoadPresetDiscount must run first, because UpdateStatusForDefaults
			// searches the SystemDiscounts and PresetDiscounts lists they fill.
			LoadDiscounts();
			LoadPresetDiscount();

			UpdateStatusForDefaults();

			// The caller's percent is applied only in percent mode; in preset mode DefaultValue
			// already holds the selected preset's percent.
			if (m_bIsDefaultPercent)
			{
				DefaultValue = defaultPercent;
			}

			// Clearing the loading flag last means later changes through the setters do mark the
			// model dirty.
			IsDirty = false;
			m_bIsLoading = false;
		}
		#endregion

		#region Public Methods

		/// <summary>
		/// Returns null when the user declines, so callers can tell a declined save from a failed
		/// one (false).
		/// </summary>
		public bool? CheckForUserSave()
		{
			string message = m_bForShipAddr ? Strings.SaveThisClientShipAddressDiscount : Strings.SaveThisClientDiscount;
			MessageBoxResult result = MessageBox.Show(message, Strings.SaveDiscount, MessageBoxButton.YesNo);
			return result == MessageBoxResult.Yes ? (bool?)SaveDiscount() : null;
		}

		/// <summary>
		/// Failure messages come from SaveData or ValidateSave; only success is confirmed here.
		/// </summary>
		public bool SaveDiscount()
		{
			if (SaveData())
			{
				MessageBox.Show(Strings.YourDiscountHasBeenSaved, Strings.SaveDiscount);
				return true;
			}
			return false;
		}
		#endregion

		#region Events

		/// <summary>
		/// Copies the current ranges into a new list so that assigning it raises notification. In
		/// ship-address mode, ClientID holds the ship address id, which SaveData maps back to
		/// ClientShipAddrID.
		/// </summary>
		private void NewDateRange()
		{
			ClientDiscountEffectiveDateList list = new ClientDiscountEffectiveDateList();
			if (ClientDiscountEffectiveDates != null)
			{
				list.AddRange(ClientDiscountEffectiveDates);
			}
			ClientDiscountEffectiveDate newDate = new ClientDiscountEffectiveDate();
			if (m_bForShipAddr)
			{
				newDate.ClientID = m_gClientShipID;
			}
			else
			{
				newDate.ClientID = m_gClientID;
			}
			newDate.DiscountID = m_gDiscountID;
			newDate.StartDate = DateTime.Now;
			newDate.EndDate = DateTime.Now;
			newDate.LastUpdated = DateTime.Now;
			list.Add(newDate);
			// Subscribing lets later edits to this range set IsDirty through
			// HandleEffectiveDateChange.
			newDate.PropertyChanged += HandleEffectiveDateChange;
			ClientDiscountEffectiveDates = list;
			IsDirty = true;
		}

		/// <summary>
		/// Removes every range marked IsSelected, not just one, and detaches the handler from each
		/// removed range so it can no longer dirty the model.
		/// </summary>
		private void DeleteDateRange()
		{
			if (MessageBox.Show(Strings.DoYouWantToDeleteThisDateRange, Strings.Discounts, MessageBoxButton.YesNo) == MessageBoxResult.Yes)
			{
				ClientDiscountEffectiveDateList list = new ClientDiscountEffectiveDateList();
				foreach (ClientDiscountEffectiveDate date in ClientDiscountEffectiveDates)
				{
					if (date.IsSelected)
					{
						date.PropertyChanged -= HandleEffectiveDateChange;
					}
					else
					{
						list.Add(date);
					}
				}
				ClientDiscountEffectiveDates = list;
				IsDirty = true;
			}
		}
		#endregion

		#region Private Methods
		/// <summary>
		/// Example: editing with a default preset id that matches a 10 percent preset sets percent
		/// mode off, DefaultValue to 10 and selects that preset. When adding new, percent mode with
		/// 0 is used. A discount or preset id that is not found leaves the blank entry selected.
		/// </summary>
		private void UpdateStatusForDefaults()
		{
			PresetDiscount selectedPreset = m_oBlankPreset;
			Discounts selectedDiscount = m_oBlankDiscount;
			if (m_bAddNew) //We have nothing selected for our default discounts, and no discount starting point
			{
				DefaultValue = 0;
				m_bIsDefaultPercent = true;
			}
			else
			{
				if (SystemDiscounts != null)
				{
					foreach (Discounts discount in SystemDiscounts)
					{
						// SystemDiscounts holds the copies built in LoadDiscounts, so matching is
						// done by id rather than by reference.
						if (discount.DiscountID == m_gDiscountID)
						{
							selectedDiscount = discount;
							break;
						}
					}
				}

				if (m_gDefaultPresetDiscountID == Guid.Empty)
				{
					m_bIsDefaultPercent = true;
					selectedPreset = m_oBlankPreset;
				}
				else
				{
					m_bIsDefaultPercent = false;
					foreach (PresetDiscount preset in PresetDiscounts)
					{
						if (preset.PresetDiscountID == m_gDefaultPresetDiscountID)
						{
							DefaultValue = preset.DiscountPercent;
							selectedPreset = preset;
							break;
						}
					}
				}
			}
			SelectedDiscount = selectedDiscount;
			// In percent mode, LoadPresetDiscount has already selected the blank preset.
			if (!m_bIsDefaultPercent)
			{
				SelectedPresetDiscount = selectedPreset;
			}

			// The field was assigned directly above, so these setters find no change and raise
			// nothing.
			UsePercentDiscount = m_bIsDefaultPercent;
			UsePresetDiscount = !m_bIsDefaultPercent;
		}

		/// <summary>
		/// Example: the client already has discounts A and B and A is being edited, so A is kept
		/// and selected, B is dropped, and an unassigned C is kept. When adding new, both A and B
		/// are dropped. Each name uses the current culture's translation when one exists, is
		/// non-empty and differs from the base name.
		/// </summary>
		private void LoadDiscounts()
		{
			// Get all discounts
			DiscountsList discountList = m_RDA.GetAllDiscounts();
			DiscountsList nameList = new DiscountsList();
			if (m_bAddNew)
			{
				nameList.Add(m_oBlankDiscount);
			}
			DataSet discounts;
			if (m_bForShipAddr)
			{
				discounts = m_RDA.GetDiscountInfoForClientShipAddr(m_gClientShipID);
			}
			else
			{
				discounts = m_RDA.GetDiscountInfoForClient(m_gClientID);
			}

			// Remove duplicates => if matching discount id exists in the
			// client/ship address we do not need it again
			foreach (Discounts om in discountList)
			{
				bool bFound = true;
				bool bIsSelected = false;
				foreach (DataRow row in discounts.Tables[0].Rows)
				{
					if (m_bAddNew)
					{
						if ((Guid)row["DiscountID"] == om.DiscountID)
						{
							bFound = false;
							break;
						}
					}
					else
					{
						if ((Guid)row["DiscountID"] == om.DiscountID)
						{
							if ((Guid)row["DiscountID"] != m_gDiscountID)
							{
								bFound = false;
								break;
							}
							else
							{
								bIsSelected = true;
								break;
							}
						}
					}
				}

				if (bFound) //did not exist in our list, add it
				{
					Discounts tmp = new Discounts();
					int uiLanguageId = System.Globalization.CultureInfo.CurrentCulture.LCID;
					tmp.DiscountID = om.DiscountID;
					string tranName = string.Empty;
					if (!om.TranslatedNames.TryGetValue(uiLanguageId, out tranName) || om.DiscountName.Equals(tranName) || string.IsNullOrEmpty(tranName))
					{
						tmp.DiscountName = om.DiscountName;
					}
					else
					{
						tmp.DiscountName = om.TranslatedNames[uiLanguageId];
					}

					nameList.Add(tmp);
					if (bIsSelected)
					{
						SelectedDiscount = tmp;
					}
				}
			}

			nameList.Sort();
			SystemDiscounts = nameList;

			// Stays empty when adding new. In ship-address mode, each ship-address range is copied
			// into the client range type with the ship address id in ClientID, so both modes bind
			// the same list type.
			ClientDiscountEffectiveDateList startEndDates = new ClientDiscountEffectiveDateList();
			if (!m_bAddNew)
			{
				if (!m_bForShipAddr)
				{
					//Get the effective dates
					startEndDates = m_RDA.GetClientDiscountEffectiveDates(m_gClientID, m_gDiscountID);
					foreach (ClientDiscountEffectiveDate date in startEndDates)
					{
						date.PropertyChanged += HandleEffectiveDateChange;
					}
				}
				else
				{
					ClientShipAddrDiscountEffectiveDateList shipAddrEffectiveDates = m_RDA.GetClientShipAddrDiscountEffectiveDates(m_gClientShipID, m_gDiscountID);
					startEndDates = new ClientDiscountEffectiveDateList();
					if (shipAddrEffectiveDates != null)
					{
						foreach (ClientShipAddrDiscountEffectiveDate date in shipAddrEffectiveDates)
						{
							ClientDiscountEffectiveDate startEndDate = new ClientDiscountEffectiveDate();
							startEndDate.ClientID = date.ClientShipAddrID;
							startEndDate.DiscountID = date.DiscountID;
							startEndDate.StartDate = date.StartDate;
							startEndDate.EndDate = date.EndDate;
							startEndDate.LastUpdated = date.LastUpdated;
							startEndDate.PresetDiscount = date.PresetDiscount;
							startEndDate.PresetDiscountID = date.PresetDiscountID;
							startEndDate.Percent = date.Percent;
							startEndDate.PropertyChanged += HandleEffectiveDateChange;

							startEndDates.Add(startEndDate);
						}
					}
				}
			}
			ClientDiscountEffectiveDates = startEndDates;
		}

		/// <summary>
		/// Columns that are DBNull leave the new preset's defaults in place. The percent is parsed
		/// from the column's string form with Single.Parse under the current culture. When there
		/// are no rows, PresetDiscounts stays the empty list made in the constructor and nothing is
		/// selected.
		/// </summary>
		private void LoadPresetDiscount()
		{
			// Get all preset discounts
			DataSet discountPresets = m_RDA.GetAllDiscountPresets();
			PresetDiscountList presetList = new PresetDiscountList();
			PresetDiscount tempSelect = new PresetDiscount();

			if (discountPresets.Tables[0].Rows.Count > 0)
			{
				foreach (DataRow om in discountPresets.Tables[0].Rows)
				{
					PresetDiscount tempPreset = new PresetDiscount();
					if (om["PresetDiscountID"] != DBNull.Value)
					{
						tempPreset.PresetDiscountID = (Guid)om["PresetDiscountID"];
					}

					if (om["PresetName"] != DBNull.Value)
					{
						tempPreset.PresetDiscountName = (string)om["PresetName"];
					}

					if (om["DiscountPercent"] != DBNull.Value)
					{
						tempPreset.DiscountPercent = Single.Parse((om["DiscountPercent"]).ToString());
					}
					presetList.Add(tempPreset);

					// A match also copies the preset's percent into DefaultValue, and during
					// loading this does not dirty the model.
					if (tempPreset.PresetDiscountID == m_gDefaultPresetDiscountID)
					{
						tempSelect = tempPreset;
						DefaultValue = tempSelect.DiscountPercent;
					}
				}
				if (m_gDefaultPresetDiscountID == Guid.Empty)
				{
					tempSelect = m_oBlankPreset;
				}
				// The blank entry goes first, followed by the presets sorted by name.
				PresetDiscounts = new PresetDiscountList();
				PresetDiscounts.Add(m_oBlankPreset);
				foreach (var discount in from x in presetList
										 orderby x.PresetDiscountName
										 select x)
				{
					PresetDiscounts.Add(discount);
				}
				SelectedPresetDiscount = tempSelect;
			}
		}

		private bool SaveData()
		{
			if (ValidateSave())
			{
				try
				{
					float val = DefaultValue;
					float floatVal = float.Parse(val.ToString());
					Guid presetDiscountID = Guid.Empty;
					// In percent mode Guid.Empty is sent as the preset id, and floatVal carries
					// the percent.
					if (UsePresetDiscount)
					{
						presetDiscountID = SelectedPresetDiscount.PresetDiscountID;
					}
					if (m_bForShipAddr)
					{
						// Passes both the discount id the model was opened with and the discount
						// id now selected.
						m_RDA.SaveClientShipAddrDiscount(m_gClientShipID, m_gDiscountID, presetDiscountID, floatVal, SelectedDiscount.DiscountID);
						if (ClientDiscountEffectiveDates != null)
						{
							// Maps each bound range back to the ship-address type, reversing the
							// copy made in LoadDiscounts.
							ClientShipAddrDiscountEffectiveDateList list = new ClientShipAddrDiscountEffectiveDateList();
							foreach (ClientDiscountEffectiveDate startEndDates in ClientDiscountEffectiveDates)
							{
								ClientShipAddrDiscountEffectiveDate date = new ClientShipAddrDiscountEffectiveDate();
								date.ClientShipAddrID = startEndDates.ClientID;
								date.DiscountID = startEndDates.DiscountID;
								date.StartDate = startEndDates.StartDate;
								date.EndDate = startEndDates.EndDate;
								date.LastUpdated = startEndDates.LastUpdated;
								date.PresetDiscountID = startEndDates.PresetDiscountID;
								date.PresetDiscount = startEndDates.PresetDiscount;
								date.Percent = startEndDates.Percent;
								list.Add(date);
							}
							m_RDA.SaveClientShipAddrDiscountEffectiveDates(m_gClientShipID, SelectedDiscount.DiscountID, list);
						}
					}
					else
					{
						m_RDA.SaveClientDiscount(m_gClientID, m_gDiscountID, presetDiscountID, floatVal, SelectedDiscount.DiscountID);
						m_RDA.SaveClientDiscountEffectiveDates(m_gClientID, SelectedDiscount.DiscountID, ClientDiscountEffectiveDates);
					}
					//NuGen Sprint 10 Task 21323: Inventory can use the last updated for the client, so we are updating the last updated, for parities sake
					m_RDA.UpdateUserLastUpdatedForClients(new Guid[] { m_gClientID });

					IsDirty = false;
					return true;

				}
				catch
				{
					MessageBox.Show(Strings.SaveDiscountFailed, Strings.Discounts);
					return false;
				}
			}
			else
			{
				return false;
			}
		}

		/// <summary>
		/// The blank entry has Guid.Empty, so leaving it selected counts as having no discount. A
		/// non-empty message from the helper means the date ranges failed its checks.
		/// </summary>
		private bool ValidateSave()
		{
			//Check if a discount is selected
			if (this.SelectedDiscount == null || this.SelectedDiscount.DiscountID == Guid.Empty)
			{
				MessageBox.Show(Strings.SelectADiscountNameAndThenClickSave, Strings.Discounts);
				return false;
			}
			string msg = AdminHelper.ValidateClientDiscountEffectiveDates(ClientDiscountEffectiveDates);
			if (!string.IsNullOrEmpty(msg))
			{
				MessageBox.Show(msg, Strings.Discounts);
				return false;
			}
			return true;
		}

		#endregion

		#region Event Handlers

		/// <summary>
		/// Any property change on any subscribed range, whatever its name, marks the model dirty.
		/// </summary>
		void HandleEffectiveDateChange(object sender, PropertyChangedEventArgs e)
		{
			IsDirty = true;
		}
		#endregion

		#region Public Properties

		public DiscountsList SystemDiscounts
		{
			get { return m_lDiscounts; }
			set 
			{
				m_lDiscounts = value;
				OnPropertyChanged("SystemDiscounts");
			}
		}

		public Discounts SelectedDiscount
		{
			get { return m_oSelectedDiscount; }
			set 
			{
				// A different instance is compared by reference, so reselecting the same object
				// does nothing.
				if (value != null) //Specifically, null can be passed in from the list box
				{
					//NuGen Sprint 10 Task 21176: only make this dirty if the new value doesn't match the old value
					if (m_oSelectedDiscount != value)
					{
						m_oSelectedDiscount = value;
						OnPropertyChanged("SelectedDiscount");
						if (!m_bIsLoading)
						{
							IsDirty = true;
						}
					}
				}
			}
		}

		public PresetDiscountList PresetDiscounts
		{
			get { return m_lPresetDiscounts; }
			set
			{
				m_lPresetDiscounts = value;
				OnPropertyChanged("PresetDiscounts");
			}
		}

		public PresetDiscount SelectedPresetDiscount
		{
			get { return m_oSelectedPresetDiscount; }
			set
			{
				if (value != null) //Specifically, null can be passed in from the list box
				{

					//NuGen Sprint 10 Task 21176: only make this dirty if the new value doesn't match the old value
					if (m_oSelectedPresetDiscount != value)
					{
						m_oSelectedPresetDiscount = value;
						OnPropertyChanged("SelectedPresetDiscount");
						// Choosing a preset copies its percent into DefaultValue, so the shown
						// value follows the selection. Choosing the blank entry copies the blank's
						// percent.
						DefaultValue = m_oSelectedPresetDiscount.DiscountPercent;
						if (!m_bIsLoading)
						{
							IsDirty = true;
						}
					}
				}
			}
		}

		public float DefaultValue
		{
			get { return m_dDefaultValue; }
			set
			{
				// Exact float comparison: only a real change raises notification or dirties the
				// model.
				if (value != m_dDefaultValue)
				{
					m_dDefaultValue = value;
					OnPropertyChanged("DefaultValue");
					if (!m_bIsLoading)
					{
						IsDirty = true;
					}
				}
			}
		}

		public ClientDiscountEffectiveDateList ClientDiscountEffectiveDates
		{
			get { return m_oClientDiscountEffectiveDates; }
			set
			{
				m_oClientDiscountEffectiveDates = value;
				OnPropertyChanged("ClientDiscountEffectiveDates");
			}
		}

		/// <summary>
		/// Raises all three names because UsePresetDiscount and UsePercentDiscount are computed
		/// from this flag. Switching to percent mode resets the preset to blank, which through its
		/// setter also overwrites DefaultValue.
		/// </summary>
		public bool IsDefaultPercent
		{
			get { return m_bIsDefaultPercent; }
			private set
			{
				//NuGen Sprint 10 Task 21176: only make this dirty if the new value doesn't match the old value
				if (m_bIsDefaultPercent != value)
				{
					m_bIsDefaultPercent = value;
					OnPropertyChanged("UsePresetDiscount");
					OnPropertyChanged("UsePercentDiscount");	
					OnPropertyChanged("IsDefaultPercent");
					if (m_bIsDefaultPercent)
					{
						SelectedPresetDiscount = m_oBlankPreset;
					}
					else
					{
						OnPropertyChanged("PresetDiscounts");
					}
					if (!m_bIsLoading)
					{
						IsDirty = true;
					}
				}
			}
		}

		/// <summary>
		/// The inverse view of m_bIsDefaultPercent, for binding the preset option.
		/// </summary>
		public bool UsePresetDiscount
		{
			get { return !m_bIsDefaultPercent; }
			set
			{
				//NuGen Sprint 10 Task 21176: only make this dirty if the new value doesn't match the old value
				if (IsDefaultPercent != !value)
				{
					IsDefaultPercent = !value;
				}
			}
		}

		/// <summary>
		/// The direct view of m_bIsDefaultPercent, for binding the percent option.
		/// </summary>
		public bool UsePercentDiscount
		{
			get { return m_bIsDefaultPercent; }
			set
			{
				//NuGen Sprint 10 Task 21176: only make this dirty if the new value doesn't match the old value
				if (IsDefaultPercent != value)
				{
					IsDefaultPercent = value;
				}
			}
		}

		public bool IsDirty
		{
			get { return m_bDirty; }
			set
			{
				//NuGen Sprint 10 Task 21176: only make this dirty if the new value doesn't match the old value
				if (m_bDirty != value)
				{
					m_bDirty = value;
					OnPropertyChanged("IsDirty");
				}
			}
		}

		#endregion

		#region Commands

		/// <summary>
		/// Both commands are assigned once in the constructor, before loading.
		/// </summary>
		public ICommand NewDateRangeCommand
		{
			get;
			set;
		}

		public ICommand DeleteDateRangeCommand
		{
			get;
			set;
		}

		#endregion
	}
}
