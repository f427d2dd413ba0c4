namespace ZALDETIA.ApplicationConfiguration
{
	/// <summary>
	/// A BaseQuoteHeaderField whose values can be changed after loading.
	/// </summary>
	public class BaseQuoteHeaderFieldWriteable : BaseQuoteHeaderField
	{
		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="internalName"></param>
		/// <param name="order"></param>
		public BaseQuoteHeaderFieldWriteable(string internalName, int order)
			: base(internalName, order)
		{
		}

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="copyFrom"></param>
		public BaseQuoteHeaderFieldWriteable(BaseQuoteHeaderField copyFrom)
			: base(copyFrom)
		{
		}

		/// <summary>
		/// is it visible to the user
		/// </summary>
		public bool ShowControlToUser { get; set; }
	
		/// <summary>
		/// Set the Visible flag
		/// </summary>
		/// <param name="value"></param>
		public void SetVisible(bool value)
		{
			// These setters change only this writable copy. The field it was copied from is left
			// unchanged.
			Visible = value;
		}

		/// <summary>
		/// Set the VisibleToAllUsers flag
		/// </summary>
		/// <param name="value"></param>
		public void SetVisibleToAllUsers(bool value)
		{
			VisibleToAllUsers = value;
		}
	
		/// <summary>
		/// Set the ReadOnly flag
		/// </summary>
		/// <param name="value"></param>
		public void SetReadOnly(bool value)
		{
			ReadOnly = value;
		}

		/// <summary>
		/// Used for external customers setting ReadOnly without effecting internal people.
		/// </summary>
		/// <param name="value"></param>
		public void SetReadOnlyExternal(bool value)
		{
			ReadOnlyExternal = value;
		}
		/// <summary>
		/// is this field required
		/// </summary>
		/// <param name="value"></param>
		public void SetRequired(bool value)
		{
			Required = value;
		}

		/// <summary>
		/// which security points are needed to edit it
		/// </summary>
		/// <param name="value"></param>
		public void SetOverrideEditSecurity(string value)
		{
			OverrideEditSecurity = value;
		}

		/// <summary>
		/// Sets the name
		/// </summary>
		/// <param name="value"></param>
		public void SetName(string value)
		{
			Name = value;
		}

		/// <summary>
		/// Sets the configurable list
		/// </summary>
		/// <param name="value"></param>
		public void SetConfigurableList(string value)
		{
			ConfigurableList = value;
		}

		/// <summary>
		/// Sets the default answer
		/// </summary>
		/// <param name="value"></param>
		public void SetDefaultAnswer(string value)
		{
			DefaultAnswer = value;
		}
	}
}
