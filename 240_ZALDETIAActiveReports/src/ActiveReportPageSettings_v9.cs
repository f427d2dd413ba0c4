namespace ZALDETIA.ActiveReports
{
	using System;
	using System.Drawing.Printing;

	using GrapeCity.ActiveReports.Document.Section;

	using ZALDETIA.CommonLibrary;

	partial class ActiveReportPageSettings
	{
		#region Support for ActiveReports v9

		private Single GetPaperHeightV9()
		{
			return ((GrapeCity.ActiveReports.PageSettings)this.PageSettingsObject).PaperHeight;
		}

		private void SetPaperHeightV9(Single Height)
		{
			((GrapeCity.ActiveReports.PageSettings)this.PageSettingsObject).PaperHeight = Height;
		}

		private Single GetPaperWidthV9()
		{
			return ((GrapeCity.ActiveReports.PageSettings)this.PageSettingsObject).PaperWidth;
		}

		private void SetPaperWidthV9(Single Width)
		{
			((GrapeCity.ActiveReports.PageSettings)this.PageSettingsObject).PaperWidth = Width;
		}

		private Single GetTopMarginV9()
		{
			return ((GrapeCity.ActiveReports.PageSettings)this.PageSettingsObject).Margins.Top;
		}

		private void SetTopMarginV9(Single TopMargin)
		{
			((GrapeCity.ActiveReports.PageSettings)this.PageSettingsObject).Margins.Top = TopMargin;
		}

		private Single GetBottomMarginV9()
		{
			return ((GrapeCity.ActiveReports.PageSettings)this.PageSettingsObject).Margins.Bottom;
		}

		private void SetBottomMarginV9(Single BottomMargin)
		{
			((GrapeCity.ActiveReports.PageSettings)this.PageSettingsObject).Margins.Bottom = BottomMargin;
		}

		private Single GetLeftMarginV9()
		{
			return ((GrapeCity.ActiveReports.PageSettings)this.PageSettingsObject).Margins.Left;
		}

		private void SetLeftMarginV9(Single LeftMargin)
		{
			((GrapeCity.ActiveReports.PageSettings)this.PageSettingsObject).Margins.Left = LeftMargin;
		}

		private Single GetRightMarginV9()
		{
			return ((GrapeCity.ActiveReports.PageSettings)this.PageSettingsObject).Margins.Right;
		}

		private void SetRightMarginV9(Single RightMargin)
		{
			((GrapeCity.ActiveReports.PageSettings)this.PageSettingsObject).Margins.Right = RightMargin;
		}
	
		private String GetOrientationV9()
		{
			return ((GrapeCity.ActiveReports.PageSettings)this.PageSettingsObject).Orientation.ToString();
		}

		/// <summary>
		/// The same parsing rules as the V2 setter apply: the name must match a PageOrientation
		/// member exactly, and a null or unknown name throws.
		/// </summary>
		private void SetOrientationV9(String Orientation)
		{
			((GrapeCity.ActiveReports.PageSettings)this.PageSettingsObject).Orientation = (PageOrientation)Enum.Parse(typeof(PageOrientation), Orientation);
		}

		private PaperKind GetPaperKindV9()
		{
			return ((GrapeCity.ActiveReports.PageSettings)this.PageSettingsObject).PaperKind;
		}

		private String GetPaperSourceNameV9()
		{
			return ((GrapeCity.ActiveReports.PageSettings)this.PageSettingsObject).PaperSourceName;
		}

		/// <summary>
		/// PaperSource supplies the PaperSourceKind reported by the public property.
		/// </summary>
		private PaperSourceKind GetPaperSourceKindV9()
		{
			return ((GrapeCity.ActiveReports.PageSettings)this.PageSettingsObject).PaperSource;
		}

		/// <summary>
		/// Called by the single-argument constructor for every layout other than Version2; it
		/// returns a settings object holding the library's defaults.
		/// </summary>
		private static Object CreatePageSettingsObjectV9()
		{
			return new GrapeCity.ActiveReports.PageSettings();
		}
		#endregion
	}
}
