/*
 * A Windows Forms dialog for the first line item of a line-item master. In it the user picks a
 * custom unit type for each window listed in that item's extra-data XML, and answers the
 * configured common and per-window questions. On Load, LoadData parses the windows into
 * alWindowData and, when questions are configured, fetches their current answers through a
 * CallConfigurator; LoadGrid then builds the property grid from these lists. Each non-null grid
 * edit updates the lists and rebuilds the grid. Save writes the unit types back into the XML, then
 * either pushes the answers with SetPKData or, when there are no questions, stores a special-order
 * BOM for the line.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Xml;

using DorroTo.PropControl;
using ZALDETIA.ApplicationConfiguration.CustomProcess;
using ZALDETIA.CallOldParadigm;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.ApplicationObject;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia
{
	/// <summary>
	/// Summary description for SpecialOrderUnitTypes.
	/// </summary>
	public class SpecialOrderUnitTypes : System.Windows.Forms.Form
	{
		private System.Windows.Forms.Panel panel1;
		private System.Windows.Forms.Panel panel2;
		private System.Windows.Forms.Button butSave;
		private System.Windows.Forms.Button butCancel;

		private System.Windows.Forms.HelpProvider hpHelpProvider;
		private const string HELP_FILE_NAME = "CenterPoint.chm";
		private const string HELP_FILE_TOPIC = @"CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";

		#region Variables
		/// <summary>
		/// One entry per child node of the XML "windows" element, in document order; the grid
		/// numbers its window categories by this order.
		/// </summary>
		private ArrayList alWindowData = null;
		/// <summary>
		/// One entry per window and question pair, whose ID is the window's ID, so entries are
		/// matched by both name and ID.
		/// </summary>
		private NameGuidValueList alWindowQuestions=null;
		/// <summary>
		/// Common entries carry Guid.Empty as ID and are matched by question name only.
		/// </summary>
		private NameGuidValueList alCommonQuestions=null;
		private clsQuotation oQuote = null;
		private CustomProcessConfiguration oConfig = null;
		private clsLineItemMaster oLIM = null;
		private clsApplicationObject AppObject = null;
		/// <summary>
		/// ID stays Guid.Empty when the window node has no "id" child.
		/// </summary>
		private class WindowCustomUnit
		{
			public Guid ID;
			public string sCustomUnit;
			public WindowCustomUnit()
			{
			}
		}

		/// <summary>
		/// Stored in each grid attribute's tag so OnPropChanged knows which list an edit belongs
		/// to.
		/// </summary>
		private enum WindowQuestionType
		{
			UnitType= 0,
			CommonQuestion = 1,
			WindowQuestion = 2
		}

		/// <summary>
		/// ID is the owning window's ID (Guid.Empty for common questions) and Name is the question
		/// text used for lookups.
		/// </summary>
		private class QuestionTag
		{
			public WindowQuestionType eType;
			public Guid ID;
			public string Name;
			public QuestionTag()
			{
			}
		}

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private DorroTo.PropControl.PropControl propControl1;
		#endregion

		private System.ComponentModel.Container components = null;


		public SpecialOrderUnitTypes(Icon icon,
		            ZALDETIA.ApplicationConfiguration.CustomProcess.CustomProcessConfiguration Config,
		            ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster LIM,
		            clsApplicationObject appObject,
                    ZALDETIA.CommonLibrary.Quotation.clsQuotation Quote
                )
		{
			InitializeComponent();

			this.hpHelpProvider = new System.Windows.Forms.HelpProvider();
			this.HelpButton = true;
			hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
			hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
			hpHelpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
			hpHelpProvider.SetShowHelp(this, true);

			this.Icon = icon;

			oConfig = Config;
			oLIM = LIM;
			AppObject = appObject;
            oQuote = Quote;

			// The lists start empty and are filled only by LoadData during Load; until then
			// GenerateExtraData finds no matching windows and leaves every customunittype value as
			// it was.
			alWindowData = new ArrayList();
			alWindowQuestions = new NameGuidValueList();
			alCommonQuestions = new NameGuidValueList();
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// Removes the two handlers that SpecialOrderUnitTypes_Load subscribed.
			if( disposing )
			{
				//Unsubscribe from events
				propControl1.PropertyChanged -= new PropControl.OnPropertyChangeHandler(OnPropChanged);
				propControl1.PropertySelected -= new PropControl.OnPropertyChangeHandler(OnPropSelected);

				//Release objects
				oConfig = null;
				oLIM = null;
				AppObject = null;
				alWindowData = null;

				//Dispose Child objects
				this.propControl1.Dispose();
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Properties

		/// <summary>
		/// Reading this property has a side effect: each read regenerates ExtraData from
		/// alWindowData into line item 0, so LineItems must hold at least one item.
		/// </summary>
		public clsLineItemMaster LineItemMaster
		{
			get 
			{
				((clsLineItem)oLIM.LineItems[0]).ExtraData = GenerateExtraData();
				return oLIM; 
			}
		}
		#endregion
		
		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SpecialOrderUnitTypes));
			this.panel1 = new System.Windows.Forms.Panel();
			this.butSave = new System.Windows.Forms.Button();
			this.butCancel = new System.Windows.Forms.Button();
			this.panel2 = new System.Windows.Forms.Panel();
			this.propControl1 = new DorroTo.PropControl.PropControl();
			this.panel1.SuspendLayout();
			this.panel2.SuspendLayout();
			this.SuspendLayout();
			// 
			// panel1
			// 
			this.panel1.Controls.Add(this.butSave);
			this.panel1.Controls.Add(this.butCancel);
			resources.ApplyResources(this.panel1, "panel1");
			this.panel1.Name = "panel1";
			// 
			// butSave
			// 
			resources.ApplyResources(this.butSave, "butSave");
			this.butSave.Name = "butSave";
			this.butSave.Click += new System.EventHandler(this.butSave_Click);
			// 
			// butCancel
			// 
			resources.ApplyResources(this.butCancel, "butCancel");
			this.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.butCancel.Name = "butCancel";
			// 
			// panel2
			// 
			this.panel2.Controls.Add(this.propControl1);
			resources.ApplyResources(this.panel2, "panel2");
			this.panel2.Name = "panel2";
			// 
			// propControl1
			// 
			this.propControl1.AutoAdvanceToAnyProperty = false;
			this.propControl1.BackColor = System.Drawing.SystemColors.ControlLightLight;
			resources.ApplyResources(this.propControl1, "propControl1");
			this.propControl1.EnableAutoAdvance = false;
			this.propControl1.HelpDisabled = false;
			this.propControl1.HideSelection = true;
			this.propControl1.Name = "propControl1";
			this.propControl1.SelectedID = new System.Guid("00000000-0000-0000-0000-000000000000");
			// 
			// SpecialOrderUnitTypes
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.panel2);
			this.Controls.Add(this.panel1);
			this.Name = "SpecialOrderUnitTypes";
			this.Load += new System.EventHandler(this.SpecialOrderUnitTypes_Load);
			this.panel1.ResumeLayout(false);
			this.panel2.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion

		#region Helper Functions
		/// <summary>
		/// Rebuilds the whole grid from the lists; SaveState and RestoreState bracket the clear and
		/// rebuild so the control can reapply its saved state afterwards.
		/// </summary>
		private void LoadGrid()
		{
			propControl1.SaveState();
			propControl1.ClearMe();
			propControl1.SuspendLayout();

			QuestionTag qt;
			int i=0;

			// One "Common" category comes first, then one per window, numbered from zero; three
			// windows give Common, Window 0, Window 1 and Window 2.
			Guid guid = propControl1.AddCategory("Common");

			foreach(NameGuidValue nameID in (ArrayList)alCommonQuestions)
			{
				qt = new QuestionTag();
				qt.eType = WindowQuestionType.CommonQuestion;

				PropAttributeItem pai = new PropAttributeItem(nameID.Name, nameID.Value);

				pai.Type = PropAttributeType.EditText;
				// A new ID is made on every rebuild, so edits are matched through the tag's Name
				// rather than the attribute ID.
				pai.ID = Guid.NewGuid();
				qt.ID = Guid.Empty;
				qt.Name = nameID.Name;
				pai.Tag = qt;

				propControl1.AddCategoryAttribute(guid,ref pai);
				
			}			

			foreach(WindowCustomUnit wcu in alWindowData)
			{
				qt = new QuestionTag();
				qt.eType = WindowQuestionType.UnitType;
				guid = propControl1.AddCategory("Window " + i.ToString());

				PropAttributeItem greatclassname = new PropAttributeItem("Custom Unit Type", wcu.sCustomUnit);

				greatclassname.Type = PropAttributeType.DropList;
				// The drop-down's attribute ID is the window ID, which the UnitType case in
				// OnPropChanged compares against alWindowData.
				greatclassname.ID = wcu.ID;
				qt.ID = wcu.ID;
				greatclassname.Tag = qt;

				// The choices are refilled from oConfig.CustomUnits on every rebuild.
				foreach(string s in oConfig.CustomUnits)
				{
					greatclassname.Values.Add(s);
				}

				propControl1.AddCategoryAttribute(guid,ref greatclassname);

				// Scans all window questions and keeps those whose ID equals this window's ID.
				foreach(NameGuidValue nameID in (ArrayList)alWindowQuestions)
				{
					if(nameID.ID == wcu.ID)
					{
						qt = new QuestionTag();
						qt.eType = WindowQuestionType.WindowQuestion;

						PropAttributeItem pai = new PropAttributeItem(nameID.Name, nameID.Value);

						pai.Type = PropAttributeType.EditText;
						pai.ID = Guid.NewGuid();
						qt.ID = wcu.ID;
						qt.Name = nameID.Name;
						pai.Tag = qt;

						propControl1.AddCategoryAttribute(guid,ref pai);
					}
				}
				i++;
			}

			propControl1.ResumeLayout();
			propControl1.UpdateMe();
			propControl1.RestoreState();
		}

		/// <summary>
		/// Runs once from Load and ends by building the grid even when no XML or questions were
		/// found.
		/// </summary>
		private void LoadData()
		{
			clsLineItem oLI = (clsLineItem)oLIM.LineItems[0];

			if(oLI.ExtraDataNative != null)
			{
				if(oLI.ExtraDataNative.Length > 0)
				{
					XmlDocument ExtraData = new XmlDocument();
					ExtraData.LoadXml(oLI.ExtraData);

					// Expects the root element to have a "windows" child; every child node of it
					// is treated as a window, whatever its element name.
					XmlNode xml_data = ExtraData.DocumentElement.SelectSingleNode("windows");
					if(xml_data != null)
					{
						foreach(XmlNode window in xml_data.ChildNodes)
						{
							WindowCustomUnit wcu = new WindowCustomUnit();
							XmlNode node = window.SelectSingleNode("customunittype");
							if(node != null)
							{
								string value = node.InnerText;
								wcu.sCustomUnit = value;
							}

							node = window.SelectSingleNode("id");
							if(node != null)
							{
								// Guid's string constructor throws FormatException if the text is
								// not a valid GUID.
								wcu.ID = new Guid(node.InnerText);
							}
							alWindowData.Add(wcu);
						}
					}

				}
			}


			// The configurator is contacted only when at least one question is configured;
			// otherwise both question lists stay empty and the grid shows just the unit-type
			// drop-downs.
			if(oConfig.WindowQuestions.Count >0 || oConfig.CommonQuestions.Count >0)
			{
				ConfiguratorStructList alConfigurator = AppObject.RemoteDataAccessSQL.GetAllConfigurators(false);
				Hashtable htConfigList = new Hashtable();
				foreach(ConfiguratorStruct cs in alConfigurator)
				{
					// Hashtable.Add throws on a duplicate ConfiguratorID.
					htConfigList.Add(cs.ConfiguratorID, cs);
				}

				// If no configurator matches oLIM.ConfiguratorID, this default struct is what
				// CallConfigurator receives.
				ConfiguratorStruct cs2 = new ConfiguratorStruct();

				// With no configurators returned, no question entries are created at all.
				if(alConfigurator.Count > 0)
				{
					foreach(ConfiguratorStruct cs in alConfigurator)
					{
						if(cs.ConfiguratorID == oLIM.ConfiguratorID)
						{
							cs2 = cs;
							break;
						}
					}

					CallConfigurator cc = new CallConfigurator(cs2, AppObject,null, oQuote, htConfigList);
					cc.ParentWindowHandle = this.Handle;

					NameGuidValueList alAnswers = new NameGuidValueList();

					foreach(string question in  oConfig.CommonQuestions)
					{
						NameGuidValue nameid = new NameGuidValue();
						nameid.ID = Guid.Empty;
						nameid.Name = question;
						alCommonQuestions.Add(nameid);
					}

					// Produces windows times questions entries; two windows and three questions
					// give six.
					foreach(WindowCustomUnit wcu in alWindowData)
					{
						foreach(string question in oConfig.WindowQuestions)
						{
							{
								NameGuidValue nameid = new NameGuidValue();
								nameid.ID = wcu.ID;
								nameid.Name = question;
								alWindowQuestions.Add(nameid);
							}
						}
					}

					alAnswers.AddRange(alCommonQuestions);
					alAnswers.AddRange(alWindowQuestions);

					// GetPKData returns the answers; they are copied back by name for common
					// questions and by name plus window ID for window questions.
					alAnswers = cc.GetPKData(oLIM, alAnswers);
					foreach(NameGuidValue nameid in alAnswers)
					{
						foreach(NameGuidValue common_nameid  in alCommonQuestions)
						{
							if(nameid.Name == common_nameid.Name)
								common_nameid.Value = nameid.Value;
						}

						foreach(NameGuidValue window_nameid in alWindowQuestions)
						{
							if(nameid.Name == window_nameid.Name && nameid.ID == window_nameid.ID )
								window_nameid.Value = nameid.Value;
						}
					}
				}
			}

			LoadGrid();
		}


		/// <summary>
		/// Re-parses the line item's current ExtraData and overwrites each window's customunittype
		/// text with the value from the alWindowData entry of the same ID. Windows lacking that
		/// node get none added. Returns the root's outer XML, or "" when there is no extra data.
		/// </summary>
		private string GenerateExtraData()
		{
			clsLineItem oLI = (clsLineItem)oLIM.LineItems[0];

			if(oLI.ExtraDataNative != null)
			{
				if(oLI.ExtraDataNative.Length > 0)
				{
					XmlDocument ExtraData = new XmlDocument();
					ExtraData.LoadXml(oLI.ExtraData);

					XmlNode xml_data = ExtraData.DocumentElement.SelectSingleNode("windows");
					if(xml_data != null)
					{
						foreach(XmlNode window in xml_data.ChildNodes)
						{
							// A window without an "id" node keeps Guid.Empty and so matches an
							// alWindowData entry whose ID is also empty.
							Guid id = Guid.Empty;
							XmlNode node = window.SelectSingleNode("id");
							if(node != null)
							{
								id = new Guid(node.InnerText);
							}

							node = window.SelectSingleNode("customunittype");
							if(node != null)
							{
								foreach(WindowCustomUnit wcu in alWindowData)
								{
									if(wcu.ID == id)
									{
										node.InnerText = wcu.sCustomUnit;
										break;
									}
								}
							}
						}
					}
					return ExtraData.DocumentElement.OuterXml;
				}
			}
			return "";
		}

		#endregion

		#region Events

		/// <summary>
		/// Handlers are attached here and detached in Dispose.
		/// </summary>
		private void SpecialOrderUnitTypes_Load(object sender, System.EventArgs e)
		{
			//Subscribe to events
			propControl1.PropertyChanged += new PropControl.OnPropertyChangeHandler(OnPropChanged);
			propControl1.PropertySelected += new PropControl.OnPropertyChangeHandler(OnPropSelected);

			LoadData();
		}

		private void OnPropSelected(object o, PropChangeEventArgs e)
		{
			if(e!=null)
			{
				PropAttributeItem pai = e.Attribute;
			}
		}
		
		/// <summary>
		/// A null answer is ignored; otherwise the tag type chooses which list to update, and the
		/// grid is rebuilt so it shows the list values.
		/// </summary>
		private void OnPropChanged(object o, PropChangeEventArgs e)
		{
			PropAttributeItem pai = e.Attribute;

			if(e.Answer == null)
				return;

			QuestionTag qt = ((QuestionTag)pai.Tag);

			switch(qt.eType)
			{
				case WindowQuestionType.CommonQuestion:
					foreach(NameGuidValue nameID in alCommonQuestions)
					{
						if(nameID.Name == qt.Name)
						{
							// There is no break, so every common entry with this name takes the
							// answer.
							nameID.Value = (string)e.Answer;
						}
					}
					break;
				case WindowQuestionType.UnitType:
					foreach(WindowCustomUnit wcu in alWindowData)
					{
						if(wcu.ID == pai.ID)
						{
							wcu.sCustomUnit = (string)e.Answer;
							break;
						}
					}
					break;
				case WindowQuestionType.WindowQuestion:
					foreach(NameGuidValue nameID in alWindowQuestions)
					{
						if(nameID.Name == qt.Name && nameID.ID == qt.ID)
						{
							nameID.Value = (string)e.Answer;
						}

					}
					break;
			}
			LoadGrid();
		}

		/// <summary>
		/// ExtraData is written before any configurator call, so the line item already holds the
		/// edited unit types.
		/// </summary>
		private void butSave_Click(object sender, System.EventArgs e)
		{
			CallConfigurator cc = null;

			Cursor.Current = Cursors.WaitCursor;
			clsLineItem oLI = (clsLineItem)oLIM.LineItems[0];

			oLI.ExtraData = GenerateExtraData();

			ConfiguratorStructList alConfigurator = AppObject.RemoteDataAccessSQL.GetAllConfigurators(true);
			Hashtable htConfigList = new Hashtable();
			foreach(ConfiguratorStruct cs in alConfigurator)
			{
				htConfigList.Add(cs.ConfiguratorID, cs);
			}

			ConfiguratorStruct oConfigStruct = new ConfiguratorStruct();

			// cc is built only when at least one configurator is returned.
			if(alConfigurator.Count > 0)
			{
				foreach(ConfiguratorStruct cs in alConfigurator)
				{
					if(cs.ConfiguratorID == oLIM.ConfiguratorID)
					{
						oConfigStruct = cs;
						break;
					}
				}

				cc = new CallConfigurator(oConfigStruct, AppObject,null, oQuote, htConfigList);
				cc.ParentWindowHandle = this.Handle;
			}

			// With any question entries the answers go through SetPKData, which takes oLIM by ref;
			// otherwise a special-order BOM is generated.
			if(alCommonQuestions.Count > 0 || alWindowQuestions.Count >0)
			{
				NameGuidValueList alAnswers = new NameGuidValueList();
				alAnswers.AddRange(alCommonQuestions);
				alAnswers.AddRange(alWindowQuestions);

				cc.SetPKData(ref oLIM, alAnswers);
			}
			else
			{
				GenerateSpecialBOM(oLI);
			}
			Cursor.Current = Cursors.Default;
			// Setting DialogResult closes the modal form with OK; the Cancel button already
			// returns Cancel through its designer setting.
			this.DialogResult = DialogResult.OK;
		}

		/// <summary>
		/// Finds the configurator in the same way as butSave_Click, generates a BOM for the whole
		/// master and keeps only this line's fragment in SpecialOrderBOM; a null or empty result
		/// leaves SpecialOrderBOM unchanged.
		/// </summary>
		private void GenerateSpecialBOM(clsLineItem oLI)
		{
			ConfiguratorStructList alConfigurator = AppObject.RemoteDataAccessSQL.GetAllConfigurators(true);
			Hashtable htConfigList = new Hashtable();
			foreach(ConfiguratorStruct cs in alConfigurator)
			{
				htConfigList.Add(cs.ConfiguratorID, cs);
			}

			ConfiguratorStruct oConfigStruct = new ConfiguratorStruct();

			if(alConfigurator.Count > 0)
			{
				foreach(ConfiguratorStruct cs in alConfigurator)
				{
					if(cs.ConfiguratorID == oLIM.ConfiguratorID)
					{
						oConfigStruct = cs;
						break;
					}
				}
				CallConfigurator cc = null;
				string sXML;

				cc = new CallConfigurator(oConfigStruct, AppObject,null, oQuote, htConfigList);
				cc.ParentWindowHandle = this.Handle;
				sXML = cc.GenerateBOM(oLIM);
				if(sXML != null)
				{
					if(sXML.Length > 0)
					{
						oLI.SpecialOrderBOM = GetBomForLine(sXML,oLI.LineItemID);
					}
				}
			}	
		}
		/// <summary>
		/// Return just the specialorderbom for the specified line item. 
		/// </summary>
		private string GetBomForLine(string sXML, Guid LineItemID)
		{
			// Stays "" when the XML is empty or no entry matches the line.
			string sReturnValue = "";
			if(sXML != null)
			{
				if(sXML.Length > 0)
				{
					XmlDocument xDoc = new XmlDocument();
					xDoc.LoadXml(sXML);
					XmlNode Root = xDoc.DocumentElement;
					if (Root != null)
					{
						// Expects a "LineItemBOMs" element under the root; each child's first
						// attribute is parsed as a GUID, and the first child matching the line ID
						// is returned.
						foreach(XmlNode TestXml in Root.SelectSingleNode("LineItemBOMs").ChildNodes)
						{
							if(new Guid(TestXml.Attributes.Item(0).Value) == LineItemID)
							{
								sReturnValue = TestXml.OuterXml;
								break;
							}
						}
					}					
				}
			}
			return sReturnValue;			
		}

		#endregion
	}
}
