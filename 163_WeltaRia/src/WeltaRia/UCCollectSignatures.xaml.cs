/*
 * Collects one or more ink signatures in a modal WPF window. The user picks a signature type,
 * which prefills the name from the customer or accepted name, and then draws on the canvas. Each
 * finish button validates the current entry and, if it passes, appends a SignedDocumentSignature
 * holding a PNG of the canvas to Signatures. "Finish and new" then resets the form, and "finish
 * and exit" closes the window with a true result. SignatureCaptureStatic.GetSignatures shows the
 * window and returns the list only on that true result, otherwise null.
 */
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.GeneralUI;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Media;
using System.Windows.Media.Imaging;
using System.Windows.Ink;
using System.Diagnostics.CodeAnalysis;

namespace WeltaRia
{
  /// <summary>
  /// Interaction logic for ucCollectSignatures.xaml
  /// </summary>
  public partial class ucCollectSignatures : System.Windows.Window
  {
    private string m_sCustomerName;
    private string m_sAcceptedName;
    /// <summary>
    /// Makes the centring in Window_Activated run on the first activation only, so later
    /// activations leave the window wherever the user moved it.
    /// </summary>
    private bool WasActivated = false;
    /// <summary>
    /// The parent's bounds are kept until Window_Activated, where the window's ActualWidth and
    /// ActualHeight are available for centring.
    /// </summary>
    private int ParentLeft;
    private int ParentTop;
    private int ParentWidth;
    private int ParentHeight;

    public List<SignedDocumentSignature> Signatures { get; set; }

    [SuppressMessage("Microsoft.Usage", "CA2214:DoNotCallOverridableMethodsInConstructors")]
    public ucCollectSignatures(string CustomerName, string AcceptedName, int ParentLeft, int ParentTop, int ParentWidth, int ParentHeight, System.Drawing.Icon FormIcon, int SignatureWidth, int SignatureHeight)
    {
      
      InitializeComponent();

      Signatures = new List<SignedDocumentSignature>();
      m_sCustomerName = CustomerName;
      m_sAcceptedName = AcceptedName;
      this.ParentLeft = ParentLeft;
      this.ParentTop = ParentTop;
      this.ParentWidth = ParentWidth;
      this.ParentHeight = ParentHeight;
      // The caller sets the canvas size, and GetSignatureData captures the canvas at its
      // RenderSize, so the PNG's size follows these values.
      canvSignature.Width = SignatureWidth;
      canvSignature.Height = SignatureHeight;

      WPFWindowWrapper.SetIconFromWinFormsIcon(this, FormIcon);
    }

    private void btnCancel_Click(object sender, RoutedEventArgs e)
    {
      DialogResult = false;
      Close();
    }

    private void btnClear_Click(object sender, RoutedEventArgs e)
    {
      canvSignature.Strokes.Clear();
    }

    /// <summary>
    /// Checks type, then name, then strokes, and stops at the first failure with a message and
    /// false. A true return means exactly one signature was appended. The SignatureType property
    /// throws if the selected item's Tag is not one of its three known values.
    /// </summary>
    private Boolean ValidateSignature()
    {
      if (cbType.SelectedItem == null)
      {
        System.Windows.MessageBox.Show("No signature type specified.", "Collect Signatures");
        return false;
      }
      if (String.IsNullOrEmpty(txtName.Text))
      {
        System.Windows.MessageBox.Show("No signature name specified.", "Collect Signatures");
        return false;
      }
      if (canvSignature.Strokes.Count == 0)
      {
        System.Windows.MessageBox.Show("No signature data is present.", "Collect Signatures");
        return false;
      }
      SignedDocumentSignature newSignature = new SignedDocumentSignature();
      newSignature.SignatureType = SignatureType;
      newSignature.Name = txtName.Text;
      int width;
      int height;
      // Strokes were checked above, so the image is non-null here, and width and height are its
      // pixel size rather than the canvas's logical size.
      newSignature.image = GetSignatureData(out width, out height);
      newSignature.width = width;
      newSignature.height = height;
      newSignature.SignatureDate = DateTime.Now;
      Signatures.Add(newSignature);

      return true;
    }

    private void btnFinishAndNew_Click(object sender, RoutedEventArgs e)
    {
      // Only an entry that passed validation reaches the reset. Clearing cbType also fires
      // cbType_SelectionChanged, which empties the name as well.
      if (!ValidateSignature())
        return;
      cbType.SelectedItem = null;
      txtName.Text = string.Empty;
      canvSignature.Strokes.Clear();
      cbType.Focus();
    }

    private void btnFinishAndExit_Click(object sender, RoutedEventArgs e)
    {
      if (!ValidateSignature())
        return;
      // This makes ShowDialog return true, which is the only case in which GetSignatures returns
      // the list.
      DialogResult = true;
      Close();
    }

    /// <summary>
    /// Wrapper to get selected WBCSignatureType out of cbType combo box.
    /// </summary>
    private WBCSignatureType SignatureType
    {
      get
      {
        WBCSignatureType returnValue;
        // Assumes every item is a ComboBoxItem with a non-null Tag, and the strings are matched
        // case-sensitively.
        switch (((ComboBoxItem)cbType.SelectedItem).Tag.ToString())
        {
          case "Customer":
            returnValue = WBCSignatureType.Customer; break;
          case "Accepted":
            returnValue = WBCSignatureType.Accepted; break;
          case "Witness":
            returnValue = WBCSignatureType.Witness; break;
          default:
            throw new InvalidDataException();
        }
        return returnValue;
      }
    }

    
    /// <summary>
    /// Returns a PNG-encoded image of the ink in canvSignature.
    /// </summary>
    internal byte[] GetSignatureData(out int Width, out int Height)
    {
      byte[] returnValue = null;
      // These values, with a null image, are what comes back when the canvas has no strokes.
      Width = -1;
      Height = -1;
      if (canvSignature.Strokes.Count > 0)
      {
        double xdpimult, ydpimult;
        VisualService.GetDPIMultipliers(this, out xdpimult, out ydpimult);
        System.Windows.Size size = canvSignature.RenderSize;
        // For example, a 300x100 canvas with multipliers of 1.5 gives a 450x150 bitmap rendered at
        // 144 DPI, so the ink keeps full screen resolution.
        Width = (int)(size.Width * xdpimult);
        Height = (int)(size.Height * ydpimult);
        RenderTargetBitmap rtb = new RenderTargetBitmap(Width, Height, 96 * xdpimult, 96 * ydpimult, PixelFormats.Pbgra32);
        rtb.Render(canvSignature);
        PngBitmapEncoder pngEncoder = new PngBitmapEncoder();
        pngEncoder.Frames.Add(BitmapFrame.Create(rtb));
        using (MemoryStream memStream = new MemoryStream())
        {
          pngEncoder.Save(memStream);
          memStream.Position = 0;
          // ToArray copies the whole buffer whatever Position is set to.
          returnValue = memStream.ToArray();
        }
      }
      return returnValue;

    }

    private void cbType_SelectionChanged(object sender, SelectionChangedEventArgs e)
    {
      // Witness, and a cleared selection, leave the name empty. Names longer than 100 characters
      // are cut, so a 120-character customer name keeps its first 100.
      string newName;
      if (cbType.SelectedItem == null)
        newName = string.Empty;
      else
      {
        switch (SignatureType)
        {
          case WBCSignatureType.Accepted:
            newName = m_sAcceptedName;
            break;
          case WBCSignatureType.Customer:
            newName = m_sCustomerName;
            break;
          default:
            newName = string.Empty;
            break;
        }
      }

      if (newName.Length > 100)
        newName = newName.Substring(0, 100);
      txtName.Text = newName;
    }

    private void Window_Activated(object sender, EventArgs e)
    {
      if (!WasActivated)
      {
        // For example, a parent at Left 100 with width 800 and a window 400 wide gives Left = 100
        // + (800 - 400) / 2 = 300.
        Left = ParentLeft + (ParentWidth - ActualWidth) / 2;
        Top = ParentTop + (ParentHeight - ActualHeight) / 2;

        WasActivated = true;
      }
    }
  }
  public static class SignatureCaptureStatic
  {
    public static List<SignedDocumentSignature> GetSignatures(string CustomerName, string UserName, int ParentLeft, int ParentTop, int ParentWidth, int ParentHeight, System.Drawing.Icon FormIcon, int SignatureWidth, int SignatureHeight)
    {
      List<SignedDocumentSignature> returnValue = null;
      ucCollectSignatures collectDlg = new ucCollectSignatures(CustomerName, UserName, ParentLeft, ParentTop, ParentWidth, ParentHeight, FormIcon, SignatureWidth, SignatureHeight);
      // Cancel or closing the window gives a non-true result and null, which discards any
      // signatures already added with "finish and new".
      if (collectDlg.ShowDialog() == true)
        returnValue = collectDlg.Signatures;
      return returnValue;
    }
  }

}
