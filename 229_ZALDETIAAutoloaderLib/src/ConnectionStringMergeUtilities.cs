using System.Collections.Generic;
using System.Data.Common;
using System.Text;

namespace ZALDETIA.AutoloaderLib
{
	public static class ConnectionStringMergeUtilities
	{
		/// <summary>
		/// Clears result, loads the original's full string, overwrites or adds each replacement
		/// key, then moves database or initial catalog to the end. result must already exist, since
		/// the ref is never reassigned.
		/// </summary>
		public static void MergeConnectionStrings(DbConnectionStringBuilder original, DbConnectionStringBuilder replacement, ref DbConnectionStringBuilder result)
		{
			result.Clear();
			// Add the full string immediately so that the case of any Keys/Values doesn't get tampered with.
			result.ConnectionString = original.ConnectionString;
			// Builder keys ignore case, so a replacement "database" overwrites an original
			// "Database" instead of adding a second entry.
			foreach (KeyValuePair<string, object> kvp in replacement)
			{
				result[kvp.Key] = kvp.Value;
			}
			ReorderConnectionString(result);
		}

		/// <summary>
		/// Updates the orignal connection string builder.  Caler should be sure to save the ConnectionString before calling 
		/// as the new ConnectionString can be retrived from the DbConnectionStringBuilder original paramter.
		/// </summary>
		/// <param name="original">The original DbConnectionStringBuilder</param>
		/// <param name="replacement">The replacement string to set data into into originalConnectionString</param>
		public static void MergeAndUpdateConnectionStrings(DbConnectionStringBuilder original, DbConnectionStringBuilder replacement)
		{
			foreach (KeyValuePair<string, object> kvp in replacement)
			{
				original[kvp.Key] = kvp.Value;
			}
			ReorderConnectionString(original);
		}

		/// <summary>
		/// Copies into a fresh builder, so neither input is changed. Original pairs go in first, so
		/// replacement values win.
		/// </summary>
		public static DbConnectionStringBuilder MergeConnectionStrings(DbConnectionStringBuilder original, DbConnectionStringBuilder replacement)
		{
			DbConnectionStringBuilder newValue = new DbConnectionStringBuilder();
			foreach (KeyValuePair<string, object> kvp in original)
			{
				newValue.Add(kvp.Key, kvp.Value);
			}
			foreach (KeyValuePair<string, object> kvp in replacement)
			{
				newValue[kvp.Key] = kvp.Value;
			}
			ReorderConnectionString(newValue);
			return newValue;
		}

		/// <summary>
		/// This will create a new connection string based on the orignal and updated with the replacement.
		/// New values will be added or overridden by the replacement.  Returned value is a new string object
		/// so the passed in ones are unchanged.
		/// </summary>
		/// <param name="original">Original string</param>
		/// <param name="replacement">string to update the original with</param>
		/// <returns>a new string object with the updated values</returns>
		public static string MergeConnectionStrings(string original, string replacement)
		{
			DbConnectionStringBuilder orignalConnectionString = new DbConnectionStringBuilder() { ConnectionString = original };
			DbConnectionStringBuilder replacementStringBuilder = new DbConnectionStringBuilder();
			replacementStringBuilder.ConnectionString = replacement;

			MergeAndUpdateConnectionStrings(orignalConnectionString, replacementStringBuilder);

			return orignalConnectionString.ToString();
		}

		/// <summary>
		/// When the SQL Client is used the Keys are set to case insensitive 
		/// even though the full connection string is saved to the InnerConnectionString property
		/// </summary>
		/// <param name="original">Original Connection String</param>
		/// <param name="replacement">Of the keys in the original, this will override them.  
		/// Keys that are not in the original are ignored.  The database or initial catalog element is placed at the end.</param>
		/// <returns>A new string</returns>
		public static string MergeConnectionStringsSimple(string original, string replacement)
		{
			string remainingParameterSetByatuo = string.Empty;
			string dbCatalog = string.Empty;
			// Empty segments, such as the one after a trailing ';', are skipped below.
			List<string> originalKeyValuePairs = new List<string>(original.Split(';'));
			List<string> updatedKeyValuePairs = new List<string>(replacement.Split(';'));

			foreach (string nvp in originalKeyValuePairs)
			{
				if (nvp.Trim().Length == 0)
				{
					continue;
				}

				bool foundOriginal = false;
				// A segment with no '=' or one starting with '=' makes the whole method return the
				// original string unchanged.
				if (nvp.IndexOf('=') > 0)
				{
					string key = nvp.Substring(0, nvp.IndexOf('=')).Trim();
					// Only the first replacement pair with the same key is used, matched ignoring
					// case and surrounding spaces. Replacement keys absent from the original are
					// never emitted.
					foreach (string replacementNVP in updatedKeyValuePairs)
					{
						if (replacementNVP.IndexOf('=') > 0)
						{
							string replacementKey = replacementNVP.Substring(0, replacementNVP.IndexOf('=')).Trim();
							if (key.Equals(replacementKey, System.StringComparison.InvariantCultureIgnoreCase))
							{
								foundOriginal = true;
								// dbCatalog holds a single pair, so a later database or initial
								// catalog pair replaces an earlier one.
								if (string.Compare(key, "database", true) == 0 || string.Compare(key, "initial catalog", true) == 0)
								{
									// Set database at the end of the string.
									dbCatalog = replacementNVP;
									break;
								}
								else
								{
									// Every kept pair gets a trailing ';' and the catalog pair is
									// appended last. Example: original "Server=a;Database=b;User
									// ID=c" with replacement "database=x" gives "Server=a;User
									// ID=c;database=x".
									remainingParameterSetByatuo += (replacementNVP + ";");
									break;
								}
							}
						}

					}

					// Allow the original parameter to be retained if it wasn't in the 
					// replacement string.
					if (!foundOriginal)
					{
						if (string.Compare(key, "database", true) == 0 || string.Compare(key, "initial catalog", true) == 0)
						{
							dbCatalog = nvp;
						}
						else
						{
							remainingParameterSetByatuo += (nvp + ";");
						}
					}
				}
				else
				{
					// Pretty bad and shouldn't happen, abort...
					return original;
				}


			}

			// At this point, any replacement key/values are set, and the remaining original ones stay.
			return remainingParameterSetByatuo + dbCatalog;
		}

		/// <summary>
		/// Moves the first database or initial catalog pair to the end of the string. Reassigning
		/// ConnectionString makes the builder reparse the rebuilt text.
		/// </summary>
		private static void ReorderConnectionString(DbConnectionStringBuilder value)
		{
			KeyValuePair<string, object>? databaseKVP = null;
			foreach (KeyValuePair<string, object> kvp in value)
			{
				if (kvp.Key.Equals("database", System.StringComparison.OrdinalIgnoreCase) ||
				    kvp.Key.Equals("initial catalog", System.StringComparison.OrdinalIgnoreCase))
				{
					databaseKVP = kvp;
					break;
				}
			}

			if (databaseKVP.HasValue)
			{
				// Removed before appending so the key does not appear twice.
				value.Remove(databaseKVP.Value.Key);
				StringBuilder newConnectionString = new StringBuilder(value.ConnectionString);
				// AppendKeyValuePair applies connection string quoting to the value.
				DbConnectionStringBuilder.AppendKeyValuePair(newConnectionString, databaseKVP.Value.Key, databaseKVP.Value.Value.ToString());
				value.ConnectionString = newConnectionString.ToString();
			}

		}
	}
}
