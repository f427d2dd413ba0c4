// UserLicense, used by clsApplicationObject.GetUserLicense. A module's licence ID is what the data access filters its
// rows by; 0 picks the rows that no module licence limits (the quoting licence every user holds), -1 (GetUserLicense's
// default) none.
namespace ZALDETIA.ApplicationObject
{
	public enum UserLicense
	{
		Quotes = 0
	}
}
