/*
 * User control that keeps multi-level bill-of-materials XML as editable text. Initialize stores
 * the application object and line item master and writes default XML with one LineItemBOM per line
 * item. It also disables the template button when the scheduler SQL connection cannot be opened.
 * View sends the LineItemBOMs content to an editable viewer and replaces the text with the edited
 * XML. The viewer's part search event opens a part search form. Initialize must run before the
 * other members, because they use the line item master and configuration it stores.
 */
using System;
using System.Xml;
using System.Windows.Forms;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary;
using ZALDETIA.SchedulerNET;
using ZALDETIA.InventoryManager;
using ZALDETIA.InventoryManager.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationObject;
using ZALDETIA.ApplicationConfiguration;

namespace ZALDETIA.LineItemConfigurator.UI
{
	/// <summary>
	/// Summary description for MultiLevelBomControl.
	/// </summary>
	public class MultiLevelBomControl : System.Windows.Forms.UserControl, IBom
	{
		#region Public Data Members
		/// <summary>
		/// Written as the Version attribute of the root element by GenerateDefaultXML.
		/// </summary>
		private const int MultiLevelBOMSerializationVersion = 1;
		#endregion

		#region Methods
		#region Constructors
		public MultiLevelBomControl()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();
		}
		#endregion

		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		/// <summary>
		/// Empty text counts as valid; otherwise the text is valid only if XmlDocument can parse
		/// it. Only well-formedness is checked, not the element structure.
		/// </summary>
		public bool ValidData()
		{
			bool ret = true;

			if(textBom.Text.Length > 0)
			{
				try
				{
					XmlDocument xmlDoc = new XmlDocument();
					xmlDoc.LoadXml(textBom.Text);
				}
				catch
				{
					ret = false;
				}
			}
			return ret;
		}

		public void Initialize( ZALDETIA.ApplicationObject.clsApplicationObject appObject, clsLineItemMaster LineItemMaster, bool bManufacturer, bool UseLineItemDescriptionInTemplate )
		{
			m_oAppObject = appObject;
			this.oLineItemMaster = LineItemMaster;

			// With no line items, a placeholder with quantity 1 is added to the caller's master so
			// the default XML has one LineItemBOM entry.
			if( this.oLineItemMaster.LineItemCount() == 0 )
			{
				// if there are no linetiems, then add a dummy one to generate the default xml required for the multi level bom viewer form
				clsLineItem dLineItem = new clsLineItem();
				dLineItem.Quantity = 1;
				this.oLineItemMaster.AddLineItem( dLineItem );
			}

			// Overwrites any earlier text, so LoadBOM has to be called after Initialize to keep
			// loaded XML.
			textBom.Text = this.GenerateDefaultXML();

			SchedulerConfig = new clsApplicationConfiguration();
			// Must be set before TestConnection, which returns false at once for non-manufacturers
			// and so disables the template button for them.
			m_bManufacturer = bManufacturer;
			if( !TestConnection(SchedulerConfig.SQLServerConnectionString) && btnUseTemplate.Enabled )
				btnUseTemplate.Enabled = false;

			m_bUseLineItemDescriptionInTemplate = UseLineItemDescriptionInTemplate;
		}

		/// <summary>
		/// Returns the text with the single LineItemBOM stamped with the current line item ID.
		/// Throws unless both the LineItemBOMs children and the master's line items number exactly
		/// one, and also throws when the text does not parse or has no LineItemBOMs element.
		/// </summary>
		public string GenerateBOMXML()
		{
			//insert the line item ids in the xml which will be used to populate the bom
			string BOMXML = textBom.Text;
			XmlDocument xmlDoc = new XmlDocument();
			xmlDoc.LoadXml(BOMXML);

			XmlNode BOMXMLNodeLines = xmlDoc.DocumentElement.SelectSingleNode("LineItemBOMs");
			// A count above one on either side throws here; the else below catches zero on either
			// side, so only the one-and-one case returns.
			if( BOMXMLNodeLines.ChildNodes.Count>1 || this.oLineItemMaster.LineItems.Count>1)
			{
				throw new Exception("Only one line item within a custom line is supported.");
			}

			if( BOMXMLNodeLines.ChildNodes.Count==1 && this.oLineItemMaster.LineItems.Count==1 )
			{
				//if there is 1 one line item, then this is easy just get the id and put it in the bom xml
				BOMXMLNodeLines.ChildNodes[0].Attributes.Item(0).Value = ((clsLineItem)this.oLineItemMaster.LineItems[0]).LineItemID.ToString();
				BOMXML = xmlDoc.OuterXml;
			}
			else
			{
				throw new Exception("Only one line item within a custom line is supported.");
			}
			return BOMXML;
		}

		public void LoadBOM(string sXML)
		{
			// Null, empty or whitespace-only input is ignored and the current text is kept.
			if( sXML != null && sXML.Trim().Length>0)
			{
				textBom.Text = sXML;
			}
		}
		
		#region Private Methods
		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MultiLevelBomControl));
			this.panel1 = new System.Windows.Forms.FlowLayoutPanel();
			this.btnUseTemplate = new System.Windows.Forms.Button();
			this.butView = new System.Windows.Forms.Button();
			this.panel2 = new System.Windows.Forms.Panel();
			this.textBom = new System.Windows.Forms.RichTextBox();
			this.panel1.SuspendLayout();
			this.panel2.SuspendLayout();
			this.SuspendLayout();
			// 
			// panel1
			// 
			this.panel1.Controls.Add(this.btnUseTemplate);
			this.panel1.Controls.Add(this.butView);
			resources.ApplyResources(this.panel1, "panel1");
			this.panel1.Name = "panel1";
			// 
			// btnUseTemplate
			// 
			resources.ApplyResources(this.btnUseTemplate, "btnUseTemplate");
			this.btnUseTemplate.Name = "btnUseTemplate";
			this.btnUseTemplate.Click += new System.EventHandler(this.btnUseTemplate_Click);
			// 
			// butView
			// 
			resources.ApplyResources(this.butView, "butView");
			this.butView.Name = "butView";
			this.butView.Click += new System.EventHandler(this.butView_Click);
			// 
			// panel2
			// 
			this.panel2.Controls.Add(this.textBom);
			resources.ApplyResources(this.panel2, "panel2");
			this.panel2.Name = "panel2";
			// 
			// textBom
			// 
			resources.ApplyResources(this.textBom, "textBom");
			this.textBom.Name = "textBom";
			// 
			// MultiLevelBomControl
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.panel2);
			this.Controls.Add(this.panel1);
			this.Name = "MultiLevelBomControl";
			this.panel1.ResumeLayout(false);
			this.panel1.PerformLayout();
			this.panel2.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion

		/// <summary>
		/// For one line item the result is roughly &lt;MultiLevelBillOfMaterials
		/// Version="1"&gt;&lt;LineItemBOMs&gt;&lt;LineItemBOM Value="{id}" Multi="True"
		/// /&gt;&lt;/LineItemBOMs&gt;&lt;/MultiLevelBillOfMaterials&gt;, since true.ToString()
		/// gives "True".
		/// </summary>
		private string GenerateDefaultXML()
		{
			System.Text.StringBuilder sb = new System.Text.StringBuilder();
			XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
			writer.WriteStartElement("MultiLevelBillOfMaterials");
			writer.WriteAttributeString("Version",MultiLevelBOMSerializationVersion.ToString());

			writer.WriteStartElement("LineItemBOMs");
						
			foreach(clsLineItem nLineItem in this.oLineItemMaster.LineItems)
			{
				writer.WriteStartElement("LineItemBOM");
				writer.WriteAttributeString("Value", nLineItem.LineItemID.ToString());
				writer.WriteAttributeString("Multi", true.ToString());
				writer.WriteEndElement();				 
			}
			writer.WriteEndElement();

			writer.WriteEndElement();

			// Flushing before reading sb makes sure all buffered output is in the string.
			writer.Flush();
			writer.Close();
			return sb.ToString();
		}

		/// <summary>
		/// The viewer opens only if the text parses, the scheduler connection string is non-empty
		/// and TestConnection succeeds; otherwise the click does nothing apart from the invalid-XML
		/// message.
		/// </summary>
		private void butView_Click(object sender, System.EventArgs e)
		{
			if (!this.ValidData())
			{
				MessageBox.Show(this, resources.Strings.InvalidXML);
				return;
			}

			m_oViewer = null;
			try
			{
				string SchedulerConnection = this.SchedulerConfig.SQLServerConnectionString;
				if(SchedulerConnection.Length > 0)
				{
					if( TestConnection( SchedulerConnection ) )
					{
						List<MultilevelBomWrapper> NewWrapper = new List<MultilevelBomWrapper>();
						XmlDocument xmlDoc = new XmlDocument();
						xmlDoc.LoadXml(textBom.Text);

						// Only the child LineItemBOM elements go to the wrapper builder, not the
						// enclosing element.
						NewWrapper = MultilevelBom.GetMultilevelBillOfMaterialsForLine( xmlDoc.DocumentElement.SelectSingleNode("LineItemBOMs").InnerXml );

						m_oViewer = new ZALDETIA.CommonLibrary.MultilevelBomViewer(new MultiLevelBomViewerParameters
                        {
                            Wrappers = NewWrapper,
                            Editable = true,
                            SchedulerConnectionString = SchedulerConnection,
                            InternalUser = m_bManufacturer,
                        });
						// The handler writes its result back through the m_oViewer field, which is
						// why the viewer is kept in a field.
						m_oViewer.SearchPartNamesButtonClick += new EventHandler(this.m_oViewer_SearchPartNamesButtonClick);

						((Form)m_oViewer).ShowDialog(this);
						
						// Read after the dialog closes but before the finally block disposes the
						// viewer.
						string UpdatedXML = ((CommonLibrary.MultilevelBomViewer)m_oViewer).GetBOMXml();

						// An empty result leaves the existing text unchanged.
						if(!string.IsNullOrEmpty(UpdatedXML))
						{
							textBom.Text = UpdatedXML;
						}
					}
				}
			}
			catch(Exception Ex)
			{
				MessageBox.Show(this, resources.Strings.InvalidBOMXML + Ex.Message);
				return;
			}
			finally
			{
				// Runs after both success and the error message, so the viewer is always disposed
				// and the field cleared.
				if(m_oViewer != null)
				{
					m_oViewer.Dispose();
					m_oViewer = null;
				}
			}		
		}

		/// <summary>
		/// Builds a fresh data access object from a new SchedulerConfiguration and the stored
		/// application object's user and configuration on each click. It passes the chosen part's
		/// text to the viewer only on OK with a selected item.
		/// </summary>
		private void m_oViewer_SearchPartNamesButtonClick(object sender, EventArgs e)
		{
			try
			{
				SchedulerConfiguration SearchConfig = new SchedulerConfiguration();
				if(SearchConfig != null)
				{
					BaseDataAccess DataAccess = BaseDataAccessStatic.CreateDataAccessObject(SearchConfig);
					DataAccess.Initialize(SearchConfig, m_oAppObject.User);
					DataAccess.ApplicationConfig = m_oAppObject.AppConfig;
					FormSearch SearchPartForm = new FormSearch(DataAccess, CallMenuTypes.None);
					SearchPartForm.BehavioralState = FormSearchBehavioralStates.PartOnly;

					if(SearchPartForm.ShowDialog(this) == DialogResult.OK)
					{
						if(SearchPartForm.ReturnListViewItem != null)
							m_oViewer.SearchPartNamesResult = SearchPartForm.ReturnListViewItem.Text;
					}
				}
			}
			catch(Exception Ex)
			{
				MessageBox.Show("There was an error while loading the Part Search form: " + Ex.ToString(), "Error Occurred");
			}
		}

		/// <summary>
		/// Returns false without connecting for non-manufacturers; otherwise any exception from
		/// Open gives false. The connection is closed and disposed either way.
		/// </summary>
		private bool TestConnection(string scheduler)
		{
			if ( m_bManufacturer == false )
				return false;
			bool bSuccess = false;
			System.Data.SqlClient.SqlConnection cSqlConnection = new System.Data.SqlClient.SqlConnection(scheduler);
			try
			{
				cSqlConnection.Open();
				bSuccess = true;
			}
			catch 
			{
				bSuccess = false;
			}
			finally
			{
				if (cSqlConnection!=null)
				{
					cSqlConnection.Close();
					cSqlConnection.Dispose();
				}
			}
			return bSuccess;
		}

		private void btnUseTemplate_Click(object sender, System.EventArgs e)
		{
			try
			{
				// Called only for its checks; the result is discarded, and a line item count other
				// than one lands in the catch below.
				GenerateBOMXML();
				FormChooseTemplate ChooseTemplateForm = new FormChooseTemplate();
				ChooseTemplateForm.Initialize(m_oAppObject, SchedulerConfig, oLineItemMaster, m_bManufacturer, m_bUseLineItemDescriptionInTemplate);

				if(ChooseTemplateForm.ShowDialog(this) == DialogResult.OK)
				{
					textBom.Text = ChooseTemplateForm.BOMXml;
					// Raised only when the use-description option from Initialize is on and a
					// handler is attached.
					if(m_bUseLineItemDescriptionInTemplate && SetDescription != null)
						SetDescription(ChooseTemplateForm.LineItemDescription);
				}
				ChooseTemplateForm.Dispose();
			}
			catch
			{
				ZALDETIABox.Show(resources.Strings.InvalidBOMXML, resources.Strings.Error);
			}
		}

		#endregion
		#endregion

		#region private data members
		private System.Windows.Forms.FlowLayoutPanel panel1;
		private System.Windows.Forms.Panel panel2;
		private System.Windows.Forms.RichTextBox textBom;
		private System.Windows.Forms.Button butView;
		private System.ComponentModel.Container components = null;
		private clsLineItemMaster oLineItemMaster;
		private System.Windows.Forms.Button btnUseTemplate;
		private ZALDETIA.ApplicationConfiguration.clsApplicationConfiguration SchedulerConfig;
		private bool m_bManufacturer;
		private bool m_bUseLineItemDescriptionInTemplate;
		private string sDatabase = "";
		/// <summary>
		/// Write-only; the value is stored in sDatabase.
		/// </summary>
		public string DatabaseName
		{
			set
			{
				this.sDatabase = value;
			}
		}
		private string sConnString = "";
		/// <summary>
		/// Write-only; the value is stored in sConnString.
		/// </summary>
		public string ConnectionString
		{
			set
			{
				this.sConnString = value;
			}
		}
		
		/// <summary>
		/// Non-null only while butView_Click is showing the viewer.
		/// </summary>
		private ZALDETIA.CommonLibrary.MultilevelBomViewer m_oViewer;
		private clsApplicationObject m_oAppObject;

		#endregion
		
		#region public event handlers
		#region selection delegate

		/// <summary>
		/// Signature for SetDescription, which passes the chosen template's line item description
		/// to subscribers.
		/// </summary>
		public delegate void SetDescriptionHandler(string sDescription);
		public event SetDescriptionHandler SetDescription;

		#endregion
		#endregion
	}
}
