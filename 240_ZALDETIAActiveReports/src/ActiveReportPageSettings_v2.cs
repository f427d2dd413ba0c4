/*
 * Implements the Version2 page settings on DataDynamics.ActiveReports.PageSettings. Every accessor
 * casts PageSettingsObject to that type and reads or writes a single property, with margins going
 * through its Margins object. No units are converted, so values pass through exactly as the
 * library holds them.
 */
namespace ZALDETIA.ActiveReports
{
	using System;
	using System.Drawing.Printing;

	using DataDynamics.ActiveReports;
	using DataDynamics.ActiveReports.Document;

	using ZALDETIA.CommonLibrary;

	public partial class ActiveReportPageSettings
	{
		#region Support for ActiveReports v2

		private Single GetPaperHeightV2()
		{
			return ((DataDynamics.ActiveReports.PageSettings)this.PageSettingsObject).PaperHeight;
		}

		private void SetPaperHeightV2(Single Height)
		{
			((DataDynamics.ActiveReports.PageSettings)this.PageSettingsObject).PaperHeight = Height;
		}

		private Single GetPaperWidthV2()
		{
			return ((DataDynamics.ActiveReports.PageSettings)this.PageSettingsObject).PaperWidth;
		}

		private void SetPaperWidthV2(Single Width)
		{
			((DataDynamics.ActiveReports.PageSettings)this.PageSettingsObject).PaperWidth = Width;
		}

		private Single GetTopMarginV2()
		{
			return ((DataDynamics.ActiveReports.PageSettings)this.PageSettingsObject).Margins.Top;
		}

		private void SetTopMarginV2(Single TopMargin)
		{
			((DataDynamics.ActiveReports.PageSettings)this.PageSettingsObject).Margins.Top = TopMargin;
		}

		private Single GetBottomMarginV2()
		{
			return ((DataDynamics.ActiveReports.PageSettings)this.PageSettingsObject).Margins.Bottom;
		}

		private void SetBottomMarginV2(Single BottomMargin)
		{
			((DataDynamics.ActiveReports.PageSettings)this.PageSettingsObject).Margins.Bottom = BottomMargin;
		}

		private Single GetLeftMarginV2()
		{
			return ((DataDynamics.ActiveReports.PageSettings)this.PageSettingsObject).Margins.Left;
		}

		private void SetLeftMarginV2(Single LeftMargin)
		{
			((DataDynamics.ActiveReports.PageSettings)this.PageSettingsObject).Margins.Left = LeftMargin;
		}

		private Single GetRightMarginV2()
		{
			return ((DataDynamics.ActiveReports.PageSettings)this.PageSettingsObject).Margins.Right;
		}

		private void SetRightMarginV2(Single RightMargin)
		{
			((DataDynamics.ActiveReports.PageSettings)this.PageSettingsObject).Margins.Right = RightMargin;
		}

		private String GetOrientationV2()
		{
			return ((DataDynamics.ActiveReports.PageSettings)this.PageSettingsObject).Orientation.ToString();
		}

		/// <summary>
		/// The string must name a member of PageOrientation exactly. Enum.Parse throws for a null,
		/// empty or unknown name, and it also accepts a numeric string as the underlying value.
		/// </summary>
		private void SetOrientationV2(String Orientation)
		{
			((DataDynamics.ActiveReports.PageSettings)this.PageSettingsObject).Orientation = (PageOrientation)Enum.Parse(typeof(PageOrientation), Orientation);
		}

		private PaperKind GetPaperKindV2()
		{
			return ((DataDynamics.ActiveReports.PageSettings)this.PageSettingsObject).PaperKind;
		}

		private String GetPaperSourceNameV2()
		{
			return ((DataDynamics.ActiveReports.PageSettings)this.PageSettingsObject).PaperSourceName;
		}

		/// <summary>
		/// The library's PaperSource value is what the public PaperSourceKind property reports.
		/// </summary>
		private PaperSourceKind GetPaperSourceKindV2()
		{
			return ((DataDynamics.ActiveReports.PageSettings)this.PageSettingsObject).PaperSource;
		}

		/// <summary>
		/// Used by the single-argument ActiveReportPageSettings constructor when the layout is
		/// Version2; the new object starts with the library's default settings.
		/// </summary>
		private static Object CreatePageSettingsObjectV2()
		{
			return new DataDynamics.ActiveReports.PageSettings();
		}
		#endregion
	}
}
