/*
 * Builds resource-dictionary keys by joining enum member names, and uses them to pick a Style for
 * each part of a line item layout. Every Apply method makes four keys for one element: a general
 * base key, a base key narrowed by a column, row or icon name, and the same two with a custom
 * prefix. GetStyle checks them from most to least specific, custom before base. The Apply method
 * assigns whatever GetStyle returns, so the element's Style becomes null when no key matches or
 * the dictionary is null. Keys depend only on enum member names, never on their numeric values.
 */
using ZALDETIA.CommonLibrary;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;

namespace DorroTo.LineItemControl
{
    public static class StyleHelper
    {
        /// <summary>
        /// The member name, not the number, becomes the first key segment, so renaming Base or
        /// Custom changes every key the resource dictionaries must define.
        /// </summary>
        public enum StyleTypes
        {
            Base = 0,
            Custom = 1
        }

        /// <summary>
        /// Member names form the second key segment and identify the kind of element being styled.
        /// </summary>
        public enum StyleTargets 
        { 
            ColumnDefinition,
            GridSplitter,
            Border,
            TextBlock,
            RowDefinition,
            ScrollViewer,
            WrapPanel,
            TextBox,
            Image,
            Button,
            Popup,
            ToggleButton,
            Label,
            Checkbox
        }

        /// <summary>
        /// Third key segment, letting header and row elements of the same target type carry
        /// separate styles.
        /// </summary>
        public enum StyleLocations
        {
            Header,
            Row,
        }

        /// <summary>
        /// Used as the specific segment for row definitions; ToString yields the member name, so
        /// Two contributes "Two", while a cast value outside the members, such as 9, contributes
        /// "9".
        /// </summary>
        public enum RowNumbers
        {
            One = 0,
            Two = 1,
            Three = 2,
            Four = 3,
            Custom = 4,
        }


        /// <summary>
        /// Price rows get their own keys from this enum, contributing PriceOne, PriceTwo or
        /// PriceThree instead of the plain row names.
        /// </summary>
        public enum PriceRowNumbers
        {
            PriceOne = 0,
            PriceTwo = 1,
            PriceThree = 2,
        }

        #region public methods

        /// <summary>
        /// Concatenates with no separator: Custom, RowDefinition, Row and RowNumbers.Three give
        /// "CustomRowDefinitionRowThree" followed by the view name.
        /// </summary>
        public static string CreateStyleKeyName(StyleTypes styleType, StyleTargets styleTarget, StyleLocations styleLocation, RowNumbers rowNumber, LineItemControlViews view)
        {
            return styleType.ToString() + styleTarget.ToString() + styleLocation.ToString() + rowNumber.ToString() + view.ToString();
        }

        /// <summary>
        /// Same layout as the row-number overload, but the fourth segment comes from
        /// PriceRowNumbers; Base, RowDefinition, Header and PriceTwo give
        /// "BaseRowDefinitionHeaderPriceTwo" followed by the view name.
        /// </summary>
        public static string CreateStyleKeyName(StyleTypes styleType, StyleTargets styleTarget, StyleLocations styleLocation, PriceRowNumbers rowNumber, LineItemControlViews view)
        {
            return styleType.ToString() + styleTarget.ToString() + styleLocation.ToString() + rowNumber.ToString() + view.ToString();
        }

        /// <summary>
        /// General key with no column or row segment; the Apply methods pass it as the base and
        /// custom fallbacks shared by every column of one target, location and view.
        /// </summary>
        public static string CreateStyleKeyName(StyleTypes styleType, StyleTargets styleTarget, StyleLocations styleLocation, LineItemControlViews view)
        {
            return styleType.ToString() + styleTarget.ToString() + styleLocation.ToString() + view.ToString();
        }

        /// <summary>
        /// For cases when we know the type is a Image, Textbox, etc, but not which type it is +
        /// we don't want to override the base style by adding it's type to the string key name.
        /// </summary>
        public static string CreateStyleKeyName(StyleTypes styleType, StyleTargets styleTarget, StyleLocations styleLocation, object columnType, LineItemControlViews view)
        {
            // Enum arguments without their own five-argument overload, such as
            // LineItemDisplayColumns or IconTypes, bind here and are boxed; ToString still gives
            // the member name, and a null columnType throws NullReferenceException.
            return styleType.ToString() + styleTarget.ToString() + styleLocation.ToString() + columnType.ToString() + view.ToString();
        }
        
        /// <summary>
        /// Joins two column names in the given order, so swapping columnType and columnType2 yields
        /// a different key.
        /// </summary>
        public static string CreateStyleKeyName(StyleTypes styleType, StyleTargets styleTarget, StyleLocations styleLocation, LineItemDisplayColumns columnType, LineItemDisplayColumns columnType2, LineItemControlViews view)
        {
            return styleType.ToString() + styleTarget.ToString() + styleLocation.ToString() + columnType.ToString() + columnType2.ToString() + view.ToString();
        }

        /// <summary>
        /// Returns the first Style found among four candidate keys in the order customSpecificName,
        /// customName, baseSpecificName, baseName, so a custom entry overrides a base one and a
        /// specific entry overrides a general one of the same kind. Null names are skipped. For
        /// instance, with only a base general and a custom general entry defined, the custom
        /// general one is returned.
        /// </summary>
        public static Style GetStyle(ResourceDictionary styles, string baseName, string baseSpecificName, string customName, string customSpecificName)
        {
            // Stays null if the dictionary is null or no candidate key is present; callers assign
            // this null straight to the element's Style.
            Style style = null;
            if (styles != null)
            {
                // Each hit is read twice, once to test for null and once to cast; the
                // ResourceDictionary indexer yields null for a missing key, and the cast throws
                // InvalidCastException if the entry exists but is not a Style.
                if (customSpecificName != null && styles[customSpecificName] != null)
                    style = (Style)styles[customSpecificName];
                else if (customName != null && styles[customName] != null)
                    style = (Style)styles[customName];
                else if (baseSpecificName != null && styles[baseSpecificName] != null)
                    style = (Style)styles[baseSpecificName];
                else if (baseName != null && styles[baseName] != null)
                    style = (Style)styles[baseName];
            }
            return style;
        }

        /// <summary>
        /// Passes the four keys in GetStyle's parameter order: base general, base by column, custom
        /// general, custom by column; changing that order here would change which style wins.
        /// </summary>
        public static void ApplyColumnDefStyle(ResourceDictionary styles, ColumnDefinition column, LineItemDisplayColumns type, LineItemControlViews view, StyleLocations location)
        {
            column.Style = StyleHelper.GetStyle(styles,
                StyleHelper.CreateStyleKeyName(StyleTypes.Base, StyleTargets.ColumnDefinition, location, view),
                StyleHelper.CreateStyleKeyName(StyleTypes.Base, StyleTargets.ColumnDefinition, location, type, view),
                StyleHelper.CreateStyleKeyName(StyleTypes.Custom, StyleTargets.ColumnDefinition, location, view),
                StyleHelper.CreateStyleKeyName(StyleTypes.Custom, StyleTargets.ColumnDefinition, location, type, view));
        }
        
        /// <summary>
        /// The specific key uses the row number name, so for row two in the header the base
        /// specific key is "BaseRowDefinitionHeaderTwo" followed by the view name.
        /// </summary>
        public static void ApplyRowDefStyle(ResourceDictionary styles, RowDefinition row, RowNumbers rowNumber, LineItemControlViews view, StyleLocations location)
        {
            row.Style = StyleHelper.GetStyle(styles,
                StyleHelper.CreateStyleKeyName(StyleTypes.Base, StyleTargets.RowDefinition, location, view),
                StyleHelper.CreateStyleKeyName(StyleTypes.Base, StyleTargets.RowDefinition, location, rowNumber, view),
                StyleHelper.CreateStyleKeyName(StyleTypes.Custom, StyleTargets.RowDefinition, location, view),
                StyleHelper.CreateStyleKeyName(StyleTypes.Custom, StyleTargets.RowDefinition, location, rowNumber, view));
        }

        /// <summary>
        /// Same lookup as the RowNumbers overload; price rows share its general keys, so only
        /// specific keys such as "CustomRowDefinitionRowPriceOne" plus the view name tell the two
        /// kinds of row apart.
        /// </summary>
        public static void ApplyRowDefStyle(ResourceDictionary styles, RowDefinition row, PriceRowNumbers rowNumber, LineItemControlViews view, StyleLocations location)
        {
            row.Style = StyleHelper.GetStyle(styles,
                StyleHelper.CreateStyleKeyName(StyleTypes.Base, StyleTargets.RowDefinition, location, view),
                StyleHelper.CreateStyleKeyName(StyleTypes.Base, StyleTargets.RowDefinition, location, rowNumber, view),
                StyleHelper.CreateStyleKeyName(StyleTypes.Custom, StyleTargets.RowDefinition, location, view),
                StyleHelper.CreateStyleKeyName(StyleTypes.Custom, StyleTargets.RowDefinition, location, rowNumber, view));
        }

        /// <summary>
        /// Specific keys here come from the object overload of CreateStyleKeyName, which inserts
        /// the column's enum name after the location.
        /// </summary>
        public static void ApplyBorderStyle(ResourceDictionary styles, Border border, LineItemDisplayColumns type, LineItemControlViews view, StyleLocations location)
        {
            border.Style = StyleHelper.GetStyle(styles,
                StyleHelper.CreateStyleKeyName(StyleTypes.Base, StyleTargets.Border, location, view),
                StyleHelper.CreateStyleKeyName(StyleTypes.Base, StyleTargets.Border, location, type, view),
                StyleHelper.CreateStyleKeyName(StyleTypes.Custom, StyleTargets.Border, location, view),
                StyleHelper.CreateStyleKeyName(StyleTypes.Custom, StyleTargets.Border, location, type, view));
        }

        /// <summary>
        /// Follows the same four-key pattern with the WrapPanel target segment.
        /// </summary>
        public static void ApplyWrapPanelStyle(ResourceDictionary styles, WrapPanel wrapPanel, LineItemDisplayColumns type, LineItemControlViews view, StyleLocations location)
        {
            wrapPanel.Style = StyleHelper.GetStyle(styles,
                StyleHelper.CreateStyleKeyName(StyleTypes.Base, StyleTargets.WrapPanel, location, view),
                StyleHelper.CreateStyleKeyName(StyleTypes.Base, StyleTargets.WrapPanel, location, type, view),
                StyleHelper.CreateStyleKeyName(StyleTypes.Custom, StyleTargets.WrapPanel, location, view),
                StyleHelper.CreateStyleKeyName(StyleTypes.Custom, StyleTargets.WrapPanel, location, type, view));
        }
        
        /// <summary>
        /// Column-driven scroll viewers and the IconTypes overload below share the same general
        /// ScrollViewer keys and differ only in the specific segment.
        /// </summary>
        public static void ApplyScrollViewerStyle(ResourceDictionary styles, ScrollViewer scrollViewer, LineItemDisplayColumns type, LineItemControlViews view, StyleLocations location)
        {
            scrollViewer.Style = StyleHelper.GetStyle(styles,
                StyleHelper.CreateStyleKeyName(StyleTypes.Base, StyleTargets.ScrollViewer, location, view),
                StyleHelper.CreateStyleKeyName(StyleTypes.Base, StyleTargets.ScrollViewer, location, type, view),
                StyleHelper.CreateStyleKeyName(StyleTypes.Custom, StyleTargets.ScrollViewer, location, view),
                StyleHelper.CreateStyleKeyName(StyleTypes.Custom, StyleTargets.ScrollViewer, location, type, view));
        }

        /// <summary>
        /// The specific segment is the icon type name; if an IconTypes member and a
        /// LineItemDisplayColumns member share a name, both overloads build the same specific key.
        /// </summary>
        public static void ApplyScrollViewerStyle(ResourceDictionary styles, ScrollViewer scrollViewer, IconTypes type, LineItemControlViews view, StyleLocations location)
        {
            scrollViewer.Style = StyleHelper.GetStyle(styles,
                StyleHelper.CreateStyleKeyName(StyleTypes.Base, StyleTargets.ScrollViewer, location, view),
                StyleHelper.CreateStyleKeyName(StyleTypes.Base, StyleTargets.ScrollViewer, location, type, view),
                StyleHelper.CreateStyleKeyName(StyleTypes.Custom, StyleTargets.ScrollViewer, location, view),
                StyleHelper.CreateStyleKeyName(StyleTypes.Custom, StyleTargets.ScrollViewer, location, type, view));
        }
        
        /// <summary>
        /// Label keys use the Label target segment, kept apart from TextBlock keys even for the
        /// same column.
        /// </summary>
        public static void ApplyLabelStyle(ResourceDictionary styles, Label label, LineItemDisplayColumns type, LineItemControlViews view, StyleLocations location)
        {
            label.Style = StyleHelper.GetStyle(styles,
                StyleHelper.CreateStyleKeyName(StyleTypes.Base, StyleTargets.Label, location, view),
                StyleHelper.CreateStyleKeyName(StyleTypes.Base, StyleTargets.Label, location, type, view),
                StyleHelper.CreateStyleKeyName(StyleTypes.Custom, StyleTargets.Label, location, view),
                StyleHelper.CreateStyleKeyName(StyleTypes.Custom, StyleTargets.Label, location, type, view));
        }

        /// <summary>
        /// Takes type as object, so any value with a meaningful ToString can name the specific key;
        /// a null type throws while the key is built, before any style is assigned.
        /// </summary>
        public static void ApplyTextBlockStyle(ResourceDictionary styles, WPFTextBlock textBlock, object type, LineItemControlViews view, StyleLocations location)
        {
            textBlock.Style = StyleHelper.GetStyle(styles,
                StyleHelper.CreateStyleKeyName(StyleTypes.Base, StyleTargets.TextBlock, location, view),
                StyleHelper.CreateStyleKeyName(StyleTypes.Base, StyleTargets.TextBlock, location, type, view),
                StyleHelper.CreateStyleKeyName(StyleTypes.Custom, StyleTargets.TextBlock, location, view),
                StyleHelper.CreateStyleKeyName(StyleTypes.Custom, StyleTargets.TextBlock, location, type, view));
        }

        /// <summary>
        /// Builds the same keys as the WPFTextBlock overload for an equal type name, so both kinds
        /// of text block in one location and view share styles.
        /// </summary>
        public static void ApplyTextBlockStyle(ResourceDictionary styles, TextBlock textBlock, LineItemDisplayColumns type, LineItemControlViews view, StyleLocations location)
        {
            textBlock.Style = StyleHelper.GetStyle(styles,
                StyleHelper.CreateStyleKeyName(StyleTypes.Base, StyleTargets.TextBlock, location, view),
                StyleHelper.CreateStyleKeyName(StyleTypes.Base, StyleTargets.TextBlock, location, type, view),
                StyleHelper.CreateStyleKeyName(StyleTypes.Custom, StyleTargets.TextBlock, location, view),
                StyleHelper.CreateStyleKeyName(StyleTypes.Custom, StyleTargets.TextBlock, location, type, view));
        }
        
        /// <summary>
        /// Styles a TextBox, so its keys start with BaseTextBox or CustomTextBox rather than with
        /// an edit-block name.
        /// </summary>
        public static void ApplyEditBlockStyle(ResourceDictionary styles, TextBox textBox, LineItemDisplayColumns type, LineItemControlViews view, StyleLocations location)
        {
            textBox.Style = StyleHelper.GetStyle(styles,
                StyleHelper.CreateStyleKeyName(StyleTypes.Base, StyleTargets.TextBox, location, view),
                StyleHelper.CreateStyleKeyName(StyleTypes.Base, StyleTargets.TextBox, location, type, view),
                StyleHelper.CreateStyleKeyName(StyleTypes.Custom, StyleTargets.TextBox, location, view),
                StyleHelper.CreateStyleKeyName(StyleTypes.Custom, StyleTargets.TextBox, location, type, view));
        }

        /// <summary>
        /// Shares the general Image keys with ApplyImageStyle; only the specific segment, taken
        /// from the icon type, separates brand images from column images.
        /// </summary>
        public static void ApplyBrandImageStyle(ResourceDictionary styles, Image image, IconTypes type, LineItemControlViews view, StyleLocations location)
        {
            image.Style = StyleHelper.GetStyle(styles,
                StyleHelper.CreateStyleKeyName(StyleTypes.Base, StyleTargets.Image, location, view),
                StyleHelper.CreateStyleKeyName(StyleTypes.Base, StyleTargets.Image, location, type, view),
                StyleHelper.CreateStyleKeyName(StyleTypes.Custom, StyleTargets.Image, location, view),
                StyleHelper.CreateStyleKeyName(StyleTypes.Custom, StyleTargets.Image, location, type, view));
        }

        public static void ApplyImageStyle(ResourceDictionary styles, Image image, LineItemDisplayColumns type, LineItemControlViews view, StyleLocations location)
        {
            image.Style = StyleHelper.GetStyle(styles,
                StyleHelper.CreateStyleKeyName(StyleTypes.Base, StyleTargets.Image, location, view),
                StyleHelper.CreateStyleKeyName(StyleTypes.Base, StyleTargets.Image, location, type, view),
                StyleHelper.CreateStyleKeyName(StyleTypes.Custom, StyleTargets.Image, location, view),
                StyleHelper.CreateStyleKeyName(StyleTypes.Custom, StyleTargets.Image, location, type, view));
        }

        /// <summary>
        /// Button keys differ from ToggleButton keys, so a Button style is not picked up by
        /// ApplyToggleButtonStyle.
        /// </summary>
        public static void ApplyButtonStyle(ResourceDictionary styles, Button button, LineItemDisplayColumns type, LineItemControlViews view, StyleLocations location)
        {
            button.Style = StyleHelper.GetStyle(styles,
                StyleHelper.CreateStyleKeyName(StyleTypes.Base, StyleTargets.Button, location, view),
                StyleHelper.CreateStyleKeyName(StyleTypes.Base, StyleTargets.Button, location, type, view),
                StyleHelper.CreateStyleKeyName(StyleTypes.Custom, StyleTargets.Button, location, view),
                StyleHelper.CreateStyleKeyName(StyleTypes.Custom, StyleTargets.Button, location, type, view));
        }

        public static void ApplyToggleButtonStyle(ResourceDictionary styles, ToggleButton button, LineItemDisplayColumns type, LineItemControlViews view, StyleLocations location)
        {
            button.Style = StyleHelper.GetStyle(styles,
                StyleHelper.CreateStyleKeyName(StyleTypes.Base, StyleTargets.ToggleButton, location, view),
                StyleHelper.CreateStyleKeyName(StyleTypes.Base, StyleTargets.ToggleButton, location, type, view),
                StyleHelper.CreateStyleKeyName(StyleTypes.Custom, StyleTargets.ToggleButton, location, view),
                StyleHelper.CreateStyleKeyName(StyleTypes.Custom, StyleTargets.ToggleButton, location, type, view));
        }

        /// <summary>
        /// Popup is not a Control, but as a FrameworkElement it has a Style property that takes the
        /// looked-up Style the same way.
        /// </summary>
        public static void ApplyPopUpStyle(ResourceDictionary styles, Popup popUp, LineItemDisplayColumns type, LineItemControlViews view, StyleLocations location)
        {
            popUp.Style = StyleHelper.GetStyle(styles,
                StyleHelper.CreateStyleKeyName(StyleTypes.Base, StyleTargets.Popup, location, view),
                StyleHelper.CreateStyleKeyName(StyleTypes.Base, StyleTargets.Popup, location, type, view),
                StyleHelper.CreateStyleKeyName(StyleTypes.Custom, StyleTargets.Popup, location, view),
                StyleHelper.CreateStyleKeyName(StyleTypes.Custom, StyleTargets.Popup, location, type, view));
        }

        /// <summary>
        /// The target segment is Checkbox while the element class is CheckBox, so keys read, for
        /// example, "BaseCheckboxRow" followed by the view name.
        /// </summary>
        public static void ApplyCheckboxStyle(ResourceDictionary styles, CheckBox checkbox, LineItemDisplayColumns type, LineItemControlViews view, StyleLocations location)
        {
            checkbox.Style = StyleHelper.GetStyle(styles,
                StyleHelper.CreateStyleKeyName(StyleTypes.Base, StyleTargets.Checkbox, location, view),
                StyleHelper.CreateStyleKeyName(StyleTypes.Base, StyleTargets.Checkbox, location, type, view),
                StyleHelper.CreateStyleKeyName(StyleTypes.Custom, StyleTargets.Checkbox, location, view),
                StyleHelper.CreateStyleKeyName(StyleTypes.Custom, StyleTargets.Checkbox, location, type, view));
        }

        #endregion
    }
}
