using ZALDETIA.IDataAccess;
using WeltaRia.Log;
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Globalization;
using System.Linq;
using System.Reflection;

namespace ZALDETIA.RemoteDataAccessSQL;

public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
{
    /// <summary>
    /// Gets the lists of Preferences and Global Changes saved in the SQL Repository.
    /// This function ensures that translated strings are NOT applied to the configurator
    /// metadata.
    /// </summary>
    /// <param name="Configurators">List of the Configurator IDs.</param>
    /// <param name="PreferencesXML">List of PreferenceXML strings.</param>
    /// <param name="GlobalChangesXML">List of GlobalChangesXML strings.</param>
    /// <param name="PreferencesLastUpdated">List of DateTimes indicating when preferences were last updated.</param>
    /// <param name="GlobalChangesLastUpdated">List of DateTimes indicating when global changes were last updated.</param>
    public override void GetPreferencesGlobalChanges(out Guid[] Configurators, out string[] PreferencesXML, out string[] GlobalChangesXML, out string[] GlobalSeriesChangesXML, out DateTime[] PreferencesLastUpdated, out DateTime[] GlobalChangesLastUpdated, out DateTime[] GlobalSeriesChangesLastUpdated)
    {
        // The seven lists are parallel, and index i of each one describes the same configurator.
        // Any new column must be added to every list in the same order.
        var gConfigurators = new List<Guid>();
        var sPreferences = new List<string>();
        var sGlobalChanges = new List<string>();
        var sGlobalSeriesChanges = new List<string>();
        var dtPreferencesLastUpdated = new List<DateTime>();
        var dtGlobalChangesLastUpdated = new List<DateTime>();
        var dtGlobalSeriesChangesLastUpdated = new List<DateTime>();

        m_oRetry.ExecuteWithRetry(conn =>
        {
            // The lists are recreated inside the delegate so that a retry after a partial read
            // does not leave duplicate or misaligned entries.
            gConfigurators = new List<Guid>();
            sPreferences = new List<string>();
            sGlobalChanges = new List<string>();
            sGlobalSeriesChanges = new List<string>();
            dtPreferencesLastUpdated = new List<DateTime>();
            dtGlobalChangesLastUpdated = new List<DateTime>();
            dtGlobalSeriesChangesLastUpdated = new List<DateTime>();

            using (var command = new SqlCommand("dbo.GetPreferencesGlobalChanges", conn))
            {
                command.CommandType = System.Data.CommandType.StoredProcedure;

                //
                //	Execute the query
                //
                if (AppConfig != null && AppConfig.CheckForTranslatedPrefsGlobalChanges)
                {
                    // @LCID is sent only when translation checking is configured. Otherwise the
                    // procedure runs without it, and the result presumably depends on the
                    // procedure's default for that parameter.
                    command.Parameters.AddWithValue("@LCID", CultureInfo.CurrentCulture.LCID);
                }

                using (SqlDataReader dtrConfigurators = command.ExecuteReader())
                {

                    while (dtrConfigurators.Read())
                    {
                        gConfigurators.Add((Guid)dtrConfigurators["ConfiguratorID"]);
                        // Calling ToString on DBNull gives an empty string, so NULL Preferences
                        // and GlobalChanges values become "".
                        var strValue = dtrConfigurators["Preferences"].ToString();
                        sPreferences.Add(strValue);
                        strValue = dtrConfigurators["GlobalChanges"].ToString();
                        sGlobalChanges.Add(strValue);
                        var objValue = dtrConfigurators["GlobalChangesSeries"];
                        // The series columns may be NULL. An empty string and DateTime.MinValue
                        // stand for missing values, and the preference and global-change dates
                        // have no such fallback.
                        if (objValue == null || objValue == DBNull.Value)
                        {
                            strValue = string.Empty;
                        }
                        else
                        {
                            strValue = objValue.ToString();
                        }

                        sGlobalSeriesChanges.Add(strValue);

                        // Convert.ToDateTime throws on DBNull, so NULL PrefLastUpdated or
                        // GCLastUpdated values fail the whole read.
                        dtPreferencesLastUpdated.Add(System.Convert.ToDateTime(dtrConfigurators["PrefLastUpdated"]));
                        dtGlobalChangesLastUpdated.Add(System.Convert.ToDateTime(dtrConfigurators["GCLastUpdated"]));

                        objValue = dtrConfigurators["GCSLastUpdated"];
                        DateTime dtValue;
                        if (objValue == null || objValue == DBNull.Value)
                        {
                            dtValue = DateTime.MinValue;
                        }
                        else
                        {
                            dtValue = System.Convert.ToDateTime(objValue);
                        }

                        dtGlobalSeriesChangesLastUpdated.Add(dtValue);
                    }
                }
            }
        }
        );
        //
        //	give the parms their proper vals
        //

        Configurators = gConfigurators.ToArray();
        PreferencesXML = sPreferences.ToArray();
        GlobalChangesXML = sGlobalChanges.ToArray();
        GlobalSeriesChangesXML = sGlobalSeriesChanges.ToArray();
        PreferencesLastUpdated = dtPreferencesLastUpdated.ToArray();
        GlobalChangesLastUpdated = dtGlobalChangesLastUpdated.ToArray();
        GlobalSeriesChangesLastUpdated = dtGlobalSeriesChangesLastUpdated.ToArray();

        return;
    }

    /// <summary>
    /// Gets the lists of Preferences and Global Changes saved in the SQL Repository.
    /// This function ensures that translated strings are applied to the configurator
    /// metadata prior to returning the items.
    /// </summary>
    /// <param name="Configurators">List of the Configurator IDs.</param>
    /// <param name="PreferencesXML">List of PreferenceXML strings.</param>
    /// <param name="GlobalChangesXML">List of GlobalChangesXML strings.</param>
    /// <param name="PreferencesLastUpdated">List of DateTimes indicating when preferences were last updated.</param>
    /// <param name="GlobalChangesLastUpdated">List of DateTimes indicating when global changes were last updated.</param>
    /// <param name="PreferencesLCIDS">List of PreferenceTranslation LCIDs</param>
    /// <param name="GlobalChangesLCIDS">List of GlobalChangesTranslations LCIDs</param>
    public override void GetPreferencesGlobalChangesTranslation(out Guid[] Configurators, out string[] PreferencesXML, out string[] GlobalChangesXML, out string[] GlobalSeriesChangesXML, out DateTime[] PreferencesLastUpdated, out DateTime[] GlobalChangesLastUpdated, out DateTime[] GlobalSeriesChangesLastUpdated, out int[] PreferencesLCIDS, out int[] GlobalChangesLCIDS)
    {
        // The configurator IDs from the first call are used to build the LCID query. The XML and
        // date outputs are passed straight through unchanged.
        Guid[] configurators;

        GetPreferencesGlobalChanges(out configurators, out PreferencesXML, out GlobalChangesXML, out GlobalSeriesChangesXML, out PreferencesLastUpdated, out GlobalChangesLastUpdated, out GlobalSeriesChangesLastUpdated);

        var iPreferencesLCIDS = new List<int>();
        var iGlobalChangesLCIDS = new List<int>();


        m_oRetry.ExecuteWithRetry(conn =>
        {
            // The lists are reset on each retry so that LCIDs from a failed attempt are not
            // carried into the next one.
            iPreferencesLCIDS = new List<int>();
            iGlobalChangesLCIDS = new List<int>();

            // An empty configurator list skips the query, because "IN ()" is invalid SQL. In that
            // case both LCID arrays come back empty.
            if (configurators.GetLength(0) > 0)
            {
                // Builds a quoted, comma-separated list. For two IDs A and B the result is
                // 'A','B'.
                string sConfigList = $"'{configurators[0]}'";
                for (int i = 1; i < configurators.Count(); i++)
                {
                    sConfigList = sConfigList + $",'{configurators[i]}'";
                }

                //
                //	query for the LCIDS for the configurators
                //
                if (AppConfig.EnableConfiguratorPreferencesHashcodeLogging)
                {
                    string location = Assembly.GetExecutingAssembly().Location;
                    // Log files are written to the folder that holds this assembly.
                    location = System.IO.Path.GetDirectoryName(location);
                    var logUtility = new LogUtility(location, "GlobalChangeError.log", false, 14);
                    logUtility.PostMessage($"In RemoteDataAccessSQL.GetPreferencesGlobalChangesTranslation(), sConfigList='{sConfigList}'.");
                }

                using (var cmdGetPref = new SqlCommand("SELECT LCID FROM dbo.TranslatedPrefsAndGCs WHERE ConfiguratorID IN (" + sConfigList + ")", conn))
                {
                    using (SqlDataReader dtrLCIDS = cmdGetPref.ExecuteReader())
                    {
                        while (dtrLCIDS.Read())
                        {
                            iPreferencesLCIDS.Add(Convert.ToInt32(dtrLCIDS["LCID"]));
                        }
                    }
                }

                // This runs the same query as the one above, so both LCID arrays end up with the
                // same contents.
                using (var cmdGetGC = new SqlCommand("SELECT LCID FROM dbo.TranslatedPrefsAndGCs WHERE ConfiguratorID IN (" + sConfigList + ")", conn))
                {
                    using (SqlDataReader dtrLCIDS = cmdGetGC.ExecuteReader())
                    {
                        while (dtrLCIDS.Read())
                        {
                            iGlobalChangesLCIDS.Add(Convert.ToInt32(dtrLCIDS["LCID"]));
                        }
                    }
                }
            }
            else if (AppConfig.EnableConfiguratorPreferencesHashcodeLogging)
            {
                string location = Assembly.GetExecutingAssembly().Location;
                location = System.IO.Path.GetDirectoryName(location);
                var logUtility = new LogUtility(location, "GlobalChangeError.log", false, 14);
                logUtility.PostMessage("In RemoteDataAccessSQL.GetPreferencesGlobalChangesTranslation(), the configurator length is zero.");
            }
        }
        );

        //
        //	give the parms their proper vals
        //
        Configurators = configurators;
        PreferencesLCIDS = iPreferencesLCIDS.ToArray();
        GlobalChangesLCIDS = iGlobalChangesLCIDS.ToArray();

    }
}
