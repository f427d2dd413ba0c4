/*
 * Names the nine groups that quote tasks are sorted into, numbered zero through eight.
 */
namespace WeltaRia 
{ 
	public enum QuoteTaskGroupNames 
	{ 
		Past = 0,
			LastWeek = 1, 
			Overdue = 2, 
			Today = 3, 
			ThisWeek = 4, 
			NextWeek = 5, 
			Future = 6, 
			Finished = 7, 
			NoLongerValid = 8, 
	} 
} 
#pragma warning restore 1591 
