/*
 * Wraps page settings from either report engine behind one set of properties for paper size,
 * margins, orientation and paper source. LayoutType, fixed at construction, picks the engine:
 * Version2 sends every get and set to the V2 partial, and any other value sends it to the V9
 * partial. Each partial casts PageSettingsObject to its own PageSettings type. An instance can
 * wrap an existing engine object or create a fresh one of the matching type. Orientation is
 * exposed as an enum member name, so one public string property serves both engines' orientation
 * enums.
 */
namespace ZALDETIA.ActiveReports
{
	using System;
	using System.Drawing.Printing;

	using ZALDETIA.CommonLibrary;

	public partial class ActiveReportPageSettings
	{
		#region Public properties

		public ZALDETIA.CommonLibrary.ActiveReportLayoutType LayoutType
		{
			get;
			private set;
		}

		/// <summary>
		/// Untyped engine settings object. It must be the PageSettings type of the engine that
		/// LayoutType selects, or the first property access throws on the cast.
		/// </summary>
		internal Object PageSettingsObject
		{
			get;
			set;
		}

		public Single PaperHeight
		{
			get
			{
				if (this.LayoutType != ActiveReportLayoutType.Version2)
					return this.GetPaperHeightV9();
				else
					return this.GetPaperHeightV2();
			}

			set
			{
				if (this.LayoutType != ActiveReportLayoutType.Version2)
					this.SetPaperHeightV9(value);
				else
					this.SetPaperHeightV2(value);
			}
		}

		public Single PaperWidth
		{
			get
			{
				if (this.LayoutType != ActiveReportLayoutType.Version2)
					return this.GetPaperWidthV9();
				else
					return this.GetPaperWidthV2();
			}

			set
			{
				if (this.LayoutType != ActiveReportLayoutType.Version2)
					this.SetPaperWidthV9(value);
				else
					this.SetPaperWidthV2(value);
			}
		}

		/// <summary>
		/// Get returns the engine enum's member name and set parses a name back, so a value read
		/// from one instance can be assigned to another instance of the same layout. An unknown or
		/// differently cased name makes Enum.Parse throw.
		/// </summary>
		public String Orientation
		{
			get
			{
				if (this.LayoutType != ActiveReportLayoutType.Version2)
					return this.GetOrientationV9();
				else
					return this.GetOrientationV2();
			}

			set
			{
				if (this.LayoutType != ActiveReportLayoutType.Version2)
					this.SetOrientationV9(value);
				else
					this.SetOrientationV2(value);
			}
		}

		public Single TopMargin
		{
			get
			{
				if (this.LayoutType != ActiveReportLayoutType.Version2)
					return this.GetTopMarginV9();
				else
					return this.GetTopMarginV2();
			}

			set
			{
				if (this.LayoutType != ActiveReportLayoutType.Version2)
					this.SetTopMarginV9(value);
				else
					this.SetTopMarginV2(value);
			}
		}

		public Single BottomMargin
		{
			get
			{
				if (this.LayoutType != ActiveReportLayoutType.Version2)
					return this.GetBottomMarginV9();
				else
					return this.GetBottomMarginV2();
			}

			set
			{
				if (this.LayoutType != ActiveReportLayoutType.Version2)
					this.SetBottomMarginV9(value);
				else
					this.SetBottomMarginV2(value);
			}
		}

		public Single LeftMargin
		{
			get
			{
				if (this.LayoutType != ActiveReportLayoutType.Version2)
					return this.GetLeftMarginV9();
				else
					return this.GetLeftMarginV2();
			}

			set
			{
				if (this.LayoutType != ActiveReportLayoutType.Version2)
					this.SetLeftMarginV9(value);
				else
					this.SetLeftMarginV2(value);
			}
		}

		public Single RightMargin
		{
			get
			{
				if (this.LayoutType != ActiveReportLayoutType.Version2)
					return this.GetRightMarginV9();
				else
					return this.GetRightMarginV2();
			}

			set
			{
				if (this.LayoutType != ActiveReportLayoutType.Version2)
					this.SetRightMarginV9(value);
				else
					this.SetRightMarginV2(value);
			}
		}

		/// <summary>
		/// Paper kind and both paper-source properties are read-only here; they only report what
		/// the wrapped object holds.
		/// </summary>
		public PaperKind PaperKind
		{
			get
			{
				if (this.LayoutType != ActiveReportLayoutType.Version2)
					return this.GetPaperKindV9();
				else
					return this.GetPaperKindV2();
			}
		}

		public String PaperSourceName
		{
			get
			{
				if (this.LayoutType != ActiveReportLayoutType.Version2)
					return this.GetPaperSourceNameV9();
				else
					return this.GetPaperSourceNameV2();
			}
		}

		public PaperSourceKind PaperSourceKind
		{
			get
			{
				if (this.LayoutType != ActiveReportLayoutType.Version2)
					return this.GetPaperSourceKindV9();
				else
					return this.GetPaperSourceKindV2();
			}
		}
		#endregion

		#region Constructor

		/// <summary>
		/// The argument order puts the layout first, the reverse of ActiveReportDocument's
		/// constructor. Nothing is validated, so a mismatched object only fails on first use.
		/// </summary>
		public ActiveReportPageSettings(ZALDETIA.CommonLibrary.ActiveReportLayoutType LayoutType, Object PageSettingsObject)
		{
			this.PageSettingsObject = PageSettingsObject;
			this.LayoutType = LayoutType;
		}

		/// <summary>
		/// Builds a new, default engine settings object by the same rule as the properties:
		/// Version2 gets the DataDynamics type and every other value the GrapeCity type, so the
		/// object always matches the layout.
		/// </summary>
		public ActiveReportPageSettings(ZALDETIA.CommonLibrary.ActiveReportLayoutType LayoutType)
			: this(LayoutType, LayoutType == ActiveReportLayoutType.Version2 ? CreatePageSettingsObjectV2() : CreatePageSettingsObjectV9())
		{
		}
		#endregion
	}
}
