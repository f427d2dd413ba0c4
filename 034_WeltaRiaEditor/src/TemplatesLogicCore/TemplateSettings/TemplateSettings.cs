/*
 * Holds a few boolean template options that are read from and written to a TemplateSettings
 * name/value table through SQL Server. GetFromDatabase creates an instance with default values and
 * passes the open reader to LoadFromReader, which reads the rows and assigns the names it
 * recognises. SaveToDatabase writes every public property back, updating each row or inserting it
 * when no row exists. Changing a persisted option raises SettingChanged and PropertyChanged. While
 * AutoSaveSettingsOnChange is on and no load is in progress, such a change also raises
 * AutoSaveRequested, so a listener can call SaveToDatabase.
 */
using System;
using System.Text;
using System.ComponentModel;
using System.Data.SqlClient;

namespace WeltaRiaEditor.TemplatesLogicCore.TemplateSettings
{
	#region TemplateSettings

	public class TemplateSettings : INotifyPropertyChanged
	{
		#region events

		public event PropertyChangedEventHandler PropertyChanged;
		/// <summary>
		/// Raised only by the persisted option setters, carrying the option name;
		/// AutoSaveSettingsOnChange and LoadingFromReader never raise it.
		/// </summary>
		public event PropertyChangedEventHandler SettingChanged;
		/// <summary>
		/// Raised with empty EventArgs from OnSettingChanged; raising it saves nothing by itself.
		/// </summary>
		public event EventHandler AutoSaveRequested;

		#endregion

		#region create

		/// <summary>
		/// Any exception is swallowed, such as a connection that cannot be opened, a missing table
		/// or a value bool.Parse rejects. The caller then gets defaults plus whatever was assigned
		/// before the failure. An empty table means LoadFromReader is never called.
		/// </summary>
		public static TemplateSettings GetFromDatabase(string ConnectionString)
		{
			TemplateSettings NewTemplateSettings = new TemplateSettings();

			try
			{
				using (SqlConnection conn = new SqlConnection(ConnectionString))
				{
					conn.Open();

					SqlCommand cmd = new SqlCommand("SELECT * FROM TemplateSettings", conn);
					SqlDataReader rd = cmd.ExecuteReader();
					// The first Read positions the reader on row one, and LoadFromReader then
					// reads all remaining rows itself, so this loop body runs at most once.
					while (rd.Read())
					{
						NewTemplateSettings.LoadFromReader(rd, ConnectionString);
					}
					conn.Close();
				}
			}
			catch
			{
				//do nothing - just return a default object
			}

			return NewTemplateSettings;
		}

		#endregion

		#region v3.5 settings

		/// <summary>
		/// Defaults to true; changing it raises only PropertyChanged, so toggling it never leads to
		/// AutoSaveRequested.
		/// </summary>
		private bool bAutoSaveSettingsOnChange = true;
		public bool AutoSaveSettingsOnChange
		{
			get { return bAutoSaveSettingsOnChange; }
			set { if (bAutoSaveSettingsOnChange != value) { bAutoSaveSettingsOnChange = value; OnPropertyChanged("AutoSaveSettingsOnChange"); } }
		}

		#endregion

		#region internal properties

		/// <summary>
		/// True while LoadFromReader runs, which makes OnSettingChanged skip the auto-save request
		/// for values coming from the database. Being protected, it is not among the properties
		/// SaveToDatabase writes.
		/// </summary>
		protected bool bLoadingFromReader = false;
		protected bool LoadingFromReader
		{
			get { return bLoadingFromReader; }
			set { if (bLoadingFromReader != value) { bLoadingFromReader = value; OnPropertyChanged("LoadingFromReader"); } }
		}


		protected bool bLegacyDrawingOffsetsImported = false;
		public bool LegacyDrawingOffsetsImported
		{
			get { return bLegacyDrawingOffsetsImported; }
			set
			{
				if (bLegacyDrawingOffsetsImported != value)
				{
					bLegacyDrawingOffsetsImported = value;
					OnSettingChanged("LegacyDrawingOffsetsImported");
					OnPropertyChanged("LegacyDrawingOffsetsImported");
				}
			}
		}

		protected bool bComplexGCPreferences = true;
		public bool ComplexGCPreferences
		{
			get { return bComplexGCPreferences; }
			set
			{
                if (bComplexGCPreferences != value)
				{
					bComplexGCPreferences = value;
					OnSettingChanged("ComplexGCPreferences");
					OnPropertyChanged("ComplexGCPreferences");
				}
			}
		}

		protected bool bLoadAllVirtualFunctionOnNoneAvailable = false;
		public bool LoadAllVirtualFunctionsOnNoneAvailable
		{
			get { return bLoadAllVirtualFunctionOnNoneAvailable; }
			set
			{
				if (bLoadAllVirtualFunctionOnNoneAvailable != value)
				{
					bLoadAllVirtualFunctionOnNoneAvailable = value;
					OnSettingChanged("LoadAllVirtualFunctionsOnNoneAvailable");
					OnPropertyChanged("LoadAllVirtualFunctionsOnNoneAvailable");
				}
			}
		}

		#endregion

		#region load/save settings

		/// <summary>
		/// The reader must already be positioned on a row, because the do-while reads the current
		/// row before advancing. Each row's Name picks an option, and unknown names are ignored.
		/// Values must be text bool.Parse accepts, such as the "True" or "False" that
		/// SaveToDatabase writes. ComplexGCPreferences is assigned to its field, so no events fire
		/// for it.
		/// </summary>
		public bool LoadFromReader(SqlDataReader SourceReader, string ConnectionString)
		{
			LoadingFromReader = true;

			do
			{
				string strValue = SourceReader.GetString(SourceReader.GetOrdinal("Value"));
                string strOption = SourceReader.GetString(SourceReader.GetOrdinal("Name"));
                switch (strOption)
				{ 
					case "LegacyDrawingOffsetsImported":
						LegacyDrawingOffsetsImported = bool.Parse(strValue);
						break;
					case "LoadAllVirtualFunctionsOnNoneAvailable":
						LoadAllVirtualFunctionsOnNoneAvailable = bool.Parse(strValue);
						break;
                    case "ComplexGCPreferences":
                        bComplexGCPreferences = bool.Parse(strValue);
                        break;
                    case "AutoSaveSettingsOnChange":
                        AutoSaveSettingsOnChange = bool.Parse(strValue);
                        break;
				};
			}
			while (SourceReader.Read());

			LoadingFromReader = false;

			return true;
		}

		/// <summary>
		/// Walks the public properties via TypeDescriptor and stores Value.ToString(), so a bool
		/// true is stored as "True". It tries UPDATE first and INSERT only when no row matched. It
		/// returns false if an insert affects no rows or any exception occurs, and rows written
		/// before the failure stay written.
		/// </summary>
		public bool SaveToDatabase(string ConnectionString)
		{
			bool bSuccess = true;

			try
			{
				using (SqlConnection conn = new SqlConnection(ConnectionString))
				{
					conn.Open();

					SqlCommand cmd = null;
					string Option = string.Empty;
					object Value = null;
					foreach (PropertyDescriptor pd in TypeDescriptor.GetProperties(this))
					{
						Option = pd.Name;
						Value = pd.GetValue(this);

						cmd = new SqlCommand("UPDATE TemplateSettings SET Value = @Value WHERE Name = @Name", conn);
						cmd.Parameters.AddWithValue("@Value", Value.ToString());
						cmd.Parameters.AddWithValue("@Name", Option);
						if (cmd.ExecuteNonQuery() <= 0)
						{
							cmd = new SqlCommand("INSERT INTO TemplateSettings (Name, Value) VALUES (@Name, @Value)", conn);
							cmd.Parameters.AddWithValue("@Name", Option);
							cmd.Parameters.AddWithValue("@Value", Value.ToString());
							if (cmd.ExecuteNonQuery() <= 0)
							{
								bSuccess = false;
							}
						}
					}

					conn.Close();
				}
			}
			catch
			{
				bSuccess = false;
			}

			return bSuccess;
		}

		#endregion

		#region event triggering

		protected virtual void OnPropertyChanged(string PropertyName)
		{
			if (PropertyChanged != null)
			{
				PropertyChanged(this, new PropertyChangedEventArgs(PropertyName));
			}
		}

		protected virtual void OnSettingChanged(string SettingName)
		{
			// The auto-save request is raised before SettingChanged listeners run.
			if (AutoSaveSettingsOnChange && !LoadingFromReader)
			{
				OnAutoSaveRequested();
			}

			if (SettingChanged != null)
			{
				SettingChanged(this, new PropertyChangedEventArgs(SettingName));
			}
		}

		protected virtual void OnAutoSaveRequested()
		{
			if (AutoSaveRequested != null)
			{
				AutoSaveRequested(this, new EventArgs());
			}
		}

		#endregion
	}

	#endregion
}
