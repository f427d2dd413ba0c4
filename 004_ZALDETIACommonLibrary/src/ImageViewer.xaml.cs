using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Forms;
using System.Windows.Input;
using System.Windows.Media.Imaging;

using ZALDETIA.CommonLibrary.UI;

using Application = System.Windows.Forms.Application;
using Button = System.Windows.Controls.Button;
using Cursors = System.Windows.Input.Cursors;
using MouseEventArgs = System.Windows.Input.MouseEventArgs;

namespace ZALDETIA.CommonLibrary
{
	/// <summary>
	/// Interaction logic for ImageViewer.xaml
	/// </summary>
	public partial class ImageViewer : System.Windows.Controls.UserControl
	{
		#region Constants

		// + File Size(s).
		private const int SMALL_WIDTH = 36;
		private const int SMALL_HEIGHT = 36;
		private const int MEDIUM_WIDTH = 75;
		private const int MEDIUM_HEIGHT = 75;
		private const int LARGE_WIDTH = 125;
		private const int LARGE_HEIGHT = 125;
		// THIS IS THE NUMBER OF IMAGES TO LOAD IN EACH CHUNK.
		private const int CONTAINER_SIZE = 300;
		#endregion

		#region Properties.

		// Used to capture the brand name when called from P&P Configurator.
		public string CurrentBrand
		{ get; set; }
		#endregion
		#region Class Variables

		// Used to determine if no images have been found in folders or its subfolders.
		private bool m_bNoImagesFound;
		private BackgroundWorker m_oBackgroundWorker;
		// Used to check if background process is finished.
		private bool m_bIsProcessFinished = true;
		// Used for lazy loading of images.
		private List<string> m_lLoadedImages;
		/// <summary>
		/// Counts thumbnails added in the current chunk only. It is reset for every run and is
		/// never above CONTAINER_SIZE.
		/// </summary>
		private int m_iImageCount;
		#endregion

		#region Constructor

		public ImageViewer( )
		{
			InitializeComponent();
			m_lLoadedImages = new List<string>();
		}
		#endregion

		#region Event Handlers

		private void cmdViewImages_Click( object sender,
			System.Windows.RoutedEventArgs e )
		{
			if( !string.IsNullOrEmpty(
				txtDirectory.Text ) )
			{
				// This must run before IsBusy is read, because the worker is null until the first
				// call.
				CheckWorkThread();

				if( m_bIsProcessFinished &&
					!m_oBackgroundWorker.IsBusy )
				{
					// An empty list makes DoLoadImage treat the run as a fresh load, so the panel is
					// cleared instead of appended to.
					m_lLoadedImages.Clear();
					// DoWork unpacks index 0 as the folder string and index 1 as the subfolder
					// flag, so this order must match.
					m_oBackgroundWorker.RunWorkerAsync(
						new object[ ] { txtDirectory.Text,
									chkSubfolders.IsChecked.Value } );
				}
			}
		}

		private void chkSubfolders_Checked( object sender,
			System.Windows.RoutedEventArgs e )
		{
			if( !string.IsNullOrEmpty(
				txtDirectory.Text ) )
			{
				CheckWorkThread();
				if( m_bIsProcessFinished &&
					!m_oBackgroundWorker.IsBusy )
				{
					m_lLoadedImages.Clear();
					m_oBackgroundWorker.RunWorkerAsync(
						new object[ ] { txtDirectory.Text,
									chkSubfolders.IsChecked.Value } );
				}
			}
		}

		/// <summary>
		/// Checks for null object or if had been disposed.
		/// </summary>
		private void CheckWorkThread()
		{
			if( m_oBackgroundWorker == null )
			{
				// The worker is reused, so handlers are attached only here. Attaching them on
				// every call would run each load more than once.
				m_oBackgroundWorker = new BackgroundWorker();
				m_oBackgroundWorker.DoWork +=
					new DoWorkEventHandler(
						m_oBackgroundWorker_DoWork );
				m_oBackgroundWorker.
					RunWorkerCompleted +=
					new RunWorkerCompletedEventHandler(
						m_oBackgroundWorker_RunWorkerCompleted );
			}
		}

		private void m_oBackgroundWorker_RunWorkerCompleted( object sender,
			RunWorkerCompletedEventArgs e )
		{
			// After every chunk, including "Load more", the view returns to the top.
			m_bIsProcessFinished = true;
			if( e.Error != null )
			{
				svImagesScroller.ScrollChanged -=
					svImagesScroller_ScrollChanged;
				svImagesScroller.ScrollChanged +=
					svImagesScroller_ScrollChanged;
			}
			svImagesScroller.ScrollToTop();
		}

		private void m_oBackgroundWorker_DoWork( object sender,
			DoWorkEventArgs e )
		{
			string sDirectory = ( string )( e.Argument as object[ ] )[ 0 ];
			bool bIncludeSubFolders = ( bool )(
				e.Argument as object[ ] )[ 1 ];

			m_bIsProcessFinished = false;

			///NOTE:
			/// DO NOT CLEAR THE ITEMS OUTSIDE OF THIS THREAD BECAUSE IT WILL CAUSE
			/// EXCEPTION IF THERE ARE ITEMS IN THE CONTROL BEING ADDED, BECAUSE OF
			/// THREADING.
			DoLoadImage( sDirectory, bIncludeSubFolders );
		}

		private void LoadImagesMain( string directory,
			bool includeSubfolders,
			bool ClearItems )
		{

			if( Directory.Exists( directory ) )
			{
				///NOTE:
				/// DO NOT CLEAR THE ITEMS OUTSIDE OF THIS METHOD BECAUSE THIS CAN CAUSE
				/// EXCEPTION IF THERE ARE ITEMS IN THE CONTROL BEING ADDED, BECAUSE OF
				/// THREADING.

				if( ClearItems &&
					m_iImageCount > 0 )
				{
					ClearImages();
				}

				m_bNoImagesFound = false;
				m_iImageCount = 0;
				// The end-of-list check is off while a chunk loads and comes back after sizing, so
				// added images cannot raise it mid-chunk.
				svImagesScroller.ScrollChanged -=
					svImagesScroller_ScrollChanged;
				// Walks depth-first: this folder's files, then each subfolder in GetDirectories
				// order.
				LoadImages( directory, includeSubfolders );

				// Set image size
				Dispatcher.Invoke(
					new Action( ( ) => SetImageSize() )
				);
				svImagesScroller.ScrollChanged +=
					svImagesScroller_ScrollChanged;
			}
		}

		private void LoadImages( string directory,
			bool includeSubfolders )
		{
			// A folder that cannot be listed throws outside the per-image try. That ends the run,
			// and the error reaches RunWorkerCompleted as e.Error.
			string[ ] sFiles = Directory.GetFiles( directory );

			for( int i = 0; i < sFiles.Length; i++ )
			{
				string sFile = sFiles[ i ];
				BitmapImage oBitmapImage = null;
				// Each chunk rescans from the start and skips paths already shown. With 700
				// images, chunk one adds 1-300, chunk two adds 301-600 and chunk three adds
				// 601-700.
				if( IsImageFile( sFile ) &&
					!m_lLoadedImages.Contains( sFile ) )
				{
					// Files past the limit are still enumerated but not loaded.
					if( m_iImageCount < CONTAINER_SIZE )
					{
						try
						{
							// Dispatcher is needed because BitmapImage object is processed in background
							// and UI componenets cannot be accessed by another thread.
							Dispatcher.Invoke(
							new Action( ( ) =>
							{
								oBitmapImage = new BitmapImage();
								oBitmapImage.BeginInit();
								oBitmapImage.UriSource =
									new Uri( sFile );
								oBitmapImage.EndInit();

								Image imageImage = new Image();
								imageImage.Source = oBitmapImage;
								imageImage.Margin = new Thickness( 5 );
								imageImage.MouseEnter +=
									Image_MouseEnter;
								imageImage.MouseLeave +=
									Image_MouseLeave;
								imageImage.MouseLeftButtonUp +=
									Image_MouseLeftButtonUp;
								imageImage.ToolTip =
									Strings.ClickToEnlarge +
									Environment.NewLine + sFile;

								wpImages.Children.Add( imageImage );
							} )
								);

							// This is reached only when Invoke returns without throwing. A failing
							// file is neither counted nor remembered, and the next chunk tries it
							// again.
							m_lLoadedImages.Add( sFile );
							m_iImageCount++;
						}
						catch( Exception ) { }
					}
				}
			}

			// + If user selects to include images in subfolders, do so.
			if( includeSubfolders )
			{
				DirectoryInfo oDirInfo = new DirectoryInfo( directory );
				foreach( DirectoryInfo subDir in oDirInfo.GetDirectories() )
				{
					// Passing true carries the search through every nesting level.
					LoadImages( subDir.FullName, true );
				}
			}
		}

		private void Image_MouseLeftButtonUp( object sender,
			MouseButtonEventArgs e )
		{
			// The thumbnail's own BitmapImage is reused for the enlarged view. This relies on
			// every thumbnail source being a file-backed BitmapImage.
			BitmapImage bmpImageSource =
				( BitmapImage )( ( Image )e.MouseDevice.Target ).Source;
			string s = bmpImageSource.UriSource.LocalPath;
			DisplayedImage.Source = bmpImageSource;
			txtFile.Text = s;

			// Set visibility of controls.
			grdImageList.Visibility = Visibility.Collapsed;
			grdSingleImage.Visibility = Visibility.Visible;
		}

		private void Image_MouseEnter( object sender,
			MouseEventArgs e )
		{
			Cursor = Cursors.Hand;
		}

		private void Image_MouseLeave( object sender,
			MouseEventArgs e )
		{
			Cursor = Cursors.Arrow;
		}

		private bool IsImageFile( string fileName )
		{
			bool bIsImage = false;
			// Takes the text after the last dot, case-insensitively, so "a.b.JpG" matches. A name
			// with no dot is compared whole. ".jpeg" does not match.
			string sFileName =
				fileName.Substring(
					fileName.LastIndexOf( '.' ) + 1
				).ToUpper();
			if( sFileName == "PNG" ||
				sFileName == "JPG" ||
				sFileName == "GIF" ||
				sFileName == "BMP" )
			{
				bIsImage = true;
			}

			return bIsImage;
		}

		private void SetImageSize()
		{
			if( !m_bNoImagesFound )
			{
				// The slider snaps to 0, 1 and 2, so exact comparison holds. These give square
				// cells of 36, 75 and 125.
				if( slImageSize.Value == 0 )
				{
					wpImages.ItemHeight = SMALL_HEIGHT;
					wpImages.ItemWidth = SMALL_WIDTH;
				}
				else if( slImageSize.Value == 1 )
				{
					wpImages.ItemHeight = MEDIUM_HEIGHT;
					wpImages.ItemWidth = MEDIUM_WIDTH;
				}
				else if( slImageSize.Value == 2 )
				{
					wpImages.ItemHeight = LARGE_HEIGHT;
					wpImages.ItemWidth = LARGE_WIDTH;
				}
			}
		}

		private void cmdChooseDir_Click( object sender,
			System.Windows.RoutedEventArgs e )
		{
			FolderBrowserDialog dial = new FolderBrowserDialog();
			dial.ShowNewFolderButton = false;

			// The folder cannot be changed while a load runs.
			if( m_oBackgroundWorker != null && m_oBackgroundWorker.IsBusy )
			{
				return;
			}

			if( Directory.Exists( txtDirectory.Text ) )
			{
				dial.SelectedPath = txtDirectory.Text;
			}

			if( dial.ShowDialog() == DialogResult.OK )
			{
				txtDirectory.Text = dial.SelectedPath;
			}
		}

		private void UserControl_Loaded( object sender,
			System.Windows.RoutedEventArgs e )
		{
			if( !String.IsNullOrEmpty( CurrentBrand ) )
			{
				// With brand "Brand" this gives StartupPath\Configurators\PP\Images\Brand.
				txtDirectory.Text = Application.StartupPath
					+ string.Format(
						"\\Configurators\\PP\\Images\\{0}",
						CurrentBrand
					);
			}
			else
			{
				txtDirectory.Text = Application.StartupPath
					+ string.Format(
						"\\Configurators\\PP\\Images\\" );
			}

			// 0 is already the slider's value, so only positive saved sizes need applying. Setting
			// the value also raises ValueChanged, which resizes.
			if( Properties.Settings.Default.ImageSize > 0 )
			{
				slImageSize.Value = Properties.Settings.Default.ImageSize;
			}
		}

		private void UserControl_Unloaded( object sender,
			System.Windows.RoutedEventArgs e )
		{
			Properties.Settings.Default.ImagesDirectory =
				txtDirectory.Text;
			Properties.Settings.Default.IncludeSubDirectories =
				chkSubfolders.IsChecked.Value;
			Properties.Settings.Default.ImageSize = ( int )slImageSize.Value;
			Properties.Settings.Default.Save();
		}

		private void slImageSize_ValueChanged( object sender,
			System.Windows.RoutedPropertyChangedEventArgs<double> e )
		{
			SetImageSize();
		}

		private void DoLoadImage( string directoryPath,
			bool includeSubFolders )
		{
			if( Directory.Exists( directoryPath ) )
			{
				///NOTE:
				/// DO NOT CLEAR THE ITEMS OUTSIDE OF THIS METHOD BECAUSE THIS CAN CAUSE
				/// EXCEPTION IF THERE ARE ITEMS IN THE CONTROL BEING ADDED, BECAUSE OF
				/// THREADING.
				bool bClearItems = true;

				// A non-empty list means "Load more" is continuing, so the existing thumbnails
				// stay.
				if( m_lLoadedImages.Count > 0 )
					bClearItems = false;

				LoadImagesMain(
					directoryPath,
					includeSubFolders,
					bClearItems );
			}
		}

		private void ClearImages()
		{
			Dispatcher.Invoke(
				new Action( ( ) =>
				{
					wpImages.Children.Clear();
					m_bNoImagesFound = false;
				} )
			);
		}

		private void DisplayedImage_MouseUp( object sender,
			MouseButtonEventArgs e )
		{
			grdImageList.Visibility = Visibility.Visible;
			grdSingleImage.Visibility = Visibility.Collapsed;
		}

		private void svImagesScroller_ScrollChanged( object sender,
			ScrollChangedEventArgs e )
		{
			// Detect if the scroll bar has reached the end.
			if( e.ViewportHeight + e.VerticalOffset == e.ExtentHeight )
			{
				// Shown only when the last chunk was full. With exactly 300 images the button
				// appears once, and the next chunk adds none.
				if( m_lLoadedImages.Count >= CONTAINER_SIZE &&
					m_iImageCount >= CONTAINER_SIZE )
				{
					// Show another chunk for loading images.
					btnMessage.Visibility = Visibility.Visible;
				}
			}
		}

		private void btnMessage_Click( object sender,
			System.Windows.RoutedEventArgs e )
		{
			// The button is hidden first and reappears only at the next scroll to the end. Clicks
			// while a chunk is loading are ignored.
			btnMessage.Visibility = Visibility.Collapsed;
			if( m_bIsProcessFinished &&
				m_oBackgroundWorker != null &&
				!m_oBackgroundWorker.IsBusy )
			{
				// Fetch another chunk of images.
				m_oBackgroundWorker.RunWorkerAsync(
					new object[ ] { txtDirectory.Text,
									chkSubfolders.IsChecked.Value } );
			}
		}

		private void btnClose_Click( object sender,
			System.Windows.RoutedEventArgs e )
		{
			grdImageList.Visibility = Visibility.Visible;
			grdSingleImage.Visibility = Visibility.Collapsed;
		}
		#endregion Event Handlers
	}
}
