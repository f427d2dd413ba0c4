using System;
using ApplicationQuery.Broker;

namespace WeltaRia.ProgrammingPoints
{
	/// <summary>
	/// Answer to a custom data request, together with how long the host may cache it.
	/// </summary>
	public class CustomDataRequestResults
	{
		public enum CacheTimeoutType
		{
			None,
			Sliding,
			Absolute
		}

		public QueryFieldValue Value { get; set; }
		/// <summary>
		/// Set this to cache the result of ADPP and reuse the results
		/// an indeterminate number of times. With CurrentQuote, you can cache a valid result
		/// for the current engineering session.
		/// </summary>
		public ContextQueryResultTree ContextQueryResults { get; set; }
		public CacheTimeoutType TimeoutType { get; set; }
		public TimeSpan? CacheTimeout { get; set; }

		public CustomDataRequestResults()
		{
			// No result and no caching is the default, so nothing is cached unless custom code
			// supplies a value.
			Value = QueryFieldValue.NoResult;
			TimeoutType = CacheTimeoutType.None;
		}

		public CustomDataRequestResults(QueryFieldValue value)
		{
			Value = value;
			// A value without an expiry is cached on a sliding 30 minute timeout, that is 0.5
			// hours.
			TimeoutType = CacheTimeoutType.Sliding;
			CacheTimeout = TimeSpan.FromHours(0.5);
		}

		public CustomDataRequestResults(QueryFieldValue value, TimeSpan slidingExpiration)
		{
			Value = value;
			TimeoutType = CacheTimeoutType.Sliding;
			CacheTimeout = slidingExpiration;
		}

		/// <summary>
		/// The caller chooses the type; passing None with a timespan still stores the timespan.
		/// </summary>
		public CustomDataRequestResults(QueryFieldValue value, TimeSpan expiration, CacheTimeoutType expirationType)
		{
			Value = value;
			TimeoutType = expirationType;
			CacheTimeout = expiration;
		}
	}
}
