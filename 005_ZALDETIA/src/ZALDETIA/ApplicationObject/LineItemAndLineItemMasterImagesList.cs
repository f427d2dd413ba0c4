using System;
using System.Windows.Media.Imaging;

namespace ZALDETIA.ApplicationObject
{
	/// <summary>
	/// This class is used in place of an image list object. The application should use this class, and all associated objects, to get images to
	/// display inthe UI.
	/// </summary>
	public class LineItemAndLineItemMasterImagesList
	{
		#region Fields
		/// <summary>
		/// RootDirectory is joined to the file name with no separator added, so it must end with a
		/// path separator.
		/// </summary>
		private string RootDirectory;
		private string[] ImageNames;
		private BitmapImage[] Images;
		#endregion

		#region Constructor
		/// <summary>
		/// Creates an intialized instance of this class.
		/// </summary>
		/// <param name="RootDirectory">The absolute path to the directory that contains all of the line item images.</param>
		public LineItemAndLineItemMasterImagesList( string RootDirectory )
		{
			this.RootDirectory = RootDirectory;

			// The array position is the image index; LineItemControlImages values and the master
			// index mapping depend on this order, so entries must not be inserted or reordered.
			ImageNames = new string[]
			{
				@"NoNotes.bmp",							//	0
				@"HaveNotes.bmp",						//	1
				@"PreFinished.bmp",						// 	2
				@"XPValueAddLineNotPresent.ico",		//	3
				@"XPValueAddLinePresent.ico",			//	4
				@"XPPA.ico",							//  5
				@"XPBA.ico",							//  6
				@"XPBF.ico",							//  7
				@"HardError.ico",						//	8
				@"SoftError.ico",						//	9
				@"XPDontAllowCertify.ico",				//  10
				@"XPDontAllowOrder.ico",				//  11
				@"XPBackordered.ico",					//  12
				@"XPNotBackordered.ico",				//  13
				@"XPMfgStatusScheduled.ico",			//	14
				@"XPMfgStatusInProduction.ico",			//	15
				@"XPMfgStatusManufactured.ico",			//	16
				@"XPMfgStatusShipped.ico",				//	17
				@"XPMfgStatusInvoiced.ico",				//	18
				@"XPMfgStatusCanceled.ico",				//	19
				@"XPMfgStatusWaitingForParts.ico",		//  20
				@"XPMfgStatusUnkown.ico",				//  21
				@"XPOverride.ico",						//  22
				@"XPMfgStatusBackordered.ico",			//  23
				@"XPPriceUnLocked.ico",					//  24
				@"XPPriceLocked.ico",					//  25
				@"XPServiceOrder.ico",					//  26
				@"XPMissingPK.ico",						//  27
				@"XPInstallation.ico",					//  28
				@"XPInstallationNo.ico",				//  29
				@"XPHeldItems.ico",						//	30
				@"XPHeldItemsNo.ico",					//	31
				@"XPAttachment.ico",					//	32
				@"XPNoAttachment.ico",					//	33
				@"XPViewIcons.ico",						//	34
				@"XPViewImage.ico",						//	35
				@"XPSentToBackendSystem.ico",			//	36
				@"XPNotSentToBackendSystem.ico",		//	37
				@"XPExtendedWarranty.ico",				//	38
				@"XPRework.ico",						//	39
				@"Assessment.png",						//  40
				null,									//  41 PayToAddTreeViewItem: no image of its own
				@"ImageZoom.ico",						//  42
				@"ImageZoomSkip.ico",					//  43
				@"RepricedLine.ico",					//  44
				@"SpecialUnitDrawingSet.ico",			//  45
			};
			// Images load lazily on first request; a null slot means not loaded yet.
			Images = new BitmapImage[ ImageNames.Length ];
		}
		#endregion

		#region Public Methods
		/// <summary>
		/// Gets a line item image from the list by specifying an index. The method is defined to take an integer so that other objects
		/// don't reference this as an implicit contract. It if changes the implicit contract for this object should never depend on 
		/// a particular ordering, it should follow the method definition.
		/// </summary>
		/// <param name="Index">The zero based index for the image to retrieve.</param>
		/// <returns>The BitmapImage associated with the specified zero-based index. If the index doesn't exist then a null 
		/// BitmapImage is returned.</returns>
		public BitmapImage GetLineItemImage( int Index )
		{
			BitmapImage Image = null;
			// An out-of-range index returns null rather than throwing.
			if( ( Index >= 0 ) && ( Index < Images.Length ) )
			{
				Image = Images[ Index ];
				if( Image == null && ImageNames[ Index ] != null )
				{
					Image = new BitmapImage();
					Image.BeginInit();
					Image.UriSource = new Uri( RootDirectory + ImageNames[ Index ] );
					// A missing or unreadable file makes loading throw; the slot then stays null
					// and the next call tries again.
					Image.EndInit();
					// Freezing is required so one cached image can be shared across the UI and
					// background threads.
					Image.Freeze();	// Everything under this is now read only, and can then be accessed from multiple threads at once without protection.
					// The name is cleared once the image is cached, since a non-null slot means it
					// is never read again.
					ImageNames[ Index ] = null;
					// Two threads asking for the same image together can both load it; the last
					// one stored wins and both results stay usable.
					Images[ Index ] = Image;
				}
			}
			return Image;
		}
		
		/// <summary>
		/// Gets a line item image from the list.
		/// </summary>
		/// <param name="type">The type of image to retrieve.</param>
		/// <returns>The requested image. If the enum is invalid then null is returned.</returns>
		/// <remarks>This helper method still calls the other, so all caching work is inherited.</remarks>
		public BitmapImage GetLineItemImage( LineItemControlImages type )
		{
			return ( GetLineItemImage( System.Convert.ToInt32( type ) ) );
		}

		/// <summary>
		/// Gets a line item image from the list. The images correspond to the Master Table Images.
		/// </summary>
		/// <param name="Index">The index of the master table line item image.</param>
		/// <returns>The image associated with the specifed master table line item image.</returns>
		public BitmapImage GetLineItemMasterImage( int Index )
		{
			int iImageIndex = -1;
			// Master indexes 0 to 4 match list positions directly; 5 to 8 map to specific enum
			// images; any other value returns null.
			switch( Index )
			{
				case 0:
				case 1:
				case 2:
				case 3:
				case 4:
					iImageIndex = Index;
					break;

				case 5:
					iImageIndex = System.Convert.ToInt32( LineItemControlImages.XPServiceOrder );
					break;

				case 6:
					iImageIndex = System.Convert.ToInt32( LineItemControlImages.PayToAddTreeViewItem );
					break;

				case 7:
					iImageIndex = System.Convert.ToInt32( LineItemControlImages.XPViewImage );
					break;

				case 8:
					iImageIndex = System.Convert.ToInt32( LineItemControlImages.XPViewIcons );
					break;
			}

			if( iImageIndex != -1 )
			{
				return ( GetLineItemImage( iImageIndex ) );
			}
			else
			{
				return ( null );
			}
		}
		#endregion
	}
}
