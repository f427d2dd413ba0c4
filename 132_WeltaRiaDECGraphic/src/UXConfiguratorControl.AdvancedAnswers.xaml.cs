/*
 * Fills and orders the advanced-answer list of product matches: each priced search result becomes
 * an answer control that is inserted into a stack panel at the slot its price calls for under the
 * current sort mode, and a progress bar counts the additions. Before each step, the code checks
 * that the calling BackgroundWorker is still the current pricing worker and is not cancelling, so
 * results from a replaced or cancelled search are dropped. Additions and re-sorts take the same
 * write lock around the panel's children. Changing the sort combo box re-orders the existing
 * controls in place, and two helpers turn raw bytes or a file path into frozen bitmap images for
 * the controls.
 */
using System;
using System.IO;
using System.Windows;
using System.Windows.Forms;
using System.Windows.Media.Imaging;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.PerformanceData;
using WeltaRia.BusinessLogic;
using WeltaRia.Data;
using DataAccess_Constants = ZALDETIA.CommonLibrary.Constants;
using PPBL = WeltaRia.BusinessLogic;
using PPD = WeltaRia.Data;
using PPSL = WeltaRia.BusinessLogic;
using BitmapImage = System.Windows.Media.Imaging.BitmapImage;
using Color = System.Windows.Media.Color;
using DashStyle = System.Windows.Media.DashStyle;
using DashStyles = System.Windows.Media.DashStyles;
using FontFamily = System.Windows.Media.FontFamily;
using Image = System.Windows.Controls.Image;
using Point = System.Windows.Point;
using SolidColorBrush = System.Windows.Media.SolidColorBrush;
using Window = System.Windows.Window;
using MessageBox = System.Windows.Forms.MessageBox;
using System.Windows.Controls;
using System.Windows.Media;
using WeltaRia.UI;
using System.ComponentModel;
using System.Linq;
using System.Windows.Controls.Primitives;

namespace WeltaRia.DECGraphic
{
	/// <summary>
	/// Interaction logic for uxConfiguratorControl.xaml
	/// </summary>
	/// <history>
	/// 	[2/17/2009]	Created
	/// 	[3/30/2012]	WPF Version created
	/// </history>
	public partial class UXConfiguratorControl : System.Windows.Controls.UserControl, IUnitIsCompleteDisplayHost
	{
		#region Advanced Answers

		/// <summary>
		/// Hides the progress bar and refreshes the match total only when the given worker is still
		/// the current pricing worker; when both are null the test passes and there is no
		/// cancellation to check.
		/// </summary>
		private void UpdateProductMatchTotal(BackgroundWorker oWorker)
		{
			if (oWorker == m_oProductMatchPricingWorker)
			{
				if (m_oProductMatchPricingWorker == null || !m_oProductMatchPricingWorker.CancellationPending)
				{
					this.pgbAdvancedAnswerProgress.Visibility = Visibility.Collapsed;
					RefreshProductMatchTotal();
				}
			}
		}

		/// <summary>
		/// Advances the progress bar by one per answer added, under the same current-worker and
		/// cancellation test as UpdateProductMatchTotal.
		/// </summary>
		private void IncrementAdvancedAnswerProgress(BackgroundWorker worker)
		{
			if (worker == m_oProductMatchPricingWorker)
			{
				if (worker == null || !worker.CancellationPending)
				{
					this.pgbAdvancedAnswerProgress.Value += 1;
				}
			}
		}

		private void AddAdvancedAnswer(BackgroundWorker worker, NomenclatureSearchResult result, CustomerPricingOutput price, BitmapImage productImage, BitmapImage brandImage)
		{
			try
			{
				// A result from a superseded or cancelling search is discarded before any control
				// is built.
				if (m_oProductMatchPricingWorker != worker) return;
				if (worker != null)
				{
					if (worker.CancellationPending) return;
				}

				AdvancedAnswerControlWPF answerControl = CreateAdvancedAnswerControl();

				answerControl.AnswerTitle = result.WindowSetName;
				answerControl.AnswerDescription = result.Description;
				// The tag gets a fresh Guid per control, so two answers for the same window set
				// and brand still carry distinct identifiers.
				AnswerTag answerTag = new()
				{
					UniqueIdentifier = Guid.NewGuid(),
					BrandID = result.BrandID,
					IntID = result.WindowSetID
				};

				answerControl.AnswerTag = answerTag;

				// The publish version row appears only when the setting is on, the result has a
				// brand, that brand has a data-access entry, and its version is above zero.
				if (Configuration.CenterpointAppConfig.ShowPublishVersion && answerTag.BrandID.HasValue && Configuration.AllDataAccess.All.ContainsKey(answerTag.BrandID.Value))
				{
					int nPublishVersion = Configuration.AllDataAccess.All[answerTag.BrandID.Value].GetPublishVersion();

					if (nPublishVersion > 0)
					{
						answerControl.PublishVersionRowVisibility = Visibility.Visible;
						answerControl.PublishVersion = $"{DecGraphicResources.Strings.Version}{nPublishVersion}";
					}
				}

				// A null image leaves the matching slot of the control untouched.
				if (productImage != null)
				{
					answerControl.SetImage(productImage, false);
				}

				if (brandImage != null)
				{
					answerControl.SetImage(brandImage, true);
				}

				// Valid pricing output wins, showing TBD or the total as currency; otherwise a
				// positive search-result price is shown but flagged FakePrice; otherwise the value
				// is 0 with a prompt to keep configuring. For example, invalid pricing with
				// result.Price 125 gives value 125 and the price name followed by 125 in currency
				// format.
				double p;
				string s;
				if (price != null && price.PricingValid)
				{
					// The numeric value used for sorting is TotalPrice even when the text shows
					// TBD.
					p = price.TotalPrice;

					if (price.IsTBDPrice)
						s = DecGraphicResources.Strings.TBD;
					else
						s = price.TotalPrice.ToString("c");

					s = $"{Configuration.ConfiguratorAppConfig.ProductSearchPriceName} {s}";
				}
				else if (result.Price > 0)
				{
					p = result.Price;

					s = $"{Configuration.ConfiguratorAppConfig.ProductSearchPriceName} {result.Price.ToString("c")}";

					answerControl.FakePrice = true;
				}
				else
				{
					p = 0;

					s = DecGraphicResources.Strings.ContinueConfiguringForAPrice;
				}

				answerControl.AnswerPrice = s;
				answerControl.AnswerPriceValue = p;
				answerControl.AnswerPriceColumnText = s;

				// This lock is shared with ResortAdvancedAnswers, so no control is inserted while
				// the panel is being re-ordered.
				try
				{
					m_oAdvancedAnswerLock.EnterWriteLock();

					AddSortedAdvancedAnswerControl(worker, answerControl, m_eAdvancedAnswerSortMode, null);
				}
				finally
				{
					m_oAdvancedAnswerLock.ExitWriteLock();
				}

				IncrementAdvancedAnswerProgress(worker);
			}
			catch { }
		}

		/// <summary>
		/// Inserts a control at the position that keeps the panel ordered by AnswerPriceValue for
		/// the given sort mode. With sortedItemCount set, only that many leading children are
		/// scanned and the default slot is right after them; with null, every child is scanned and
		/// the default is the end. Ties go after equal prices: with 10, 20, 30 sorted low-to-high,
		/// a new 20 lands at index 2.
		/// </summary>
		private void AddSortedAdvancedAnswerControl
		(
			BackgroundWorker worker,
			AdvancedAnswerControlWPF answerToAdd,
			AdvancedAnswerSortType sortMode,
			int? sortedItemCount
		)
		{
			// Index position of where to insert our new AnswerControl.
			int? nIndexAt = null;

			if (sortMode != AdvancedAnswerSortType.None)
			{
				// ++++ determine where to insert ourselves to maintain sorted list
				int nExistingCount;
				if (sortedItemCount.HasValue)
				{
					nExistingCount = sortedItemCount.Value;
					nIndexAt = sortedItemCount;
				}
				else
				{
					nExistingCount = stackPanelItems.Children.Count;
				}

				for (int i = 0; i < nExistingCount; ++i)
				{
					// Leaving here on a replaced or cancelling worker returns without inserting
					// the control.
					if (m_oProductMatchPricingWorker != worker) return;
					if (worker != null)
					{
						if (worker.CancellationPending) return;
					}

					AdvancedAnswerControlWPF answerExisting = (AdvancedAnswerControlWPF)stackPanelItems.Children[i];

					if (sortMode == AdvancedAnswerSortType.PriceLowToHigh)
					{
						// insert at index where our new price is less than existing (or at end)
						if (answerExisting.AnswerPriceValue > answerToAdd.AnswerPriceValue)
						{
							nIndexAt = i; break;
						}
					}
					else if (sortMode == AdvancedAnswerSortType.PriceHighToLow)
					{
						// insert at index where our new price is greater than existing (or at end)
						if (answerExisting.AnswerPriceValue < answerToAdd.AnswerPriceValue)
						{
							nIndexAt = i; break;
						}
					}
				}
			}
			// No slot found, or a slot at or past the current count, appends instead.
			if (nIndexAt.HasValue && nIndexAt.Value < stackPanelItems.Children.Count)
			{
				// insert at specific index position
				stackPanelItems.Children.Insert(nIndexAt.Value, answerToAdd);
			}
			else
			{
				// insert at the end
				stackPanelItems.Children.Add(answerToAdd);
			}
		}

		/// <summary>
		/// Get a BitmapImage from a raw byte[] image
		/// </summary>
		/// <history>
		/// 	[3/28/2012] Created
		/// </history>
		private BitmapImage GetBitmapImage(byte[] imageByteArray)
		{
			// Null input yields null; otherwise the bytes are decoded through a MemoryStream set
			// to its start.
			BitmapImage objBitmapImage = null;

			if (imageByteArray != null)
			{
				MemoryStream oStream = new(imageByteArray) { Position = 0 };

				objBitmapImage = new BitmapImage();
				objBitmapImage.BeginInit();
				objBitmapImage.StreamSource = oStream;
				objBitmapImage.EndInit();

				// Freezing makes the image read-only so it can be used from a thread other than
				// the one that decoded it.
				objBitmapImage.Freeze();
			}

			return objBitmapImage;
		}

		/// <summary>
		/// Get a BitmapImage from a image file name and optional image path
		/// </summary>
		/// <history>
		/// 	[3/28/2012] Created
		/// </history>
		private BitmapImage GetBitmapImage(string imageName, string imagePath)
		{
			// Null comes back when the name is empty, the file does not exist, or loading throws.
			BitmapImage objBitmapImage = null;

			if (!string.IsNullOrEmpty(imageName))
			{
				string sImageFilePath;

				if (!string.IsNullOrEmpty(imagePath))
				{
					// A backslash is added only when missing, so path C:\img or C:\img\ with name
					// a.png both give C:\img\a.png.
					if (!imagePath.EndsWith("\\"))
					{
						imagePath += @"\";
					}

					sImageFilePath = imagePath + imageName;
				}
				else
				{
					sImageFilePath = imageName;
				}

				if (File.Exists(sImageFilePath))
				{
					try
					{
						// The Uri constructor needs an absolute path; a relative one throws and
						// ends in the catch below as null.
						Uri objUri = new(sImageFilePath);

						objBitmapImage = new BitmapImage();
						objBitmapImage.BeginInit();
						objBitmapImage.UriSource = objUri;
						objBitmapImage.EndInit();

						objBitmapImage.Freeze();
					}
					catch
					{
						//this happens a lot and is ignored to reduce error log entries.
						objBitmapImage = null;
					}
				}
			}

			return objBitmapImage;
		}

		private void cboAdvancedAnswerSort_SelectionChanged(object sender, System.Windows.Controls.SelectionChangedEventArgs e)
		{
			// Each combo item's Tag holds its AdvancedAnswerSortType; untagged items are ignored.
			// The old mode is passed on so the re-sort knows whether the panel was unsorted.
			ComboBoxItem oComboBoxItem = (ComboBoxItem)cboAdvancedAnswerSort.SelectedItem;

			if (oComboBoxItem != null && oComboBoxItem.Tag != null)
			{
				AdvancedAnswerSortType oldSortMode = m_eAdvancedAnswerSortMode;
				m_eAdvancedAnswerSortMode = (AdvancedAnswerSortType)oComboBoxItem.Tag;

				ResortAdvancedAnswers(oldSortMode, m_eAdvancedAnswerSortMode);
			}
		}

		/// <summary>
		/// Re-orders the existing controls in place; switching to None does nothing. Each pass
		/// removes the last child and puts it at index nExistingItem. From an unsorted panel this
		/// works as an insertion sort into the already-sorted leading part; from a previous sort it
		/// reverses the list, e.g. 10, 20, 30 becomes 30, 10, 20, then 30, 20, 10.
		/// </summary>
		private void ResortAdvancedAnswers(AdvancedAnswerSortType oldSortMode, AdvancedAnswerSortType newSortMode)
		{
			// the menu may be a little laggy when we're adding controls dynamically, so ignore anything but actual changes
			if (oldSortMode != newSortMode &&
				newSortMode != AdvancedAnswerSortType.None
			 && stackPanelItems != null)
			{
				try
				{
					if (Configuration.ConfiguratorAppObject != null &&
						Configuration.ConfiguratorAppObject.RecordPerformanceData &&
						AddPerformanceDataStatic.AddPerformanceDataObject != null)
					{
						AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceRecordOperationTotals(
							OperationType.PartialProductMatchListResort,
							true,
							ConfiguratorTypes.ErrorCode,
							1,
							true);
					}

					m_oAdvancedAnswerLock.EnterWriteLock();

					// disable the menu as we change the sort. If it's enabled, we can race
					// the menu SelectionChanged event and get into some funky states.
					cboAdvancedAnswerSort.IsEnabled = false;

					// nMax stays fixed because each removal is matched by an insert, so the child
					// count never changes and index nMax always holds the next unprocessed
					// control.
					int nMax = stackPanelItems.Children.Count - 1;

					for (int nExistingItem = 0; nExistingItem < stackPanelItems.Children.Count; ++nExistingItem)
					{
						if (m_oProductMatchPricingWorker != null)
						{
							// A cancellation returns through the finally block, which still
							// releases the lock and re-enables the combo box.
							if (m_oProductMatchPricingWorker.CancellationPending) return;
						}

						AdvancedAnswerControlWPF oAdvancedAnswerControl = (AdvancedAnswerControlWPF)stackPanelItems.Children[nMax];

						// remove all items
						stackPanelItems.Children.RemoveAt(nMax);

						// Passing nExistingItem as the sorted count makes the scan cover only the
						// controls already placed in this loop.
						if (oldSortMode == AdvancedAnswerSortType.None)
						{
							// we're previously unsorted; we were just adding the item to the end of the pipe.
							// this time we'll sort.
							AddSortedAdvancedAnswerControl(m_oProductMatchPricingWorker,
								oAdvancedAnswerControl, newSortMode, nExistingItem);
						}
						else
						{
							// simply re-insert the control at the same spot; we've sorted previously
							stackPanelItems.Children.Insert(nExistingItem, oAdvancedAnswerControl);
						}
					}
				}
				catch { }
				finally
				{
					m_oAdvancedAnswerLock.ExitWriteLock();
					cboAdvancedAnswerSort.IsEnabled = true;
				}
			}
		}

		#endregion
	}
}
