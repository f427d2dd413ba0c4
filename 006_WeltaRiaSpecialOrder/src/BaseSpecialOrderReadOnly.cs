/*
 * A read-only dialog that shows one special-order line item of a quotation: its changes document,
 * list and dealer price, approval, not-approved text, status, description, quantity and a rendered
 * drawing. One of the Initialize overloads must run before the form loads, because the Load
 * handler, LoadData and LoadImage read the quote, line item, master and application object stored
 * there. The Edit button reopens the line's configurator through EditUnit. If the configuration
 * hash or any detail's changes document differs afterwards, EditUnit resets the line's
 * special-order state, pricing, drawing and the master's special-order BOM, may cancel workflow
 * engineering, and reloads the display. Programming point hooks run around the edit.
 */
using System;
using System.Collections;
using System.Collections.Generic;

using System.Drawing;
using System.Windows.Forms;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.NameValue;

using ZALDETIA.HelperClasses;
using SpecialOrderResources;

using ZALDETIA.ApplicationObject;
using ZALDETIA.ApplicationConfiguration.CustomProcess;
using WeltaRia.ProgrammingPoints;

namespace WeltaRia.SpecialOrder
{
	public class BaseSpecialOrderReadOnly : System.Windows.Forms.Form, ICustomProcessReadOnly
	{
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.Label lblLineItem;
		private System.Windows.Forms.Label label7;
		private System.Windows.Forms.Label label10;
		private System.Windows.Forms.Label label3;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.TextBox textDescription;
		private System.Windows.Forms.Button btnOK;
		private System.Windows.Forms.Button butCancel;
		private System.Windows.Forms.Panel panel2;
		private System.Windows.Forms.Label label9;
		private System.Windows.Forms.TextBox textDealerPrice;
		private System.Windows.Forms.Label label8;
		private System.Windows.Forms.TextBox textPrice;
		private System.Windows.Forms.TextBox textStatus;
		private System.Windows.Forms.Label label11;
		private System.Windows.Forms.Panel panel1;
		private System.Windows.Forms.RichTextBox textOrderFailed;
		private System.Windows.Forms.ComboBox comboApproval;
		private System.Windows.Forms.Label lblApproval;
		private System.Windows.Forms.RichTextBox textDocument;
		private System.Windows.Forms.Label lblQuoteNumber;
		private System.Windows.Forms.Panel panel3;
		private DorroTo.RenderControl.RenderControl drawControl1;
		private System.Windows.Forms.Splitter splitter1;
		private System.Windows.Forms.Button butEdit;
		private Label lblQuantity;
		private Label label5;

		/// <summary>
		/// Zero-based position of the line in its master, set in Initialize as Number - 1 (Number 3
		/// gives 2) when a detail with the same LineItemID is found; stays -1 otherwise.
		/// </summary>
		private int m_iOriginalSpot = -1;

		#region Custom Process Additions
		/// <summary>
		/// Set by Initialize. After a successful configurator edit, m_oLineItem is swapped for the
		/// detail with the same LineItemID in the edited master.
		/// </summary>
		private clsQuotation m_oQuote;
		private clsLineItem m_oLineItem;
		private clsLineItemMaster m_oLineItemMaster;
		private clsApplicationObject AppObject;

		/// <summary>
		/// Set only by the six-argument Initialize. LoadData reads its Steps when neither dynamic
		/// statuses nor the custom process workflow are enabled.
		/// </summary>
		private CustomProcessConfiguration m_oCPC;
		/// <summary>
		/// Copied from AppConfig in Initialize. It hides the approval combo, selects the workflow
		/// status branch in LoadData and gates engineering cancellation in EditUnit.
		/// </summary>
		private bool m_bEnableCustomProcessWF;

		private AProgrammingPoints m_oProgrammingPoints;
		#endregion

		public BaseSpecialOrderReadOnly()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
		}

		#region Custom Process Stuff
		/// <summary>
		/// Stores the custom process configuration, then hands the rest to the core overload, whose
		/// parameters come in a different order.
		/// </summary>
		public void Initialize(clsQuotation quote, clsLineItem lineItem, ref clsLineItemMaster lineItemMaster, clsApplicationObject appObject, AProgrammingPoints ProgrammingPoint, CustomProcessConfiguration cpc)
		{
			m_oCPC = cpc;
			Initialize(appObject, quote, ref lineItemMaster, lineItem, ProgrammingPoint);
		}

		public void Initialize(clsApplicationObject appObject, clsQuotation oQuote, ref clsLineItemMaster oLineItemMaster, clsLineItem oLineItem, AProgrammingPoints ProgrammingPoints)
		{
			AppObject = appObject;
			Icon = appObject.AppConfig.ApplicationIconActual;
			m_oQuote = oQuote;
			m_oLineItem = oLineItem;
			m_oLineItemMaster = oLineItemMaster;
			m_oProgrammingPoints = ProgrammingPoints;
			m_bEnableCustomProcessWF = appObject.AppConfig.EnableCustomProcessWF;
			drawControl1.HideDimensions = true;
			drawControl1.HideTextPrimes = false;
			// With workflow on, the approval combo is hidden and left empty. Otherwise "No" sits
			// at index 0 and "Yes" at index 1, so LoadData can select by converting the approval
			// bool to an int.
			if (m_bEnableCustomProcessWF)
			{
				lblApproval.Visible = false;
				comboApproval.Visible = false;
			}
			else
			{
				comboApproval.Items.Add("No");
				comboApproval.Items.Add("Yes");
			}

			// A configured caption gets a colon appended, so "Notes" shows as "Notes:"; a null or
			// empty caption falls back to the default text.
			if (appObject.AppConfig.SpecialOrderCustomInstructionsText != null && appObject.AppConfig.SpecialOrderCustomInstructionsText.Length > 0)
				label10.Text = appObject.AppConfig.SpecialOrderCustomInstructionsText + ":";
			else
				label10.Text = "Special Order Instructions:";
          
			if (appObject.AppConfig.SpecialOrderApprovalLabelText.Length > 0)
				lblApproval.Text = appObject.AppConfig.SpecialOrderApprovalLabelText;      

			// Matches by LineItemID rather than by reference, then derives the position from the
			// line's Number.
			foreach (clsLineItem lineItem in m_oLineItemMaster.LineItems)
			{
				if (lineItem.LineItemID == m_oLineItem.LineItemID)
				{
					m_iOriginalSpot = m_oLineItem.Number - 1;
					break;
				}
			}

			// If this line item object is not among the master's LineItems, the edit path is
			// unavailable.
			if(!oLineItemMaster.LineItems.Contains(oLineItem))
			{
				butEdit.Enabled = false;
			}
		}

		/// <summary>
		/// EditUnit passes the master by ref to the configurator, so callers should read the master
		/// back through this property after the dialog closes.
		/// </summary>
		public clsLineItemMaster LineItemMaster
		{
			get
			{
				return m_oLineItemMaster;
			}
		}
		#endregion Custom Process Stuff

		private void LoadData()
		{
			textDocument.Text = m_oLineItem.SpecialOrderChangesDocument;

			// Prices come from the line only when special unit pricing has been set; otherwise
			// both boxes show "0".
			if (m_oLineItem.SpecialUnitPricingSet)
			{
				textPrice.Text = m_oLineItem.ListPrice.ToString();
				textDealerPrice.Text = m_oLineItem.DealerPrice.ToString();
			}
			else
			{
				textPrice.Text = "0";
				textDealerPrice.Text = "0";
			}

			if (!m_bEnableCustomProcessWF)
			{
				// Convert.ToInt32 maps false to 0 ("No") and true to 1 ("Yes"), matching the order
				// of items added in Initialize.
				comboApproval.SelectedIndex = Convert.ToInt32(m_oLineItem.SpecialOrderApproval);
			}

			textOrderFailed.Text = m_oLineItem.SpecialOrderChangesNotApproved;

			// Status has three sources, checked in this order: dynamic status names, the quote
			// workflow tasks, then the custom process configuration steps.
			if (AppObject.AppConfig.UseDynamicSpecialOrderStatus)
			{
				textStatus.Text = AppObject.SpecialOrderStatuses.FindSpecialOrderName(m_oLineItem.SpecialOrderStatusID);
			}
			else if (m_bEnableCustomProcessWF)
			{
				textStatus.Text = "Engineering not started";

				// foundTask starts true only if the quote has any tasks. A Ready or Waiting custom
				// process task for this line shows its name and clears the flag; with no tasks at
				// all the text stays "Engineering not started".
				bool foundTask = (m_oQuote.QuoteWFInfo.Tasks.Count > 0);      

				foreach (QuoteTask quoteTask in m_oQuote.QuoteWFInfo.Tasks)
				{
					if (quoteTask.Type == TaskTypes.CustomProcess && quoteTask.LineItemID == m_oLineItem.LineItemID)
					{
						if (quoteTask.Status == QuoteTaskStatuses.Ready || quoteTask.Status == QuoteTaskStatuses.Waiting)
						{
							foundTask = false;

							textStatus.Text = quoteTask.Name;

							break;
						}
					}
				}

				// Tasks exist but none is active for this line, so the status falls back to the
				// approval flag.
				if (foundTask) 
				{
					if (m_oLineItem.SpecialOrderApproval)
					{
						textStatus.Text = "Engineering Complete";
					}
					else
					{
						textStatus.Text = "Engineering not started";
					}
				}
			}
			else
			{
				// Steps are visited in SortedList key order and the first step whose WaitingStatus
				// equals the line's status supplies the name; with no match, textStatus keeps its
				// earlier text.
				foreach(DictionaryEntry de in (SortedList)m_oCPC.Steps)
				{
					CustomProcessStep Step = (CustomProcessStep)de.Value;
					if (Step.WaitingStatus == m_oLineItem.specialOrderStatus)
					{
						textStatus.Text = Step.Name;
						break;
					}
				}
			}
			textDescription.Text = m_oLineItem.Description;
		}

		/// <summary>
		/// A special unit drawing takes precedence over the serialized primes. A null or empty
		/// result leaves whatever the control showed before, such as the old image after an edit.
		/// </summary>
		private void LoadImage()
		{
			ArrayList primes = null; 
			if (m_oLineItem.SpecialUnitDrawingSet)
			{
				primes = new DorroTo.RenderControl.Primes.PrimeConverter().ConvertStreamToPrimes(m_oLineItem.SpecialUnitDrawing);
			}
			else
			{
				primes = new DorroTo.RenderControl.Primes.PrimeConverter().ConvertStreamToPrimes(m_oLineItem.SerializedDrawingPrimes);
			}
			if (primes != null && primes.Count > 0)
			{
				drawControl1.PrimeContainers = primes;
				drawControl1.Redraw();
			}
		}

		/// <summary>
		/// Setting DialogResult closes a modally shown form and reports OK to the caller.
		/// </summary>
		private void btnOK_Click(object sender, System.EventArgs e)
		{
			this.DialogResult = DialogResult.OK;
		}

		private void BaseSpecialOrderReadOnly_Load(object sender, System.EventArgs e)
		{
			lblLineItem.Text = m_oLineItemMaster.NumberForDisplay.ToString() + "-" +
				m_oLineItem.Number.ToString();

			lblQuoteNumber.Text = m_oQuote.UserQuoteNumber;
			lblQuantity.Text = m_oLineItem.Quantity.ToString();
			LoadData();
			LoadImage();
		}

		private void butEdit_Click(object sender, EventArgs e)
		{
			// An approved master needs confirmation from the approved-unit prompt; an unapproved
			// one uses a plain OK/Cancel box. Any answer other than OK stops the edit.
			if (m_oLineItemMaster.SpecialOrderApproval)
			{
				FormPromptEditApprovedUnit frmPromptEditApprovedUnit = new FormPromptEditApprovedUnit(false);
				DialogResult drFormResult = frmPromptEditApprovedUnit.ShowDialog();
				frmPromptEditApprovedUnit.Dispose();
				if (drFormResult != DialogResult.OK)
				{
					return;
				}
			}
			else if (MessageBox.Show(this, Strings.AreYouSureYouWantToEditThisUnit, Strings.Warning, MessageBoxButtons.OKCancel) != DialogResult.OK)
			{
				return;
			}

			// When BOM edits are allowed and the master holds a special-order BOM, only an
			// explicit No cancels, because EditUnit clears that BOM on change.
			if (AppObject.AppConfig.AllowSpecialOrderLineBOMEdit && m_oLineItemMaster.HasSpecialOrderBom)
			{
				if (MessageBox.Show(this, Strings.MakingChangesToThisLineWillOverwriteAnyBOMModificationsDoYouWantToProceed, Strings.Warning, MessageBoxButtons.YesNo) == DialogResult.No)
				{
					return;
				}
			}

			EditUnit();
		}

		private void EditUnit()
		{
			#region Custom Process Stuff
			SpecialOrderUnitEditParams oParams = new SpecialOrderUnitEditParams(AppObject,
				m_oQuote,
				m_oLineItemMaster,
				m_oLineItem);
			// A false return from the before-edit hook aborts the edit entirely, and the
			// after-edit hook is then not called.
			if (!m_oProgrammingPoints.BeforeSpecialOrderUnitEdit(oParams))
			{
				return;
			}
			#endregion Custom Process Stuff
			ConfiguratorStructList clsAllConfigs = AppObject.LocalDataAccess.GetAllConfigurators(false, false);
			// Hashtable.Add throws on a repeated ConfiguratorID, so the configurator list is
			// expected to have unique IDs.
			Hashtable hashConfigs = new Hashtable();
			foreach (ConfiguratorStruct oneConfig in clsAllConfigs)
			{
				hashConfigs.Add(oneConfig.ConfiguratorID, oneConfig);
			}

			// If no configurator matches the master's ID, the default-constructed struct is passed
			// on.
			ConfiguratorStruct clsUnitConfig = new ConfiguratorStruct();
			// With no configurators at all the configurator is never opened and control goes
			// straight to the after-edit hook.
			if (clsAllConfigs.Count > 0)
			{
				foreach (ConfiguratorStruct oneConfig in clsAllConfigs)
				{
					if (oneConfig.ConfiguratorID == m_oLineItemMaster.ConfiguratorID)
					{
						clsUnitConfig = oneConfig;
						break;
					}
				}

				ZALDETIA.CallOldParadigm.CallConfigurator clsCallConfigurator = new ZALDETIA.CallOldParadigm.CallConfigurator(clsUnitConfig, AppObject, m_oProgrammingPoints, m_oQuote, hashConfigs);
				clsCallConfigurator.ParentWindowHandle = Handle;

				// The configurator is opened read-only only when the quote is read-only and the
				// user lacks the modify permission.
				bool IsQuoteReadOnly = m_oQuote.ReadOnly && !AppObject.User.ValidateSecurity("ModifyReadOnlyQuotes");// will only allow end user with permission to modify
				// Save the original Configuration HashCode for use later
				string oldConfigHashCode = m_oLineItemMaster.UnitConfigurationHashCode;
				// SpecialOrderChanges are stored in the detail too. Go ahead and cache those off too
				string oldSpecialOrderChanges = "";
				// Each detail's document is joined with "|||", so a change in any single detail
				// shows up as a different snapshot string.
				foreach (clsLineItem lineItem in m_oLineItemMaster.LineItems)
				{
					oldSpecialOrderChanges += lineItem.SpecialOrderChangesDocument + "|||";
				}

				if (clsCallConfigurator.CallConfiguratorEditLineItemMaster(ref m_oLineItemMaster, true, IsQuoteReadOnly, false, true))
				{
					string newConfigHashCode = m_oLineItemMaster.UnitConfigurationHashCode;
					//if new hash code doesn't match old hash code record that configuration was changed and update SOC
					string newSpecialOrderChanges = "";
					foreach (clsLineItem lineItem in m_oLineItemMaster.LineItems)
					{
						newSpecialOrderChanges += lineItem.SpecialOrderChangesDocument + "|||";
					}

					// The configurator may hand back new detail objects, so the current line is
					// found again by LineItemID.
					foreach (clsLineItem lineItem in m_oLineItemMaster.LineItems)
					{
						if (lineItem.LineItemID == m_oLineItem.LineItemID)
						{
							m_oLineItem = lineItem;
							break;
						}
					}

					lblQuantity.Text = m_oLineItem.Quantity.ToString();

					// Process updates
					if (newConfigHashCode != oldConfigHashCode || newSpecialOrderChanges != oldSpecialOrderChanges)
					{
						// Update spent as engineering comeplete, we need to uncomplete their status
						bool bWFTasksExist = m_oLineItem.SpecialOrderApproval || !m_oLineItem.SpecialOrderUnit;

						// bWFTasksExist is computed just above, before SpecialOrderApproval is
						// cleared here; reversing that order would always read the approval as
						// false.
						m_oLineItem.SpecialOrderProcessComplete = false;

						m_oLineItem.SpecialOrderApproval = false;
						m_oLineItem.specialOrderStatus = SpecialOrderStatus.None;
						m_oLineItem.SpecialOrderStatusID = 0;
						m_oLineItem.SpecialOrderOpened = false;
						m_oLineItem.SpecialOrderEmailSent = DateTime.MinValue;
						m_oLineItem.SpecialUnitPricingSet = false;

						//If the user has AppConfig.PKSetsSpecialOrderPrice set then,
						//they would of already modified the DealerPrice in the LineItemMaster and thus,
						//AppObject.LocalDataAccess.AfterConfiguratorSaveMethod() would of already saved it to the LineItem as well
						if (AppObject.AppConfig.PKSetsSpecialOrderPrice == false)
						{
							// When the product key does not set the price, a special-order unit is
							// zeroed. Any other unit is restored to its original prices and loses
							// its custom modifiers and discounts.
							if (m_oLineItem.SpecialOrderUnit)
							{
								// Reset the prices to 0
								m_oLineItem.ListPrice = 0;
								m_oLineItem.DealerPrice = 0;
							}
							else
							{
								// Reset back to original pricing
								m_oLineItem.ListPrice = m_oLineItem.OriginalListPrice;
								m_oLineItem.DealerPrice = m_oLineItem.OriginalDealerPrice;

								// Remove all Modifiers, Discounts
								foreach (clsNameValueVisible prMod in m_oLineItem.PricingModifiers.GetAllCustomValues())
								{
									if (prMod.Custom)
									{
										m_oLineItem.PricingModifiers.Remove(prMod);
									}
								}
								foreach (clsNameValueVisible prMod in m_oLineItem.Discounts.GetAllCustomValues())
								{
									if (prMod.Custom)
									{
										m_oLineItem.Discounts.Remove(prMod);
									}
								}
							}
						}

						m_oLineItem.OverrideDealerPrice = false;
						m_oLineItem.SpecialUnitDrawingSet = false;

						// The special-order BOM is cleared on every detected change, which is what
						// the BOM warning in butEdit_Click refers to.
						m_oLineItemMaster.ClearSpecialOrderBom();
						// Engineering is cancelled and the line's custom process tasks are removed
						// only when workflow is on and the line was approved or was not yet a
						// special-order unit.
						if (m_bEnableCustomProcessWF && bWFTasksExist)
						{
							WorkflowHelperShared.CancelLineItemMasterEngineering(m_oQuote.QuoteWFInfo,
								m_oLineItemMaster, 
								m_oQuote, 
								AppObject, 
								null, 
								null);
							QuoteWFInfo.RemoveAllCustomProcessTasksForLine(m_oQuote.QuoteWFInfo, m_oLineItem.LineItemID);
						}

						// For a line that is no longer a special-order unit, the special flags are
						// cleared on every detail and on the master too.
						if (!m_oLineItem.SpecialOrderUnit)
						{
							m_oLineItem.SpecialUnitDrawingSet = false;
							foreach (clsLineItem lineItem in m_oLineItemMaster.LineItems)
							{
								lineItem.SpecialOrderUnit = false;
								lineItem.SpecialUnitDrawingSet = false;
							}
							m_oLineItemMaster.SpecialUnitDrawingSet = false;
						}

						// Redraws the fields and image from the reset line so the dialog matches
						// the edited data.
						LoadData();
						LoadImage();
					}
				}
			}

			#region Custom Process Stuff
			// Runs after any configurator attempt, whether or not it reported a change.
			this.m_oProgrammingPoints.AfterSpecialOrderUnitEdit(oParams);
			#endregion Custom Process Stuff
		}

		/// <summary>
		/// Frees the designer's component container before the base form disposes its controls.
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


		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(BaseSpecialOrderReadOnly));
			this.lblLineItem = new System.Windows.Forms.Label();
			this.label7 = new System.Windows.Forms.Label();
			this.label10 = new System.Windows.Forms.Label();
			this.label3 = new System.Windows.Forms.Label();
			this.label2 = new System.Windows.Forms.Label();
			this.label1 = new System.Windows.Forms.Label();
			this.textDescription = new System.Windows.Forms.TextBox();
			this.btnOK = new System.Windows.Forms.Button();
			this.butCancel = new System.Windows.Forms.Button();
			this.panel2 = new System.Windows.Forms.Panel();
			this.label9 = new System.Windows.Forms.Label();
			this.textDealerPrice = new System.Windows.Forms.TextBox();
			this.label8 = new System.Windows.Forms.Label();
			this.textPrice = new System.Windows.Forms.TextBox();
			this.textStatus = new System.Windows.Forms.TextBox();
			this.label11 = new System.Windows.Forms.Label();
			this.panel1 = new System.Windows.Forms.Panel();
			this.lblQuantity = new System.Windows.Forms.Label();
			this.label5 = new System.Windows.Forms.Label();
			this.textOrderFailed = new System.Windows.Forms.RichTextBox();
			this.comboApproval = new System.Windows.Forms.ComboBox();
			this.lblApproval = new System.Windows.Forms.Label();
			this.textDocument = new System.Windows.Forms.RichTextBox();
			this.lblQuoteNumber = new System.Windows.Forms.Label();
			this.panel3 = new System.Windows.Forms.Panel();
			this.drawControl1 = new DorroTo.RenderControl.RenderControl();
			this.splitter1 = new System.Windows.Forms.Splitter();
			this.butEdit = new System.Windows.Forms.Button();
			this.panel1.SuspendLayout();
			this.panel3.SuspendLayout();
			this.SuspendLayout();
			// 
			// lblLineItem
			// 
			resources.ApplyResources(this.lblLineItem, "lblLineItem");
			this.lblLineItem.Name = "lblLineItem";
			// 
			// label7
			// 
			resources.ApplyResources(this.label7, "label7");
			this.label7.Name = "label7";
			// 
			// label10
			// 
			resources.ApplyResources(this.label10, "label10");
			this.label10.Name = "label10";
			// 
			// label3
			// 
			resources.ApplyResources(this.label3, "label3");
			this.label3.Name = "label3";
			// 
			// label2
			// 
			resources.ApplyResources(this.label2, "label2");
			this.label2.Name = "label2";
			// 
			// label1
			// 
			resources.ApplyResources(this.label1, "label1");
			this.label1.Name = "label1";
			// 
			// textDescription
			// 
			resources.ApplyResources(this.textDescription, "textDescription");
			this.textDescription.Name = "textDescription";
			this.textDescription.ReadOnly = true;
			// 
			// btnOK
			// 
			resources.ApplyResources(this.btnOK, "btnOK");
			this.btnOK.Name = "btnOK";
			this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
			// 
			// butCancel
			// 
			resources.ApplyResources(this.butCancel, "butCancel");
			this.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.butCancel.Name = "butCancel";
			// 
			// panel2
			// 
			this.panel2.BackColor = System.Drawing.SystemColors.Control;
			resources.ApplyResources(this.panel2, "panel2");
			this.panel2.Name = "panel2";
			// 
			// label9
			// 
			resources.ApplyResources(this.label9, "label9");
			this.label9.Name = "label9";
			// 
			// textDealerPrice
			// 
			resources.ApplyResources(this.textDealerPrice, "textDealerPrice");
			this.textDealerPrice.Name = "textDealerPrice";
			this.textDealerPrice.ReadOnly = true;
			// 
			// label8
			// 
			resources.ApplyResources(this.label8, "label8");
			this.label8.Name = "label8";
			// 
			// textPrice
			// 
			resources.ApplyResources(this.textPrice, "textPrice");
			this.textPrice.Name = "textPrice";
			this.textPrice.ReadOnly = true;
			// 
			// textStatus
			// 
			resources.ApplyResources(this.textStatus, "textStatus");
			this.textStatus.Name = "textStatus";
			this.textStatus.ReadOnly = true;
			// 
			// label11
			// 
			resources.ApplyResources(this.label11, "label11");
			this.label11.Name = "label11";
			// 
			// panel1
			// 
			this.panel1.BackColor = System.Drawing.SystemColors.Control;
			this.panel1.Controls.Add(this.lblQuantity);
			this.panel1.Controls.Add(this.label5);
			this.panel1.Controls.Add(this.textStatus);
			this.panel1.Controls.Add(this.label11);
			this.panel1.Controls.Add(this.textOrderFailed);
			this.panel1.Controls.Add(this.comboApproval);
			this.panel1.Controls.Add(this.lblApproval);
			this.panel1.Controls.Add(this.textDocument);
			this.panel1.Controls.Add(this.textPrice);
			this.panel1.Controls.Add(this.lblLineItem);
			this.panel1.Controls.Add(this.lblQuoteNumber);
			this.panel1.Controls.Add(this.label7);
			this.panel1.Controls.Add(this.label10);
			this.panel1.Controls.Add(this.label3);
			this.panel1.Controls.Add(this.label2);
			this.panel1.Controls.Add(this.label1);
			this.panel1.Controls.Add(this.textDescription);
			this.panel1.Controls.Add(this.label9);
			this.panel1.Controls.Add(this.textDealerPrice);
			this.panel1.Controls.Add(this.label8);
			resources.ApplyResources(this.panel1, "panel1");
			this.panel1.Name = "panel1";
			// 
			// lblQuantity
			// 
			resources.ApplyResources(this.lblQuantity, "lblQuantity");
			this.lblQuantity.Name = "lblQuantity";
			// 
			// label5
			// 
			resources.ApplyResources(this.label5, "label5");
			this.label5.Name = "label5";
			// 
			// textOrderFailed
			// 
			resources.ApplyResources(this.textOrderFailed, "textOrderFailed");
			this.textOrderFailed.Name = "textOrderFailed";
			this.textOrderFailed.ReadOnly = true;
			// 
			// comboApproval
			// 
			this.comboApproval.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			resources.ApplyResources(this.comboApproval, "comboApproval");
			this.comboApproval.Name = "comboApproval";
			// 
			// lblApproval
			// 
			resources.ApplyResources(this.lblApproval, "lblApproval");
			this.lblApproval.Name = "lblApproval";
			// 
			// textDocument
			// 
			resources.ApplyResources(this.textDocument, "textDocument");
			this.textDocument.Name = "textDocument";
			this.textDocument.ReadOnly = true;
			// 
			// lblQuoteNumber
			// 
			resources.ApplyResources(this.lblQuoteNumber, "lblQuoteNumber");
			this.lblQuoteNumber.Name = "lblQuoteNumber";
			// 
			// panel3
			// 
			resources.ApplyResources(this.panel3, "panel3");
			this.panel3.BackColor = System.Drawing.SystemColors.Control;
			this.panel3.Controls.Add(this.drawControl1);
			this.panel3.Controls.Add(this.splitter1);
			this.panel3.Controls.Add(this.panel1);
			this.panel3.Controls.Add(this.panel2);
			this.panel3.Name = "panel3";
			// 
			// drawControl1
			// 
			this.drawControl1.AllowRotation = true;
			this.drawControl1.BackColor = System.Drawing.SystemColors.Control;
			this.drawControl1.BlackOnWhite = false;
			this.drawControl1.CloseTolerance = 0.1F;
			this.drawControl1.CopyPrimeContainers = true;
			this.drawControl1.DisableHotSelect = false;
			resources.ApplyResources(this.drawControl1, "drawControl1");
			this.drawControl1.DragDropTempFileName = "";
			this.drawControl1.EnableDragDrop = true;
			this.drawControl1.ExportDimensionLine = true;
			this.drawControl1.ExportDXFLayerInfo = false;
			this.drawControl1.ExportPolylineAsLineArcs = false;
			this.drawControl1.FallbackBackgroundColor = System.Drawing.Color.Black;
			this.drawControl1.HideDimensions = false;
			this.drawControl1.HideTextPrimes = false;
			this.drawControl1.HotColor = System.Drawing.Color.Red;
			this.drawControl1.HotLayerSelectable = false;
			this.drawControl1.LineColorInsteadOfWhite = System.Drawing.Color.White;
			this.drawControl1.MultiSelect = false;
			this.drawControl1.Name = "drawControl1";
			this.drawControl1.NotHotOpacity = ((byte)(255));
			this.drawControl1.OffsetX = 0D;
			this.drawControl1.OffsetY = 0D;
			this.drawControl1.PCasLayer = false;
			this.drawControl1.PrimeContainers = null;
			this.drawControl1.RemoveLeadingSpace = false;
			this.drawControl1.SelectedImageID = new System.Guid("00000000-0000-0000-0000-000000000000");
			this.drawControl1.ShowCursorPosition = false;
			this.drawControl1.SkipDuplicateCustomBackgroundSettings = false;
			this.drawControl1.UseVectorDrawLib = false;
			this.drawControl1.WindowFillInnerColor = System.Drawing.Color.White;
			this.drawControl1.WindowFillOption = DorroTo.RenderControl.Primes.WindowFillOptions.NoFill;
			this.drawControl1.WindowFillOuterColor = System.Drawing.Color.Blue;
			this.drawControl1.WindowFillWithHotColor = true;
			this.drawControl1.WireOnly = false;
			this.drawControl1.ZeroStartPoint = true;
			this.drawControl1.Zoom = 1D;
			// 
			// splitter1
			// 
			resources.ApplyResources(this.splitter1, "splitter1");
			this.splitter1.Name = "splitter1";
			this.splitter1.TabStop = false;
			// 
			// butEdit
			// 
			resources.ApplyResources(this.butEdit, "butEdit");
			this.butEdit.Name = "butEdit";
			this.butEdit.Click += new System.EventHandler(this.butEdit_Click);
			// 
			// BaseSpecialOrderReadOnly
			// 
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
			resources.ApplyResources(this, "$this");
			this.Controls.Add(this.btnOK);
			this.Controls.Add(this.butCancel);
			this.Controls.Add(this.panel3);
			this.Controls.Add(this.butEdit);
			this.Name = "BaseSpecialOrderReadOnly";
			this.Load += new System.EventHandler(this.BaseSpecialOrderReadOnly_Load);
			this.panel1.ResumeLayout(false);
			this.panel1.PerformLayout();
			this.panel3.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion
	}
}
