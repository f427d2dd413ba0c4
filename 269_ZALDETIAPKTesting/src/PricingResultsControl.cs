/*
 * Shows pricing results in four tabs: a message text, the saved mods, and two PK mod lists given
 * as name-value items. The constructor loads all three PriceModsControl instances read-only with
 * empty lists. LoadData picks the message for the mode, then reloads the three lists and sets each
 * displayed price.
 */
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.PKTesting
{
	/// <summary>
	/// Summary description for PricingResultsControl.
	/// </summary>
  public class PricingResultsControl : System.Windows.Forms.UserControl
  {
    #region Windows generated code
    private System.Windows.Forms.RichTextBox textData;
    private PriceModsControl priceModsControlSaved;
    private PriceModsControl priceModsControlPK1;
    private PriceModsControl priceModsControlPK2;
    private System.Windows.Forms.TabControl tcMain;
    private System.Windows.Forms.TabPage tpErrorMessages;
    private System.Windows.Forms.TabPage tpSavedPriceMods;
    private System.Windows.Forms.TabPage tpPK1PriceMods;
    private System.Windows.Forms.TabPage tpPK2PriceMods;

    /// <summary> 
    /// Required designer variable.
    /// </summary>
    private System.ComponentModel.Container components = null;

    /// <summary>
    /// Each embedded control is loaded with ReadOnly true, so its add, edit and delete buttons are
    /// disabled from the start.
    /// </summary>
    public PricingResultsControl()
    {
      // This call is required by the Windows.Forms Designer.
      InitializeComponent();

      // Initialize the lists
      this.priceModsControlSaved.LoadData(new PKTestPriceModList(), true, false);
      this.priceModsControlPK1.LoadData(null, true, 0, false);
      this.priceModsControlPK2.LoadData(null, true, 0, false);
    }

    /// <summary> 
    /// Clean up any resources being used.
    /// </summary>
    protected override void Dispose( bool disposing )
    {
      if( disposing )
      {
        if (components != null) 
        {
          components.Dispose();
        }
      }
      base.Dispose(disposing);
    }
    #endregion

    /// <summary>
    /// Clears only the message; lists and prices keep their contents.
    /// </summary>
    public void Clear()
    {
      this.textData.Text = "";
    }

    public void LoadData(ResultData data, PKTestPriceModList alMods, ArrayList alPK1Mods, 
      ArrayList alPK2Mods, double SavedPrice, double PK1Price, double PK2Price, bool IsCustomer)
    {
      // In customer mode the previous text stays unless the customer message is non-empty; the
      // standard message always replaces it.
      if (IsCustomer)
      {
        if (data.PricingMessageCustomer != null && data.PricingMessageCustomer.Length > 0)
          this.textData.Text = data.PricingMessageCustomer;
      }
      else
        this.textData.Text = data.PricingMessage;

      // All lists are read-only, and the PK lists get line number 0, so their third column is
      // blank.
      this.priceModsControlSaved.LoadData(alMods, true, IsCustomer);
      this.priceModsControlPK1.LoadData(alPK1Mods, true, 0, IsCustomer);
      this.priceModsControlPK2.LoadData(alPK2Mods, true, 0,IsCustomer);
      // Prices are set after the lists and go straight into the price box; the sync checkbox is
      // not consulted.
      this.priceModsControlPK1.SetPrice(PK1Price);
      this.priceModsControlPK2.SetPrice(PK2Price);
  	  this.priceModsControlSaved.SetPrice(SavedPrice);
    }

    #region Component Designer generated code
    private void InitializeComponent()
    {
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PricingResultsControl));
      this.textData = new System.Windows.Forms.RichTextBox();
      this.tcMain = new System.Windows.Forms.TabControl();
      this.tpErrorMessages = new System.Windows.Forms.TabPage();
      this.tpSavedPriceMods = new System.Windows.Forms.TabPage();
      this.priceModsControlSaved = new PriceModsControl();
      this.tpPK1PriceMods = new System.Windows.Forms.TabPage();
      this.priceModsControlPK1 = new PriceModsControl();
      this.tpPK2PriceMods = new System.Windows.Forms.TabPage();
      this.priceModsControlPK2 = new PriceModsControl();
      this.tcMain.SuspendLayout();
      this.tpErrorMessages.SuspendLayout();
      this.tpSavedPriceMods.SuspendLayout();
      this.tpPK1PriceMods.SuspendLayout();
      this.tpPK2PriceMods.SuspendLayout();
      this.SuspendLayout();
      // 
      // textData
      // 
      resources.ApplyResources(this.textData, "textData");
      this.textData.Name = "textData";
      this.textData.ReadOnly = true;
      // 
      // tcMain
      // 
      this.tcMain.Controls.Add(this.tpErrorMessages);
      this.tcMain.Controls.Add(this.tpSavedPriceMods);
      this.tcMain.Controls.Add(this.tpPK1PriceMods);
      this.tcMain.Controls.Add(this.tpPK2PriceMods);
      resources.ApplyResources(this.tcMain, "tcMain");
      this.tcMain.Name = "tcMain";
      this.tcMain.SelectedIndex = 0;
      // 
      // tpErrorMessages
      // 
      this.tpErrorMessages.Controls.Add(this.textData);
      resources.ApplyResources(this.tpErrorMessages, "tpErrorMessages");
      this.tpErrorMessages.Name = "tpErrorMessages";
      this.tpErrorMessages.UseVisualStyleBackColor = true;
      // 
      // tpSavedPriceMods
      // 
      this.tpSavedPriceMods.Controls.Add(this.priceModsControlSaved);
      resources.ApplyResources(this.tpSavedPriceMods, "tpSavedPriceMods");
      this.tpSavedPriceMods.Name = "tpSavedPriceMods";
      this.tpSavedPriceMods.UseVisualStyleBackColor = true;
      // 
      // priceModsControlSaved
      // 
      resources.ApplyResources(this.priceModsControlSaved, "priceModsControlSaved");
      this.priceModsControlSaved.Name = "priceModsControlSaved";
      // 
      // tpPK1PriceMods
      // 
      this.tpPK1PriceMods.Controls.Add(this.priceModsControlPK1);
      resources.ApplyResources(this.tpPK1PriceMods, "tpPK1PriceMods");
      this.tpPK1PriceMods.Name = "tpPK1PriceMods";
      this.tpPK1PriceMods.UseVisualStyleBackColor = true;
      // 
      // priceModsControlPK1
      // 
      resources.ApplyResources(this.priceModsControlPK1, "priceModsControlPK1");
      this.priceModsControlPK1.Name = "priceModsControlPK1";
      // 
      // tpPK2PriceMods
      // 
      this.tpPK2PriceMods.Controls.Add(this.priceModsControlPK2);
      resources.ApplyResources(this.tpPK2PriceMods, "tpPK2PriceMods");
      this.tpPK2PriceMods.Name = "tpPK2PriceMods";
      this.tpPK2PriceMods.UseVisualStyleBackColor = true;
      // 
      // priceModsControlPK2
      // 
      resources.ApplyResources(this.priceModsControlPK2, "priceModsControlPK2");
      this.priceModsControlPK2.Name = "priceModsControlPK2";
      // 
      // PricingResultsControl
      // 
      resources.ApplyResources(this, "$this");
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.Controls.Add(this.tcMain);
      this.Name = "PricingResultsControl";
      this.tcMain.ResumeLayout(false);
      this.tpErrorMessages.ResumeLayout(false);
      this.tpSavedPriceMods.ResumeLayout(false);
      this.tpPK1PriceMods.ResumeLayout(false);
      this.tpPK2PriceMods.ResumeLayout(false);
      this.ResumeLayout(false);

    }
    #endregion
  }
}
