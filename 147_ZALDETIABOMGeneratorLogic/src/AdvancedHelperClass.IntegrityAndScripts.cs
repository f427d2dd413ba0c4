/*
 * Checks and repairs the SQL Server schema that the BOM generator depends on, and maintains a
 * marked block of generated script inside the Script column of the Common table.
 * RunFullSystemIntegrityCheck tests the global flags table, the connection, the signature table
 * and every table described by the saved signature file, and shows any errors in an error log
 * dialog. HandleIntegrityError reacts to each error type using the extra data passed with it,
 * whose shape depends on the type. UpdateDatabaseTables and UpdateDatabaseTable rebuild tables
 * from TableSignature create statements and copy old rows across through UpdateMapping pairs of
 * old and new column names. All SQL runs through ExecuteSQLQuery and ExecuteSQLNonQuery against
 * the connection strings held in oSettings, and RemoveScript and AddScript edit the same marked
 * block of script.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Collections;
using System.Windows.Forms;
using System.Xml;
using ZALDETIA.BOMGenerator.Logic.DataObjects.Other;
using ZALDETIA.BOMGenerator.Logic.DataObjects.VirtualFunctionObjects;
using ZALDETIA.BOMGenerator.Logic.DataObjects.StoredProcedureObjects;

namespace ZALDETIA.BOMGenerator.Logic
{
  public partial class AdvancedHelperClass
  {
    #region Public Methods
    //! Creates the global flags table.
    /*! Creates the global flags table on the selected database. */
    public void CreateGlobalFlagsTable( )
    {
      // The batch both creates the table and seeds its single row, keyed 'SystemSettings' with
      // both flags cleared; running it against a database that already has the table fails at
      // CREATE TABLE.
      string szStmt = "";
      szStmt += "SET ANSI_NULLS ON;SET QUOTED_IDENTIFIER ON;";
      szStmt += "CREATE TABLE [dbo].[BOM_GlobalFlags](";
      szStmt += "[gls_ID] [nvarchar](50) COLLATE SQL_Latin1_General_CP1_CI_AS NOT NULL";
      szStmt += ",[gls_InitSettingsSet] [bit] NOT NULL";
      szStmt += ",[gls_InitSetupComplete] [bit] NOT NULL";
      szStmt += ",CONSTRAINT [PK_BOM_GlobalFlags] PRIMARY KEY CLUSTERED ";
      szStmt += "([gls_ID] ASC)";
      szStmt += " ON [PRIMARY]";
      szStmt += ")";
      szStmt += " ON [PRIMARY]";
      szStmt += ";";
      szStmt += "INSERT INTO BOM_GlobalFlags (gls_ID, gls_InitSettingsSet, gls_InitSetupComplete) VALUES ('SystemSettings', 0, 0)";
      ExecuteSQLNonQuery(oSettings.ConnectionString, szStmt);
    }

    /// <summary>
    /// Creates the table that stores signature files keyed by version; dts_SignatureFile uses the
    /// text type, so TEXTIMAGE_ON places its data on the PRIMARY filegroup along with the rows.
    /// Like the other create methods, it fails if the table already exists.
    /// </summary>
    public void CreateTableSignaturesTable( )
    {
      string szStmt = "";
      szStmt += "SET ANSI_NULLS ON;SET QUOTED_IDENTIFIER ON;";
      szStmt += "CREATE TABLE [dbo].[BOM_TableSignature](";
      szStmt += "[dts_Version] [nvarchar] (50) COLLATE SQL_Latin1_General_CP1_CI_AS NOT NULL";
      szStmt += ",[dts_SignatureFile] [text] COLLATE SQL_Latin1_General_CP1_CI_AS NOT NULL";
      szStmt += ",CONSTRAINT [PK_BOM_TableSignature] PRIMARY KEY CLUSTERED";
      szStmt += "(";
      szStmt += "[dts_Version] ASC";
      szStmt += ")";
      szStmt += " ON [PRIMARY]) TEXTIMAGE_ON [PRIMARY]";
      ExecuteSQLNonQuery(oSettings.ConnectionString, szStmt);
    }

    /// <summary>
    /// Creates the table that holds generated script text and its version, keyed by the integer
    /// pks_ID; both the script and version columns accept null.
    /// </summary>
    public void CreatePKScriptTable( )
    {
      string szStmt = "";
      szStmt += "SET ANSI_NULLS ON;SET QUOTED_IDENTIFIER ON;";
      szStmt += "CREATE TABLE [dbo].[BOM_PKScript](";
      szStmt += "[pks_ID] [int] NOT NULL";
      szStmt += ",[pks_PKScript] [text] COLLATE SQL_Latin1_General_CP1_CI_AS NULL";
      szStmt += ",[pks_Version] [nvarchar](50) COLLATE SQL_Latin1_General_CP1_CI_AS NULL";
      szStmt += ",CONSTRAINT [PK_BOM_PKScript] PRIMARY KEY CLUSTERED";
      szStmt += "(";
      szStmt += "[pks_ID] ASC";
      szStmt += ")";
      szStmt += " ON [PRIMARY]) ON [PRIMARY] TEXTIMAGE_ON [PRIMARY]";
      ExecuteSQLNonQuery(oSettings.ConnectionString, szStmt);
    }

    /// <summary>
    /// Reacts to one integrity error. ExtraData must match the error type: a string array of
    /// database name and connection string for DatabaseDoesNotExist, the connection string for
    /// CannotEstablishConnection, the table name for SystemTableMissing and TableMissing, and a
    /// string array of table name and error details for TableNotValid, as
    /// RunFullSystemIntegrityCheck builds them. A connection error either ends in an exception or,
    /// after the user edits the connection string, saves settings and restarts the application.
    /// </summary>
    public void HandleIntegrityError( IntegrityErrorTypes Error, object ExtraData )
    {
      frmInputDialogBox frmInputDialogBox;
      switch ( Error )
      {
        case IntegrityErrorTypes.DatabaseDoesNotExist:
          // A failure on the master connection string is not offered for editing; it throws with
          // the ERC 0010 message instead.
          if ( ( ( string[] ) ExtraData )[ 1 ] != oSettings.MasterDBConnectionString )
          {
            // When the configuration forbids changing the connection string, the user is only
            // told, and the exception halts the application.
            if ( oSettings.CannotUpdateConnectionString )
            {
              System.Windows.Forms.MessageBox.Show( "Could not connect to database " + oSettings.DatabaseNameAndServer + ". Check your configuration settings.", "BOM Generator", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Hand );
              throw new Exception( "Application halted due to database connection issue." );
            }
            if ( System.Windows.Forms.MessageBox.Show( "Could not connect to database " + ( ( string[] ) ExtraData )[ 0 ] + ".  Do you want to modify the connection string?", "Database Connection Error", System.Windows.Forms.MessageBoxButtons.YesNo ) == System.Windows.Forms.DialogResult.Yes )
            {
              frmInputDialogBox = new frmInputDialogBox();
              frmInputDialogBox.InputValue = ( ( string[] ) ExtraData )[ 1 ];
              frmInputDialogBox.ShowDialog();
              if ( ( ( string[] ) ExtraData )[ 1 ] == oSettings.MasterDBConnectionString )
              {
                oSettings.MasterDBConnectionString = frmInputDialogBox.InputValue;
              }
              else
              {
                oSettings.ConnectionString = frmInputDialogBox.InputValue;
              }
              // Settings are saved before Application.Restart so that the restarted process reads
              // the edited connection string.
              UpdateSettings(oSettings.IsDeployed);
              System.Windows.Forms.Application.Restart();
            }
            else
              throw new Exception("Application halted due to database connection issue.");
          }
          else
            throw new Exception("Application halted due to database connection issue (ERC 0010)");
          break;
        case IntegrityErrorTypes.CannotEstablishConnection:
          if ( oSettings.CannotUpdateConnectionString )
          {
            System.Windows.Forms.MessageBox.Show( "Could not connect to database " + oSettings.DatabaseNameAndServer + ". Check your configuration settings.", "BOM Generator", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Hand );
            throw new Exception( "Application halted due to database connection issue" );
          }
          else
          {
            if ( System.Windows.Forms.MessageBox.Show( "Could not connect to SQL Server.  Do you want to modify the connection string?", "Database Connection Error", System.Windows.Forms.MessageBoxButtons.YesNo ) == System.Windows.Forms.DialogResult.Yes )
            {
              frmInputDialogBox = new frmInputDialogBox();
              frmInputDialogBox.InputValue = ( string ) ExtraData;
              frmInputDialogBox.ShowDialog();
              oSettings.ConnectionString = frmInputDialogBox.InputValue;
              UpdateSettings(oSettings.IsDeployed);
              System.Windows.Forms.Application.Restart();
            }
            else
            {
              throw new Exception( "Application halted due to database connection issue" );
            }
          }
          break;
        case IntegrityErrorTypes.SystemTableMissing:
          switch ( ( string ) ExtraData )
          {
            case "SignaturesTable":
              break;
          }
          break;
        case IntegrityErrorTypes.TableMissing:
          // Only informs the user; the missing table is neither created nor reported back to the
          // caller.
          System.Windows.Forms.MessageBox.Show( "Missing SQL Table \"" + ( string ) ExtraData + "\".  Please ensure that the database has all the required tables.", "SQL Table Missing", System.Windows.Forms.MessageBoxButtons.OK );
          break;
        case IntegrityErrorTypes.TableNotValid:
          // The second array element carries the per-column lines gathered by the signature-based
          // TableValid, each already starting with a line break, so they appear one per line under
          // the heading.
          System.Windows.Forms.MessageBox.Show( "SQL Table \"" + ( ( string[] ) ExtraData )[ 0 ] + "\" is not valid.  Please ensure that the database has all the required tables and that the tables are designed correctly.\r\n" + ( ( string[] ) ExtraData )[ 1 ], "SQL Table Not Valid", System.Windows.Forms.MessageBoxButtons.OK );
          break;
      }
    }

    /// <summary>
    /// Runs up to four checks in order and returns true once a pass finds no errors. Later steps
    /// are skipped as soon as an earlier step in the same pass has added an error, so each pass
    /// reports the errors of one step at most. With RunUntilValid false, the first failing pass
    /// returns false after the error log dialog closes; with it true, the whole pass repeats until
    /// it comes out clean.
    /// </summary>
    public bool RunFullSystemIntegrityCheck( bool RunUntilValid )
    {
      var Errors = new IntegrityErrorList();
      do
      {
        // The list is emptied at the start of each pass, so the while condition only reflects the
        // latest pass.
        Errors.Clear();
        for ( int i = 1; i <= 4; i++ )
        {
          if ( Errors.Count > 0 )
          {
            break;
          }
          switch ( i )
          {
            case 1:
              // The global flags are loaded only when their table exists; otherwise the pass stops
              // here with GlobalFlagsTableMissing.
              if ( SQLTableExists( oSettings.ConnectionString, "BOM_GlobalFlags" ) )
              {
                GetGlobalFlags();
              }
              else
              {
                Errors.Add( new IntegrityError( "", "Integrity Testing - Could not find the global flags system table", IntegrityErrorTypes.GlobalFlagsTableMissing ) );
              }
              break;
            case 2:
              // This step only tests that a connection can be opened; the failing connection
              // string becomes the error's extra data, the string that HandleIntegrityError's
              // CannotEstablishConnection case shows for editing.
              SqlConnection Connection = GetSQLConnection(Settings.ConnectionString);
              try
              {
                Connection.Open();
              }
              catch
              {
                Errors.Add( new IntegrityError( "", "Integrity Testing - Could not establish connection to SQL Server", IntegrityErrorTypes.CannotEstablishConnection, Settings.ConnectionString) );
              }
              break;
            case 3:
              if ( !SQLTableExists( oSettings.ConnectionString, "BOM_TableSignature" ) )
              {
                Errors.Add( new IntegrityError( "", "Integrity Testing - Coulnd not find the Table Signature table.", IntegrityErrorTypes.SystemTableMissing, "SignaturesTable" ) );
              }
              break;
            case 4:
              // Each table described by the saved signature file for the current version is
              // checked: an existing table is compared column by column, a missing one is reported
              // by name, and every failing table adds its own error.
              if ( SQLTableExists( oSettings.ConnectionString, "BOM_TableSignature" ) )
              {
                TableSignatureList TableSignatures = CreateTableSignaturesFromExistingSignatureFile(GetSavedSignatureFile(), GetCurrentSignatureFileVersion());
                foreach ( TableSignature oTableSignature in TableSignatures)
                {
                  var ColumnNames = new ArrayList();
                  foreach ( ColumnSignature oColumnSignature in oTableSignature.Columns)
                  {
                    ColumnNames.Add( oColumnSignature.ColumnName );
                  }
                  string[] szColumnNames = ( string[] ) ColumnNames.ToArray( typeof( System.String ) );
                  if ( SQLTableExists( Settings.ConnectionString, oTableSignature.TableName ) )
                  {
                    string szErrorDetails;
                    if ( !TableValid( oTableSignature.TableName, oTableSignature.Columns, out szErrorDetails ) )
                    {
                      Errors.Add( new IntegrityError( "", "Integrity Testing - " + oTableSignature.TableName + " table is not in the correct format.", IntegrityErrorTypes.TableNotValid, new string[] { oTableSignature.TableName, szErrorDetails } ) );
                    }
                  }
                  else
                  {
                    Errors.Add( new IntegrityError( "", "Integrity Testing - Could not find " + oTableSignature.TableName + " table", IntegrityErrorTypes.TableMissing, oTableSignature.TableName ) );
                  }
                }
              }
              break;
          }
        }
        if ( Errors.Count > 0 )
        {
          var frmIntegrityErrorLog = new frmIntegrityErrorLog( this );
          frmIntegrityErrorLog.AssignedErrors = Errors;
          // Cancelling the error log only raises a warning; the errors stay in the list, so the
          // return or repeat below still follows from them.
          if ( frmIntegrityErrorLog.ShowDialog() == System.Windows.Forms.DialogResult.Cancel )
          {
            System.Windows.Forms.MessageBox.Show( "WARNING - Application may be unstable due to incorrect table setup.", "Critical Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation );
          }
        }
        // Example: with RunUntilValid false and one missing table, this returns false after the
        // dialog; with it true, the do-while starts another pass.
        if ( Errors.Count > 0 && !RunUntilValid )
        {
          return false;
        }
      }
      while ( Errors.Count > 0 );
      return true;
    }

    /// <summary>
    /// Returns true only if the table has rows in INFORMATION_SCHEMA.Columns and every name in
    /// ColumnNames is found there. A table with no column rows, including one that does not exist,
    /// gives false.
    /// </summary>
    private bool TableValid( string TableName, string[] ColumnNames )
    {
      bool TableValid = true;
      var RetrievedColumnData = new System.Data.DataSet();
      // Single quotes in the table name are doubled so that the name stays inside the string
      // literal.
      string szStmt = "SELECT * FROM INFORMATION_SCHEMA.Columns WHERE TABLE_NAME = '" + ( TableName ?? "" ).Replace( "'", "''" ) + "' ORDER BY ORDINAL_POSITION";
      RetrievedColumnData = ExecuteSQLQuery(oSettings.ConnectionString, szStmt);
      if ( HelperRoutines.DataSetHasRecords( RetrievedColumnData ) )
      {
        for (int i = 0; i < ColumnNames.Length; i++)
        {
          // By default DataTable.Select compares strings without regard to case, so a name that
          // differs only in case is found here and then rejected by the exact comparison below.
          DataRow[] Results = RetrievedColumnData.Tables[0].Select( "COLUMN_NAME = '" + ColumnNames[ i ] + "'" );
          if ( Results.Length > 0 )
          {
            // Example: with "asm_ID" in ColumnNames and a database column "ASM_ID", Select finds
            // the row, but the exact comparison fails and the loop stops with false.
            if ( Results[ 0 ][ "COLUMN_NAME" ].ToString() != ColumnNames[ i ] )
            {
              TableValid = false;
              break;
            }
          }
          else
          {
            // A missing column marks the table invalid, but the loop still runs through the
            // remaining names.
            TableValid = false;
          }
        }
      }
      else
      {
        TableValid = false;
      }
      return TableValid;
    }

    /// <summary>
    /// Compares each column in the signature with the INFORMATION_SCHEMA row of the same name,
    /// checking nullability and the DATA_TYPE name, and collects a line of text for each mismatch
    /// in ErrorDetails. Lengths and precisions are not compared, and database columns absent from
    /// the signature are ignored. A signature column missing from the database makes the result
    /// false without adding a line.
    /// </summary>
    private bool TableValid( string TableName, ColumnSignatureList SourceColumnSignatures, out string ErrorDetails)
    {
      bool TableValid = true;
      var RetrievedColumnData = new System.Data.DataSet();
      // ErrorDetails starts empty and every added line begins with a line break, so a valid table
      // yields an empty string.
      ErrorDetails = "";
      string szStmt = "SELECT * FROM INFORMATION_SCHEMA.Columns WHERE TABLE_NAME = '" + ( TableName ?? "" ).Replace( "'", "''" ) + "' ORDER BY ORDINAL_POSITION";
      RetrievedColumnData = ExecuteSQLQuery(oSettings.ConnectionString, szStmt);
      if ( HelperRoutines.DataSetHasRecords( RetrievedColumnData ) )
      {
        foreach ( ColumnSignature oColumnSignature in SourceColumnSignatures)
        {
          DataRow[] Results = RetrievedColumnData.Tables[0].Select( "COLUMN_NAME = '" + oColumnSignature.ColumnName + "'" );
          if ( Results.Length > 0 )
          {
            // Only a column that the database allows null while the signature marks it
            // non-nullable is flagged here, and for that case the "set to nullable" message is the
            // one added.
            if ( Results[ 0 ][ "IS_NULLABLE" ].ToString() == "YES" && !oColumnSignature.IsNullable )
            {
              if (oColumnSignature.IsNullable)
              {
                ErrorDetails = ErrorDetails + "\r\nColumn " + oColumnSignature.ColumnName + " is not set to nullable and it should be.";
              }
              else
              {
                ErrorDetails = ErrorDetails + "\r\nColumn " + oColumnSignature.ColumnName + " is set to nullable and it should not be.";
              }
              TableValid = false;
            }
            // DATA_TYPE holds the bare type name, such as nvarchar or int, and the comparison is
            // exact, so the signature must store its type the same way.
            if (Results[0]["DATA_TYPE"].ToString() != oColumnSignature.DataType)
            {
              ErrorDetails = ErrorDetails + "\r\nColumn " + oColumnSignature.ColumnName + " has datatype of " + Results[0]["DATA_TYPE"].ToString() + " but should be " + oColumnSignature.DataType + ".";
              TableValid = false;
            }
          }
          else
          {
            TableValid = false;
          }
        }
      }
      else
      {
        TableValid = false;
      }
      return TableValid;
    }

    /// <summary>
    /// Returns false if any of the eight listed columns is missing from the table named by
    /// oSettings.AssemblyTableName. Every column is checked even after one is found missing, and
    /// column types are not examined.
    /// </summary>
    public bool AssemblyTableValid( )
    {
      bool AssemblyTableValid = true;
      string[] AssemblyColumns = new string[] {
        "asm_ID",
        "asm_Name",
        "asm_AssemblyOrder",
        "asm_AssemblyTypeID",
        "asm_AssemblyTypeEnumIndex",
        "asm_ParentAssemblyID",
        "asm_Purchased",
        "asm_SpecialOrder"
      };
      foreach (string Column in AssemblyColumns)
      {
        if ( !SQLTableColumnExists( oSettings.ConnectionString, oSettings.AssemblyTableName, Column ) )
        {
          AssemblyTableValid = false;
        }
      }
      return AssemblyTableValid;
    }

    /// <summary>
    /// Runs the signature's create statement as it stands, without the USE prefix that the update
    /// methods add.
    /// </summary>
    public void CreateDatabaseTable( TableSignature SourceTableSignature )
    {
      ExecuteSQLNonQuery( oSettings.ConnectionString, SourceTableSignature.CreateStatement );
    }

    /// <summary>
    /// Rebuilds one table when the signature has update mappings: all rows of the mapped source
    /// table are read into memory, the source table is dropped, the new table is created, and each
    /// saved row is inserted through the mappings. Without update mappings nothing happens. Between
    /// the drop and the last insert, the old rows exist only in the returned DataSet.
    /// </summary>
    public void UpdateDatabaseTable( TableSignature SourceTableSignature )
    {
      var RetreivedData = new DataSet();
      var RetreivedData2 = new System.Data.DataSet();
      bool DataTableExists = false;
      if ( SourceTableSignature.UpdateMappings.UpdateMappingsExist )
      {
        // The read must come before the DROP, because the rows copied back below come only from
        // this DataSet.
        RetreivedData = ExecuteSQLQuery( oSettings.ConnectionString, "SELECT * FROM " + SourceTableSignature.UpdateMappings.SourceTable );
        ExecuteSQLNonQuery( oSettings.ConnectionString, "DROP TABLE " + SourceTableSignature.UpdateMappings.SourceTable );
        // The USE prefix makes the create statement run in the database named in the connection
        // string.
        ExecuteSQLNonQuery( oSettings.ConnectionString, "USE [" + HelperRoutines.GetDatabaseNameFromConnectionString( oSettings.ConnectionString ) + "];" + SourceTableSignature.CreateStatement );
        // A create statement containing IDENTITY switches IDENTITY_INSERT on around each insert,
        // so the old key values can be written into the identity column.
        if ( SourceTableSignature.CreateStatement.Contains( "IDENTITY" ) )
          DataTableExists = true;
        else
          DataTableExists = false;
        foreach ( DataRow DRow in RetreivedData.Tables[ 0 ].Rows )
        {
          string szStmt = "";
          if ( SourceTableSignature.UpdateMappings.Count > 0 )
          {
            if ( DataTableExists )
              szStmt += "SET IDENTITY_INSERT " + SourceTableSignature.TableName + " ON;";
            szStmt += "INSERT INTO " + SourceTableSignature.TableName + "(";
            foreach (UpdateMapping JoinColumn in SourceTableSignature.UpdateMappings)
            {
              // Every column except the first is preceded by a comma, so mappings a, b, c give the
              // list "a, b, c".
              if ( JoinColumn != SourceTableSignature.UpdateMappings[ 0 ] )
              {
                szStmt += ", ";
              }
              szStmt += JoinColumn.NewColumnName;
            }
            szStmt += ") VALUES (";
            foreach (UpdateMapping JoinColumn in SourceTableSignature.UpdateMappings)
            {
              if ( JoinColumn != SourceTableSignature.UpdateMappings[ 0 ] )
              {
                szStmt += ", ";
              }
              // Null values are inserted as NULL. Every other value is inserted as a quoted
              // literal, with dates in an unambiguous format, and SQL Server converts it to the column type.
              object oValue = DRow[ JoinColumn.OldColumnName ];
              if ( oValue == DBNull.Value )
                szStmt += "NULL";
              else if ( oValue is DateTime )
                szStmt += "'" + ( ( DateTime ) oValue ).ToString( "yyyy-MM-ddTHH:mm:ss.fff", System.Globalization.CultureInfo.InvariantCulture ) + "'";
              else
                szStmt += "'" + oValue.ToString().Replace( "'", "''" ) + "'";

            }
            szStmt += ")";
            if ( DataTableExists )
              szStmt += ";SET IDENTITY_INSERT " + SourceTableSignature.TableName + " OFF";
            ExecuteSQLNonQuery( oSettings.ConnectionString, szStmt );
          }
        }
      }
    }

    /// <summary>
    /// Replaces a set of tables with their new definitions and returns true on success. Old tables,
    /// and the objects that sysobjects lists under them, are renamed with a BACKUP suffix; new
    /// tables are then created in CreateOrder and filled from the backups by INSERT ... SELECT
    /// through each signature's update mappings. If any create or copy throws, the created tables
    /// are dropped and the backups renamed back, giving false; otherwise the backups are dropped.
    /// Only the create-and-copy phase is inside the try, so an error while renaming reaches the
    /// caller.
    /// </summary>
    public bool UpdateDatabaseTables( TableSignatureList OldTableSignatures, TableSignatureList NewTableSignatures )
    {
      bool DatabaseUpdated = false;
      var RetreivedData = new DataSet();
      ArrayList JoinColumns;
      ArrayList NewColumns;
      var CreatedTables = new ArrayList();
      bool DataTableExists = false;
      // Old tables are renamed in descending CreateOrder, the reverse of creation; with
      // CreateOrder 1, 2, 3 the renames run for 3, 2, 1, and the rollback below walks the list in
      // the same order.
      OldTableSignatures.SortColumn = "CreateOrder";
      OldTableSignatures.SortingOrder = GenericComparer.SortOrder.Descending;
      OldTableSignatures.Sort();
      foreach ( TableSignature oTableSignature in OldTableSignatures )
      {
        // Objects whose parent_obj is the table's object ID, such as its constraints, are renamed
        // too, so their names are free when the new create statements reuse them.
        int ParentObjID = GetTableObjectID( oTableSignature.TableName );
        string szStmt = "SELECT name, parent_obj" + " FROM sysobjects" + " WHERE parent_obj = " + ParentObjID;
        DataSet dsRelations = ExecuteSQLQuery( oSettings.ConnectionString, szStmt );
        if ( HelperRoutines.DataSetHasRecords( dsRelations ) )
        {
          foreach (DataRow DRow in dsRelations.Tables[0].Rows)
          {
            // Each child object gets its name plus BACKUP; for example, PK_X becomes PK_XBACKUP.
            ExecuteSQLNonQuery(oSettings.ConnectionString, "sp_rename " + DRow["name"].ToString() + ", " + DRow["name"].ToString() + "BACKUP");
          }
          ExecuteSQLNonQuery( oSettings.ConnectionString, "sp_rename " + oTableSignature.TableName + ", " + oTableSignature.TableName + "BACKUP" );
        }
        else
        {
          ExecuteSQLNonQuery( oSettings.ConnectionString, "sp_rename " + oTableSignature.TableName + ", " + oTableSignature.TableName + "BACKUP" );
        }
      }
      // New tables are created in ascending CreateOrder, so each table exists before the ones that
      // come later in the list.
      NewTableSignatures.SortColumn = "CreateOrder";
      NewTableSignatures.SortingOrder = GenericComparer.SortOrder.Ascending;
      NewTableSignatures.Sort();
      try
      {
        foreach ( TableSignature oTableSignature in NewTableSignatures )
        {
          ExecuteSQLNonQuery( oSettings.ConnectionString, "USE [" + HelperRoutines.GetDatabaseNameFromConnectionString( oSettings.ConnectionString ) + "];" + oTableSignature.CreateStatement );
          // Each created table name is recorded so that a failure drops exactly the tables this
          // run created.
          CreatedTables.Add( oTableSignature.TableName );
          if ( oTableSignature.UpdateMappings.UpdateMappingsExist )
          {
            DataTableExists = false;
            string szStmt = "";
            if ( oTableSignature.CreateStatement.Contains( "IDENTITY" ) )
              DataTableExists = true;
            else
              DataTableExists = false;
            if ( DataTableExists )
            {
              szStmt += "SET IDENTITY_INSERT " + oTableSignature.TableName + " ON";
              szStmt += ";";
            }
            // The statement copies straight from the renamed source table, SourceTable plus
            // BACKUP, mapping the OldColumnName values by position onto the NewColumnName columns;
            // SQL Server converts each value to the new column type.
            szStmt += "INSERT INTO " + oTableSignature.TableName;
            szStmt += "(";
            foreach (UpdateMapping JoinColumn in oTableSignature.UpdateMappings)
            {
              if ( JoinColumn != oTableSignature.UpdateMappings[ 0 ] )
              {
                szStmt += ", ";
              }
              szStmt += JoinColumn.NewColumnName;
            }
            szStmt += ")";
            szStmt += "SELECT ";
            foreach (UpdateMapping JoinColumn in oTableSignature.UpdateMappings)
            {
              if ( JoinColumn != oTableSignature.UpdateMappings[ 0 ] )
              {
                szStmt += ", ";
              }
              szStmt += JoinColumn.OldColumnName;
            }
            szStmt += " FROM " + oTableSignature.UpdateMappings.SourceTable + "BACKUP";
            if ( DataTableExists )
            {
              szStmt += ";";
              szStmt += "SET IDENTITY_INSERT " + oTableSignature.TableName + " OFF";
            }
            ExecuteSQLNonQuery( oSettings.ConnectionString, szStmt );
          }
        }
      }
      catch ( Exception ex )
      {
        System.Windows.Forms.MessageBox.Show( "Error occured while updating database.  Database update canceled.  See below for details:\r\n\r\n" + ex.Message );
        // DatabaseUpdated serves here as a failure flag; it is reset to false below before the
        // method returns.
        DatabaseUpdated = true;
      }
      if ( DatabaseUpdated )
      {
        DatabaseUpdated = false;
        // Created tables are dropped newest first, the reverse of the order in which they were
        // made.
        for ( int i = CreatedTables.Count - 1; i >= 0; i-- )
        {
          ExecuteSQLNonQuery( oSettings.ConnectionString, "DROP TABLE " + CreatedTables[ i ] );
        }
        foreach ( TableSignature oTableSignature in OldTableSignatures )
        {
          int ParentObjID = GetTableObjectID( oTableSignature.TableName + "BACKUP" );
          string szStmt = "SELECT name, parent_obj" + " FROM sysobjects" + " WHERE parent_obj = " + ParentObjID;
          DataSet dsRelations = ExecuteSQLQuery( oSettings.ConnectionString, szStmt );
          if ( HelperRoutines.DataSetHasRecords( dsRelations ) )
          {
            foreach (DataRow DRow in dsRelations.Tables[0].Rows)
            {
              // Replace removes every occurrence of BACKUP in the name, turning PK_XBACKUP back
              // into PK_X.
              ExecuteSQLNonQuery(oSettings.ConnectionString, "sp_rename " + DRow["name"].ToString() + ", " + DRow["name"].ToString().Replace("BACKUP", ""));
            }
          }
          // Any new table created under the same name before the failure was dropped above, so
          // the name is free for the backup to be renamed back.
          ExecuteSQLNonQuery( oSettings.ConnectionString, "sp_rename " + oTableSignature.TableName + "BACKUP, " + oTableSignature.TableName );
        }
      }
      else
      {
        // On success the backups are no longer needed and are dropped.
        DatabaseUpdated = true;
        foreach ( TableSignature oTableSignature in OldTableSignatures )
        {
          ExecuteSQLNonQuery( oSettings.ConnectionString, "DROP TABLE " + oTableSignature.TableName + "BACKUP" );
        }
      }
      return DatabaseUpdated;
    }

    /// <summary>
    /// Reads the transaction statements XML file and returns the create statements it finds for the
    /// assemblies and instructions tables. Each TableCreationStatement element is scanned for a
    /// StatementID and a TransactionStatement, and the statement text is prefixed with a USE line
    /// for the connection's database followed by a GO line. Other IDs are ignored, and a later
    /// element with the same ID replaces an earlier one.
    /// </summary>
    public TableTransactionStatements GetTableTransactionStatements(string TransactionStatemetsXMLFilename)
    {
      var RetVal = new TableTransactionStatements();
      var XMLFile = new XmlTextReader(TransactionStatemetsXMLFilename);
      // With XmlResolver set to null, the reader resolves no external resources while parsing.
      XMLFile.XmlResolver = null;
      string szDatabaseName = GetSQLConnection(Settings.ConnectionString).Database;
      var TransactionStatementInfo = new TransactionStatementInfo();
      // ReadStartElement moves past the root element's start tag, so the loop below reads its
      // children.
      XMLFile.ReadStartElement();
      for (int i = 0; i < XMLFile.AttributeCount; i++)
      {
        XMLFile.ReadAttributeValue();
      }
      while (XMLFile.Read())
      {
        XmlNodeType nType = XMLFile.NodeType;
        if (nType == XmlNodeType.Element && XMLFile.Name == "TableCreationStatement")
        {
          // A fresh info object for each element keeps an ID or statement from carrying over from
          // the previous element.
          TransactionStatementInfo = new TransactionStatementInfo();
          while (XMLFile.Read())
          {
            if ( XMLFile.NodeType == XmlNodeType.EndElement && XMLFile.Name == "TableCreationStatement" )
            {
              break;
            }
            else
            {
              if ( XMLFile.NodeType == XmlNodeType.Element )
              {
                switch ( XMLFile.Name )
                {
                  case "StatementID":
                    // The Read moves onto the node inside StatementID, whose Value is taken as the
                    // ID.
                    XMLFile.Read();
                    TransactionStatementInfo.ID = XMLFile.Value;
                    break;
                  case "TransactionStatement":
                    // Two Reads move from the TransactionStatement start tag to the second node
                    // after it, and that node's Value is taken as the statement text.
                    XMLFile.Read();
                    XMLFile.Read();
                    TransactionStatementInfo.Statement = "USE [" + szDatabaseName + "]" + "\r\n" + "GO\r\n";
                    TransactionStatementInfo.Statement += XMLFile.Value;
                    break;
                }
              }
            }
          }
          switch ( TransactionStatementInfo.ID )
          {
            case "AssembliesTransaction":
              RetVal.CreateAssemblyTable = TransactionStatementInfo.Statement;
              break;
            case "InstructionsTransaction":
              RetVal.CreateInstructionTable = TransactionStatementInfo.Statement;
              break;
          }
        }
      }
      return RetVal;
    }

    /// <summary>
    /// Returns the text between the '&lt;BOMGeneratorLogic&gt; and '&lt;/BOMGeneratorLogic&gt;
    /// markers in the Script column of the Common row with ID 1, or an empty string when either
    /// marker is absent. Requires that row to exist, since Rows[0] is read directly.
    /// </summary>
    public string GetExistingScript( )
    {
      string szScript = "";
      var RetrievedData = new DataSet();
      string szStmt = "SELECT ID, Script" + " FROM Common" + " WHERE ID = 1";
      RetrievedData = ExecuteSQLQuery( oSettings.ConnectionString, szStmt );
      szScript = RetrievedData.Tables[ 0 ].Rows[ 0 ][ "Script" ].ToString();
      if ( szScript.IndexOf( "<BOMGeneratorLogic>" ) < 0 || szScript.IndexOf( "</BOMGeneratorLogic>" ) < 0 )
      {
        szScript = "";
      }
      else
      {
        // The start index is just past the quoted opening marker, and the length runs to the
        // quoted closing marker. Example: an opening marker at index 50 puts the start at 70,
        // since the quoted marker is 20 characters long, and a closing marker at 90 gives a length
        // of 20.
        szScript = szScript.Substring(szScript.IndexOf("'<BOMGeneratorLogic>") + "'<BOMGeneratorLogic>".Length, szScript.IndexOf("'</BOMGeneratorLogic>") - (szScript.IndexOf("'<BOMGeneratorLogic>") + "'<BOMGeneratorLogic>".Length));
      }
      return szScript;
    }

    /// <summary>
    /// Empties the text between the markers in the Script column of the Common row with ID 1,
    /// keeping the markers themselves, and writes the result back. Nothing is written when the row
    /// is missing.
    /// </summary>
    public void RemoveScript( )
    {
      string szScript = "";
      var RetrievedData = new DataSet();
      string szStmt = "SELECT ID, Script" + " FROM Common" + " WHERE ID = 1";
      RetrievedData = ExecuteSQLQuery( oSettings.ConnectionString, szStmt );
      if ( HelperRoutines.DataSetHasRecords( RetrievedData ) )
      {
        szScript = RetrievedData.Tables[ 0 ].Rows[ 0 ][ "Script" ].ToString();
        // A marker at index 0 is not counted as found, and the script is then written back
        // unchanged.
        if ( szScript.IndexOf( "'<BOMGeneratorLogic>" ) > 0 )
        {
          //Remove any previous script before adding new script to the Script column.
          //This prevents adding multiple copies of the script and causing Errors during compilations
          //at next login.
          szScript = szScript.Remove( szScript.IndexOf( "'<BOMGeneratorLogic>" ) + "'<BOMGeneratorLogic>".Length, szScript.IndexOf( "'</BOMGeneratorLogic>" ) - ( szScript.IndexOf( "'<BOMGeneratorLogic>" ) + "'<BOMGeneratorLogic>".Length ) );
        }
        // The script is escaped for the quoted literal; the UPDATE carries no WHERE clause, so it
        // sets the Script column on every Common row.
        szScript = HelperRoutines.MakeStringSQLSafe( szScript );
        szStmt = "UPDATE Common" + " SET Script = " + "'" + szScript + "'";
        ExecuteSQLNonQuery( oSettings.ConnectionString, szStmt );
      }
    }

    /// <summary>
    /// Inserts PKScript, wrapped in line breaks, into the Script column of the Common row with ID
    /// 1. If the marker block exists, the text goes right after the opening marker, in front of any
    /// text already there. Otherwise a new marker block is placed before the first "\r\nEnd Class"
    /// that follows "\r\nPublic Class Common".
    /// </summary>
    public void AddScript( string PKScript )
    {
      string szScript = "";
      DataSet RetrievedData = new DataSet();
      string szStmt = "SELECT ID, Script" + " FROM Common" + " WHERE ID = 1";
      RetrievedData = ExecuteSQLQuery( oSettings.ConnectionString, szStmt );
      PKScript = PKScript.Insert(0, "\r\n");
      PKScript = PKScript + "\r\n";

      szScript = RetrievedData.Tables[ 0 ].Rows[ 0 ][ "Script" ].ToString();
      if ( szScript.IndexOf( "'<BOMGeneratorLogic>" ) >= 0 )
      {
        // 20 is the length of "'<BOMGeneratorLogic>", so the insert lands just after the opening
        // marker.
        szScript = szScript.Insert( szScript.IndexOf( "'<BOMGeneratorLogic>" ) + 20, PKScript );
      }
      else
      {
        int StartSearch = szScript.IndexOf("\r\nPublic Class Common");
        // If no "\r\nEnd Class" is found, the script is written back without the new text.
        if ( szScript.IndexOf( "\r\nEnd Class", StartSearch ) > 0 )
        {
          szScript = szScript.Insert( szScript.IndexOf( "\r\nEnd Class", StartSearch ), "\r\n'<BOMGeneratorLogic>\r\n" + PKScript + "\r\n'</BOMGeneratorLogic>\r\n" );
        }
      }
      szScript = HelperRoutines.MakeStringSQLSafe( szScript );
      szStmt = "UPDATE Common" + " SET Script = " + "'" + szScript + "'";
      ExecuteSQLNonQuery( oSettings.ConnectionString, szStmt );
    }

    /// <summary>
    /// Returns the pks_Version of the BOM_PKScript row whose pks_ID is 'CurrentVersion', or an
    /// empty string when no row comes back.
    /// </summary>
    public string NewGetCurrentScriptVersion( )
    {
      string CurrentPKScriptVersion = "";
      DataSet dsCurrentPKScriptInfo;
      string szStmt = "SELECT pks_ID, pks_Version" + " FROM BOM_PKScript" + " WHERE pks_ID = 'CurrentVersion'";
      dsCurrentPKScriptInfo = ExecuteSQLQuery(oSettings.ConnectionString, szStmt);
      if ( HelperRoutines.DataSetHasRecords( dsCurrentPKScriptInfo ) )
      {
        CurrentPKScriptVersion = dsCurrentPKScriptInfo.Tables[ 0 ].Rows[ 0 ][ "pks_Version" ].ToString();
      }
      return CurrentPKScriptVersion;
    }

    /// <summary>
    /// Builds the saved script from the 'CurrentVersion' row: the script object is parsed from the
    /// pks_PKScriptXML column and given that row's version, then filled with every virtual function
    /// and stored procedure, each with its script fetched by ID. With no row, an empty PKScript is
    /// returned.
    /// </summary>
    public PKScript NewGetSavedScript()
    {
      PKScript oPKScript = new PKScript();
      DataSet dsCurrentPKScript = ExecuteSQLQuery( oSettings.ConnectionString, "SELECT * FROM BOM_PKScript WHERE pks_ID = 'CurrentVersion'" );
      if ( HelperRoutines.DataSetHasRecords( dsCurrentPKScript ) )
      {
        oPKScript = NewGetPKScriptFromXML( dsCurrentPKScript.Tables[ 0 ].Rows[ 0 ][ "pks_PKScriptXML" ].ToString() );
        oPKScript.Version = dsCurrentPKScript.Tables[ 0 ].Rows[ 0 ][ "pks_Version" ].ToString();
        foreach ( VirtualFunction oVF in GetAllVirtualFunctions() )
        {
          oVF.Script = GetVirtualFunctionScript( oVF.ID );
          oPKScript.VirtualFunctions.Add( oVF );
        }
        foreach ( StoredProcedure oSP in GetAllStoredProcedures() )
        {
          oSP.Script = GetStoredProcedureScript( oSP.ID );
          oPKScript.StoredProcedures.Add( oSP );
        }
      }
      return oPKScript;
    }

    /// <summary>
    /// Returns the text between '&lt;CS_Script&gt; and '&lt;/CS_Script&gt; in the part of
    /// ExistingScript that begins at the hook's start node name, or an empty string. The start node
    /// must sit at an index above 0, and the end node must follow it.
    /// </summary>
    public string NewGetExistingHookScript(PKScriptHook SourceHook, string ExistingScript )
    {
      string szExistingHookScript = "";
      if ( ExistingScript.IndexOf( SourceHook.XMLStartNodeName ) > 0 && ExistingScript.IndexOf( SourceHook.XMLEndNodeName, ExistingScript.IndexOf( SourceHook.XMLStartNodeName ) ) > 0 )
      {
        // The opening tag is searched only between the start node and the end node, using IndexOf
        // with a start index and a count equal to the distance between them.
        int szStartTag = ExistingScript.IndexOf( "'<CS_Script>", ExistingScript.IndexOf( SourceHook.XMLStartNodeName ), ExistingScript.IndexOf( SourceHook.XMLEndNodeName, ExistingScript.IndexOf( SourceHook.XMLStartNodeName ) ) - ExistingScript.IndexOf( SourceHook.XMLStartNodeName ) );
        // The closing tag is searched from the opening tag onward, with no end limit.
        int szEndTag = szStartTag >= 0 ? ExistingScript.IndexOf( "'</CS_Script>", szStartTag ) : -1;
        if ( szStartTag >= 0 && szEndTag >= 0 )
        {
          // 12 is the length of "'<CS_Script>"; for example, a tag found at 100 makes the script
          // start at 112, and a closing tag at 150 gives 38 characters.
          szStartTag += 12;
          szExistingHookScript = ExistingScript.Substring(szStartTag, szEndTag - szStartTag);
        }
      }
      return szExistingHookScript;
    }

    #endregion
  }
}
