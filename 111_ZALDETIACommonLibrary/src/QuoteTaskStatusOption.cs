/*
 * Wraps a quote task status so that ToString gives its localized label from the library's resource
 * strings.
 */
using System;

namespace ZALDETIA.CommonLibrary
{
	public class QuoteTaskStatusOption
	{
        public QuoteTaskStatuses TaskStatus {get; set;}

		public QuoteTaskStatusOption(QuoteTaskStatuses status)
		{
			this.TaskStatus = status;
		}
		/// <summary>
		/// Incomplete is shown with the TaskStart text; any status not listed returns an empty
		/// string.
		/// </summary>
		public override string ToString()
		{
			string retVal = String.Empty;
			switch (TaskStatus)
			{
				case QuoteTaskStatuses.Inactive:
                    retVal = CommonLibraryResources.Strings.Inactive;
					break;
				case QuoteTaskStatuses.Incomplete:
					retVal = CommonLibraryResources.Strings.TaskStart;
					break;
				case QuoteTaskStatuses.Complete:
                    retVal = CommonLibraryResources.Strings.Complete;
					break;
                case QuoteTaskStatuses.Dismissed:
                    retVal = CommonLibraryResources.Strings.Dismissed;
					break;
				case QuoteTaskStatuses.Unreachable:
                    retVal = CommonLibraryResources.Strings.Unreachable;
					break;
                case QuoteTaskStatuses.Overdue:
                    retVal = CommonLibraryResources.Strings.Overdue;
					break;
			}
			return retVal;
		}
	}
}
