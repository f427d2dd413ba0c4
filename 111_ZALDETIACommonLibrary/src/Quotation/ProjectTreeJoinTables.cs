//BCS-80802:  new enum with the same name but does not conflict with same-named class in library ZALDETIA.CommonLibrary

namespace ZALDETIA.CommonLibrary.Quotation
{
    /// <summary>
    /// An enum that represents a table that can be selected in the left join
    /// queries of ProjectTreeSummaryControl.xaml.cs.
    /// </summary>
	public enum ProjectTreeJoinTables
	{
        Clients,
        Contacts
	}
}
