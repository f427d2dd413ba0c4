/*
 * Builds an expanded view of one line item's assessment. It shows a row of equal-width answer
 * tiles, followed by stacked tiles for the line item's notes and for its photo and drawing
 * attachments. LoadData rebuilds the answer grid, then calls LoadLineItemNotes and
 * LoadAttachmentImages, which fill panelNotes, panelPhotos and panelDrawings. It ends by restyling
 * every tile. Each of those three panels gets a "None" tile when nothing was added to it. Clicking
 * an attachment tile opens a modal large-image window, owned by the window and styled with the
 * dictionary that LoadData stored.
 */
using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Media;
using System.Windows.Media.Imaging;
using System.Xml;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.DECGraphic
{
    using Window = System.Windows.Window;
	/// <summary>
	/// Interaction logic for AssessmentExpandedControl.xaml
	/// </summary>
	public partial class AssessmentExpandedControl : System.Windows.Controls.UserControl
	{
		/// <summary>
		/// Kept from LoadData so the large-image window opened from a tile uses the same resource
		/// dictionary.
		/// </summary>
		ResourceDictionary m_oStyles;
		/// <summary>
		/// Owner of the large-image dialog, set by LoadData.
		/// </summary>
		Window m_oParentWindow;
		public AssessmentExpandedControl()
		{
			this.InitializeComponent();
		}

		/// <summary>
		/// Re-raises the shrink click as this control's ClickSmaller event, with this control as
		/// sender.
		/// </summary>
		private void expanderButtons_ClickSmaller(object sender, EventArgs e)
		{
			if (ClickSmaller != null)
				ClickSmaller(this, new EventArgs());
		}

		public event EventHandler ClickSmaller;

		private List<AssessmentTileViewModel> TileData { get; set; }

		/// <summary>
		/// True once LoadData has been given a non-null list; a call with a null list leaves it
		/// false.
		/// </summary>
		public bool HasBeenLoaded
		{
			get
			{
				return TileData != null;
			}
		}

		/// <summary>
		/// Configuration is dereferenced for notes and attachments, so it must not be null, while
		/// tileData, LIM and LI may be null. Styles is applied to answer tiles both when they are
		/// created and again at the end.
		/// </summary>
		public void LoadData(List<AssessmentTileViewModel> tileData, clsLineItemMaster LIM, clsLineItem LI, CombinedProductSelectionAndDECConfiguration Configuration, ResourceDictionary Styles, Window ParentWindow)
		{
			TileData = tileData;
			this.m_oStyles = Styles;
			m_oParentWindow = ParentWindow;
			// Columns are cleared along with the children so a second call doesn't leave stale
			// columns beside the new tiles.
			gridQA.Children.Clear();
			gridQA.ColumnDefinitions.Clear();
			if (tileData != null)
				foreach (AssessmentTileViewModel VM in tileData)
				{
					// One star column per tile splits the width evenly, e.g. four tiles each get a
					// quarter.
					gridQA.ColumnDefinitions.Add(new ColumnDefinition() { Width = new GridLength(1, GridUnitType.Star) });
					AssessmentTileControl oTileControl = new AssessmentTileControl(VM);
					// NaN means auto width, so the Stretch alignment fills the column.
					oTileControl.Width = Double.NaN;
					oTileControl.HorizontalAlignment = System.Windows.HorizontalAlignment.Stretch;
					oTileControl.SetStyles(Styles);
					// Count - 1 is the column just added, so the i-th tile lands in column i.
					Grid.SetColumn(oTileControl, gridQA.ColumnDefinitions.Count - 1);
					gridQA.Children.Add(oTileControl);
				}

			LoadLineItemNotes(LI, Configuration);
			LoadAttachmentImages(Configuration.Quote, LIM, Configuration);

			// Each foreach casts every child to AssessmentTileControl; every child these methods
			// add is such a tile. Notes pass false to the two-argument SetStyles, and photos and
			// drawings pass true.
			foreach (AssessmentTileControl oControl in gridQA.Children)
				oControl.SetStyles(Styles);
			foreach (AssessmentTileControl oControl in panelNotes.Children)
				oControl.SetStyles(Styles, false);
			foreach (AssessmentTileControl oControl in panelDrawings.Children)
				oControl.SetStyles(Styles, true);
			foreach (AssessmentTileControl oControl in panelPhotos.Children)
				oControl.SetStyles(Styles, true);
		}

		/// <summary>
		/// Adapts a tile for the stacked panels rather than a grid column. The answer row is sized
		/// to content, the size becomes auto with stretch and a margin of 3, and photos hide the
		/// answer text. When IncludeNotesIcon is set, the view model gets the notes icon.
		/// </summary>
		private void ProcessNonColumnTileControl(AssessmentTileViewModel VM, AssessmentTileControl oTileControl, bool IsPhoto, bool IncludeNotesIcon)
		{
			oTileControl.rowAnswerText.Height = GridLength.Auto;
			if (IsPhoto)
				oTileControl.textAnswer.Visibility = System.Windows.Visibility.Collapsed;
			oTileControl.Margin = new Thickness(3);
			oTileControl.Height = Double.NaN;
			oTileControl.Width = Double.NaN;
			oTileControl.HorizontalAlignment = System.Windows.HorizontalAlignment.Stretch;
			if (IncludeNotesIcon)
				VM.NotesURI = @"pack://application:,,,/GeneralUI;component/resources/Notes.png";
		}

		private void LoadAttachmentImages(clsQuotation Quote, clsLineItemMaster LIM, CombinedProductSelectionAndDECConfiguration Configuration)
		{
			if (Quote != null && Quote.QuoteAttachments != null && LIM != null)
			{
				// Walks the attachments from last to first, so tiles appear in reverse list order.
				for (int i = Quote.QuoteAttachments.Count - 1; i >= 0; i--)
				{
					QuoteAttachmentBase oAttachment = Quote.QuoteAttachments[i];
					bool bIsPhotoAttachment = oAttachment.AttachmentType == QuoteAttachmentType.Photo;
					bool bIsDrawingAttachment = oAttachment.AttachmentType == QuoteAttachmentType.Drawing;
					// Only photos and drawings match. If LineID is set, it must equal the master
					// ID. Otherwise LineItemMasterID must be non-empty and equal it, so an
					// attachment with both IDs empty is skipped.
					if ((bIsPhotoAttachment || bIsDrawingAttachment) && (oAttachment.LineID != Guid.Empty ? oAttachment.LineID == LIM.LineItemMasterID : (oAttachment.LineItemMasterID != Guid.Empty && oAttachment.LineItemMasterID == LIM.LineItemMasterID)))
					{
						// Data is fetched on demand. If the fetch throws or still leaves it
						// unloaded, only this attachment is skipped and the loop goes on.
						if (!oAttachment.DataLoaded)
							try
							{
								oAttachment.AttachmentData = Configuration.CenterpointApplicationObject.DataAccess.FillQuoteAttachmentData(oAttachment.AttachmentID, oAttachment.QuoteID, oAttachment.AttachmentHashCode);
								if (!oAttachment.DataLoaded)
									continue;
							}
							catch
							{
								continue;
							}
						if (oAttachment.AttachmentData != null)
						{
							byte[] oUnzippedAttachment;
							try
							{
								// Stored data is zipped, and a failed unzip skips the attachment.
								oUnzippedAttachment = Zip.UnZipDataByte(oAttachment.AttachmentData);
							}
							catch
							{
								continue;
							}
							if (oUnzippedAttachment != null)
							{
								AssessmentTileViewModel VM = new AssessmentTileViewModel();
								// "D" is the long date pattern of the current culture.
								VM.HeaderText = oAttachment.AttachmentCreatedDate.ToString("D");
								BitmapImage oBitmap = new BitmapImage();
								oBitmap.BeginInit();
								System.IO.MemoryStream ms = new System.IO.MemoryStream();
								ms.Write(oUnzippedAttachment, 0, oUnzippedAttachment.Length);
								ms.Position = 0;
								oBitmap.StreamSource = ms;
								oBitmap.EndInit();
								// Freezing makes the bitmap read-only, so it can be shared outside
								// the creating thread.
								oBitmap.Freeze();
								VM.AnswerImageURI = oBitmap;
								AssessmentTileControl oTileControl = new AssessmentTileControl(VM);
								ProcessNonColumnTileControl(VM, oTileControl, true, false);
								Panel oPanelParent = null;
								if (bIsPhotoAttachment)
									oPanelParent = panelPhotos;
								else if (bIsDrawingAttachment)
									oPanelParent = panelDrawings;
								// The tile carries its attachment so the click handler can hand it
								// to the large-image window.
								oTileControl.Tag = oAttachment;
								oTileControl.ImageClicked += AssessmentTileControl_ImageClicked;
								oPanelParent.Children.Add(oTileControl);
							}
						}
					}
				}
			}
			// Placeholder so the photo section is never empty.
			if (panelPhotos.Children.Count == 0)
			{
				AssessmentTileViewModel VM = new AssessmentTileViewModel();
				VM.HeaderText = "Line Photos";
				VM.AnswerText = "None";
				AssessmentTileControl oTileControl = new AssessmentTileControl(VM);
				ProcessNonColumnTileControl(VM, oTileControl, false, false);
				panelPhotos.Children.Add(oTileControl);
			}
			if (panelDrawings.Children.Count == 0)
			{
				AssessmentTileViewModel VM = new AssessmentTileViewModel();
				VM.HeaderText = "Line Drawings";
				VM.AnswerText = "None";
				AssessmentTileControl oTileControl = new AssessmentTileControl(VM);
				ProcessNonColumnTileControl(VM, oTileControl, false, false);
				panelDrawings.Children.Add(oTileControl);
			}
		}

		void AssessmentTileControl_ImageClicked(object sender, RoutedEventArgs e)
		{
			// Sender's Tag holds the attachment, because only tiles built in LoadAttachmentImages
			// subscribe to ImageClicked. ShowDialog blocks until the window closes.
			DisplayAttachmentImageLarge oForm = new DisplayAttachmentImageLarge((QuoteAttachmentBase)((UserControl)sender).Tag, m_oStyles);
			oForm.Owner = m_oParentWindow;
			oForm.ShowDialog();
		}

		/// <summary>
		/// Unparseable notes XML is treated like no notes, so only the "None" tile is shown.
		/// Otherwise each configured note type, in config order, can add one combined tile plus one
		/// tile per separated entry.
		/// </summary>
		private void LoadLineItemNotes(clsLineItem LI, CombinedProductSelectionAndDECConfiguration Configuration)
		{
			if (LI != null && !String.IsNullOrEmpty(LI.LINotes))
			{
				XmlDocument oLINoteXmlDoc = new XmlDocument();
				try
				{
					oLINoteXmlDoc.LoadXml(LI.LINotes);
				}
				catch
				{
					oLINoteXmlDoc = null;
				}
				if (oLINoteXmlDoc != null)
				{
					NoteStructureVersion oQuoteLiItemNoteStructureVersion = NotesHelper.GetDataStructure(oLINoteXmlDoc);
					for (int iLineItemNoteIndex = 0; iLineItemNoteIndex < Configuration.CenterpointAppConfig.QuoteNoteConfigs.Count; iLineItemNoteIndex++)
					{
						string strHeaderText = Configuration.CenterpointAppConfig.QuoteNoteConfigs[iLineItemNoteIndex].Name;
						string strText = null;
						string strModifiedDate = null;
						string strModifiedBy = null;
						string strNotes = null;
						// Note slots are 1-based here, so config index 0 reads note 1. The user
						// name argument matches no real user, so a signed note reads as locked
						// text: the tile shows the whole note.
						NotesHelper.DetermineNoteTextFromXML(oLINoteXmlDoc, iLineItemNoteIndex + 1, oQuoteLiItemNoteStructureVersion, Configuration.CenterpointAppConfig.NoteStructure, "!@#$NotARealUserName!@#$", ref strText, ref strModifiedBy, ref strModifiedDate, ref strNotes);
						// Null parts become empty, so the trim check below never sees null.
						strText = (strText ?? string.Empty) + (strNotes ?? string.Empty);
						// Whitespace-only text adds no combined tile.
						if (!String.IsNullOrEmpty(strText.Trim()))
						{
							AssessmentTileViewModel VM = new AssessmentTileViewModel();
							string strTitle = strHeaderText;
							if (!String.IsNullOrEmpty(strModifiedDate))
								strTitle += " - " + strModifiedDate + " - " + strModifiedBy;
							VM.HeaderText = strTitle;
							VM.AnswerText = strText;
							AssessmentTileControl oTileControl = new AssessmentTileControl(VM);
							ProcessNonColumnTileControl(VM, oTileControl, false, true);
							panelNotes.Children.Add(oTileControl);
						}
						if (!String.IsNullOrEmpty(strNotes))
						{
							// StringSplitOptions.None keeps empty pieces; the length check below
							// discards them.
							string[] strNoteEntries = strNotes.Split(new string[] { "//=======================================//" }, StringSplitOptions.None);
							foreach (string strNoteEntry in strNoteEntries)
								if (strNoteEntry.Length > 1) // handles extra character coming back at end
								{
									// The search starts at index 1, and the title runs from index
									// 1 to the newline, so the entry's first character is dropped.
									// For example, "\nHeader\nBody" gives break 7, title "Header"
									// and text "Body". An entry with no later newline is skipped.
									int iLineBreakIndex = strNoteEntry.IndexOf('\n', 1);
									if (iLineBreakIndex > 0)
									{
										string strFirstLine = strNoteEntry.Substring(1, iLineBreakIndex - 1);
										string strRemainingText = strNoteEntry.Substring(iLineBreakIndex + 1);
										if (!String.IsNullOrEmpty(strRemainingText))
										{
											AssessmentTileViewModel VM = new AssessmentTileViewModel();
											string strTitle = strHeaderText;
											if (!String.IsNullOrEmpty(strFirstLine))
												strTitle += " - " + strFirstLine;
											VM.HeaderText = strTitle;
											VM.AnswerText = strRemainingText;
											AssessmentTileControl oTileControl = new AssessmentTileControl(VM);
											ProcessNonColumnTileControl(VM, oTileControl, false, true);
											panelNotes.Children.Add(oTileControl);
										}
									}
								}
						}
					}
				}
			}
			// Placeholder when no note produced a tile.
			if (panelNotes.Children.Count == 0)
			{
				AssessmentTileViewModel VM = new AssessmentTileViewModel();
				VM.HeaderText = "Line Item Notes";
				VM.AnswerText = "None";
				AssessmentTileControl oTileControl = new AssessmentTileControl(VM);
				ProcessNonColumnTileControl(VM, oTileControl, false, false);
				panelNotes.Children.Add(oTileControl);
			}
		}
	}
}
