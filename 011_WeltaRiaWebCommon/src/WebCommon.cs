/*
 * Gathers static helpers for a database-backed service: building a failure message XML, writing
 * audit rows, resolving which configurator version to load, authenticating against one or more
 * LDAP domains, joining URIs and hashing bytes. GetConfiguratorInfo is the main path: it picks a
 * version ID through GetVersionIDForBomUpdate, GetVersionIDForBrand or the caller's own ID, loads
 * the configurator and version row, then fills the DLL list XML and the brand version map from two
 * further queries. Every database helper uses the connection it is given and expects it to be open
 * already.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using System.Text;
using System.Data;
using System.Data.SqlClient;
using System.DirectoryServices;
using System.Security.Cryptography;
using ParadigmPlus = WeltaRia;

namespace WeltaRia.WebCommon
{
	public class WebCommon 
	{
		/// <summary>
		/// Creates a formatted XML message
		/// </summary>
		public static string CreateErrorXML(string ErrorMessage, string sType)
		{
			XmlDocument oXmlDocument = new XmlDocument();
			// Produces <ZALDETIAMessages><ZALDETIAMessage type=".." name=""><messagedata
			// result="fail" message=".."/></ZALDETIAMessage></ZALDETIAMessages>.
			oXmlDocument.LoadXml(@"<ZALDETIAMessages></ZALDETIAMessages>");
			XmlNode oParentNode = oXmlDocument.DocumentElement;

			XmlNode oZALDETIAMessageNode = oXmlDocument.CreateNode(XmlNodeType.Element, @"ZALDETIAMessage", "");
			XmlAttribute oXmlAttribute = oXmlDocument.CreateAttribute("type");
			oXmlAttribute.Value = sType;
			oZALDETIAMessageNode.Attributes.Append(oXmlAttribute);
			oXmlAttribute = oXmlDocument.CreateAttribute("name");
			oXmlAttribute.Value = "";
			oZALDETIAMessageNode.Attributes.Append(oXmlAttribute);

			oParentNode.AppendChild(oZALDETIAMessageNode);
			// Moves to the ZALDETIAMessage just appended, so messagedata is nested inside it and
			// not placed beside it.
			oParentNode = oParentNode.FirstChild;

			oZALDETIAMessageNode = oXmlDocument.CreateNode(XmlNodeType.Element, @"messagedata", @"");
			oXmlAttribute = oXmlDocument.CreateAttribute("result");
			oXmlAttribute.Value = "fail";
			oZALDETIAMessageNode.Attributes.Append(oXmlAttribute);
			oXmlAttribute = oXmlDocument.CreateAttribute("message");
			// Setting the message as an attribute value lets XmlDocument escape quotes, ampersands
			// and angle brackets, so any text can be passed.
			oXmlAttribute.Value = ErrorMessage;
			oZALDETIAMessageNode.Attributes.Append(oXmlAttribute);
			oParentNode.AppendChild(oZALDETIAMessageNode);
			return oXmlDocument.OuterXml;
		}

		public static void AddAuditRecord(Guid UserID, string Message, System.Data.SqlClient.SqlConnection dbConn)
		{
			// Each call inserts one record under its own newly generated ID.
			SqlCommand dbcmd = new SqlCommand(@"AddAuditRecordToAudit", dbConn);
			dbcmd.CommandType = CommandType.StoredProcedure;

			dbcmd.Parameters.AddWithValue(@"@ID", Guid.NewGuid());
			dbcmd.Parameters.AddWithValue(@"@UserID", UserID);
			dbcmd.Parameters.AddWithValue(@"@Message", Message);
			dbcmd.ExecuteNonQuery();
		}

        /// <summary>
        /// Starting from versionID, walks forward through later versions of the same configurator
        /// and returns the last one reached before a version that disallows BOM updates. For
        /// example, with rows at PKVersion 5 (the given one), 6 (allowed), 7 (AllowBOMUpdates 0)
        /// and 8 (allowed), the result is the ID at 6, and 8 is never reached. If no row comes
        /// back, versionID itself is returned.
        /// </summary>
        public static Guid GetVersionIDForBomUpdate(Guid versionID, int brandID, System.Data.SqlClient.SqlConnection sqlConnection1)
        {
            Guid retValue = versionID;

            string selectCmd = @"SELECT v.VersionID, v.allowbomupdates 
                          FROM Versions v {0}
                          WHERE v.ConfiguratorID = (SELECT versions.configuratorID 
                                                    FROM versions WHERE versions.versionid = @PKVersionID)
                            AND (v.VersionID = @PKVersionID
                                 OR (v.PKVersion >= (SELECT PKversion 
                                                     FROM versions WHERE versionid = @PKVersionID)))
                          ORDER BY v.pkversion";

            // Append the BrandVersions table to the query if the user specified a valid Brand ID.
            if (brandID >= 0)
            {
                // The {0} placeholder sits right after the FROM table, so the join narrows the
                // candidates to versions mapped for that brand; a negative brandID leaves the
                // query unfiltered.
                selectCmd = String.Format(selectCmd, "JOIN BrandVersions bv ON v.pkversion = bv.pkversion AND bv.brandID=@BrandID AND v.pkversion = bv.BrandPKVersion ");
            }
            else
            {
                selectCmd = String.Format(selectCmd, String.Empty);
            }

            using (SqlCommand dbcmd = new SqlCommand(selectCmd, sqlConnection1))
            {
                dbcmd.CommandType = CommandType.Text;
                dbcmd.Parameters.AddWithValue("@PKVersionID", versionID);
                dbcmd.Parameters.AddWithValue("@BrandID", brandID);

                using (SqlDataReader reader = dbcmd.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        // The given version's own row only sets the result to itself; its
                        // AllowBOMUpdates value is never tested.
                        if ((Guid)reader["VersionID"] == versionID)
                        {
                            retValue = (Guid)reader["VersionID"];
                            continue;
                        }
                        else
                        {
                            // A null flag stops the walk just as 0 does.
                            if (reader["AllowBOMUpdates"] == DBNull.Value)
                            {
                                break; 
                            }
                            if (Convert.ToInt32(reader["AllowBOMUpdates"]) == 0)
                            {
                                break;
                            }
                            retValue = (Guid)reader["VersionID"];
                        }
                    }
                }
            }

            return retValue;
        }

		/// <summary>
		/// Resolves the brand-specific version through a stored procedure; the result is unboxed
		/// straight to Guid, so the procedure must return a non-null value.
		/// </summary>
		private static Guid GetVersionIDForBrand(Guid versionID, int brandID, System.Data.SqlClient.SqlConnection sqlConnection1)
		{
			Guid retValue = versionID;

			// Get the brand specific PKVersion from the BrandVersions table.
			using (SqlCommand dbcmd = new SqlCommand("GetPKVersionIDForBrand", sqlConnection1))
			{
				dbcmd.CommandType = CommandType.StoredProcedure;
				dbcmd.Parameters.AddWithValue("@VersionID", versionID);
				dbcmd.Parameters.AddWithValue("@BrandID", brandID);
				retValue = (Guid)dbcmd.ExecuteScalar(); // Returns the brand specific VersionID.
			}

			return retValue;
		}

		public static ConfiguratorStruct GetConfiguratorInfo(Guid gID, System.Data.SqlClient.SqlConnection sqlConnection1)
		{
			return GetConfiguratorInfo(gID, sqlConnection1, false);
		}

		/// <summary>
		/// Passes Guid.Empty and brand -1, so the DLL list XML is always loaded and no brand
		/// mapping is applied.
		/// </summary>
		public static ConfiguratorStruct GetConfiguratorInfo(Guid gID, System.Data.SqlClient.SqlConnection sqlConnection1, bool UseLatestBOMUpdatePK)
		{
			return GetConfiguratorInfo(gID, sqlConnection1, UseLatestBOMUpdatePK, System.Guid.Empty, -1);
		}

		/// <summary>
		/// Gets the ConfiguratorStruct for a given Guid key that matches the 
		/// ConfiguratorID or VersionID 
		/// </summary>
		public static ConfiguratorStruct GetConfiguratorInfo(Guid gID, System.Data.SqlClient.SqlConnection sqlConnection1, bool UseLatestBOMUpdatePK, Guid DoNotLoadPKVersionXMLForThisPKVersion, int brandID)
		{
			ConfiguratorStruct cStruct;
			Guid versionID = Guid.Empty;
			Boolean bRetrieved = false;
			cStruct = new ConfiguratorStruct();


            // Grab the BOM Update version of the PK from the configurator
            if (UseLatestBOMUpdatePK)
			{
				// BOM update resolution takes precedence; when it is requested, brandID only
				// filters the walk inside GetVersionIDForBomUpdate and GetVersionIDForBrand is not
				// called.
				versionID = WebCommon.GetVersionIDForBomUpdate(gID, brandID, sqlConnection1);
			}
			else if (brandID >= 0)
			{
				// Get the brand specific version ID.
				versionID = WebCommon.GetVersionIDForBrand(gID, brandID, sqlConnection1);
			}
			else
			{
				// Get the specified version ID.
				versionID = gID;
			}

			// Only the row whose VersionID equals the resolved ID is read; gID reaches this query
			// unchanged only when neither BOM update nor brand resolution applies.
			string selectStatement = @"SELECT Configurators.AssemblyName, Configurators.ClassName, Configurators.ConfiguratorName, Configurators.ConfiguratorID, Configurators.LastUpdateCheck, Configurators.TTL, Configurators.ConfiguratorType ,Versions.VersionID, Versions.Version, Versions.WorkingPath, Versions.PKVersion, Versions.CompiledPKDLLType, Configurators.SecondaryConfiguratorName, Configurators.SecondaryClassName FROM Configurators INNER JOIN Versions ON Configurators.ConfiguratorID = Versions.ConfiguratorID and Versions.VersionID = @VersionID";

			SqlCommand sqlCmd = new SqlCommand(selectStatement, sqlConnection1)
			{
				CommandType = CommandType.Text
			};
			sqlCmd.Parameters.AddWithValue("@VersionID", versionID);

			SqlDataReader reader = sqlCmd.ExecuteReader();
			// With no matching row the struct keeps its initial values and bRetrieved stays false,
			// so the DLL list XML is not loaded, though the brand map below is still built from
			// the struct's current fields.
			if (reader.Read())
			{
				bRetrieved = true;
				cStruct.AssemblyName = (string)reader["AssemblyName"];
				cStruct.ClassName = (string)reader["ClassName"];
				cStruct.ConfiguratorID = (Guid)reader["ConfiguratorID"];
				cStruct.ConfiguratorName = (string)reader["ConfiguratorName"];
				cStruct.LastUpdateCheck = (DateTime)reader["LastUpdateCheck"];
				cStruct.TTL = (int)reader["TTL"];
				cStruct.VersionNumber = (int)reader["Version"];
				cStruct.Version = (Guid)reader["VersionID"];
				cStruct.WorkingPath = (string)reader["WorkingPath"];
				cStruct.PKVersion = (Int32)reader["PkVersion"];
				cStruct.ConfiguratorType = (Int32)reader["ConfiguratorType"];

				// CompiledPKDLLType keeps its initial value when the column is null, while the two
				// secondary names become empty strings; the other columns are cast directly and
				// must not be null.
				if (reader["CompiledPKDLLType"] != System.DBNull.Value)
				{
					cStruct.CompiledPKDLLType = (Int32)reader["CompiledPKDLLType"];
				}

				if (reader["SecondaryConfiguratorName"] != System.DBNull.Value)
				{
					cStruct.SecondaryConfiguratorName = (string)reader["SecondaryConfiguratorName"];
				}
				else
				{
					cStruct.SecondaryConfiguratorName = String.Empty;
				}

				if (reader["SecondaryClassName"] != System.DBNull.Value)
				{
					cStruct.SecondaryClassName = (string)reader["SecondaryClassName"];
				}
				else
				{
					cStruct.SecondaryClassName = String.Empty;
				}
			}
			reader.Close();

			if (bRetrieved)
			{
				// The XML is skipped only when the caller names exactly the version that was
				// found; Guid.Empty means always load.
				if (DoNotLoadPKVersionXMLForThisPKVersion == System.Guid.Empty ||
					DoNotLoadPKVersionXMLForThisPKVersion != cStruct.Version)
				{
					cStruct.PKVersionXML = GetPKVersionXML(cStruct.ConfiguratorType, cStruct.PKVersion, sqlConnection1);
				}
			}

			// Retrieve the PKVersion values for all the Brands related to this version of the PK.
			cStruct.BrandPKVersionInformation = GetBrandPKVersions(cStruct.ConfiguratorType, cStruct.PKVersion, sqlConnection1);

			return cStruct;
		}

		/// <summary>
		/// Retrieves the PKVersion numbers for all brands related to a specific version of the PK/CF.
		/// </summary>
		/// <param name="PKVersion">The version of the PK/CF for which to retrieve all its brand version numbers.</param>
		/// <param name="sqlConnection1">The connection to the database.</param>
		/// <returns>A dictionary of BrandID/PKVersion pairs.</returns>
        private static Dictionary<int, int> GetBrandPKVersions(int ConfiguratorType, int PKVersion, System.Data.SqlClient.SqlConnection sqlConnection1)
		{
			Dictionary<int, int> retDict = new Dictionary<int, int>();

			// Don't attempt to retrieve anything if the configurator type is for a CF
            if (ConfiguratorType == (int)ParadigmPlus.WebCommon.ConfiguratorType.ParadigmPlus)
			{
				// Retrieve the Brand/PKVersion data.
				using (SqlCommand dbcmd = new SqlCommand("SELECT BrandID, BrandPKVersion FROM BrandVersions WHERE ConfiguratorType = @ConfiguratorType AND PKVersion = @PKVersion", sqlConnection1))
				{
					dbcmd.Parameters.AddWithValue("@ConfiguratorType", ConfiguratorType);
					dbcmd.Parameters.AddWithValue("@PKVersion", PKVersion);

					using (SqlDataReader reader = dbcmd.ExecuteReader())
					{
						while (reader.Read())
						{
							// Add throws if the query returns the same BrandID twice.
							retDict.Add(reader.GetInt32(0), reader.GetInt32(1));
						}
					}
				}
			}

			// This indicates that the table was empty, so make it so that Brand 0
			// is associated with version being requsted.
			if (retDict.Count == 0)
			{
				// For PKVersion 12 with no brand rows, or with a configurator type other than
				// ParadigmPlus, the result is {0: 12}.
				retDict.Add(0, PKVersion);
			}

			return retDict;
		}

		private static string GetPKVersionXML(int ConfiguratorType, int PKVersion, System.Data.SqlClient.SqlConnection sqlConnection1)
		{
			string PKVersionXML = "";

			SqlCommand objDovetailSqlCommand;
			SqlDataReader objSqlDataReader;
			objDovetailSqlCommand = new SqlCommand("select DLLListXML from PKDLLList where ConfiguratorType = @ConfiguratorType and PKVersion = @PKVersion", sqlConnection1);
			objDovetailSqlCommand.Parameters.AddWithValue("@ConfiguratorType", ConfiguratorType);
			objDovetailSqlCommand.Parameters.AddWithValue("@PKVersion", PKVersion);
			objSqlDataReader = objDovetailSqlCommand.ExecuteReader();
			// there will only be 1 row here, or none in the case of CF versions.
			if (objSqlDataReader.Read() && !objSqlDataReader.IsDBNull(0))
			{
				// Only the first row is read; a null DLLListXML or no row at all leaves the empty
				// string.
				PKVersionXML = objSqlDataReader.GetString(0);
			}
			objSqlDataReader.Close();

			return PKVersionXML;
		}

		public static Boolean AuthenticateUserOverDomain(string sUserName, string sPassword, string sDomains)
		{
			// Domains are separated by '^', so "A^B" gives two LDAP entries that are tried in that
			// order.
			String[] DomainList = sDomains.Split(new Char[] {Convert.ToChar("^")});
			String sDomain = "";
			int iAuthenticateToken;
			int N;
			Boolean bReturn = false;

			// An empty or null password returns false before any directory call is made.
			if (String.IsNullOrEmpty(sPassword))
			{
				return false;
			}

			N = DomainList.Length;
			for (iAuthenticateToken = 0; iAuthenticateToken < N; iAuthenticateToken++)
			{
				sDomain = DomainList[iAuthenticateToken];
				try
				{
					System.DirectoryServices.DirectorySearcher dsSearch;
					// Binds with the supplied user name and password; the first search that finds
					// an entry ends the loop with true.
					dsSearch = new DirectorySearcher(new DirectoryEntry(@"LDAP://" + sDomain, sUserName, sPassword));
					if (dsSearch.FindOne() == null)
					{
						bReturn = false;
					}
					else
					{
						bReturn = true;
						break;
					}

				}
				catch
				{
					// Any error, such as a failed bind or an unreachable domain, counts as a
					// failure and the next domain is tried.
					bReturn = false;
				}

			}
			return bReturn;
		}

		/// <summary>
		/// A base ending in /app becomes /app/ and a request /api/x becomes api/x, so the result
		/// ends in /app/api/x; without these two steps relative resolution would drop the app
		/// segment or restart at the host root.
		/// </summary>
		public static Uri CombineBaseAndRequestUris(string baseUri, string requestUri)
		{
			if (baseUri == null)
			{
				throw new ArgumentNullException("baseUri");
			}

			if (!baseUri.EndsWith("/"))
			{
				baseUri += "/";
			}

			if ((requestUri != null) && requestUri.StartsWith("/"))
			{
				if (requestUri.StartsWith("//"))
				{
					// Such a request would still start with "/" after one slash is removed, so it
					// is rejected instead.
					throw new ArgumentException("The request URI cannot begin with multiple slashes.", "requestUri");
				}
				requestUri = requestUri.Substring(1);
			}

			return new Uri(new Uri(baseUri), requestUri);
		}

		#region Hash code methods.
		/// <summary>
		/// MD5 produces 16 bytes, which encode to a 24-character Base64 string ending in "==".
		/// </summary>
		public static string GetHashCode(byte[] originalImage)
		{
			return Convert.ToBase64String(GetMD5Hash(originalImage));
		}

		/// <summary>
		/// The same 16 bytes become 32 lowercase hex characters.
		/// </summary>
		public static string GetHashCodeHex(byte[] originalImage)
		{
			return ConvertToHexString(GetMD5Hash(originalImage));
		}

		private static byte[] GetMD5Hash(byte[] originalImage)
		{
			using (MD5CryptoServiceProvider hashService = new MD5CryptoServiceProvider())
			{
				return hashService.ComputeHash(originalImage);
			}
		}

		internal static string ConvertToHexString(byte[] data)
		{
			StringBuilder stringBuilder = new System.Text.StringBuilder(data.Length * 2);

			for (int i = 0; i < data.Length; i++)
			{
				// "x2" writes each byte as two lowercase digits with a leading zero, so bytes 0x0A
				// and 0xFF give "0aff".
				stringBuilder.Append(data[i].ToString("x2"));
			}

			return stringBuilder.ToString();
		}
		#endregion
	}
}
