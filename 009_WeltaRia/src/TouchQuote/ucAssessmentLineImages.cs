// ucAssessmentLineImages, used by ucTouchQuoteAssessmentGrid's camera and drawing options: the pictures of one line of
// the type asked for (Jpeg: photos, Canvas: drawings), listed by name; unless read-only, a picture file can be added to
// the line (as the quote attachments window adds files). No camera or drawing device is used: a picture is taken from a
// file.
using System;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows;
using System.Windows.Controls;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.GeneralUI;

namespace WeltaRia.TouchQuote
{
    /// <summary>
    /// Shows the pictures of one quote line that have the given attachment type, and can add
    /// picture files to it; the first Close sets ResetEvent, which signals that the control is
    /// finished.
    /// </summary>
    internal class ucAssessmentLineImages : UserControl, IModalUserControl
    {
        private readonly clsQuotation m_oQuote;
        private readonly clsLineItemMaster m_oLIM;
        private readonly System.Windows.Window m_oOwner;
        /// <summary>
        /// This type both filters which attachments are listed and is given to every added
        /// attachment, so a photo view never lists drawings.
        /// </summary>
        private readonly QuoteAttachmentType m_eEditType;
        private readonly StackPanel m_spImages = new StackPanel();
        private readonly ResourceDictionary m_oStyles;
        /// <summary>
        /// Set by the first Close, so ResetEvent is set once however often the close button or an
        /// outside click follows.
        /// </summary>
        private bool FormIsFinished;

        public ucAssessmentLineImages(ResourceDictionary Styles, clsQuotation Quote, clsLineItemMaster LIM, clsApplicationObject AppObject,
            System.Windows.Window Owner, QuoteAttachmentType EditType, bool InTouchMode, bool IsReadOnly)
        {
            m_oQuote = Quote;
            m_oLIM = LIM;
            m_oOwner = Owner;
            m_eEditType = EditType;
            m_oStyles = Styles;
            // Created unsignalled; only Close sets it.
            ResetEvent = new ManualResetEvent(false);
            Style = UIHelper.GetStyle(StyleTarget.UserControl, "LineImages", Styles);

            DockPanel oButtons = new DockPanel { LastChildFill = false };
            DockPanel.SetDock(oButtons, Dock.Top);
            AssessmentButton btnClose = new AssessmentButton { Style = UIHelper.GetStyle(StyleTarget.Button, "XClose", Styles) };
            btnClose.Click += (s, e) => Close();
            DockPanel.SetDock(btnClose, Dock.Right);
            oButtons.Children.Add(btnClose);
            // In read-only mode the Add button is never created, so AddImage cannot be reached.
            if (!IsReadOnly)
            {
                AssessmentButton btnAdd = new AssessmentButton { ButtonText = "Add", Style = UIHelper.GetStyle(StyleTarget.Button, "Add", Styles) };
                btnAdd.Click += (s, e) => AddImage();
                DockPanel.SetDock(btnAdd, Dock.Left);
                oButtons.Children.Add(btnAdd);
            }

            DockPanel oMain = new DockPanel();
            oMain.Children.Add(oButtons);
            oMain.Children.Add(new ScrollViewer { Content = m_spImages, VerticalScrollBarVisibility = ScrollBarVisibility.Auto });
            Content = new Border { Child = oMain, Style = UIHelper.GetStyle(StyleTarget.Border, "LineImages", Styles) };
            // Lists the pictures the line already has when the control is built.
            ShowImages();
        }

        /// <summary>True once a picture was added to the line.</summary>
        public bool MadeChanges { get; private set; }

        public ManualResetEvent ResetEvent { get; private set; }

        public double? ExpandToHeightWidthRatio { get { return null; } }

        public void HandleClickOutsideBounds()
        {
            Close();
        }

        private void Close()
        {
            if (!FormIsFinished)
            {
                FormIsFinished = true;
                ResetEvent.Set();
            }
        }

        private void ShowImages()
        {
            // Cleared first, so each call rebuilds the list from the quote instead of appending to
            // the names already shown.
            m_spImages.Children.Clear();
            // A quote with no attachment list leaves the picture list empty.
            if (m_oQuote.QuoteAttachments == null)
                return;
            // Keeps only attachments of this line and this type, in the quote's order; a photo of
            // another line or a drawing of this line is left out.
            foreach (QuoteAttachmentBase oAttachment in m_oQuote.QuoteAttachments.Where(a => a.LineItemMasterID == m_oLIM.LineItemMasterID && a.AttachmentType == m_eEditType))
            {
                m_spImages.Children.Add(new TextBlock { Text = oAttachment.AttachmentFileName, Style = UIHelper.GetStyle(StyleTarget.TextBlock, "LineImages", m_oStyles) });
            }
        }

        private void AddImage()
        {
            Microsoft.Win32.OpenFileDialog dlgOpen = new Microsoft.Win32.OpenFileDialog { Filter = "Images|*.jpg;*.jpeg;*.png;*.bmp;*.gif|All files|*.*" };
            // A cancelled or closed dialog (false or null) leaves the quote and MadeChanges
            // unchanged.
            if (dlgOpen.ShowDialog(m_oOwner) != true)
                return;
            // Only the file name is kept, without its folder.
            string sFileName = Path.GetFileName(dlgOpen.FileName);
            // The next argument is the name cut to its first 50 characters, so a 62-character name
            // keeps 50 and a 20-character one stays whole; the file's full bytes go into the
            // attachment.
            QuoteAttachmentBase oAttachment = QuoteAttachmentHelper.ConstructQuoteAttachment(m_oQuote.QuotationID, m_oLIM.LineItemMasterID, sFileName,
                sFileName.Length > 50 ? sFileName.Substring(0, 50) : sFileName, File.ReadAllBytes(dlgOpen.FileName), QuoteAttachmentSource.UI, m_eEditType, null, QuoteAttachmentAccessScope.General);
            // Creates the list for the first attachment, so the Add below never works on null.
            if (m_oQuote.QuoteAttachments == null)
                m_oQuote.QuoteAttachments = new QuoteAttachmentList();
            m_oQuote.QuoteAttachments.Add(oAttachment);
            // Once true it stays true for the control's life.
            MadeChanges = true;
            // Rebuilds the list so the new file name shows at once.
            ShowImages();
        }
    }
}
