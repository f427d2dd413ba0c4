/*
 * Hosts a RelatedQuotes control inside a single tab page and relays that control's static
 * smart-quoting events outward. The constructor hooks RelatedQuotes.QuoteSetDirty and IsQuoteOpen
 * to this class's handlers, which raise this class's own static events in turn, and Dispose
 * unhooks them. AppObject must be set before DisplayQuote, which reads its config to build the tab
 * caption.
 */
using System;
using System.ComponentModel;
using System.Drawing;


using System.Windows.Forms;


namespace WeltaRia
{
	/// <summary>
	/// Summary description for MasterControlQuoteHistory.
	/// </summary>
	public class MasterControlQuoteHistory : System.Windows.Forms.UserControl
	{
		private ZALDETIA.ApplicationObject.clsApplicationObject m_oAppObject;
		private RelatedQuotes relatedQuotes1;
		private System.Windows.Forms.TabControl tcRelated;
		private System.Windows.Forms.TabPage tpRelated;
		/// <summary> 
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		public MasterControlQuoteHistory()
		{
			InitializeComponent();

			// Add event to handle setquotedirty for smartquoting events.
			RelatedQuotes.QuoteSetDirty += new WeltaRia.RelatedQuotes.OnQuoteSetDirtyHandler(OnSetQuoteDirty);
			// Because these events are static, RelatedQuotes keeps a reference to each instance
			// until Dispose removes the handlers.
			RelatedQuotes.IsQuoteOpen += new WeltaRia.RelatedQuotes.OnIsQuoteOpenHandler(OnIsQuoteOpen);
		}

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
				// Add event to handle setquotedirty for smartquoting events.
				RelatedQuotes.QuoteSetDirty -= new WeltaRia.RelatedQuotes.OnQuoteSetDirtyHandler(OnSetQuoteDirty);
				RelatedQuotes.IsQuoteOpen -= new WeltaRia.RelatedQuotes.OnIsQuoteOpenHandler(OnIsQuoteOpen);

			}
			base.Dispose( disposing );
		}

		#region Public Access Methods, Properties, etc

		public ZALDETIA.ApplicationObject.clsApplicationObject AppObject
		{
			set
			{
				this.relatedQuotes1.AppObject = value;
				m_oAppObject = value;
			}
		}


		public void DisplayQuote(ZALDETIA.CommonLibrary.Quotation.clsQuotation oQuote)
		{
			this.relatedQuotes1.DisplayQuote(oQuote);
			// If the resource caption holds a {0} placeholder, the first call fills it in and
			// later calls leave the text unchanged.
			tcRelated.TabPages[0].Text = String.Format(tcRelated.TabPages[0].Text, this.m_oAppObject.AppConfig.SystemNameRetailQuotePluralCaps);

		}

		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MasterControlQuoteHistory));
			this.tcRelated = new System.Windows.Forms.TabControl();
			this.tpRelated = new System.Windows.Forms.TabPage();
			this.relatedQuotes1 = new WeltaRia.RelatedQuotes();
			this.tcRelated.SuspendLayout();
			this.tpRelated.SuspendLayout();
			this.SuspendLayout();
			//
			// tcRelated
			//
			this.tcRelated.Controls.Add(this.tpRelated);
			resources.ApplyResources(this.tcRelated, "tcRelated");
			this.tcRelated.Name = "tcRelated";
			this.tcRelated.SelectedIndex = 0;
			//
			// tpRelated
			//
			this.tpRelated.Controls.Add(this.relatedQuotes1);
			resources.ApplyResources(this.tpRelated, "tpRelated");
			this.tpRelated.Name = "tpRelated";
			this.tpRelated.UseVisualStyleBackColor = true;
			//
			// relatedQuotes1
			//
			resources.ApplyResources(this.relatedQuotes1, "relatedQuotes1");
			this.relatedQuotes1.Name = "relatedQuotes1";
			//
			// MasterControlQuoteHistory
			//
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.tcRelated);
			this.Name = "MasterControlQuoteHistory";
			this.tcRelated.ResumeLayout(false);
			this.tpRelated.ResumeLayout(false);
			this.ResumeLayout(false);
		}
		#endregion

		#region Private Functions

		public delegate void OnQuoteSetDirtyHandler(bool fHeavy, ZALDETIA.CommonLibrary.Quotation.clsQuotation oQuote);
		public static event OnQuoteSetDirtyHandler QuoteSetDirty;

		public void OnSetQuoteDirty(bool fHeavy, ZALDETIA.CommonLibrary.Quotation.clsQuotation oQuote)
		{
			QuoteSetDirty?.Invoke(fHeavy, oQuote);
		}

		public delegate bool OnIsQuoteOpenHandler(Guid gQuoteID);
		public static event OnIsQuoteOpenHandler IsQuoteOpen;

		public bool OnIsQuoteOpen(Guid gQuoteID)
		{
			// With no subscribers, the null result compares as false. With several, only the last
			// handler's return value counts.
			return IsQuoteOpen?.Invoke(gQuoteID) == true;
		}
		#endregion

	}
}
