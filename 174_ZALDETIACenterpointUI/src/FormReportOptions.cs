/*
 * Shows a dialog of report options described by an XML string and turns the user's choices into
 * XML stored on a ReportOptions object. The constructor first loads any saved defaults for the
 * report's GUID. It then walks each child of the Categories element through UpdateControls, which
 * does one of three things: sets the dimension radio buttons, sets the date picker, or adds one
 * checkbox per other option. Along the way it raises the flags that decide which panels are
 * visible. UpdateReportOptions, run by the Next button or directly when no option is enabled,
 * writes control state back as XML. It also copies any PictureSizes element and, when configured,
 * saves the result to user preferences under the report GUID.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using ZALDETIA.ApplicationObject;
using System.Drawing;
using System.Xml;
using System.Xml.Xsl;
using System.Text;

namespace ZALDETIA.CenterpointUI{

	public class FormReportOptions: System.Windows.Forms.Form {
		private System.Windows.Forms.HelpProvider hpHelpProvider;
		private const String HELP_FILE_NAME = "CenterPoint.chm";
		private const String HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";

		/// <summary>
		/// These three flags are raised only by UpdateControls and CreateCustomOption for options
		/// whose Enabled attribute is true. LoadReportOptions copies them onto the panels' Visible
		/// property.
		/// </summary>
		private bool m_bShowDimensions;
		private bool m_bShowDateSelection;
		private bool m_bShowOptionCheckboxes;
		private String m_sReportOptionsXml;
		private clsApplicationObject m_oAppObject;
		private ReportOptions m_oReportOptions;
		/// <summary>
		/// True once at least one option is enabled; otherwise it stays at the default false.
		/// </summary>
		private Boolean m_bHasOptions;
		/// <summary>
		/// Stays Guid.Empty when the report id is not a GUID, and UpdateReportOptions then skips
		/// saving preferences.
		/// </summary>
		private Guid m_gReportID;
		/// <summary>
		/// Saved option XML for this report. It is null or empty when nothing was saved, the lookup
		/// misses, or loading fails.
		/// </summary>
		private String m_sReportDefaults;
		/// <summary>
		/// Gives each generated checkbox a distinct name, for example cbxTest0, then cbxTest1.
		/// </summary>
		private int m_iCustomCounter;
		private System.ComponentModel.IContainer components;
		private Panel pnlDateSelection;
		private Panel pnlDimensions;
		private Panel pnlCheckboxes;
		private Panel pnlButtons;
		private System.Windows.Forms.Button btnCancel;
		private System.Windows.Forms.Button btnNext;
		private System.Windows.Forms.GroupBox gbxDateSelection;
		private System.Windows.Forms.GroupBox gbxDimensions;
		private System.Windows.Forms.GroupBox gbxOptions;
		private System.Windows.Forms.DateTimePicker dtpLineEdit;
		private System.Windows.Forms.RadioButton rbtnFrameSize;
		private System.Windows.Forms.RadioButton rbtnRoughOpening;
		private System.Windows.Forms.ToolTip ttpInfo;
		private System.Windows.Forms.TableLayoutPanel tlpOptions;

		public FormReportOptions(Icon icon, String reportID, String ReportOptionsXml, clsApplicationObject AppObject)
		{
			m_bShowOptionCheckboxes = false;
			m_bShowDimensions = false;
			m_bShowDateSelection = false;
			m_iCustomCounter = 0;
			m_oReportOptions = new ReportOptions();

			// Must run before LoadReportOptions, because UpdateControls writes into the
			// designer-created controls.
			InitializeComponent();
			hpHelpProvider = new System.Windows.Forms.HelpProvider();
			this.HelpButton = true;
			this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
			this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC );
			this.hpHelpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
			this.hpHelpProvider.SetShowHelp(this, true);	

			this.Icon = icon;
			m_sReportOptionsXml = ReportOptionsXml;
			m_oAppObject = AppObject;

			// Defaults are fetched before LoadReportOptions because GetDefaultValue reads
			// m_sReportDefaults while the controls are built.
			if(Guid.TryParse(reportID, out m_gReportID))
			{
				TryLoadReportDefaults();
			}
			LoadReportOptions();
		}

		private void FormReportOptions_Load(object sender, System.EventArgs e)
		{
			// The configured title replaces the resource title only when it is non-empty.
			if (this.m_oAppObject.AppConfig != null &&
				this.m_oAppObject.AppConfig.ReportOptionsTitle != null &&
				this.m_oAppObject.AppConfig.ReportOptionsTitle.Length > 0)
			{
				this.Text = this.m_oAppObject.AppConfig.ReportOptionsTitle;
			}
		}

		private void LoadReportOptions()
		{
			XmlDocument xmlDoc = new XmlDocument();

			try
			{
				if((m_sReportOptionsXml != null) && (m_sReportOptionsXml.Length > 0))
				{
					xmlDoc.LoadXml(m_sReportOptionsXml);

					// Each child of Categories, under the root element, is one option node with
					// ReportOptionEnumeration, Enabled and Default attributes.
					XmlNode Categories = xmlDoc.DocumentElement.SelectSingleNode("Categories");

					if(Categories != null)
					{
						foreach(XmlNode CategoryChild in Categories.ChildNodes)
						{
							UpdateControls(CategoryChild);
						}
					}

					pnlDimensions.Visible = m_bShowDimensions;
					pnlDateSelection.Visible = m_bShowDateSelection;
					pnlCheckboxes.Visible = m_bShowOptionCheckboxes;

					// When no option is enabled the output XML is produced straight away, so
					// ReportOptions holds valid values even though the dialog asks nothing.
					if(!m_bShowOptionCheckboxes && !m_bShowDimensions && !m_bShowDateSelection)
					{
						UpdateReportOptions();
						this.DialogResult = DialogResult.OK;
					}
				}
				else
				{
					// A missing or empty XML string sets OK without calling UpdateReportOptions,
					// so ReportOptions keeps its constructed state.
					this.DialogResult = DialogResult.OK;
				}
			}
			catch
			{
				// A missing attribute or an unparsable number or boolean in a General or
				// DateSelection node lands here. UpdateReportOptions is skipped, and panels may
				// keep their designer visibility.
				this.DialogResult = DialogResult.OK;
			}
		}

		private void UpdateControls(XmlNode Options)
		{
			XmlNode workNode = Options;
			string defaultValue = GetDefaultValue(workNode);
			switch((ReportOptionTypes)int.Parse(workNode.Attributes["ReportOptionEnumeration"].Value))
			{
				// ReportOptionEnumeration enumeration tell us what kind of Option this is.
				case ReportOptionTypes.General:
					// The element name goes into Tag so UpdateReportOptions writes it back under
					// the same name. A non-null Tag also tells it the option was described, even
					// if disabled.
					this.gbxDimensions.Tag = workNode.Name;

					if(bool.Parse(workNode.Attributes["Enabled"].Value))
					{
							m_bShowDimensions = true;

							// Only the exact text "Frame Size" selects frame size; any other
							// value, including an empty string, selects rough opening.
							if(defaultValue.Equals("Frame Size"))
							{
								this.rbtnFrameSize.Checked = true;
							}
							else
							{
								this.rbtnRoughOpening.Checked = true;
							}

							m_bHasOptions = true;
					}
					break;
				case ReportOptionTypes.DateSelection:
					this.dtpLineEdit.Tag = workNode.Name;

					if(bool.Parse(workNode.Attributes["Enabled"].Value))
					{
						m_bShowDateSelection = true;
						dtpLineEdit.Enabled = true;
						// Here the default must parse as a boolean; it sets the picker's own
						// checkbox, which later becomes PrintLinesByDate.
						dtpLineEdit.Checked = bool.Parse(defaultValue);
						m_bHasOptions = true;
					}
					break;
				// Every other option type becomes a checkbox in tlpOptions.
				default:
					CreateCustomOption(workNode, defaultValue);
					break;
			}
		}

		/// <summary>
		/// Starts from the node's Default attribute. If saved defaults exist, it looks under their
		/// root for an element with the option's name. A Checked child replaces the value, and an
		/// AnswerEnum child then maps to "Rough Opening", "Frame Size" or an empty string. The
		/// saved XML is parsed again on every call.
		/// </summary>
		private string GetDefaultValue(XmlNode targetNode)
		{
			string defaultValue = targetNode.Attributes["Default"].Value;
			if(!string.IsNullOrEmpty(m_sReportDefaults))
			{
				XmlDocument defaultConfigDocument = new XmlDocument();
				defaultConfigDocument.LoadXml(m_sReportDefaults);
				XmlNode defaultConfigNode = defaultConfigDocument.DocumentElement.SelectSingleNode(targetNode.Name);
				if(defaultConfigNode != null)
				{
					XmlNode defaultConfigChild = defaultConfigNode.SelectSingleNode("Checked");
					if(defaultConfigChild != null)
					{
						defaultValue = defaultConfigChild.InnerText;
					}
					defaultConfigChild = defaultConfigNode.SelectSingleNode("AnswerEnum");
					if(defaultConfigChild != null)
					{
						PrintDimensionsType answerType = (PrintDimensionsType)int.Parse(defaultConfigChild.InnerText);
						switch(answerType)
						{
							case PrintDimensionsType.RoughOpening:
								defaultValue = "Rough Opening";
								break;
							case PrintDimensionsType.FrameSize:
								defaultValue = "Frame Size";
								break;
							default:
								defaultValue = string.Empty;
								break;
						}
					}
				}
			}
			return defaultValue;
		}

		private void CreateCustomOption(XmlNode WorkNode, string defaultValue)
		{
			XmlNode workNode = WorkNode;
			try
			{
				// The checkbox is added even when the option is disabled; disabled ones are only
				// hidden. UpdateReportOptions still writes them out, with Enabled false.
				CheckBox cbxTest = new System.Windows.Forms.CheckBox();
				cbxTest.AutoSize = true;
				cbxTest.Name = "cbxTest" + m_iCustomCounter.ToString();
				cbxTest.TabIndex = 8;
				cbxTest.UseVisualStyleBackColor = true;
				cbxTest.Tag = workNode.Name;
				cbxTest.Text =  workNode.Attributes["HeaderName"].Value;
				// If HeaderName is missing or the default is not a boolean, the exception occurs
				// before the Add, and the option is left out entirely.
				cbxTest.Checked = bool.Parse(defaultValue);
				this.tlpOptions.Controls.Add(cbxTest);
				m_iCustomCounter++;

				// A bad Enabled value throws after the checkbox was added and counted. It then
				// stays visible but does not set m_bShowOptionCheckboxes.
				if(bool.Parse(workNode.Attributes["Enabled"].Value))
				{
					m_bShowOptionCheckboxes = true;
					m_bHasOptions =true;
				}
				else
				{
					cbxTest.Visible = false;
				}
			}
			catch(Exception)
			{
				// Don't worry about it.
			}
		}

		public ReportOptions AvailableReportOptions
		{
			get
			{
				return m_oReportOptions;
			}
		}

		public Boolean HasOptions
		{
			get
			{
				return m_bHasOptions;
			}
		}

		private void TryLoadReportDefaults()
		{
			// Reset first so the field is empty whenever saving is disabled.
			m_sReportDefaults = string.Empty;
			if(m_oAppObject.AppConfig.SaveSelectedReportSettings)
			{
				try
				{
					ApplicationPrefs.ReportSettingsList reportTotal = m_oAppObject.User.ApplicationPreferences.SelectedReportSettings;
					if(reportTotal != null)
					{
						((Dictionary<Guid, string>)reportTotal).TryGetValue(m_gReportID, out m_sReportDefaults);
					}
				}
				catch(Exception)
				{
					// Any failure, such as the cast or a missing user, falls back to no saved
					// defaults.
					m_sReportDefaults = string.Empty;
				}
			}
		}

		/// <summary>
		/// Builds &lt;ReportOptions&gt; with one child element per described option, each holding
		/// Enabled plus Checked, AnswerEnum or AnswerDate. Only enabled dimension and date options,
		/// and checkboxes whose name parses as ReportOptionTypes, are pushed into m_oReportOptions.
		/// </summary>
		private void UpdateReportOptions()
		{
			StringBuilder optionsBuilder = new StringBuilder();
			XmlWriter xmlWriter = XmlWriter.Create(optionsBuilder, XmlSettingHelper.GetSettings());

			xmlWriter.WriteStartDocument();
			xmlWriter.WriteStartElement("ReportOptions");

			if(gbxDimensions.Tag != null)
			{
				xmlWriter.WriteStartElement(gbxDimensions.Tag.ToString());
				xmlWriter.WriteStartElement("Enabled");

				if(pnlDimensions.Visible)
				{
					PrintDimensionsType answerType;
					xmlWriter.WriteString("true");
					xmlWriter.WriteEndElement();
					xmlWriter.WriteStartElement("AnswerEnum");
					if(rbtnRoughOpening.Checked)
					{
						answerType = PrintDimensionsType.RoughOpening;
					}
					else if(rbtnFrameSize.Checked)
					{
						answerType = PrintDimensionsType.FrameSize;
					}
					else
					{
						answerType = PrintDimensionsType.None;
					}
					xmlWriter.WriteString(((int)answerType).ToString());
					xmlWriter.WriteEndElement();
					m_oReportOptions.UpdateReportOptionValue(ReportOptionTypes.General, true, null, (int)answerType);
				}
				else
				{
					xmlWriter.WriteString("false");
					xmlWriter.WriteEndElement();
					xmlWriter.WriteStartElement("AnswerEnum");
					xmlWriter.WriteString(((int)PrintDimensionsType.None).ToString());
					xmlWriter.WriteEndElement();
				}

				xmlWriter.WriteEndElement();
			}

			if(dtpLineEdit.Tag != null)
			{
				xmlWriter.WriteStartElement(dtpLineEdit.Tag.ToString());
				xmlWriter.WriteStartElement("Enabled");

				if(pnlDateSelection.Visible)
				{
					m_oReportOptions.UpdateReportOptionValue(ReportOptionTypes.DateSelection, dtpLineEdit.Checked, dtpLineEdit.Value, null);
					xmlWriter.WriteString("true");
					xmlWriter.WriteEndElement();
					xmlWriter.WriteStartElement("Checked");
					// Both values are read back from m_oReportOptions, so the XML holds whatever
					// UpdateReportOptionValue stored. The date uses the current culture's short
					// format.
					xmlWriter.WriteString(m_oReportOptions.PrintLinesByDate.ToString());
					xmlWriter.WriteEndElement();
					xmlWriter.WriteStartElement("AnswerDate");
					xmlWriter.WriteString(m_oReportOptions.LastEditDate.ToShortDateString());
					xmlWriter.WriteEndElement();
				}
				else
				{
					xmlWriter.WriteString("false");
					xmlWriter.WriteEndElement();
					xmlWriter.WriteStartElement("Checked");
					xmlWriter.WriteString("false");
					xmlWriter.WriteEndElement();
				}

				xmlWriter.WriteEndElement();
			}

			// Every child of tlpOptions must be a CheckBox, which holds as long as only
			// CreateCustomOption adds to it.
			foreach(CheckBox cbx in tlpOptions.Controls)
			{
				if(cbx.Tag != null)
				{
					xmlWriter.WriteStartElement(cbx.Tag.ToString());
					xmlWriter.WriteStartElement("Enabled");

					if(cbx.Enabled)
					{
						// Visible mirrors the option's Enabled attribute set in
						// CreateCustomOption, so that is what gets written as Enabled.
						if(cbx.Visible)
						{
							xmlWriter.WriteString("true");
						}
						else
						{
							xmlWriter.WriteString("false");
						}

						xmlWriter.WriteEndElement();
						xmlWriter.WriteStartElement("Checked");
						xmlWriter.WriteString(cbx.Checked.ToString());
						xmlWriter.WriteEndElement();
					}
					else
					{
						xmlWriter.WriteString("false");
						xmlWriter.WriteEndElement();
						xmlWriter.WriteStartElement("Checked");
						xmlWriter.WriteString(cbx.Checked.ToString());
						xmlWriter.WriteEndElement();
					}					
					
					xmlWriter.WriteEndElement();
					ReportOptionTypes kind;
					// The element name is matched to ReportOptionTypes ignoring case. Names that
					// do not match still appear in the XML but do not update m_oReportOptions.
					if(Enum.TryParse(cbx.Tag?.ToString(), true, out kind))
					{
						m_oReportOptions.UpdateReportOptionValue(kind, cbx.Checked, null, null);
					}
				}
			}

			// Add picture size options from report if they exist.
			XmlDocument sourceMessage = new XmlDocument();
			// PictureSizes is copied verbatim only when the source root is named ReportOptions and
			// both it and PictureSizes have text content.
			sourceMessage.LoadXml(this.m_sReportOptionsXml); 
			XmlNode xn = sourceMessage["ReportOptions"];
			if((xn != null) && (xn.InnerText.Length > 0))
			{
				XmlNode pn = xn["PictureSizes"];
				if((pn != null) && (pn.InnerText.Length > 0))
				{
					xmlWriter.WriteRaw(pn.OuterXml);
				}
			}
			

			xmlWriter.WriteEndElement();
			xmlWriter.WriteEndDocument();
			xmlWriter.Flush();
			xmlWriter.Close();
			// Read only after Close, when the writer has flushed everything into the
			// StringBuilder.
			m_oReportOptions.ReportOptionsXml = optionsBuilder.ToString();
			// Persists only when configured and the report id was a GUID. It creates the settings
			// list if none exists and saves preferences immediately.
			if(m_oAppObject.AppConfig.SaveSelectedReportSettings && m_gReportID != Guid.Empty)
			{
				ApplicationPrefs.ReportSettingsList reportTotal = m_oAppObject.User.ApplicationPreferences.SelectedReportSettings;
				if(reportTotal == null)
				{
					reportTotal = new ApplicationPrefs.ReportSettingsList();
				}
				reportTotal.SetReportSettings(m_gReportID, m_oReportOptions.ReportOptionsXml);
				m_oAppObject.User.ApplicationPreferences.SelectedReportSettings = reportTotal;
				m_oAppObject.User.ApplicationPreferences.Save();
			}
		}

		/// <summary>
		/// btnNext's DialogResult is OK, so the form closes as OK after this handler has written
		/// the options.
		/// </summary>
		private void btnNext_Click(object sender, System.EventArgs e)
		{
			UpdateReportOptions( );
		}

		#region IDisposable Members

		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#endregion IDisposable Members

		/// <summary>
		/// Sizes, positions and texts come from the form's resources. The date picker starts
		/// unchecked with ShowCheckBox set, and the two buttons return OK and Cancel.
		/// </summary>
		private void InitializeComponent()
		{
            components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormReportOptions));
            pnlDateSelection = new Panel();
			this.gbxDateSelection = new System.Windows.Forms.GroupBox();
			this.dtpLineEdit = new System.Windows.Forms.DateTimePicker();
            pnlDimensions = new Panel();
			this.gbxDimensions = new System.Windows.Forms.GroupBox();
			this.rbtnFrameSize = new System.Windows.Forms.RadioButton();
			this.rbtnRoughOpening = new System.Windows.Forms.RadioButton();
            pnlCheckboxes = new Panel();
			this.gbxOptions = new System.Windows.Forms.GroupBox();
			this.tlpOptions = new System.Windows.Forms.TableLayoutPanel();
            pnlButtons = new Panel();
			this.btnNext = new System.Windows.Forms.Button();
			this.btnCancel = new System.Windows.Forms.Button();
			this.ttpInfo = new System.Windows.Forms.ToolTip(this.components);
            pnlDateSelection.SuspendLayout();
			this.gbxDateSelection.SuspendLayout();
            pnlDimensions.SuspendLayout();
			this.gbxDimensions.SuspendLayout();
            pnlCheckboxes.SuspendLayout();
			this.gbxOptions.SuspendLayout();
            pnlButtons.SuspendLayout();
			this.SuspendLayout();
			// 
			// pnlDateSelection
			// 
			resources.ApplyResources(this.pnlDateSelection, "pnlDateSelection");
			this.pnlDateSelection.Controls.Add(this.gbxDateSelection);
			this.pnlDateSelection.Name = "pnlDateSelection";
			// 
			// gbxDateSelection
			// 
			resources.ApplyResources(this.gbxDateSelection, "gbxDateSelection");
			this.gbxDateSelection.Controls.Add(this.dtpLineEdit);
			this.gbxDateSelection.Name = "gbxDateSelection";
			this.gbxDateSelection.TabStop = false;
			// 
			// dtpLineEdit
			// 
			this.dtpLineEdit.Checked = false;
			resources.ApplyResources(this.dtpLineEdit, "dtpLineEdit");
			this.dtpLineEdit.Name = "dtpLineEdit";
			this.dtpLineEdit.ShowCheckBox = true;
			this.ttpInfo.SetToolTip(this.dtpLineEdit, resources.GetString("dtpLineEdit.ToolTip"));
			this.dtpLineEdit.Value = new System.DateTime(2006, 5, 12, 0, 0, 0, 0);
			// 
			// pnlDimensions
			// 
			resources.ApplyResources(this.pnlDimensions, "pnlDimensions");
			this.pnlDimensions.Controls.Add(this.gbxDimensions);
			this.pnlDimensions.Name = "pnlDimensions";
			// 
			// gbxDimensions
			// 
			resources.ApplyResources(this.gbxDimensions, "gbxDimensions");
			this.gbxDimensions.Controls.Add(this.rbtnFrameSize);
			this.gbxDimensions.Controls.Add(this.rbtnRoughOpening);
			this.gbxDimensions.Name = "gbxDimensions";
			this.gbxDimensions.TabStop = false;
			this.ttpInfo.SetToolTip(this.gbxDimensions, resources.GetString("gbxDimensions.ToolTip"));
			// 
			// rbtnFrameSize
			// 
			resources.ApplyResources(this.rbtnFrameSize, "rbtnFrameSize");
			this.rbtnFrameSize.Name = "rbtnFrameSize";
			this.rbtnFrameSize.TabStop = true;
			this.rbtnFrameSize.UseVisualStyleBackColor = true;
			// 
			// rbtnRoughOpening
			// 
			resources.ApplyResources(this.rbtnRoughOpening, "rbtnRoughOpening");
			this.rbtnRoughOpening.Name = "rbtnRoughOpening";
			this.rbtnRoughOpening.TabStop = true;
			this.rbtnRoughOpening.UseVisualStyleBackColor = true;
			// 
			// pnlCheckboxes
			// 
			resources.ApplyResources(this.pnlCheckboxes, "pnlCheckboxes");
			this.pnlCheckboxes.Controls.Add(this.gbxOptions);
			this.pnlCheckboxes.Name = "pnlCheckboxes";
			// 
			// gbxOptions
			// 
			resources.ApplyResources(this.gbxOptions, "gbxOptions");
			this.gbxOptions.Controls.Add(this.tlpOptions);
			this.gbxOptions.Name = "gbxOptions";
			this.gbxOptions.TabStop = false;
			// 
			// tlpOptions
			// 
			resources.ApplyResources(this.tlpOptions, "tlpOptions");
			this.tlpOptions.Name = "tlpOptions";
			// 
			// pnlButtons
			// 
			resources.ApplyResources(this.pnlButtons, "pnlButtons");
			this.pnlButtons.Controls.Add(this.btnNext);
			this.pnlButtons.Controls.Add(this.btnCancel);
			this.pnlButtons.Name = "pnlButtons";
			// 
			// btnNext
			// 
			resources.ApplyResources(this.btnNext, "btnNext");
			this.btnNext.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.btnNext.Name = "btnNext";
			this.ttpInfo.SetToolTip(this.btnNext, resources.GetString("btnNext.ToolTip"));
			this.btnNext.UseVisualStyleBackColor = true;
			this.btnNext.Click += new System.EventHandler(this.btnNext_Click);
			// 
			// btnCancel
			// 
			resources.ApplyResources(this.btnCancel, "btnCancel");
			this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.btnCancel.Name = "btnCancel";
			this.ttpInfo.SetToolTip(this.btnCancel, resources.GetString("btnCancel.ToolTip"));
			this.btnCancel.UseVisualStyleBackColor = true;
			// 
			// FormReportOptions
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.pnlCheckboxes);
			this.Controls.Add(this.pnlButtons);
			this.Controls.Add(this.pnlDateSelection);
			this.Controls.Add(this.pnlDimensions);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "FormReportOptions";
			this.ShowInTaskbar = false;
			this.Load += new System.EventHandler(this.FormReportOptions_Load);
			this.pnlDateSelection.ResumeLayout(false);
			this.pnlDateSelection.PerformLayout();
			this.gbxDateSelection.ResumeLayout(false);
			this.pnlDimensions.ResumeLayout(false);
			this.pnlDimensions.PerformLayout();
			this.gbxDimensions.ResumeLayout(false);
			this.gbxDimensions.PerformLayout();
			this.pnlCheckboxes.ResumeLayout(false);
			this.pnlCheckboxes.PerformLayout();
			this.gbxOptions.ResumeLayout(false);
			this.gbxOptions.PerformLayout();
			this.pnlButtons.ResumeLayout(false);
			this.ResumeLayout(false);
			this.PerformLayout();
		}
	}
}
