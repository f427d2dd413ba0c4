using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.WorkflowProject
{	
	/// <summary>
	/// Handles actions that are caused by notifications from the workflow surface control.
	/// </summary>
	public delegate void NotificationActionHandler(QuoteWFInfo oQuote, NotificationList alNotes, clsApplicationObject appObject);
}
