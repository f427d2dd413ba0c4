using ZALDETIA.CommonLibrary;
namespace WeltaRia
{
	/// <summary>
	/// This class represents the properties for a set of populated Titleblocks
	/// </summary>

	public class SGTitleBlock
	{
		public SGTitleBlock()
		{
		}
		
		#region Data Members
		/// <summary>
		/// All fields are strings that stay null until assigned. The constructor sets nothing.
		/// </summary>
		public string OverallThickness;
        public string UnitType;
		public string Glasses;
		#endregion
	}
}
