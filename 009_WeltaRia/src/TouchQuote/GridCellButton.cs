/*
 * Extends the standard button with registered dependency properties that describe a grid cell:
 * header or data, column kind, divider, canceled or mismatch state, image styles, integer image
 * types and two image sources. The class itself holds no logic; each value lives in the dependency
 * property system so that styles, triggers and bindings can read and set it. The code that builds
 * the grid sets these values and decides which flags apply to each cell.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;


namespace WeltaRia.TouchQuote
{
	internal class GridCellButton : Button
	{
		/// <summary>
		/// Each property is registered without metadata, so an unset value falls back to its type
		/// default: false for the flags, 0 for the image types and null for the styles and image
		/// sources.
		/// </summary>
		public static DependencyProperty IsHeaderProperty = DependencyProperty.Register("IsHeader", typeof(bool), typeof(GridCellButton));
		public static DependencyProperty HasHorizontalDividerProperty = DependencyProperty.Register("HasHorizontalDivider", typeof(bool), typeof(GridCellButton));
		public static DependencyProperty ImageButtonStyleProperty = DependencyProperty.Register("ImageButtonStyle", typeof(Style), typeof(GridCellButton));
        public static DependencyProperty ImageStyleProperty = DependencyProperty.Register("ImageStyle", typeof(Style), typeof(GridCellButton));
        public static DependencyProperty ImageTypeProperty = DependencyProperty.Register("ImageType", typeof(int), typeof(GridCellButton));
        public static DependencyProperty MullImageTypeProperty = DependencyProperty.Register("MullImageType", typeof(int), typeof(GridCellButton));
		public static DependencyProperty IsFirstColumnProperty = DependencyProperty.Register("IsFirstColumn", typeof(bool), typeof(GridCellButton));
		public static DependencyProperty IsLineNumberColumnProperty = DependencyProperty.Register("IsLineNumberColumn", typeof(bool), typeof(GridCellButton));
		public static DependencyProperty IsCheckboxColumnProperty = DependencyProperty.Register("IsCheckboxColumn", typeof(bool), typeof(GridCellButton));
		public static DependencyProperty IsPriceColumnProperty = DependencyProperty.Register("IsPriceColumn", typeof(bool), typeof(GridCellButton));
		public static DependencyProperty IsCanceledProperty = DependencyProperty.Register("IsCanceled", typeof(bool), typeof(GridCellButton));
		public static DependencyProperty UnbuiltImageProperty= DependencyProperty.Register("UnbuiltImage", typeof(ImageSource), typeof(GridCellButton));
		public static DependencyProperty HasMismatchProperty = DependencyProperty.Register("HasMismatch", typeof(bool), typeof(GridCellButton));
		public static DependencyProperty MullImageProperty = DependencyProperty.Register("MullImage", typeof(ImageSource), typeof(GridCellButton));
		
		/// <summary>
		/// The wrappers only forward to GetValue and SetValue; WPF bindings and style setters write
		/// the dependency property directly, so any logic added here would be skipped for those
		/// writes.
		/// </summary>
		public bool HasMismatch
		{
			get { return (bool)GetValue(HasMismatchProperty);}
			set { SetValue(HasMismatchProperty, value);}
		}

		public bool IsCanceled
		{
			get { return (bool)GetValue(IsCanceledProperty);}
			set { SetValue(IsCanceledProperty, value);}
		}

		public bool IsPriceColumn
		{
			get { return (bool)GetValue(IsPriceColumnProperty);}
			set { SetValue(IsPriceColumnProperty, value);}
		}

		public bool IsCheckboxColumn
		{
			get { return (bool)GetValue(IsCheckboxColumnProperty);}
			set { SetValue(IsCheckboxColumnProperty, value);}
		}

		public bool IsLineNumberColumn
		{
			get { return (bool)GetValue(IsLineNumberColumnProperty);}
			set { SetValue(IsLineNumberColumnProperty, value);}
		}

		public bool IsFirstColumn
		{
			get { return (bool)GetValue(IsFirstColumnProperty);}
			set { SetValue(IsFirstColumnProperty, value);}
		}

		public bool IsHeader
		{
			get { return (bool)GetValue(IsHeaderProperty);}
			set { SetValue(IsHeaderProperty, value);}
		}

		public bool HasHorizontalDivider
		{
			get { return (bool)GetValue(HasHorizontalDividerProperty);}
			set { SetValue(HasHorizontalDividerProperty, value);}
		}

        /// <summary>
        /// The two Style values are only stored here; nothing in this class applies them, so they
        /// take effect only where a template or binding reads them.
        /// </summary>
        public Style ImageStyle
        {
            get { return (Style)GetValue(ImageStyleProperty); }
            set { SetValue(ImageStyleProperty, value); }
        }

        public Style ImageButtonStyle
        {
            get { return (Style) GetValue(ImageButtonStyleProperty); }
            set { SetValue(ImageButtonStyleProperty, value); }
        }

        /// <summary>
        /// ImageType and MullImageType are plain integers with no range check; the meaning of each
        /// number is decided by whatever reads them.
        /// </summary>
        public Int32 ImageType
        {
          get { return (Int32) GetValue(ImageTypeProperty); }
          set { SetValue(ImageTypeProperty, value); }
        } 
       
        public Int32 MullImageType
        {
            get { return (Int32)GetValue(MullImageTypeProperty); }
            set { SetValue(MullImageTypeProperty, value); }
        }

        public ImageSource MullImage
        {
            get { return (ImageSource)GetValue(MullImageProperty); }
            set { SetValue(MullImageProperty, value); }
        }

        /// <summary>
        /// UnbuiltImage and MullImage stay null until assigned.
        /// </summary>
        public ImageSource UnbuiltImage
		{
			get { return (ImageSource)GetValue(UnbuiltImageProperty);}
			set { SetValue(UnbuiltImageProperty, value);}
		}
	}
}
