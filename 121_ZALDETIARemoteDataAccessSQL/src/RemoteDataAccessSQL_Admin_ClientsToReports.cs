using System;
using System.Data.SqlClient;
using System.Text;
using System.Xml;

namespace ZALDETIA.RemoteDataAccessSQL;

public partial class RemoteDataAccessSQL : global::ZALDETIA.IDataAccess.ARemoteDataAccessSQL
{
    /// <summary>
    /// This function returns a value in XML format indicating which (if any) clients are associated with each report UID.
    /// </summary>
    /// <param name="ClientID">ID of the client</param>
    /// <returns>XML listing report and client id pairs</returns>
    public override string GetClientsToReports(Guid ClientID)
    {
        // Builds <ClientsToReports> holding one <ClientsToReport> per row, each with reportid and
        // clientid elements whose Value attributes carry the GUID.
        return m_oRetry.ExecuteWithRetry(conn =>
        {
            var clientToReportsXML = string.Empty;
            var MainXMLBuilder = new StringBuilder();
            var MainXMLWriter = XmlWriter.Create(MainXMLBuilder, ZALDETIA.CommonLibrary.XmlSettingHelper.GetSettings());

            using (var cmd = new SqlCommand("dbo.GetClientsToReports", conn))
            {
                cmd.CommandType = System.Data.CommandType.StoredProcedure;
                // ClientID is sent as a string and EmptyGUID as a Guid. The procedure's parameter
                // types must accept both forms.
                cmd.Parameters.AddWithValue("@ClientID", ClientID.ToString());
                cmd.Parameters.AddWithValue("@EmptyGUID", Guid.Empty);

                //
                //	Execute the command
                //
                using (SqlDataReader dtrClientToReports = cmd.ExecuteReader())
                {
                    //
                    //	Create the root element
                    //
                    MainXMLWriter.WriteStartElement("ClientsToReports");
                    // With no rows the result is only the root element.
                    while (dtrClientToReports.Read())
                    {
                        //
                        //      write the ClientsToReport element which will contain the items stored
                        //      in the row of the data table
                        //
                        MainXMLWriter.WriteStartElement("ClientsToReport");
                        //
                        //	get the report id from the table
                        //
                        MainXMLWriter.WriteStartElement("reportid");
                        // The casts require both columns to be non-null uniqueidentifiers, or they
                        // throw.
                        MainXMLWriter.WriteAttributeString("Value", Convert.ToString((Guid)dtrClientToReports["ReportID"]));
                        MainXMLWriter.WriteEndElement();

                        //
                        //	get the client id from the data
                        //
                        MainXMLWriter.WriteStartElement("clientid");
                        MainXMLWriter.WriteAttributeString("Value", Convert.ToString((Guid)dtrClientToReports["ClientID"]));
                        MainXMLWriter.WriteEndElement();

                        MainXMLWriter.WriteEndElement();
                    }

                    MainXMLWriter.WriteEndElement();
                }
            }

            // The writer must be flushed and closed before the builder is read, or the end tags
            // may still be buffered.
            MainXMLWriter.Flush();
            MainXMLWriter.Close();

            //
            //	By the time we get to this point, we have an XMLBuilder variable
            //	that is full of XML and is ready to be assigned to a string
            //
            clientToReportsXML = MainXMLBuilder.ToString();
            return clientToReportsXML;
        }
          );
    }

    /// <summary>
    /// Returns the serialized report associations. A report counts as associated when the second
    /// column of its row is not NULL.
    /// </summary>
    public override string GetClientsToReportsAssociationSetting()
    {
        return m_oRetry.ExecuteWithRetry(conn =>
        {
            var sReportAssociations = string.Empty;

            //  Build the sql calls to get the data.
            using (var cmd = new SqlCommand("GetClientsToReportsAssociationSetting", conn))
            {
                cmd.CommandType = System.Data.CommandType.StoredProcedure;
                // This assignment overrides StoredProcedure, so the name is sent as a text batch.
                // SQL Server then runs a bare procedure name as an EXEC of that procedure.
                cmd.CommandType = System.Data.CommandType.Text;

                //  Execute the command..
                using (SqlDataReader oReader = cmd.ExecuteReader())
                {
                    //  The container that is to hold the associations
                    ZALDETIA.CommonLibrary.ReportAssociations oReportAssociations = new ZALDETIA.CommonLibrary.ReportAssociations();

                    //  next we need to build the ReportAssociation objects while an assocaition exists in ClientsToReports
                    while (oReader.Read())
                    {
                        //  Make the container
                        var oAssociation = new ZALDETIA.CommonLibrary.ReportAssociation();

                        //  The report ID will be set always
                        oAssociation.ReportID = oReader.GetGuid(0);

                        //  This is the actual test for determining if there is an association or not
                        //      basically a null value for a column in the second table of the select
                        //      the return value in the 0th column will alawys have a value, but the
                        //      1st column will be null (or DBNull).
                        if (oReader.IsDBNull(1))
                        {
                            // A NULL second column means the outer join found no client for this
                            // report.
                            oAssociation.HasAssoications = false;
                        }
                        else
                        {
                            //  The column was defined, and therefore it is associated...
                            oAssociation.HasAssoications = true;
                        }

                        //  Add the object to the list.
                        oReportAssociations.Add(oAssociation);
                    }

                    //  Serialize the object and prep for delivery.
                    sReportAssociations = oReportAssociations.GetSerialization();
                }
            }

            return sReportAssociations;
        }
          );
    }
}
