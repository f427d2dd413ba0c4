/*
 * Edits one touch-time value, or the code, name and description of a problem, service or component
 * record, with the kind picked by the context passed to the constructor. On Load the context sets
 * three visibility flags. Initialize then hides the unused panels, shrinks the form by their
 * heights and loads the record. Every read and write goes through the SQL data access for
 * manufacturer users and through the other remote data access for everyone else. For problems, a
 * grid of components by services lets each cell pick a touch time, seeded from the stored
 * relationships. Accept validates only the visible fields, then writes changed fields and tagged
 * grid cells back.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.GeneralUI
{
	public class TouchTimeEdit : System.Windows.Forms.Form
	{
		/// <summary>
		/// Not a constant because Initialize switches it to light gray for problems when touch-time
		/// filtering is on; it marks grid cells that will be saved.
		/// </summary>
		private Color EDIT_COLOR = Color.Red;
		private HelpProvider hpHelpProvider;
		private Label lblDescription;
		private Label lblName;
		private TextBox txtName;
		private Panel pnlGeneral;
		private DataGridViewTextBoxColumn colComponent;
		private DataGridView dgvTouchTimes;
		private ErrorProvider errorProvider;
		private Panel pnlTime;
		private Button btnCancel;
		private Panel pnlButtons;
		private Button btnAccept;
		private Panel pnlRelationships;
		private Label lblTouchTimes;
		private Label lblTime;
		private TextBox txtTime;
		private TextBox txtCode;
		private Label lblCode;
		private RichTextBox rtxtDescription;
		private const string HELP_FILE_NAME = "CenterPoint.chm";
		private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";
		private clsApplicationObject m_oAppObject;
		/// <summary>
		/// Zero or less means no record is loaded, so both originals stay null and every save
		/// writes unconditionally.
		/// </summary>
		private int m_iEditID = 0;
		private TouchTimesContext m_eContext;
		private bool m_bShowTouchTime = false;
		private bool m_bShowGeneralTouchTime = false;
		private bool m_bShowRelationships = false;
		/// <summary>
		/// Set whenever a grid cell is tagged for saving; SaveTouchTimeRelationships does nothing
		/// while it is false.
		/// </summary>
		private bool m_bRelationshipsDirty = false;
		private TouchTime m_oOriginalTouchTime = null;
		private TouchTimeData m_oOriginalTouchTimeData = null;
		private System.ComponentModel.IContainer components;

		/// <summary>
		/// Cell value captured when editing begins, compared when editing ends to decide whether
		/// the cell changed.
		/// </summary>
		private object m_oValueBeforeEdit = null;
		private int m_iLicenseID;
		/// <summary>
		/// The license ID is fetched here because every list load and every save passes it on.
		/// </summary>
		public TouchTimeEdit(clsApplicationObject AppObject, int ID, TouchTimesContext Context)
		{
			m_oAppObject = AppObject;
			m_iEditID = ID;
			m_eContext = Context;
            m_iLicenseID = m_oAppObject.GetUserLicense(LicensedModules.CenterTrack.ToString());
			InitializeComponent();

			// HelpProvider
			hpHelpProvider = new HelpProvider();
			this.HelpButton = true;
			this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
			this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
			this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
			this.hpHelpProvider.SetShowHelp(this, true);
		}

		/// <summary>
		/// Depends on the flags set in TouchTimeEdit_Load, so it must run after them. In the Touch
		/// context the relationship and general panels are hidden, so the form loses both of their
		/// heights.
		/// </summary>
		private void Initialize()
		{
			//Hide and/or Show controls
			pnlRelationships.Visible = m_bShowRelationships;
			pnlGeneral.Visible = m_bShowGeneralTouchTime;
			pnlTime.Visible = m_bShowTouchTime;

			if (!m_bShowRelationships) this.Height -= pnlRelationships.Height;
			if (!m_bShowGeneralTouchTime) this.Height -= pnlGeneral.Height;
			if (!m_bShowTouchTime) this.Height -= pnlTime.Height;

			//Populate Fields
			switch (m_eContext)
			{
				case TouchTimesContext.Touch:
					this.Text = "Edit Touch Time";
					LoadTouchTime();
					break;
				case TouchTimesContext.TouchTimeProblems:
					this.Text = "Edit Touch Time Problem";
                    if (m_oAppObject.AppConfig.TouchTimeConfiguration.FilterTouchTimes)
                    {
                        EDIT_COLOR = Color.LightGray;
                    }
					LoadTouchTimeData();
					LoadRelationShips();
					break;
				case TouchTimesContext.TouchTimeServices:
					this.Text = "Edit Touch Time Service";
					LoadTouchTimeData();
					break;
				case TouchTimesContext.TouchTimeComponents:
					this.Text = "Edit Touch Time Component";
					LoadTouchTimeData();
					break;
			}
		}

		/// <summary>
		/// The manufacturer path returns a new object, while the other path fills the instance
		/// passed by ref.
		/// </summary>
		private void LoadTouchTime()
		{
			if (m_iEditID > 0)
			{
				m_oOriginalTouchTime = new TouchTime();

				if (m_oAppObject.User.Manufacturer)
				{
					m_oOriginalTouchTime = m_oAppObject.RemoteDataAccessSQL.GetTouchTime(m_iEditID);
				}
				else
				{
					m_oAppObject.RemoteDataAccess.GetTouchTime(m_iEditID, ref m_oOriginalTouchTime);
				}

				txtTime.Text = m_oOriginalTouchTime.Time.ToString();
			}
		}

		/// <summary>
		/// Same two-path load as LoadTouchTime, but it fills the code, name and description boxes.
		/// </summary>
		private void LoadTouchTimeData()
		{
			if (m_iEditID > 0)
			{
				m_oOriginalTouchTimeData = new TouchTimeData();

				if (m_oAppObject.User.Manufacturer)
				{
					m_oOriginalTouchTimeData = m_oAppObject.RemoteDataAccessSQL.GetTouchTimeData(m_iEditID, m_eContext);
				}
				else
				{
					m_oAppObject.RemoteDataAccess.GetTouchTimeData(m_iEditID, m_eContext, ref m_oOriginalTouchTimeData);
				}

				txtCode.Text = m_oOriginalTouchTimeData.Code;
				txtName.Text = m_oOriginalTouchTimeData.Name;
				rtxtDescription.Text = m_oOriginalTouchTimeData.Description;
			}
		}

		/// <summary>
		/// Loads every touch time, component and service under the license, plus the stored
		/// relationships for this problem, which is passed as the third filter argument. From these
		/// it builds one combo column per service and one row per component.
		/// </summary>
		private void LoadRelationShips()
		{
			TouchTimeList LIST = new TouchTimeList();

            if (m_oAppObject.User.Manufacturer)
			{
				LIST = m_oAppObject.RemoteDataAccessSQL.GetAllTouchTimes(m_iLicenseID);
			}
			else
			{
                m_oAppObject.RemoteDataAccess.GetAllTouchTimes(m_iLicenseID, ref LIST);
			}

            // With filtering on, a placeholder with ID 0 and Time -1 is put first, so unrelated
            // cells default to ID 0 and are later deleted rather than updated. Without filtering
            // they default to the first real touch time's ID.
            if (m_oAppObject.AppConfig.TouchTimeConfiguration.FilterTouchTimes)
            {
                TouchTime tmpTT = new TouchTime();
                tmpTT.ID = 0;
                tmpTT.Time = -1;
                LIST.Insert(0, tmpTT);
            }

			TouchTimeDataList COMPONENTS = new TouchTimeDataList();

			if (m_oAppObject.User.Manufacturer)
			{
                COMPONENTS = m_oAppObject.RemoteDataAccessSQL.GetAllTouchTimeData(TouchTimesContext.TouchTimeComponents, m_iLicenseID);
			}
			else
			{
				m_oAppObject.RemoteDataAccess.GetAllTouchTimeData(TouchTimesContext.TouchTimeComponents, m_iLicenseID, ref COMPONENTS);
			}

			TouchTimeDataList SERVICES = new TouchTimeDataList();

			if (m_oAppObject.User.Manufacturer)
			{
                SERVICES = m_oAppObject.RemoteDataAccessSQL.GetAllTouchTimeData(TouchTimesContext.TouchTimeServices, m_iLicenseID);
			}
			else
			{
				m_oAppObject.RemoteDataAccess.GetAllTouchTimeData(TouchTimesContext.TouchTimeServices, m_iLicenseID, ref SERVICES);
			}

			TouchTimeRelationshipList RELATIONSHIPS = new TouchTimeRelationshipList();
			if (m_oAppObject.User.Manufacturer)
			{
				RELATIONSHIPS = m_oAppObject.RemoteDataAccessSQL.GetTouchTimeRelationships(0, 0, m_iEditID, 0);
			}
			else
			{
				m_oAppObject.RemoteDataAccess.GetTouchTimeRelationships(0, 0, m_iEditID, 0, ref RELATIONSHIPS);
			}

			// Lookups use keys built as component-service-problem; component 5, service 3 and
			// problem 12 give "5-3-12".
			SortedList<string, int> SORTED_RELATIONSHIPS = RELATIONSHIPS.Sort();

			dgvTouchTimes.AlternatingRowsDefaultCellStyle.BackColor = m_oAppObject.AppConfig.AlternateRowColor;
			// Service columns are appended after the frozen component column at index 0, so
			// columns 1 and up each carry a service ID in their Tag.
			foreach (TouchTimeData SERVICE in SERVICES)
			{
				AddServiceColumn(SERVICE, LIST);
			}

			foreach (TouchTimeData COMPONENT in COMPONENTS)
			{
				int iIndex = dgvTouchTimes.Rows.Add();
				DataGridViewRow ROW = dgvTouchTimes.Rows[iIndex];

				// The row Tag holds the component ID, which SaveTouchTimeRelationships reads back.
				ROW.Cells[0].Value = COMPONENT.Code + " : " + COMPONENT.Name;
				ROW.Cells[0].Style.BackColor = SystemColors.Control;
				ROW.Tag = COMPONENT.ID;

                // With no touch times at all, the service cells are left without values.
                if (LIST.Count > 0)
				{
					// Despite its name, iRow walks columns, starting at 1 to skip the component
					// name column.
					for (int iRow = 1; iRow < ROW.Cells.Count; iRow++)
					{
						int iCid = 0;
						string strKey = COMPONENT.ID.ToString() + "-" + dgvTouchTimes.Columns[iRow].Tag.ToString() + "-" + m_iEditID.ToString();

						if (SORTED_RELATIONSHIPS.ContainsKey(strKey))
						{
							iCid = SORTED_RELATIONSHIPS[strKey];
							ROW.Cells[iRow].Value = iCid;
						}
						else
						{
							// Cells with no stored relationship get the default entry and are
							// tagged as edits, so Accept saves them even if the user never touches
							// them.
							ROW.Cells[iRow].Value = LIST[0].ID;
							ROW.Cells[iRow].Style.BackColor = EDIT_COLOR;
							ROW.Cells[iRow].Tag = true;
							m_bRelationshipsDirty = true;
						}
					}
				}
			}
		}

		/// <summary>
		/// Every service column binds to the same touch-time list: it shows DisplayTime and stores
		/// the entry's ID as the cell value.
		/// </summary>
		private void AddServiceColumn(TouchTimeData Service, TouchTimeList lTouchTimes)
		{
			DataGridViewComboBoxColumn COLUMN = new DataGridViewComboBoxColumn();

			COLUMN.FlatStyle = FlatStyle.Flat;
			COLUMN.Name = Service.Name;
			COLUMN.HeaderText = Service.Name;
			COLUMN.Tag = Service.ID;

			COLUMN.DataSource = lTouchTimes;
			COLUMN.DisplayMember = "DisplayTime";
			COLUMN.ValueMember = "ID";

			dgvTouchTimes.Columns.Add(COLUMN);
		}

		/// <summary>
		/// Clears earlier errors and checks only the visible sections, reporting every failure at
		/// once rather than stopping at the first. Time text "abc" fails parsing, and "0" or "-5"
		/// fail the positive check.
		/// </summary>
		private bool ValidateData()
		{
			bool bRetVal = true;

			this.errorProvider.Clear();
			if (m_bShowTouchTime)
			{
				int iTime;

				if (!int.TryParse(txtTime.Text, out iTime))
				{
					errorProvider.SetError(txtTime, "Time must be a valid integer.");
					bRetVal = false;
				}
				else if (iTime <= 0)
				{
					errorProvider.SetError(txtTime, "Time must be a positive value.");
					bRetVal = false;
				}
			}

			if (m_bShowGeneralTouchTime)
			{
				if (string.IsNullOrEmpty(txtCode.Text.Trim()))
				{
					errorProvider.SetError(txtCode, "A code must be entered.");
					bRetVal = false;
				}

				if (string.IsNullOrEmpty(txtName.Text.Trim()))
				{
					errorProvider.SetError(txtName, "A name must be entered.");
					bRetVal = false;
				}
			}

			return bRetVal;
		}

		/// <summary>
		/// Relies on ValidateData having passed, since Convert.ToInt32 throws on text that does not
		/// parse.
		/// </summary>
		private void SaveData()
		{
			switch (m_eContext)
			{
				case TouchTimesContext.Touch:
					int iTime = Convert.ToInt32(txtTime.Text);

					// Writes only when no original was loaded or the time differs.
					if (m_oOriginalTouchTime == null || m_oOriginalTouchTime.Time != iTime)
					{
						if (m_oAppObject.User.Manufacturer)
						{
							m_oAppObject.RemoteDataAccessSQL.UpdateTouchTime(m_iEditID, iTime, m_iLicenseID);
						}
						else
						{
							m_oAppObject.RemoteDataAccess.UpdateTouchTime(ref m_iEditID, iTime, m_iLicenseID);
						}
					}
					break;
				case TouchTimesContext.TouchTimeProblems:
					// The record is saved first so the relationships are written against the ID it
					// returns, which may differ from m_iEditID for a new record.
					int iProblemID = SaveTouchTimeData();

					//Relationships
					SaveTouchTimeRelationships(iProblemID);
					break;
				case TouchTimesContext.TouchTimeServices:
				case TouchTimesContext.TouchTimeComponents:
				default:
					SaveTouchTimeData();
					break;
			}
		}

		/// <summary>
		/// Writes only when no original was loaded or any of the three fields differs. Otherwise
		/// m_iEditID is returned unchanged. The ID comes back as the return value on the SQL path
		/// and by ref on the other.
		/// </summary>
		private int SaveTouchTimeData()
		{
			int ID = m_iEditID;
			if (m_oOriginalTouchTimeData == null || m_oOriginalTouchTimeData.Code != txtCode.Text || m_oOriginalTouchTimeData.Name != txtName.Text || m_oOriginalTouchTimeData.Description != rtxtDescription.Text)
			{
				if (m_oAppObject.User.Manufacturer)
				{
					ID = m_oAppObject.RemoteDataAccessSQL.UpdateTouchTimeData(m_eContext, ID, txtCode.Text, txtName.Text, rtxtDescription.Text, m_iLicenseID);
				}
				else
				{
					m_oAppObject.RemoteDataAccess.UpdateTouchTimeData(m_eContext, ref ID, txtCode.Text, txtName.Text, rtxtDescription.Text, m_iLicenseID);
				}
			}

			return ID;
		}

		/// <summary>
		/// Visits only cells whose Tag was set at load or by an edit.
		/// </summary>
		private void SaveTouchTimeRelationships(int ID)
		{
			if (m_bRelationshipsDirty)
			{
				foreach (DataGridViewRow ROW in dgvTouchTimes.Rows)
				{
					for (int iCol = 1; iCol < ROW.Cells.Count; iCol++)
					{
						if (ROW.Cells[iCol].Tag != null)
						{
							// The row Tag holds the component ID set at load, the column Tag the
							// service ID, and the cell value the ID of the chosen entry from the
							// touch-time list.
							int iTouchTimeID = Convert.ToInt32(ROW.Tag);
							int iServiceID = Convert.ToInt32(dgvTouchTimes.Columns[iCol].Tag);
							int iComponentID = Convert.ToInt32(ROW.Cells[iCol].Value);

							if (m_oAppObject.User.Manufacturer)
							{
                                // An ID of zero or less, such as the filtering placeholder,
                                // deletes the relationship for this row, service and problem
                                // instead of updating it.
                                if (iComponentID > 0)
                                {
                                    m_oAppObject.RemoteDataAccessSQL.UpdateTouchTimeRelationship(iTouchTimeID, iServiceID, ID, iComponentID);
                                }
                                else
                                {
                                    m_oAppObject.RemoteDataAccessSQL.DeleteTouchTimeRelationships(iTouchTimeID, iServiceID, ID, 0);
                                }
							}
							else
							{
								if (iComponentID > 0)
								{
									m_oAppObject.RemoteDataAccess.UpdateTouchTimeRelationship(iTouchTimeID, iServiceID, ID, iComponentID);
								}
                                else
                                {
                                    m_oAppObject.RemoteDataAccess.DeleteTouchTimeRelationships(iTouchTimeID, iServiceID, ID, 0);
                                }
							}
						}
					}
				}
			}
		}

		/// <summary>
		/// The flags must be set before Initialize reads them. The finally block restores the
		/// cursor even if a load throws.
		/// </summary>
		private void TouchTimeEdit_Load(object sender, EventArgs e)
		{
			try
			{
				Cursor = Cursors.WaitCursor;

				switch (m_eContext)
				{
					case TouchTimesContext.Touch:
						m_bShowTouchTime = true;
						m_bShowGeneralTouchTime = false;
						m_bShowRelationships = false;
						break;
					case TouchTimesContext.TouchTimeProblems:
						m_bShowTouchTime = false;
						m_bShowGeneralTouchTime = true;
						m_bShowRelationships = true;
						break;
					case TouchTimesContext.TouchTimeServices:
					case TouchTimesContext.TouchTimeComponents:
					default:
						m_bShowTouchTime = false;
						m_bShowGeneralTouchTime = true;
						m_bShowRelationships = false;
						break;
				}
				
				Initialize();
			}
			finally
			{
				Cursor = Cursors.Default;
			}
		}

		/// <summary>
		/// btnAccept already carries DialogResult.OK, so resetting it to None on failure keeps the
		/// dialog open with the error icons shown.
		/// </summary>
		private void btnAccept_Click(object sender, EventArgs e)
		{
			if (!ValidateData())
			{
				this.DialogResult = DialogResult.None;
				return;
			}
			
			SaveData();

		}

		/// <summary>
		/// Runs on entering a cell, because the grid uses EditOnEnter.
		/// </summary>
		private void dgvTouchTimes_CellBeginEdit(object sender, DataGridViewCellCancelEventArgs e)
		{
			//Load original value in case nothing was changed.
			m_oValueBeforeEdit = dgvTouchTimes[e.ColumnIndex, e.RowIndex].Value;
		}

		/// <summary>
		/// object.Equals compares the boxed values, so picking the same touch time again leaves the
		/// cell untagged. Cells tagged at load stay tagged either way.
		/// </summary>
		private void dgvTouchTimes_CellEndEdit(object sender, DataGridViewCellEventArgs e)
		{
			//Has anything changed?
			if (!object.Equals(m_oValueBeforeEdit, dgvTouchTimes[e.ColumnIndex, e.RowIndex].Value))
			{
				dgvTouchTimes[e.ColumnIndex, e.RowIndex].Style.BackColor = EDIT_COLOR;
				dgvTouchTimes[e.ColumnIndex, e.RowIndex].Tag = true;
				m_bRelationshipsDirty = true;
			}
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// Sizes and text come from the form's resources. The grid allows no row adds or deletes,
		/// the component column is frozen and read-only, Enter and Escape map to Accept and Cancel,
		/// and the Load handler is wired here.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(TouchTimeEdit));
			System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
			this.dgvTouchTimes = new System.Windows.Forms.DataGridView();
			this.colComponent = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.pnlRelationships = new System.Windows.Forms.Panel();
			this.lblTouchTimes = new System.Windows.Forms.Label();
			this.btnCancel = new System.Windows.Forms.Button();
			this.pnlButtons = new System.Windows.Forms.Panel();
			this.btnAccept = new System.Windows.Forms.Button();
			this.pnlTime = new System.Windows.Forms.Panel();
			this.txtTime = new System.Windows.Forms.TextBox();
			this.lblTime = new System.Windows.Forms.Label();
			this.pnlGeneral = new System.Windows.Forms.Panel();
			this.rtxtDescription = new System.Windows.Forms.RichTextBox();
			this.lblDescription = new System.Windows.Forms.Label();
			this.txtCode = new System.Windows.Forms.TextBox();
			this.lblCode = new System.Windows.Forms.Label();
			this.txtName = new System.Windows.Forms.TextBox();
			this.lblName = new System.Windows.Forms.Label();
			this.errorProvider = new System.Windows.Forms.ErrorProvider(this.components);
			((System.ComponentModel.ISupportInitialize)(this.dgvTouchTimes)).BeginInit();
			this.pnlRelationships.SuspendLayout();
			this.pnlButtons.SuspendLayout();
			this.pnlTime.SuspendLayout();
			this.pnlGeneral.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.errorProvider)).BeginInit();
			this.SuspendLayout();
			// 
			// dgvTouchTimes
			// 
			this.dgvTouchTimes.AllowUserToAddRows = false;
			this.dgvTouchTimes.AllowUserToDeleteRows = false;
			resources.ApplyResources(this.dgvTouchTimes, "dgvTouchTimes");
			this.dgvTouchTimes.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			this.dgvTouchTimes.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.colComponent});
			this.dgvTouchTimes.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter;
			this.dgvTouchTimes.MultiSelect = false;
			this.dgvTouchTimes.Name = "dgvTouchTimes";
			this.dgvTouchTimes.RowHeadersVisible = false;
			this.dgvTouchTimes.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect;
			this.dgvTouchTimes.CellBeginEdit += new System.Windows.Forms.DataGridViewCellCancelEventHandler(this.dgvTouchTimes_CellBeginEdit);
			this.dgvTouchTimes.CellEndEdit += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvTouchTimes_CellEndEdit);
			// 
			// colComponent
			// 
			dataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control;
			this.colComponent.DefaultCellStyle = dataGridViewCellStyle1;
			this.colComponent.Frozen = true;
			resources.ApplyResources(this.colComponent, "colComponent");
			this.colComponent.Name = "colComponent";
			this.colComponent.ReadOnly = true;
			// 
			// pnlRelationships
			// 
			this.pnlRelationships.Controls.Add(this.lblTouchTimes);
			this.pnlRelationships.Controls.Add(this.dgvTouchTimes);
			resources.ApplyResources(this.pnlRelationships, "pnlRelationships");
			this.pnlRelationships.Name = "pnlRelationships";
			// 
			// lblTouchTimes
			// 
			resources.ApplyResources(this.lblTouchTimes, "lblTouchTimes");
			this.lblTouchTimes.Name = "lblTouchTimes";
			// 
			// btnCancel
			// 
			resources.ApplyResources(this.btnCancel, "btnCancel");
			this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.UseVisualStyleBackColor = true;
			// 
			// pnlButtons
			// 
			this.pnlButtons.Controls.Add(this.btnAccept);
			this.pnlButtons.Controls.Add(this.btnCancel);
			resources.ApplyResources(this.pnlButtons, "pnlButtons");
			this.pnlButtons.Name = "pnlButtons";
			// 
			// btnAccept
			// 
			resources.ApplyResources(this.btnAccept, "btnAccept");
			this.btnAccept.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.btnAccept.Name = "btnAccept";
			this.btnAccept.UseVisualStyleBackColor = true;
			this.btnAccept.Click += new System.EventHandler(this.btnAccept_Click);
			// 
			// pnlTime
			// 
			this.pnlTime.Controls.Add(this.txtTime);
			this.pnlTime.Controls.Add(this.lblTime);
			resources.ApplyResources(this.pnlTime, "pnlTime");
			this.pnlTime.Name = "pnlTime";
			// 
			// txtTime
			// 
			resources.ApplyResources(this.txtTime, "txtTime");
			this.txtTime.Name = "txtTime";
			// 
			// lblTime
			// 
			resources.ApplyResources(this.lblTime, "lblTime");
			this.lblTime.Name = "lblTime";
			// 
			// pnlGeneral
			// 
			this.pnlGeneral.Controls.Add(this.rtxtDescription);
			this.pnlGeneral.Controls.Add(this.lblDescription);
			this.pnlGeneral.Controls.Add(this.txtCode);
			this.pnlGeneral.Controls.Add(this.lblCode);
			this.pnlGeneral.Controls.Add(this.txtName);
			this.pnlGeneral.Controls.Add(this.lblName);
			resources.ApplyResources(this.pnlGeneral, "pnlGeneral");
			this.pnlGeneral.Name = "pnlGeneral";
			// 
			// rtxtDescription
			// 
			resources.ApplyResources(this.rtxtDescription, "rtxtDescription");
			this.rtxtDescription.Name = "rtxtDescription";
			// 
			// lblDescription
			// 
			resources.ApplyResources(this.lblDescription, "lblDescription");
			this.lblDescription.Name = "lblDescription";
			// 
			// txtCode
			// 
			resources.ApplyResources(this.txtCode, "txtCode");
			this.txtCode.Name = "txtCode";
			// 
			// lblCode
			// 
			resources.ApplyResources(this.lblCode, "lblCode");
			this.lblCode.Name = "lblCode";
			// 
			// txtName
			// 
			resources.ApplyResources(this.txtName, "txtName");
			this.txtName.Name = "txtName";
			// 
			// lblName
			// 
			resources.ApplyResources(this.lblName, "lblName");
			this.lblName.Name = "lblName";
			// 
			// errorProvider
			// 
			this.errorProvider.ContainerControl = this;
			// 
			// TouchTimeEdit
			// 
			this.AcceptButton = this.btnAccept;
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.CancelButton = this.btnCancel;
			this.Controls.Add(this.pnlRelationships);
			this.Controls.Add(this.pnlGeneral);
			this.Controls.Add(this.pnlTime);
			this.Controls.Add(this.pnlButtons);
			this.MinimizeBox = false;
			this.Name = "TouchTimeEdit";
			this.Load += new System.EventHandler(this.TouchTimeEdit_Load);
			((System.ComponentModel.ISupportInitialize)(this.dgvTouchTimes)).EndInit();
			this.pnlRelationships.ResumeLayout(false);
			this.pnlRelationships.PerformLayout();
			this.pnlButtons.ResumeLayout(false);
			this.pnlTime.ResumeLayout(false);
			this.pnlTime.PerformLayout();
			this.pnlGeneral.ResumeLayout(false);
			this.pnlGeneral.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.errorProvider)).EndInit();
			this.ResumeLayout(false);

        }
    }
}
