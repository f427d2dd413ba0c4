/*
 * Static helpers decide whether a quote header field's controls are shown, enabled and labelled,
 * combining the field's settings with the current user's security points and manufacturer flag.
 * GetControlVisibility returns a flag for the caller to apply, while SetFieldEnabled and
 * SetFieldDisplay write directly to the controls passed in. Both of those accept an optional
 * delegate that runs after the built-in rules.
 */
using System.Windows.Forms;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.User;

namespace ZALDETIA.IASIQuoteHeader
{
  /// <summary>
  /// VisibleOnly uses just the field's Visible flag; RespectVisibleToAllUsers also hides fields not
  /// marked VisibleToAllUsers from non-manufacturer users.
  /// </summary>
  public enum StandardQuoteHeaderFieldVisibilityOptions
  {
    VisibleOnly,
    RespectVisibleToAllUsers
  }

  public delegate void FieldDisplaySpecialHandling( BaseQuoteHeaderField Field, Control LabelControl, Control DataControl );

  public delegate bool RequiredDataFieldEnabledSpecialHandling( BaseQuoteHeaderField Field, object EnabledSpecialHandlingParameters );

  public class QuoteHeaderStatic
  {
    /// <summary>
    /// A null field disables the controls. Otherwise every read-only check must pass,
    /// OverrideEditSecurity can re-enable the field, and the delegate can still disable it.
    /// </summary>
    public static void SetFieldEnabled( BaseQuoteHeaderField oBaseField, string HardcodedReadOnlySecurityPoint1, string HardcodedReadOnlySecurityPoint2, bool HardcodedSecurityPointsMakeReadOnly, bool isManufacturer, RequiredDataFieldEnabledSpecialHandling RequiredDataFieldEnabledSpecialHandling, object SpecialHandlingParameters, Control DataControl1, Control DataControl2, clsUser User )
    {
      bool enableField = (oBaseField != null);

      if( enableField )
      {
        enableField = enableField && !oBaseField.ReadOnly && ( !oBaseField.ReadOnlyExternal || isManufacturer );
        enableField = enableField && ( oBaseField.ReadOnlySecurity == "" || !User.ValidateSecurity( oBaseField.ReadOnlySecurity ) );
        // A hardcoded point disables the field when the user's check equals
        // HardcodedSecurityPointsMakeReadOnly. With true, holding the point makes the field
        // read-only; with false, lacking it does. A null point is skipped.
        enableField = enableField && ( HardcodedReadOnlySecurityPoint1 == null || !(User.ValidateSecurity( HardcodedReadOnlySecurityPoint1 ) == HardcodedSecurityPointsMakeReadOnly ) );
        enableField = enableField && ( HardcodedReadOnlySecurityPoint2 == null || !(User.ValidateSecurity( HardcodedReadOnlySecurityPoint2 ) == HardcodedSecurityPointsMakeReadOnly ) );

        // This runs after the read-only checks so it can reopen a field they closed, but before
        // the delegate.
        if( !enableField && !string.IsNullOrEmpty( oBaseField.OverrideEditSecurity ) && User.ValidateSecurity( oBaseField.OverrideEditSecurity ) )
        {
          enableField = true;
        }

        enableField = enableField && ( RequiredDataFieldEnabledSpecialHandling == null || RequiredDataFieldEnabledSpecialHandling( oBaseField, SpecialHandlingParameters ) );
      }

      DataControl1.Enabled = enableField;
      if( DataControl2 != null )
      {
        DataControl2.Enabled = enableField;
      }
    }

    /// <summary>
    /// Returns false for a null field. A null user counts as non-manufacturer and fails any
    /// non-empty VisibleSecurity.
    /// </summary>
    public static bool GetControlVisibility( BaseQuoteHeaderField oBaseField, DealerClientType DealerClientType, StandardQuoteHeaderFieldVisibilityOptions VisibleHandling, clsUser User, ChildQuoteTypes Type )
    {
      bool bVisible = false;

      if( oBaseField != null )
      {
        if( VisibleHandling == StandardQuoteHeaderFieldVisibilityOptions.VisibleOnly )
        {
          bVisible = oBaseField.Visible;
        }
        else if( VisibleHandling == StandardQuoteHeaderFieldVisibilityOptions.RespectVisibleToAllUsers )
        {
          bool isMfr = User != null ? User.Manufacturer : false;
          bVisible = oBaseField.Visible && ( isMfr || oBaseField.VisibleToAllUsers );
        }

        bVisible = bVisible && ( oBaseField.VisibleSecurity == string.Empty || (User != null && User.ValidateSecurity( oBaseField.VisibleSecurity )) );
        bVisible = bVisible && DealerClientTypeStatic.DealerClientTypeIncludedInFlags( DealerClientType, oBaseField.DealerClientTypes );

        // A null, empty or "All" value leaves visibility unchanged. Otherwise the quote type's
        // enum name must appear as a substring of the list.
        if( !string.IsNullOrEmpty( oBaseField.VisibleForQuoteTypes ) && !oBaseField.VisibleForQuoteTypes.Equals( "All" ) )
        {
          bVisible = bVisible && oBaseField.VisibleForQuoteTypes.Contains( Type.ToString() );
        }
      }

      return bVisible;
    }

    /// <summary>
    /// Only the null case changes visibility, and in that case the delegate is not called.
    /// </summary>
    public static void SetFieldDisplay( BaseQuoteHeaderField oBaseField, Control LabelControl, Control DataControl, FieldDisplaySpecialHandling FieldDisplaySpecialHandling )
    {
      if( oBaseField == null )
      {
        LabelControl.Visible = false;
        DataControl.Visible = false;
        return;
      }

      if( oBaseField.Name.Length > 0 )
      {
        LabelControl.Text = oBaseField.Name;
      }

      // This can only shrink the limit: a field value of 20 on a box allowing 50 sets 20, while 80
      // leaves 50.
      if( oBaseField.MaxLength > 0 && DataControl is TextBox )
      {
        TextBox textBox = (TextBox)DataControl;
        if( oBaseField.MaxLength < textBox.MaxLength )
        {
          textBox.MaxLength = oBaseField.MaxLength;
        }
      }

      // Runs last, so it can override the label text or length set above.
      if( FieldDisplaySpecialHandling != null )
      {
        FieldDisplaySpecialHandling( oBaseField, LabelControl, DataControl );
      }
    }
  }
}
