	using System;
	using System.Data;
	using System.Data.OleDb;
	using System.Linq;
	using System.Xml;
	using ADOX;
	using ADODB;



	namespace ZALDETIA.AutoloaderLib
	{
		/// <summary>
		/// Provides methods to update OleDb databases.
		/// 1. Add one or more columns to an existing table
		/// 2. Delete one or more columns from an existing table
		/// 3. Update the field name of an existing column
		/// 4. Update the data type of an existing column
		/// 5. Update the field size of an existing column
		/// 6. Add one or more new tables
		/// 7. Delete one or more existing tables
		/// </summary>
		public class DBSchemaUpdaterOleDb : IDBSchemaUpdater
		{

			private XmlDocument m_oXMLDocument;
			private ADOX.Catalog m_oCatalog;
			private ADODB.Connection m_oConnection;

			/// <summary>
			/// This is the largest size accepted for a Text column resize in UpdateFieldSize.
			/// </summary>
			private const int MAX_SHORT_TEXT_LENGTH = 255;

			public DBSchemaUpdaterOleDb() :
				this("")
			{ }

			/// <summary>
			/// Initialize DBSchemaUpdater
			/// </summary>
			/// <param name="sXMLSource">Path to XML file containing schema update information</param>
			public DBSchemaUpdaterOleDb(string sXMLSource)
			{
				this.XMLSource = sXMLSource;
				m_oCatalog = new ADOX.CatalogClass();
				m_oConnection = new ADODB.ConnectionClass();
			}
			public string DatabaseLocation { get; set; }

			/// <summary>
			/// Set path to schema update XML data file
			/// </summary>
			public string XMLSource
			{
				set
				{
					// A null or empty path leaves no document loaded, so no update set can be
					// found from it.
					if (string.IsNullOrEmpty(value))
					{
						this.m_oXMLDocument = null;
					}
					else
					{

						this.m_oXMLDocument = new XmlDocument();
						// The file is parsed right away, so a bad path or malformed XML throws
						// from the constructor or setter.
						this.m_oXMLDocument.Load(value);
					}
				}
			}
      private bool RemoveForeignKey()
			{
				// This stays true even when every individual drop failed, because those errors are
				// caught inside the using block.
				bool updateSchema = true;
				try
				{
					using (OleDbConnection myConnection = new OleDbConnection(DBFactory.GetConnectionString(DataProviderType.OleDb, this.DatabaseLocation, DBFactory.GetPassword(DataProviderType.OleDb, this.DatabaseLocation))))
					{
						myConnection.Open();
						using (OleDbCommand oleDbCommand = new OleDbCommand())
						{
							oleDbCommand.Connection = myConnection;
							oleDbCommand.CommandType = CommandType.Text;

							oleDbCommand.CommandText = "ALTER TABLE Discounts2Clients DROP CONSTRAINT ClientsDiscounts2Clients ";
							// Each drop swallows its own error, so a relationship that is already
							// gone does not stop the remaining drops. Only a failure to build or
							// open the connection makes the method return false.
							try { oleDbCommand.ExecuteNonQuery(); } catch { }

							oleDbCommand.CommandText = "ALTER TABLE UsersToClients DROP CONSTRAINT ClientsUsersToClients ";
							try { oleDbCommand.ExecuteNonQuery(); } catch { }

							oleDbCommand.CommandText = "ALTER TABLE Versions DROP CONSTRAINT ConfiguratorsVersions ";
							try { oleDbCommand.ExecuteNonQuery(); } catch { }

							oleDbCommand.CommandText = "ALTER TABLE Discounts2Clients DROP CONSTRAINT DiscountsDiscounts2Clients ";
							try { oleDbCommand.ExecuteNonQuery(); } catch { }

							oleDbCommand.CommandText = "ALTER TABLE CertificationSurvey DROP CONSTRAINT QuotesCertificationSurvey ";
							try { oleDbCommand.ExecuteNonQuery(); } catch { }

							oleDbCommand.CommandText = "ALTER TABLE Contacts DROP CONSTRAINT UsersClients ";
							try { oleDbCommand.ExecuteNonQuery(); } catch { }

							oleDbCommand.CommandText = "ALTER TABLE Quotes DROP CONSTRAINT UsersQuotes ";
							try { oleDbCommand.ExecuteNonQuery(); } catch { }

							oleDbCommand.CommandText = "ALTER TABLE UsersToClients DROP CONSTRAINT UsersUsersToClients ";
							try { oleDbCommand.ExecuteNonQuery(); } catch { }
						}
					}
				}
				catch (Exception)
				{
					updateSchema = false;
				}
				return updateSchema;
			}
			/// <summary>
			/// Updates the existing OleDb database (<c>DatabaseLocation</c>) schema from version
			/// <c>version</c> to the next version using the parameters
			/// set within the XML data document.
			/// </summary>
			/// <returns>True if schema update is succesful else False</returns>
			public bool UpdateDatabaseSchema(int version, int SetNumber, string Password)
			{
				// Verify if file is there
				if (!DBSchemaUpdaterStatic.VerifyFile(DatabaseLocation, false))
				{
					return false;
				}


				// Get root node of appropriateschema update section
				XmlNode setElement = DBSchemaUpdaterStatic.FindVersionsElement(this.m_oXMLDocument, SetNumber);
				if (setElement == null)
				{
					return false;
				}

				// Verify database version; also get the correct node for the current schema update
				XmlNode versionChange = null;
				if (!DBSchemaUpdaterStatic.VerifyDBVersion(version, setElement, ref versionChange))
				{
					return false;
				}
				XmlNode otherNodeStatic = null;
				XmlNode otherNode = null;
				bool updateSchema = true;
				bool connectionOpened = false;
				bool transactionStarted = false;

				try
				{
          // Version 1 of set 18 takes a separate path. It only drops the relationships, on its own
          // OleDb connection and outside any transaction, and then returns. The XML steps for that
          // change are never applied, and the finally block closes nothing because
          // connectionOpened is still false.
          if ((version == 1 )&& (SetNumber == 18))
					{
						return RemoveForeignKey();
					}
					this.OpenConnection();
					connectionOpened = true;

					((ADODB._Connection)this.m_oConnection).BeginTrans();
					transactionStarted = true;

					// Traverse through the current schema change set
					foreach (XmlNode tableElement in versionChange.ChildNodes)
					{
						if (tableElement.NodeType != XmlNodeType.Comment)
						{
							XmlNamedNodeMap attributes = tableElement.Attributes;

							// Attributes are read by position, not by name. Item(0) must be the
							// table name and Item(1) the action code (0 add, 1 rename, 2 delete, 3
							// change columns), so the attribute order in the XML matters. Unknown
							// codes are ignored.
							switch (attributes.Item(1).Value)
							{
								case "0":
									// The &= keeps processing the remaining steps after one
									// returns false. The overall result is false, but the
									// transaction is still committed with whatever succeeded.
									updateSchema &= this.AddTable(attributes.Item(0).Value, tableElement);
									break;
								case "1":
									otherNode = tableElement.SelectSingleNode("property");
									// The new table name is the first attribute of the child
									// "property" element. A missing element throws here and rolls
									// the step back.
									updateSchema &= this.UpdateTable(attributes.Item(0).Value, otherNode.Attributes.Item(0).Value);
									break;
								case "2":
									updateSchema &= this.DeleteTable(attributes.Item(0).Value);
									break;
								case "3":
									otherNodeStatic = tableElement.SelectSingleNode("Columns");
									updateSchema &= this.UpdateColumns(attributes.Item(0).Value, otherNodeStatic);
									break;
								default:
									break;
							}
						}
					}
					((ADODB._Connection)this.m_oConnection).CommitTrans();
					transactionStarted = false;
				}
				catch
				{
					if (transactionStarted && m_oConnection != null)
					{
						// A failing rollback is swallowed so that the exception rethrown below is
						// the one that caused the failure.
						try { ((ADODB._Connection)this.m_oConnection).RollbackTrans(); }
						catch { }
					}

					throw;
				}
				finally
				{
					// The connection is closed only if it was opened here. An error before Open
					// leaves the catalog and connection untouched.
					if (connectionOpened)
					{
						this.CloseConnection();
					}
				}

				return updateSchema;
			}

			/// <summary>
			/// Opens the OLEDB database connection.
			/// </summary>
			private void OpenConnection()
			{


				string sConnectionString = "";

				// DatabaseLocation must be set before this call. A null value throws on Trim
				// rather than producing the message below.
				if (this.DatabaseLocation.Trim() != "")
				{
					sConnectionString = DBFactory.GetConnectionString(DataProviderType.OleDb, this.DatabaseLocation, DBFactory.GetPassword(DataProviderType.OleDb, this.DatabaseLocation));
					this.m_oConnection.Open(sConnectionString, "", "", 0);
					// The catalog works through this connection, so the ADOX edits take part in
					// the transaction begun on it.
					this.m_oCatalog.ActiveConnection = this.m_oConnection;
				}
				else
				{
					string sMessage = "Empty connection string.";
					string sSource = "DBSchemaUpdater.OpenConnection";
					throw new Exception(sMessage + Environment.NewLine + sSource);
				}
			}

			/// <summary>
			/// Closes the OLEDB database connection.
			/// </summary>
			private void CloseConnection()
			{
				// The catalog is detached before the connection closes so it does not keep
				// referring to a closed connection.
				this.m_oCatalog.ActiveConnection = null;
				if (this.m_oConnection != null)
				{
					this.m_oConnection.Close();
				}
			}

			/// <summary>
			/// Add a new column to an existing table in a database (Extended method).
			/// </summary>
			/// <param name="sTableName">Database table to be updated</param>
			/// <param name="sColumnName">Column name to be added</param>
			/// <param name="dataType">ADOX data type of the new column</param>
			/// <param name="iByteSize">Integer indicating the field size</param>
			/// <param name="bAllowNull">Boolean indicating whether the field should accept null values or not</param>
			/// <param name="bPrimaryKey">Boolean indicating whether the field is part of the primary key</param>
			/// <returns>True if the column was added or already exists, else False</returns>
			private bool AddColumn(string sTableName,
															string sColumnName,
															ADOX.DataTypeEnum dataType,
															int iByteSize,
															bool bAllowNull, bool bPrimaryKey)
			{
				bool bAdded = false;

				// A missing table returns false without throwing, unlike the rename and
				// type-change paths.
				if (this.FindTable(sTableName))
				{

					ADOX.Table oTable = this.m_oCatalog.Tables[sTableName];

					if (!this.FindColumn(oTable, sColumnName))
					{
						ADOX.Column oColumn = new ADOX.ColumnClass();

						ADOX.Key oKey = new ADOX.KeyClass();

						oColumn.Name = sColumnName;
						oColumn.Type = dataType;
						oColumn.ParentCatalog = this.m_oCatalog;
						oColumn.DefinedSize = iByteSize;

						//No AllowNull for Yes/No columns (adBoolean)
						if (oColumn.Type != ADOX.DataTypeEnum.adBoolean)
						{
                if (bAllowNull)
                {
                  oColumn.Attributes = ADOX.ColumnAttributesEnum.adColNullable;
                }
                else
                {
                  oColumn.Attributes = ADOX.ColumnAttributesEnum.adColFixed;
                }

						}

						oTable.Columns.Append(oColumn, dataType, iByteSize);

						//If bPrimaryKey is true then make the column the primary key
						//If Key does not already exist then create new key and append column name
						//Else just append column name to key; assumption is that only one primary key exists
						if (bPrimaryKey)
						{
							// Every entry in Keys is counted, not only primary keys. With two or
							// more keys the column is added but joins no key, and the method still
							// returns true.
							int nKeyCount = oTable.Keys.Count;
							if (nKeyCount == 0)
							{
								oTable.Keys.Append("PrimaryKey", ADOX.KeyTypeEnum.adKeyPrimary, sColumnName, "", "");
							}
							else if (nKeyCount == 1)
							{
								// This appends to whichever key sits at index 0 and assumes it is
								// the primary key.
								oTable.Keys[0].Columns.Append(sColumnName, dataType, iByteSize);
							}
						}

						// The refresh makes a later FindColumn in the same step see the new
						// column.
						oTable.Columns.Refresh();
						bAdded = true;
					}
					else
					{
						bAdded = true; //Column already present so return true to match caller's expectation
					}
				}
				return bAdded;
			}

			/// <summary>
			/// Add a new column to an existing table in a database (Simple method).
			/// </summary>
			/// <param name="tblUpdated">Database table to be updated</param>
			/// <param name="sColumnName">Column name to be added</param>
			/// <param name="dataType">ADOX data type of the new column</param>
			/// <param name="iByteSize">Integer indicating the field size</param>
			/// <param name="bAllowNull">Boolean indicating whether the field should accept null values or not</param>
			/// <param name="bPrimaryKey">Boolean indicating whether the field is part of the primary key</param>
			/// <returns>True if the column was added or already exists, else False</returns>
			private bool AddColumn(ADOX.Table tblUpdated,
															string sColumnName,
															ADOX.DataTypeEnum dataType,
														int iByteSize,
														bool bAllowNull, bool bPrimaryKey)
			{
				bool bAdded = false;


				// This overload serves tables that are not yet appended to the catalog, so there
				// is no table lookup. Nullability is also applied to Yes/No columns here, unlike
				// the other overload.
				if (!this.FindColumn(tblUpdated, sColumnName))
				{
					ADOX.Column oColumn = new ADOX.ColumnClass();
					ADOX.Key oKey = new ADOX.KeyClass();

					oColumn.Name = sColumnName;
					oColumn.Type = dataType;
					oColumn.ParentCatalog = this.m_oCatalog;
					oColumn.DefinedSize = iByteSize;

					if (bAllowNull)
					{
						oColumn.Attributes = ADOX.ColumnAttributesEnum.adColNullable;
					}
					else
					{
						oColumn.Attributes = ADOX.ColumnAttributesEnum.adColFixed;
					}

					tblUpdated.Columns.Append(oColumn, dataType, iByteSize);

					//If bPrimaryKey is true then make the column the primary key
					//If Key does not already exist then create new key and append column name
					//Else just append column name to key; assumption is that only one primary key exists
					if (bPrimaryKey)
					{
						int nKeyCount = tblUpdated.Keys.Count;

						if (nKeyCount == 0)
						{
							tblUpdated.Keys.Append("PrimaryKey", ADOX.KeyTypeEnum.adKeyPrimary, sColumnName, "", "");
						}
						else if (nKeyCount == 1)
						{
							tblUpdated.Keys[0].Columns.Append(sColumnName, dataType, iByteSize);
						}
					}

					tblUpdated.Columns.Refresh();
					bAdded = true;
				}
				else
				{
					bAdded = true; //Column already found so return true to match caller's expectation
				}
				return bAdded;
			}

			/// <summary>
			/// Delete an existing column from an existing table in a database.
			/// </summary>
			/// <param name="sTableName">Database table to be updated</param>
			/// <param name="sColumnName">Column name to be deleted</param>
			/// <returns>True if the column was deleted or does not exist, False if the table was not found</returns>
			private bool DeleteColumn(string sTableName,
															string sColumnName)
			{
				bool bDeleted = false;

				//If the table is found in the OLEDB database (MDB) then move on with updating the schema
				//Note that if the table is not found the function will return the initial value of bDeleted which is False
				if (this.FindTable(sTableName))
				{
					ADOX.Table oTable = this.m_oCatalog.Tables[sTableName];

					//If the column definition is found in the selected table then move on with item deletion.
					//Note that if the column is not found the function returns True anyway to avoid unnecessary errors in view of
					//the fact that the deletion criterion has been met
					if (this.FindColumn(oTable, sColumnName))
					{
						//if column is indexed, then remove index first
						if (oTable.Indexes != null)
						{
							if (oTable.Indexes.Count > 0)
							{
								// Only an index whose name equals the column name is removed
								// first. An index on this column under another name is left in
								// place.
								for (int i = 0; i < oTable.Indexes.Count; i++)
								{
									if (oTable.Indexes[i].Name == sColumnName)
									{
										oTable.Indexes.Delete(sColumnName);
										oTable.Indexes.Refresh();
										break;
									}
								}
							}
						}

						ADOX.Column orColumn = oTable.Columns[sColumnName];

						// A column still referenced by another index or key makes this throw,
						// which rolls back the whole step.
						oTable.Columns.Delete(sColumnName);
						oTable.Columns.Refresh();
						bDeleted = true;
					}
					else
					{
						bDeleted = true; //Column does not exist so return true to match caller's expectation
					}
				}
				return bDeleted;
			}

			/// <summary>
			/// Update the field name of an existing column in a database.
			/// </summary>
			/// <param name="sTableName">Database table to be updated</param>
			/// <param name="sColumnName">Column name to be changed</param>
			/// <param name="sNewColumnName">New column name</param>
			private bool UpdateFieldName(string sTableName,
																	 string sColumnName,
																	 string sNewColumnName)
			{
				bool bFieldNameUpdated = false;

				//If the table is found in the OLEDB database (MDB) then move on with updating the schema
				//Note that if the table is not found the function will return false.
				if (this.FindTable(sTableName))
				{
					ADOX.Table oTable = this.m_oCatalog.Tables[sTableName];

					//If the column definition is found in the selected table AND the new name does not exist yet then move
					//on with the modification. Otherwise an exception is thrown to alert the caller
					if (FindColumn(oTable, sColumnName) && !FindColumn(oTable, sNewColumnName))
					{
						oTable.Columns[sColumnName].Name = sNewColumnName;
						oTable.Columns.Refresh();
						bFieldNameUpdated = true;
					}
					else
					{
						string sMessage = "Cannot update the field name of a non-existing column in [" + sTableName + "] table.";
						string sSource = "DBSchemaUpdater.DeleteColumn";
						throw new Exception(sMessage + Environment.NewLine + sSource);
					}
				}
				return bFieldNameUpdated;
			}
			private bool UpdateDataType(string sTableName,
																	 string sColumnName,
															ADOX.DataTypeEnum dataType,
															int iByteSize,
														 bool bAllowNull, bool bPrimaryKey)
			{
				bool bDataTypeUpdated = false;
				//If the table is found in the OLEDB database (MDB) then move on with updating the schema
				//Note that if the table is not found the function will return false.
				if (this.FindTable(sTableName))
				{
					ADOX.Table oTable = this.m_oCatalog.Tables[sTableName];

					//If the column definition is found in the selected table then move on with the modification.
					//Note that if the column is not found an exception is thrown to alert the caller
					if (FindColumn(oTable, sColumnName))
					{
						ADOX.Key oKey = new ADOX.KeyClass();

						ADOX.Column oColumn = oTable.Columns[sColumnName];
						// Type, size and nullability are replaced on the existing column object.
						// The primary-key handling below follows the same one-key rule as
						// AddColumn.
						oColumn.Type = dataType;
						oColumn.ParentCatalog = this.m_oCatalog;
						oColumn.DefinedSize = iByteSize;


            if (bAllowNull)
            {
              oColumn.Attributes = ADOX.ColumnAttributesEnum.adColNullable;
            }
            else
            {
              oColumn.Attributes = ADOX.ColumnAttributesEnum.adColFixed;
            }

						//If bPrimaryKey then check to see if the primary key exist; if not create one
						//Else if a primary key already exists then just append the new index column to that key
						//This only works for one (1) field key!!
						if (bPrimaryKey)
						{
							int nKeyCount = oTable.Keys.Count;

							if (nKeyCount == 0)
							{
								oTable.Keys.Append("PrimaryKey", ADOX.KeyTypeEnum.adKeyPrimary, sColumnName, "", "");
							}
							else if (nKeyCount == 1)
							{
								oTable.Keys[0].Columns.Append(sColumnName, dataType, iByteSize);
							}
						}

						oTable.Columns.Refresh();
						bDataTypeUpdated = true;
					}
					else
					{
						string sMessage = "Cannot update the field name of a non-existing column in [" + sTableName + "] table.";
						string sSource = "DBSchemaUpdater.DeleteColumn";
						throw new Exception(sMessage + Environment.NewLine + sSource);
					}
				}
				return bDataTypeUpdated;
			}
			/// <summary>
			/// Update the field size of an existing column in a database.
			/// </summary>
			/// <param name="sTableName">Database table to be updated</param>
			/// <param name="sColumnName">Column name to be changed</param>
			/// <param name="iByteSize">Integer indicating the new field size</param>
			private bool UpdateFieldSize(string sTableName,
																 string sColumnName,
																 int iByteSize)
			{
				bool bFieldSizeUpdated = false;

				//If the table is found in the OLEDB database (MDB) then move on with updating the schema
				//Note that if the table is not found the function will return false
				if (this.FindTable(sTableName))
				{
					ADOX.Table oTable = this.m_oCatalog.Tables[sTableName];

					//If the column definition is found in the selected table AND it is a VARIABLE string (char) AND
					//it needs to be increased then go ahead with the modification
					//Note that if the column is not found an exception is thrown to alert the caller
					if (FindColumn(oTable, sColumnName))
					{
						ADOX.Key oKey = new ADOX.KeyClass();

						ADOX.Column oColumn = oTable.Columns[sColumnName];

						//If the current column is a TEXT (variable size char) and the new size is greater than the old one
						//AND if the new size is less than the Memo size then update the schema for the current column
						//Note - Text columns with size 255 or greater are of type MEMO
						if (oColumn.Type == ADOX.DataTypeEnum.adVarWChar)
						{
							if (iByteSize > oColumn.DefinedSize && iByteSize <= DBSchemaUpdaterOleDb.MAX_SHORT_TEXT_LENGTH)
							{
								// Table and column names come straight from the XML, so they must
								// be valid unbracketed Access identifiers.
								string sQuery = "ALTER TABLE {0} ALTER COLUMN {1} TEXT({2})";
								sQuery = string.Format(sQuery, sTableName, sColumnName, iByteSize.ToString());

								object lRows;
								// This runs as SQL on the same connection, so it stays inside the
								// open transaction. The refresh below lets ADOX see the new size.
								this.m_oConnection.Execute(sQuery, out lRows, -1);
							}
						}


						oTable.Columns.Refresh();
						bFieldSizeUpdated = true;
					}
					else
					{
						string sMessage = "Cannot update the field name of a non-existing column in [" + sTableName + "] table.";
						string sSource = "DBSchemaUpdater.UpdateFieldSize";
						throw new Exception(sMessage + Environment.NewLine + sSource);
					}
				}

				return bFieldSizeUpdated;
			}

			/// <summary>
			/// Add a new table to an existing  database.
			/// </summary>
			/// <param name="sTableName">Database table to be added </param>
			private bool AddTable(string sTableName, XmlNode tableNode)
			{
				bool bTableAdded = false;

				//Search for the table into the database and if not found then add it to the database
				if (!this.FindTable(sTableName))
				{
					bTableAdded = true;
					ADOX.Table oTable = new ADOX.TableClass();

					oTable.Name = sTableName;
					oTable.ParentCatalog = this.m_oCatalog;

					// Columns are built on the detached table before it is appended, so the table
					// is created with them in one step. That overload handles only add actions
					// (code "0").
					XmlNode columnsNode = tableNode.SelectSingleNode("Columns");
					bTableAdded &= this.UpdateColumns(oTable, columnsNode);

					try
					{
						// The failure is wrapped with the table name so the caller can tell which
						// step failed. The rethrow triggers the rollback.
						this.m_oCatalog.Tables.Append(oTable);
					}
					catch (Exception exception)
					{
						throw new Exception("Error adding table " + sTableName + " to local database schema", exception);
					}
					this.m_oCatalog.Tables.Refresh();
				}
				else
				{
					// Nothing to do because table already exists
					bTableAdded = true;
				}
				// An existing table counts as success and its columns are not compared with the
				// XML.
				return bTableAdded;
			}

			/// <summary>
			/// Delete an existing table in an existing  database.
			/// </summary>
			/// <param name="sTableName">Database table to be deleted</param>
			private bool DeleteTable(string sTableName)
			{
				bool bTableDeleted = false;

				if (this.FindTable(sTableName))
				{
					this.m_oCatalog.Tables.Delete(sTableName);
					this.m_oCatalog.Tables.Refresh();
					bTableDeleted = true;
				}
				else
				{
					// Deleting a table that does not exist counts as success, so a step can be
					// repeated.
					bTableDeleted = true;
				}
				return bTableDeleted;
			}


			/// <summary>
			/// Rename an existing table in a database.
			/// </summary>
			/// <param name="sTableName">Database table to be renamed</param>
			/// <param name="sNewTableName">New table name</param>
			private bool UpdateTable(string sTableName,
															 string sNewTableName)
			{
				bool bTableNameUpdated = false;

				//If the table is found in the m_MDB database then move on with updating the schema
				if (FindTable(sTableName) && !this.FindTable(sNewTableName))
				{
					ADOX.Table oTable = this.m_oCatalog.Tables[sTableName];

					if (oTable.Name != sNewTableName)
					{
						oTable.Name = sNewTableName;
					}

					// The catalog is refreshed so later steps find the table under its new name.
					this.m_oCatalog.Tables.Refresh();
					bTableNameUpdated = true;
				}
				else
				{
					string sMessage = "Cannot have a duplicate table [" + sNewTableName + "] in a database.";
					string sSource = "DBSchemaUpdater.UpdateTable";
					throw new Exception(sMessage + Environment.NewLine + sSource);
				}
				return bTableNameUpdated;
			}

			private bool UpdateColumns(string sTableName, XmlNode columnsNode)
			{
				bool bSchemaUpdated = false;
				XmlNamedNodeMap oAttributes = null;
				XmlNamedNodeMap oPropertyAttributes = null;

				// Traverse through all column adjustments
				foreach (XmlNode oColumn in columnsNode.ChildNodes)
				{
					if (oColumn.NodeType == XmlNodeType.Comment)
						continue;
					// With an empty Columns node the loop never runs and the method returns false.
					// Each column entry resets the flag to true before &=, so only the results
					// within that entry accumulate.
					bSchemaUpdated = true;
					oAttributes = oColumn.Attributes;

					// Parse current element
					switch (oAttributes.Item(1).Value)
					{
						case "0":
							// For an add, the property attributes must be in this order: data
							// type, size, allow-null, primary-key. The Convert calls throw on text
							// that does not parse.
							oPropertyAttributes = oColumn.SelectSingleNode("property").Attributes;
							bSchemaUpdated &= this.AddColumn(sTableName, oAttributes.Item(0).Value,
																 ConvertToADOXDataType(oPropertyAttributes.Item(0).Value),
																 System.Convert.ToInt32(oPropertyAttributes.Item(1).Value),
																 System.Convert.ToBoolean(oPropertyAttributes.Item(2).Value),
																 System.Convert.ToBoolean(oPropertyAttributes.Item(3).Value));

							break;
						case "1":
							oPropertyAttributes = oColumn.SelectSingleNode("property").Attributes;

							// The name of the first property attribute picks the change: Name,
							// DataType or FieldSize. Any other name is ignored and leaves the
							// result true.
							if (oPropertyAttributes.Item(0).Name == "Name")
							{
								bSchemaUpdated &= this.UpdateFieldName(sTableName, oAttributes.Item(0).Value,
																			 oPropertyAttributes.Item(0).Value);
							}
							else if (oPropertyAttributes.Item(0).Name == "DataType")
							{
								bSchemaUpdated &= this.UpdateDataType(sTableName, oAttributes.Item(0).Value,
																 ConvertToADOXDataType(oPropertyAttributes.Item(0).Value),
																 System.Convert.ToInt32(oPropertyAttributes.Item(1).Value),
																 System.Convert.ToBoolean(oPropertyAttributes.Item(2).Value),
																 System.Convert.ToBoolean(oPropertyAttributes.Item(3).Value));
							}
							else
							{
								if (oPropertyAttributes.Item(0).Name == "FieldSize")
								{
									bSchemaUpdated &= this.UpdateFieldSize(sTableName, oAttributes.Item(0).Value,
																			 System.Convert.ToInt32(oPropertyAttributes.Item(0).Value));
								}
							}
							break;
						case "2":
							bSchemaUpdated &= this.DeleteColumn(sTableName, oAttributes.Item(0).Value);
							break;
						default:
							break;
					}
				}
				return bSchemaUpdated;
			}

			private bool UpdateColumns(ADOX.Table table, XmlNode columnsNode)
			{
				bool bSchemaUpdated = false;
				XmlNamedNodeMap oAttributes = null;
				XmlNamedNodeMap oPropertyAttributes = null;

				// Traverse through all column adjustments
				foreach (XmlNode oColumn in columnsNode.ChildNodes)
				{
					if (oColumn.NodeType == XmlNodeType.Comment)
						continue;
					bSchemaUpdated = true;
					oAttributes = oColumn.Attributes;

					// Parse current element
					if (oAttributes.Item(1).Value == "0")
					{
						oPropertyAttributes = oColumn.SelectSingleNode("property").Attributes;
						bSchemaUpdated &= this.AddColumn(table, oAttributes.Item(0).Value,
															 ConvertToADOXDataType(oPropertyAttributes.Item(0).Value),
															 System.Convert.ToInt32(oPropertyAttributes.Item(1).Value),
															 System.Convert.ToBoolean(oPropertyAttributes.Item(2).Value),
															 System.Convert.ToBoolean(oPropertyAttributes.Item(3).Value));
					}
				}

				return bSchemaUpdated;
			}

			/// <summary>
			/// Private function to convert Access data type names to ADOX data types
			/// </summary>
			/// <param name="sAccessDataType">String representation of the column data type to be converted</param>
			/// <returns>An enumerated value corresponding to the converted data type, if conversion fails then throw an exception</returns>
			private ADOX.DataTypeEnum ConvertToADOXDataType(string sAccessDataType)
			{
				// The labels are exact, case-sensitive strings from the XML. An unknown label
				// throws, which aborts and rolls back the step.
				ADOX.DataTypeEnum convertedADOXDataType = ADOX.DataTypeEnum.adEmpty;

        switch (sAccessDataType)
        {
          case "Yes/No":
            convertedADOXDataType = ADOX.DataTypeEnum.adBoolean;
            break;
          case "Integer":
            convertedADOXDataType = ADOX.DataTypeEnum.adSmallInt;
            break;
          case "LongInteger":
            convertedADOXDataType = ADOX.DataTypeEnum.adInteger;
            break;
          case "Byte":
            convertedADOXDataType = ADOX.DataTypeEnum.adTinyInt;
            break;
          case "Decimal":
            convertedADOXDataType = ADOX.DataTypeEnum.adDecimal;
            break;
          case "Double":
            convertedADOXDataType = ADOX.DataTypeEnum.adDouble;
            break;
          case "Single":
            convertedADOXDataType = ADOX.DataTypeEnum.adSingle;
            break;
          case "Currency":
            convertedADOXDataType = ADOX.DataTypeEnum.adCurrency;
            break;
          case "Binary":
            convertedADOXDataType = ADOX.DataTypeEnum.adVarBinary;
            break;
          case "OLE Object":
            convertedADOXDataType = ADOX.DataTypeEnum.adLongVarBinary;
            break;
          case "Text":
            convertedADOXDataType = ADOX.DataTypeEnum.adVarWChar;
            break;
          case "Memo":
            convertedADOXDataType = ADOX.DataTypeEnum.adLongVarWChar;
            break;
          case "ReplicationID":
            convertedADOXDataType = ADOX.DataTypeEnum.adGUID;
            break;
          case "DateTime":
            convertedADOXDataType = ADOX.DataTypeEnum.adDate;
            break;
          default:
            {
              convertedADOXDataType = ADOX.DataTypeEnum.adError;
              string sMessage = "Invalid ADOX data type.";
              string sSource = "DBSchemaUpdater.ConvertToADOXDataType";
              throw new Exception(sMessage + Environment.NewLine + sSource);
            }
        }

				return convertedADOXDataType;
			}

			/// <summary>
			/// Private function for finding a table requested by the upgrade (add; options depending);
			/// on the data file output set the requested table may or may not be already present
			/// </summary>
			/// <param name="sTableName">Specifies the table name to look for</param>
			private bool FindTable(string sTableName)
			{
				bool bFound = false;
				int i = 0;

				for (i = 0; i < this.m_oCatalog.Tables.Count; i++)
				{
					// Names are compared with ==, so the match is exact and case-sensitive.
					if (this.m_oCatalog.Tables[i].Name == sTableName)
					{
						bFound = true;
						break;
					}
				}
				return bFound;
			}

			/// <summary>
			/// Private function for finding a specific column name in a given table.
			/// </summary>
			/// <param name="tblSource">Specifies the table where to search for the column</param>
			/// <param name="sColumnName">Specifies the column name to look for</param>
			private bool FindColumn(ADOX.Table tblSource, string sColumnName)
			{
				bool bFound = false;
				int i = 0;

				for (i = 0; i < tblSource.Columns.Count; i++)
				{
					// This is the same exact, case-sensitive match as FindTable. A column
					// differing only in case is reported as absent.
					if (tblSource.Columns[i].Name == sColumnName)
					{
						bFound = true;
						break;
					}
				}
				return bFound;
			}
		}
	}
