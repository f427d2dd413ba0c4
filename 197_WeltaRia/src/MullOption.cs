using System; 
using System.Collections.Generic; 
using System.Drawing.Drawing2D; 

using ZALDETIA.CommonLibrary; 
using ZALDETIA.CommonLibrary.ProductGroups;


namespace WeltaRia
{
	/// <summary>
	/// Copyable glazing mull choice; visibility to the user depends on both the Visible flag and
	/// FilterType, as IsViewable shows.
	/// </summary>
	public class MullOption : ICloneable, ProductGroupInterface
	{
		public int MullID;


		public bool Visible;
		public string DisplayName;
		public string BackendName;
		public MullOrientations Orientation;

		public List<Guid> MullValueIDs = new List<Guid>();

		public FilteringTypes FilterType;

		private clsProductGroup m_oActiveProductGroup;
		public clsProductGroup ActiveProductGroup
		{
			get { return m_oActiveProductGroup; }
			set { m_oActiveProductGroup = value; }
		}       

		public string HelpDescription;
		public string HelpImage;

		public MullOption()
		{
		}

        /// <summary>
        /// Gets if this mull option is in the proper state to be shown to the user (i.e. available for ordering and visible).
        /// </summary>
        /// <returns>True if this mull option is available for ordering (and if it is visible).</returns>
        public bool IsViewable()
        {

            // If the filter type is formula filtered, the it will always be visible.
            if (FilterType == FilteringTypes.FormulaFiltered)
            {
                // FormulaFiltered wins over the Visible flag, so such an option is viewable even
                // when Visible is false.
                return true;
            }

            // If the filter type is not formula filtered, then return normally.
            else
            {
                // Any other filter type than NotFiltered hides the option regardless of Visible.
                return Visible && (FilterType == FilteringTypes.NotFiltered);
            }

        }

		public override string ToString()
		{
			return DisplayName;
		}

		/// <summary>
		/// Copies every field; the product group reference is shared with the source while the ID
		/// list is a new list.
		/// </summary>
		public object Clone()
		{
			MullOption oOption = new MullOption();
            oOption.MullID = this.MullID;
            oOption.Visible = this.Visible;
            oOption.DisplayName = this.DisplayName;
            oOption.BackendName = this.BackendName;
            oOption.Orientation = this.Orientation;
            oOption.FilterType = this.FilterType;
            oOption.m_oActiveProductGroup = this.m_oActiveProductGroup;
            
            // A fresh list so adding or removing IDs on the clone leaves the source's list
            // unchanged.
            oOption.MullValueIDs = new List<Guid>(MullValueIDs.Count);
			foreach (Guid oID in MullValueIDs)
			{
                oOption.MullValueIDs.Add(oID);
			}

            oOption.HelpDescription = this.HelpDescription;
            oOption.HelpImage = this.HelpImage;

			return oOption;
		}
    }
}
