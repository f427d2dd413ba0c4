using System.Xml.Serialization;
using System.ComponentModel;
using System.Drawing.Design;

using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
	#region Trapezoid Class

	/// <summary>
	/// A special type of window used for making a trapezoid window
	/// </summary>
	public class Trapezoid : Window
	{
		#region Member Variables

		/// <summary>
		/// The three mull fields stay null until a caller assigns them through the properties
		/// below.
		/// </summary>
		private Mull shortsidemull;
		private Mull tallsidemull;
		private Mull bottommull;

		#endregion

		#region Construction / Destruction
		/// <summary>
		/// Constructor
		/// </summary>
		public Trapezoid()
		{
			// Set before the dimensions so the window is tagged as a trapezoid from the start of
			// construction.
			this.WindowType = WindowTypes.Trapezoid;

			DimensionList l_dimensions = new DimensionList(); // dimension instance
			Dimension l_dimension;

			//Sill Dimension
			l_dimension = new Dimension();
			// Sill is the only dimension shown to the user; the ones below are kept but hidden.
			l_dimension.Visible = true;
			l_dimension.DisplayName = "FRAME SILL LENGTH";
			l_dimension.MeasurementKind = MeasurementTypes.sill;
			l_dimensions.Add(l_dimension);

			// tall side dimension
			l_dimension = new Dimension();
			l_dimension.Visible = false;
			l_dimension.DisplayName = "FRAME TALL SIDE";
			l_dimension.MeasurementKind = MeasurementTypes.Height;
			l_dimensions.Add(l_dimension);

			//Short side Dimension
			l_dimension = new Dimension();
			l_dimension.Visible = false;
			l_dimension.DisplayName = "FRAME SHORT SIDE";
			l_dimension.MeasurementKind = MeasurementTypes.horzmisc;
			l_dimensions.Add(l_dimension);

			//Head Length Dimension
			l_dimension = new Dimension();
			l_dimension.Visible = false;
			l_dimension.DisplayName = "FRAME HEAD LENGTH";
			l_dimension.MeasurementKind = MeasurementTypes.horzmisc;
			// The list ends up holding four entries, sill, tall side, short side and then head
			// length, so index-based lookups depend on this order.
			l_dimensions.Add(l_dimension);

			//assign the dimensions to the window
			this.Dimensions = l_dimensions;
		}
		#endregion

		#region Public Properties

		/// <summary>
		/// Returns null when no short side mull has been assigned.
		/// </summary>
		public Mull ShortSideMull
		{
			get{return shortsidemull;}
			set{shortsidemull = value;}
		}

		public Mull TallSideMull
		{
			get{return tallsidemull;}
			set{tallsidemull = value;}
		}

		public Mull BottomMull
		{
			get{return bottommull;}
			set{bottommull = value;}
		}
		
		#endregion
	}

	#endregion
}
