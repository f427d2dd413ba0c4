using System;
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Xml;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.QuoteDataControl;
using ZALDETIA.User;

namespace ZALDETIA.IASIQuoteHeader
{
	/// <summary>
	/// Summary description for IASIQuoteHeader.
	/// </summary>
	public interface IASIQuoteHeader
	{
        OnCalculateSetupCharges CalculateSetupCharges { get; set; }
        OnRefreshSetupCharges RefreshSetupCharges { get; set; }
        void Initialize( AProgrammingPoints ProgrammingPoints );
        
        Action<bool> EnableJobInfo { get; set; }
        event OnQuoteSetDirtyHandler QuoteSetDirty;
        event OnUpdatePricingHandler QuoteUpdatePricing;
        event OnRefreshLinesHandler RefreshLineItems;
        event OnChangeClientHandler ChangeClient;
        event OnSetQuoteNoteHandler SetQuoteNote;
        event ShippingName4Up ShippingName3Up;
        event OnProjectSearchHandler ProjectSearch;
        event ProjectData.OnChangeProjectHandler ProjectChanged;
        event EventHandler SaveQuote;
        event OnRefreshInstallationHandler RefreshInstallation;
        event CommonLibrary.OnSaveCurrentQuote SaveCurrentQuote;
        event OnChangeBusinessSegmentHandler BusinessSegmentChanged;

		/// <summary>
		/// Update the state of the IASIQuoteHeader 'UI'
		/// </summary>
        void UpdateQuoteHeader( IASIQuoteHeaderParams param );
		QuoteHeaderErrorList Errors{ get; }
		bool ValidateSubmit( ArrayList LineItemMaster );
		bool ValidateSave( ArrayList LineItemMaster );
		bool ValidateCertify();
		bool ValidateCashDeposit();

		clsNameValueList ConfiguratorValues{ get; }

		string QuoteHeaderXML{ get; }

		ZALDETIA.ApplicationObject.clsApplicationObject appObject{ set; }
		clsQuotation Quote{ set; }
		Guid ClientID{ set; }

		string PONumber{ get; }
		DateTime DateRequested{ get; }
		DateTime CompletionDate{ get; set; }
		DateTime ShipDate { get; set; }
		bool CanHaveCustomerDiscount{ get; }
		/// <summary>
		/// Only the customer's discount amount; CanHaveCustomerDiscount says whether a discount may
		/// apply at all.
		/// </summary>
		float CustomerDiscount{ get; } // Customer's discount, NOT whether the discount is wanted or not
        double Tax1{ get; }
        double Tax2{ get; }
        
        ArrayList ExtraFields{ get; set; }

        clsNamefValueList AdditionalDiscounts{ get; }
        ShippingInfo ShippingInfo { get; }

		void LineItemAdded( Guid LineItemMasterID );
        void LineItemAddedValueAdd( Guid LineItemMasterID );
        void LineItemEdited( Guid LineItemMasterID );
        void LineItemDeleted( Guid LineItemMasterID );
        void LineItemQtyChanged(Guid LineItemMasterID);

		void UpdateQuoteForCopy();
        void UpdateQuotePrice();
        void UpdateQuoteForPK();
        bool VerifyPONumber( bool store, bool generateErrors );

		void AcquireDirtyData();

      	void OpportunitySet( Opportunity opportunity );
		void ProjectOwnerSet( ClientsStruct projectOwner );
		/// <summary>
		/// keepQuoteDiscounts is an out parameter, so every implementation must assign it before
		/// returning, even when the customer does not change.
		/// </summary>
		void CustomerSet( ClientsStruct customer, bool settingDefaultCustomer, out bool keepQuoteDiscounts );
		void OrderTypeChanged();
        void SetShipDateRestrictions();
		void ContactChanged();

		void SetRequiredDataValue(RequiredDataFieldName FieldName, string Value );

        event ZALDETIA.CommonLibrary.Quotation.QuoteHeaderFieldChanged OnQuoteHeaderFieldChanged;
	}

    /// <summary>
    /// This interface is specifically for the IASIQuoteHeaderVA
    /// </summary>
    public interface IASIQuoteHeaderExtra
    {
        string QuoteHeaderComment { get; set; }
    }

    #region Events
    public delegate void OnQuoteSetDirtyHandler(clsQuotation oQuote);
	public delegate void OnUpdatePricingHandler(bool updatePricing);
	public delegate void OnRefreshLinesHandler(clsQuotation oQuote, bool RefreshQuoteHeader);
  public delegate void OnRefreshInstallationHandler(clsQuotation oQuote);
	public delegate void OnChangeClientHandler(Guid gOldClientID,
		clsQuotation Quote, bool DoNotDisplaySelectClientUI, bool ClearQuoteHeaderXML);
  public delegate void OnSetQuoteNoteHandler(int NoteBox, string Note);
  public delegate void OnChangeBusinessSegmentHandler();
  public delegate bool OnFieldValueChangeHandler(Control FieldChanged);
  public delegate void ShippingName4Up(string shname, clsQuotation oQuote);
  #endregion

  /// <summary>
  /// Drop-down options read from configuration XML. Items placed in a ComboBox are ComboBoxOption
  /// instances, and the selection code casts them back, so other item types must not be added to a
  /// combo filled from this list.
  /// </summary>
  public class ComboBoxOptionList : List<ComboBoxOption>
  {
    public ComboBoxOptionList() : base()
    {
    }

    public ComboBoxOptionList( XmlElement element ) : this()
    {
      LoadSerialization( element );
    }

    /// <summary>
    /// Appends to the list without clearing it first, so loading twice duplicates options. Only
    /// child elements named exactly "Option" are read; comments, text and other elements are
    /// skipped.
    /// </summary>
    public void LoadSerialization( XmlElement element )
    {
      foreach( XmlNode node in element.ChildNodes )
      {
        XmlElement XMLOption = node as XmlElement;

        if( XMLOption != null && XMLOption.Name.Equals("Option") )
        {
          Add( new ComboBoxOption( XMLOption ) );
        }
      }
    }

    /// <summary>
    /// Selects OptionName in the combo in three stages: what the combo already shows, then options
    /// this list holds but the user's security filtered out, then a placeholder made on the spot.
    /// The combo therefore always ends up with a selection.
    /// </summary>
    public void SetComboBoxOption( ComboBox ComboBox, string OptionName )
    {
      // A null or empty name picks the blank entry, but only if PopulateComboBox put one at index
      // 0; otherwise it falls through to name matching.
      if( string.IsNullOrEmpty( OptionName ) && ComboBox.Items.Count > 0 && ((ComboBoxOption)ComboBox.Items[0]).IsBlankOption )
      {
        ComboBox.SelectedIndex = 0;
        return;
      }

      // Matching also accepts earlier names from PreviousNames, so a renamed option still selects
      // its current entry.
      foreach( ComboBoxOption ComboBoxOption in ComboBox.Items )
      {
        if( ComboBoxOption.MatchesName( OptionName ) )
        {
          ComboBox.SelectedItem = ComboBoxOption;
          return;
        }
      }

      // The option exists in configuration but was left out of the combo, for example by
      // ExternalReadOnlySecurity. It is inserted at index 0 and the combo is disabled, so the user
      // can see the stored value but cannot pick it again.
      foreach( ComboBoxOption ComboBoxOption in this )
      {
        if( ComboBoxOption.MatchesName( OptionName ) )
        {
          //It is determined that the combo box does not have the option, but the list and XML does.  This is a case of the XML having a value that 
          //was made read-only, and does not match any of the current options.  This would happen if a selection was part of a pricing group and the
          //read-only flag was turned off and the pricing group was removed.

          ComboBox.Items.Insert( 0, ComboBoxOption );
          ComboBox.SelectedItem = ComboBoxOption;
          ComboBox.Enabled = false;
          return;
        }
      }

      //If we are given an option that is not in our DobBox or list, that means that that the XML file has an option somehow
      //that is not in our list (either the XML file is bad or the hard coded list of options is not up to date)
      //We need to do this though, since the XML will/may want this value stored.  However, it should be set to read only.

      ComboBoxOption BadOption = new ComboBoxOption( null );
      BadOption.Name = OptionName;
      BadOption.AddedOnTheFly = true;
      ComboBox.Items.Add( BadOption );
      ComboBox.SelectedItem = BadOption;
    }

    /// <summary>
    /// Clears and rebuilds the items. With a null User, or a manufacturer user, every option is
    /// added. For anyone else, an option with ExternalReadOnlySecurity is hidden whenever that
    /// security point validates for the user.
    /// </summary>
    public void PopulateComboBox( ComboBox ComboBox, clsUser User, bool IncludeBlankOption )
    {
      ComboBox.Items.Clear();

      if( IncludeBlankOption )
      {
        ComboBoxOption BlankOption = new ComboBoxOption( null );
        BlankOption.IsBlankOption = true;
        // An empty Name is set so MatchesName and ToString never see null for the blank entry.
        BlankOption.Name = "";
        ComboBox.Items.Add( BlankOption );
      }

      foreach( ComboBoxOption ComboBoxOption in this )
      {
        bool AddIt = true;

        if( User != null && !User.Manufacturer && !string.IsNullOrEmpty( ComboBoxOption.ExternalReadOnlySecurity ) )
        {
          AddIt = !User.ValidateSecurity( ComboBoxOption.ExternalReadOnlySecurity );
        }

        if( AddIt )
        {
          ComboBox.Items.Add( ComboBoxOption );
        }
      }
    }
  }

  /// <summary>
  /// A single drop-down entry. Its display text comes from ToString, which turns a null Name into
  /// "".
  /// </summary>
  public class ComboBoxOption
  {
    public string Name{ get; set; }
    public string ExternalReadOnlySecurity { get; set; }
    public List<string> PreviousNames { get; set; }
    public bool AddedOnTheFly { get; set; }
    public bool IsBlankOption { get; set; }

    public ComboBoxOption( XmlElement element )
    {
      LoadSerialization( element );
    }

    /// <summary>
    /// A null Name matches only a null argument. Comparison is ordinal and case-sensitive.
    /// </summary>
    public bool MatchesName( string Name )
    {
      if( string.Equals( this.Name, Name ) )
      {
        return true;
      }

      if( PreviousNames != null )
      {
        foreach( string PreviousName in PreviousNames )
        {
          if( PreviousName.Equals( Name ) )
          {
            return true;
          }
        }
      }

      return false;
    }

    /// <summary>
    /// Resets Name, ExternalReadOnlySecurity and PreviousNames first, so a null element leaves them
    /// null, while AddedOnTheFly and IsBlankOption keep their values. Attributes other than Name
    /// and ExternalReadOnlySecurity are ignored.
    /// </summary>
    private void LoadSerialization( XmlElement element )
    {
      PreviousNames = null;
      Name = null;
      ExternalReadOnlySecurity = null;

      if( element != null )
      {
        foreach( XmlAttribute XMLAttribute in element.Attributes )
        {
          string AttributeName = XMLAttribute.Name;
          string AttributeValue = XMLAttribute.Value;

          if( AttributeName.Equals("Name") )
          {
            Name = AttributeValue;
          }
          else if( AttributeName.Equals("ExternalReadOnlySecurity") )
          {
            ExternalReadOnlySecurity = AttributeValue;
          }
        }

        foreach( XmlNode Node in element.ChildNodes )
        {
          if( Node.Name.Equals("PreviousValue") )
          {
            XmlNode NameValueTag = Node.Attributes.GetNamedItem("Name");

            if( NameValueTag != null )
            {
              string NameTag = NameValueTag.Value;

              // PreviousValue tags with a missing or empty Name are skipped, and PreviousNames
              // stays null until at least one real name is found.
              if( !string.IsNullOrEmpty( NameTag ) )
              {
                if( PreviousNames == null )
                {
                  PreviousNames = new List<string>();
                }

                PreviousNames.Add( NameTag );
              }
            }
          }
        }
      }
    }

    public override string ToString()
    {
      if( Name == null )
      {
        return "";
      }

      return Name;
    }
  }
}
