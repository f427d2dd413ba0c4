namespace ZALDETIA.TELDATORCore.Elements.Model
{
	/// <summary>
	/// Provides an overview of a model with no detail
	/// </summary>
	public class ModelOverview : AEDMLElement
	{
		/// <summary>
		/// A value of -1 marks an overview that has no backend ID yet.
		/// </summary>
		int iID = -1;
		/// <summary>
		/// Backend ID of this model
		/// </summary>
		public int ID
		{
			get
			{
				return iID;
			}
			set
			{
				if (iID != value)
				{
					iID = value;
					// The event fires only on an actual change; assigning the same value raises no
					// notification.
					OnPropertyChanged("ID");
				}
			}
		}

		string sName = string.Empty;
		/// <summary>
		/// Name of this model
		/// </summary>
		public string Name
		{
			get
			{
				return sName;
			}
			set
			{
				if (sName != value)
				{
					sName = value;
					OnPropertyChanged("Name");
				}
			}
		}
	}
}
