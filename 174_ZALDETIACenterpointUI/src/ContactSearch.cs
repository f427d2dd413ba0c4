/*
 * A search panel for contacts: a country, area and phone number group, a first and last name
 * group, and a property grid of address fields that is rebuilt from the application configuration
 * when AppObject is set. Setting AppObject must come before searching, clearing or turning on a
 * search message, since those paths read m_oAppObject or the grid's first category that InitSearch
 * creates. A search runs from the Search button, from Enter in any box, or from PerformSearch, and
 * turns each non-empty field into one SqlSearch in a new list. A non-empty list is stored in
 * SearchParameters and SearchPerformed is raised so the host can read it; Clear empties every
 * field and raises ClearResults.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using DorroTo.PropControl;

namespace ZALDETIA.CenterpointUI
{
	public partial class ContactSearch : System.Windows.Forms.UserControl
	{
		private clsApplicationObject m_oAppObject;
		/// <summary>
		/// Tracks whether the country code panel is shown, so SetFocusToFirstField can pick the
		/// first visible box.
		/// </summary>
		private bool m_bShowCountryCode;
		/// <summary>
		/// True only when the configuration enables server contacts and the user passes the
		/// "UseServerContacts" security check; it decides which group boxes and grid rows
		/// InitSearch shows.
		/// </summary>
		private bool m_bServerSideContactsEnabled;

		#region Events declaration
		public delegate void OnSearchPerformed();
		public delegate void OnClearResults();
		
		/// <summary>
		/// Raised after SearchParameters has been replaced, so a handler can read the new criteria
		/// from it.
		/// </summary>
		public event OnSearchPerformed SearchPerformed;
		public event OnClearResults ClearResults;
		#endregion
		

		public ContactSearch()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();
			// The PropertyChanged subscription is removed again in Dispose; it keeps each item's
			// Attribute in step with the grid.
			propControlSearch.PropertyChanged += new DorroTo.PropControl.PropControl.OnPropertyChangeHandler(OnPropChangedMe);
			propControlSearch.EnterKeyPressed += new DorroTo.PropControl.PropControl.OnEnterKeyPressed(propControlSearch_EnterKeyPressed);
			
			m_bShowCountryCode = true;
			this.m_bServerSideContactsEnabled = false;
		}
		
		public clsApplicationObject AppObject
		{
			set
			{
				m_oAppObject = value;
				// Computed before InitSearch runs, because InitSearch uses it to choose the
				// visible groups and the grid rows.
				this.m_bServerSideContactsEnabled = ((m_oAppObject.AppConfig.UseServerContacts) && (m_oAppObject.User.ValidateSecurity("UseServerContacts")));
				this.panelPhoneNumberMain.Visible = m_oAppObject.AppConfig.ShowExtraSearchFieldsForContactSearching;
				this.panelBottom.Dock = DockStyle.Top;
				// With panelBottom docked to the top, its Bottom marks the end of the stacked
				// content, so the control is sized to that plus a 24 pixel margin.
				this.Height = this.panelBottom.Bottom + 24;
				InitSearch();
			}
		}

		public bool SearchButtonVisible
		{
			set
			{
				panelBottom.Visible = value;
			}
		}

		public bool ShowCountryCode
		{
			set
			{
				panelCountryCode.Visible = value;
				m_bShowCountryCode = value;
			}
		}

		public SqlSearchList SearchParameters
		{
			get; set;
		}

		/// <summary>
		/// Does nothing for false, and does nothing when the configured message is null or empty;
		/// the panel then keeps its current visibility and text.
		/// </summary>
		public bool AllowSearchMessage
		{
			set
			{
				if (value)
				{
					if (m_oAppObject.AppConfig.NewContactWizardSearchMessage != null && m_oAppObject.AppConfig.NewContactWizardSearchMessage.Length > 0)
					{
						panelSearchMessage.Visible = true;
						lblSearchMessage.Text = m_oAppObject.AppConfig.NewContactWizardSearchMessage;
					}
				}
			}
		}

		public bool ShowEditSearchMessage
		{
			set
			{
				if (value)
				{
					if (m_oAppObject.AppConfig.EditContactWizardSearchMessage != null && m_oAppObject.AppConfig.EditContactWizardSearchMessage.Length > 0)
					{
						panelSearchMessage.Visible = true;
						lblSearchMessage.Text = m_oAppObject.AppConfig.EditContactWizardSearchMessage;
					}
				}
			}
		}

		/// <summary>
		/// Writes only the fields that have text, except the country code, which is always copied
		/// (trimmed, possibly empty). The numeric boxes are parsed with int.Parse, so this depends
		/// on their text being an int.
		/// </summary>
		public void GetDefaultData(ClientsStruct clientInfo)
		{
			if (this.textBoxAreaCode.Text.Trim().Length > 0)
			{
				clientInfo.ShipPhoneAreaCode = int.Parse(this.textBoxAreaCode.Text);
			}

			clientInfo.ShipPhoneCountryCode = this.textBoxCountryCode.Text.Trim();

			if (this.textBoxPhoneNumber.Text.Trim().Length > 0)
			{
				clientInfo.ShipPhoneNumber = int.Parse(this.textBoxPhoneNumber.Text);
			}

			if (this.txtFirstName.Text.Trim().Length > 0)
			{
				clientInfo.ShipFirstName = this.txtFirstName.Text.Trim();
			}

			if (this.txtLastName.Text.Trim().Length > 0)
			{
				clientInfo.ShipLastName = this.txtLastName.Text.Trim();
			}
		}

		public void SetDefaultButtons(Form form)
		{
			// Makes Enter on the host form press Search.
			form.AcceptButton = butSearch;
		}

		public void PerformSearch(bool surpressUI)
		{
			SearchForContacts(surpressUI);
		}

		public void SetFocusToFirstField()
		{
			if (m_bShowCountryCode)
			{
				panelCountryCode.Focus();
				textBoxCountryCode.Focus();
			}
			else
			{
				panelPhoneNumber.Focus();
				textBoxPhoneNumber.Focus();
			}
		}

		
		/// <summary>
		/// Builds a mask for the ShipPhone search in the form "(AAA) NNN-NNNN", padding missing
		/// digits with '?'. For example area "61" and number "55512" give "(61?) 555-12??"; an
		/// empty area gives "(???)", and "55" gives "55?-????". Input longer than the slots is not
		/// cut: an area code of four digits or a number of nine digits is appended whole.
		/// </summary>
		private string BuildPhoneNumber(string areaCode, string phoneNumber)
		{
			System.Text.StringBuilder sb = new System.Text.StringBuilder();
			sb.Append("(");
			sb.Append(areaCode);
			for (int i = areaCode.Length; i < 3; i++)
			{
				sb.Append("?");
			}
			sb.Append(")");
			sb.Append(" ");
			string numberPart;
			if (phoneNumber.Length > 3)
			{
				numberPart = phoneNumber.Substring(0, 3);
			}
			else
			{
				numberPart = phoneNumber;
				for (int i = numberPart.Length; i < 3; i++)
				{
					numberPart += "?";
				}
			}
			sb.Append(numberPart);
			sb.Append("-");
			if (phoneNumber.Length > 3)
			{
				// Everything after the first three digits goes after the dash; the loop below pads
				// only when fewer than four remain.
				numberPart = phoneNumber.Substring(3, phoneNumber.Length - 3);
				sb.Append(numberPart);
			}
			else
			{
				numberPart = string.Empty;
			}
			for (int i = numberPart.Length; i < 4; i++)
			{
				sb.Append("?");
			}
			return sb.ToString();
		}

		private void SearchForContacts(bool surpressUI)
		{
			Cursor.Current = Cursors.WaitCursor;

			bool bEmptySearch = true;
			bool bInvalidPhoneNumber = false;
			
			SqlSearchList listSearchCriteria = new SqlSearchList();
			
			if (textBoxCountryCode.Text.Trim().Length > 0)
			{
				SqlSearch search = new SqlSearch();
				search.DisplayName = "ShipPhoneCountry";
				search.FieldName = "ShipPhoneCountry";
				search.FieldType = typeof(string);
				search.Search = textBoxCountryCode.Text.Trim();
				bEmptySearch = false;
				listSearchCriteria.Add(search);
			}

			// One ShipPhone criterion covers both boxes, so either box alone is enough to make the
			// search non-empty.
			if (textBoxAreaCode.Text.Trim().Length > 0 || textBoxPhoneNumber.Text.Trim().Length > 0)
			{
				SqlSearch search = new SqlSearch();
				search.DisplayName = "ShipPhone";
				search.FieldName = "ShipPhone";
				search.FieldType = typeof(string);
				search.Search = BuildPhoneNumber(textBoxAreaCode.Text.Trim(), textBoxPhoneNumber.Text.Trim());
				bEmptySearch = false;
				listSearchCriteria.Add(search);
			}

			string addressType = string.Empty;
			// The "Shipping" prefix is only added to the display names when the billing tab is
			// shown, matching the grid labels that InitSearch builds.
			if (m_oAppObject.AppConfig.HideSoldToBillingTab == false)
			{
				addressType = "Shipping";
			}

			if (txtLastName.Text.Trim().Length > 0)
			{
				SqlSearch search = new SqlSearch();
				search.DisplayName = addressType + " Last Name";
				search.FieldName = "ShipLastName";
				search.FieldType = typeof(string);
				search.Search = txtLastName.Text.Trim();
				bEmptySearch = false;
				listSearchCriteria.Add(search);
			}
			if (txtFirstName.Text.Trim().Length > 0)
			{
				SqlSearch search = new SqlSearch();
				search.DisplayName = addressType + " First Name";
				search.FieldName = "ShipFirstName";
				search.FieldType = typeof(string);
				search.Search = txtFirstName.Text.Trim();
				bEmptySearch = false;
				listSearchCriteria.Add(search);
			}
			
			// Each grid row carries a SqlSearch template in its Tag (see AddSearchItem); it is
			// cloned so the search text is set on a copy and the template keeps no value between
			// searches.
			foreach (PropAttributeItem item in ((PropCategoryItem)propControlSearch.Categories[0]).AttributePropItems)
			{
				if (item.Attribute != null && item.Attribute.Trim().Length > 0)
				{
					SqlSearch search = (SqlSearch)((SqlSearch)item.Tag).Clone();
					search.Search = item.Attribute;
					listSearchCriteria.Add(search);
					bEmptySearch = false;
				}
			}

			if (bEmptySearch == false)
			{
				// SearchParameters is replaced only for a non-empty search; an empty search leaves
				// the previous criteria in place.
				SearchParameters = listSearchCriteria;
				// SearchPerformed is raised only when a host has subscribed to it.
				if (SearchPerformed != null)
				{
					SearchPerformed();
				}
				Cursor.Current = Cursors.Default;
			}
			else
			{
				// With surpressUI set, an empty search ends without a message box.
				if (surpressUI == false)
				{
					Cursor.Current = Cursors.Default;
					if (bInvalidPhoneNumber)
					{
						MessageBox.Show(CenterpointUIResources.Strings.InOrderToSearchOnThePhoneNumberA3DigitAreaCodeOr7DigitPhoneNumberAreRequired,
							CenterpointUIResources.Strings.Error);
					}
					else
					{
						MessageBox.Show(CenterpointUIResources.Strings.AnEmptySearchIsNotAllowedAtLeastOneFieldMustContainValidSearchData,
							CenterpointUIResources.Strings.Error);
					}
				}
			}			
		}

		/// <summary>
		/// Resets the text boxes and every grid row's Attribute; the grid is then saved and
		/// restored in that order after the values are wiped.
		/// </summary>
		private void Clear()
		{
			textBoxAreaCode.Text = string.Empty;
			textBoxCountryCode.Text = string.Empty;
			textBoxPhoneNumber.Text = string.Empty;
			txtLastName.Text = string.Empty;
			txtFirstName.Text = string.Empty;
			foreach (PropAttributeItem item in ((PropCategoryItem)propControlSearch.Categories[0]).AttributePropItems)
			{
				item.Attribute = string.Empty;
			}
			propControlSearch.SaveState();
			propControlSearch.RestoreState();
		}

		/// <summary>
		/// Rebuilds the grid from scratch, so calling it again (by setting AppObject again) does
		/// not duplicate rows. When server contacts are enabled the Ship Name, Ship Phone and
		/// Billing Phone rows are left out and the name and phone group boxes are shown instead.
		/// The Billing rows exist only when HideSoldToBillingTab is false.
		/// </summary>
		private void InitSearch()
		{
			groupBoxPhoneNumber.Visible = m_bServerSideContactsEnabled;
			
			propControlSearch.ClearMe();
			propControlSearch.SetupStyle(false);
			string addressType = string.Empty;
			if (m_oAppObject.AppConfig.HideSoldToBillingTab == false)
			{
				addressType = "Shipping";
			}

			gbxContactName.Visible = m_bServerSideContactsEnabled;
			// The group box title takes its noun from the configuration, e.g. "Contact Name" when
			// SystemNameContactSingular is "Contact".
			gbxContactName.Text = m_oAppObject.AppConfig.SystemNameContactSingular + " Name";
			
			Guid categoryID = propControlSearch.AddCategory("Search");
		
			if (m_bServerSideContactsEnabled == false)
			{
				AddSearchItem(categoryID, (addressType + " Name").Trim(), PropAttributeType.EditText, Guid.NewGuid(),
					(addressType + " Name").Trim(), "ShipName", typeof(string));
			}
			AddSearchItem(categoryID, (addressType + " Address 1").Trim(), PropAttributeType.EditText, Guid.NewGuid(),
				(addressType + " Address 1").Trim(), "ShipAddr1", typeof(string));
			AddSearchItem(categoryID, (addressType + " Address 2").Trim(), PropAttributeType.EditText, Guid.NewGuid(),
				(addressType + " Address 2").Trim(), "ShipAddr2", typeof(string));
			AddSearchItem(categoryID, (addressType + " City").Trim(), PropAttributeType.EditText, Guid.NewGuid(),
				(addressType + " City").Trim(), "ShipCity", typeof(string));
			AddSearchItem(categoryID, (addressType + " State").Trim(), PropAttributeType.EditText, Guid.NewGuid(),
				(addressType + " State").Trim(), "ShipState", typeof(string));
			AddSearchItem(categoryID, (addressType + " Zip").Trim(), PropAttributeType.EditText, Guid.NewGuid(),
				(addressType + " Zip").Trim(), "ShipZip", typeof(string));
			if (m_bServerSideContactsEnabled == false)
			{
				AddSearchItem(categoryID, (addressType + " Phone").Trim(), PropAttributeType.EditText, Guid.NewGuid(),
					(addressType + " Phone").Trim(), "ShipPhone", typeof(string));
			}
			if (m_oAppObject.AppConfig.HideSoldToBillingTab == false)
			{
				AddSearchItem(categoryID, "Billing Name", PropAttributeType.EditText, Guid.NewGuid(),
					"Billing Name", "BillName", typeof(string));
				AddSearchItem(categoryID, "Billing Address 1", PropAttributeType.EditText, Guid.NewGuid(),
					"Billing Address 1", "BillAddr1", typeof(string));
				AddSearchItem(categoryID, "Billing Address 2", PropAttributeType.EditText, Guid.NewGuid(),
					"Billing Address 2", "BillAddr2", typeof(string));
				AddSearchItem(categoryID, "Billing City", PropAttributeType.EditText, Guid.NewGuid(),
					"Billing City", "BillCity", typeof(string));
				AddSearchItem(categoryID, "Billing State", PropAttributeType.EditText, Guid.NewGuid(),
					"Billing State", "BillState", typeof(string));
				AddSearchItem(categoryID, "Billing Zip", PropAttributeType.EditText, Guid.NewGuid(),
					"Billing Zip", "BillZip", typeof(string));
				if (m_bServerSideContactsEnabled == false)
				{
					AddSearchItem(categoryID, "Billing Phone", PropAttributeType.EditText, Guid.NewGuid(),
						"Billing Phone", "BillPhone", typeof(string));
				}
			}
			
			propControlSearch.UpdateMe();
		}

		/// <summary>
		/// The SqlSearch put in Tag pairs the row with its database field; SearchForContacts clones
		/// it and fills in the search text.
		/// </summary>
		private void AddSearchItem(Guid categoryID, string displayName, PropAttributeType type, Guid ID, string tagName, string tagField,
			Type fieldType)
		{
			PropAttributeItem item = new PropAttributeItem(displayName, "");
			item.Type = type;
			item.ID = ID;
			SqlSearch tag = new SqlSearch();
			tag.DisplayName = tagName;
			tag.FieldName = tagField;
			tag.FieldType = fieldType;
			item.Tag = tag;
			propControlSearch.AddCategoryAttribute(categoryID, ref item);
		}

		/// <summary>
		/// Shared by the country, area and phone number boxes. Enter runs a search and is swallowed
		/// so no character is inserted.
		/// </summary>
		private void KeyPressedInt(object sender, System.Windows.Forms.KeyPressEventArgs e)
		{
			TextBox txtBox = (TextBox)sender;
			if (e.KeyChar == Convert.ToChar(Keys.Return))
			{
				PerformSearch(false);
				e.Handled = true;
				return;
			}
			switch (e.KeyChar)
			{
				// Backspace gets its own case because the int check below would reject it; it is
				// not marked handled, so it still deletes. On an empty phone number box it moves
				// focus back to the area code.
				case '\b':
					if (txtBox.Text.Length == 0 && txtBox == textBoxPhoneNumber)
					{
						textBoxAreaCode.Focus();
					}
				break;
				// Spaces are rejected outright.
				case ' ':
					e.Handled = true;
				break;
				default:
					// A key is accepted only if the text with it typed at the caret still parses as an int.
					// This keeps the box to digits, but it also allows a leading '-' or '+' and
					// rejects input that would exceed int.MaxValue.
					string value = txtBox.Text.Remove(txtBox.SelectionStart, txtBox.SelectionLength).Insert(txtBox.SelectionStart, e.KeyChar.ToString());
					int iTemp = 0;
					if (!int.TryParse(value, out iTemp))
					{
						e.Handled = true;
					}
				break;
			}
		}

		/// <summary>
		/// Used by the first and last name boxes; any key other than Enter is left to the TextBox.
		/// </summary>
		private void KeyPressed(object sender, System.Windows.Forms.KeyPressEventArgs e)
		{
			TextBox txtBox = (TextBox)sender;
			if (e.KeyChar == Convert.ToChar(Keys.Return))
			{
				PerformSearch(false);
				e.Handled = true;
				return;
			}
			// Character 8 is backspace; on an empty first name box it moves focus to the last name
			// box.
			if (e.KeyChar == 8 && txtBox.Text.Length == 0 && txtBox == txtFirstName)
			{
				txtLastName.Focus();
			}
		}

		#region Control Event Handlers
		
		private void butSearch_Click(object sender, System.EventArgs e)
		{
			SearchForContacts(false);
		}

		private void buttonClear_Click(object sender, System.EventArgs e)
		{
			Clear();
			if (ClearResults != null)
			{
				ClearResults();
			}
		}

		private void propControlSearch_EnterKeyPressed()
		{
			PerformSearch(false);
		}

		/// <summary>
		/// Copies the edited answer into the row's Attribute, which is what SearchForContacts and
		/// Clear read; the answer is cast to string, as every row is added as EditText.
		/// </summary>
		private void OnPropChangedMe(object o, PropChangeEventArgs e)
		{
			string szNewValue = (string)e.Answer;
			PropAttributeItem item = e.Attribute;
			item.Attribute = szNewValue;
		}

		/// <summary>
		/// Moves to the phone number box as soon as the area code reaches its MaxLength, e.g. after
		/// the third digit when MaxLength is 3.
		/// </summary>
		private void textBoxAreaCode_TextChanged(object sender, System.EventArgs e)
		{
			if (textBoxAreaCode.Text.Length == textBoxAreaCode.MaxLength)
			{
				textBoxPhoneNumber.Focus();
			}
		}
		#endregion Control Event Handlers
	}
}
