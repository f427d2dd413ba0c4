/*
 * Shows the progress of one quote download inside a quote tab, on top of a threaded base control.
 * When built, its label says the quote is queued. InitializeByDelegateOnly changes the label to
 * say the download is running. Progress values are turned into a percentage and raised through
 * OnPercentCompleteChange. TerminateByDelegateOnly raises OnWorkCompleted. Aborting the work
 * closes the tab page set in ParentTab.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using ZALDETIA.CommonLibrary;
using WeltaRia;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia
{
    public class DowloadingQuoteInTabControl : ZALDETIAThreadControl4
    {
        private System.ComponentModel.IContainer components = null;

        #region Events
        public event ChangePercentCompleteCallback OnPercentCompleteChange;
        public delegate void ChangePercentCompleteCallback(DowloadingQuoteInTabControl source, int percentComplete);

        public event WorkCompletedDelegate OnWorkCompleted;
        public delegate void WorkCompletedDelegate(DowloadingQuoteInTabControl source);

        public event ClosingParentTabDelegate OnCloseParentTab;
        public delegate void ClosingParentTabDelegate(DowloadingQuoteInTabControl sender);
        #endregion

        #region Properties
        private ZALDETIA.ApplicationObject.clsApplicationObject AppObject { get; set; }
        public string QuoteNumber { get; set; }
        public Guid QuoteID { get; set; }        
        public QuoteTabPage ParentTab { get; set; }
        #endregion

        public DowloadingQuoteInTabControl(ZALDETIA.ApplicationObject.clsApplicationObject oAppObject):base()
        {
            InitializeComponent();

            AppObject = oAppObject;

            // The label names the quote number when one is set, and otherwise uses the generic
            // singular wording from the app configuration.
            if (string.IsNullOrEmpty(QuoteNumber))
                SetLabelValue(string.Format(CenterpointUIResources.Strings.ThisQuoteHasBeenQueuedForDownloadTheDownloadWillStartMomentarily,
                    AppObject.AppConfig.SystemNameRetailQuoteSingular));
            else
                SetLabelValue(string.Format(CenterpointUIResources.Strings.QuoteQuoteNumberHasBeenQueuedForDownloadTheDownloadWillStartMomentarily,
                    AppObject.AppConfig.SystemNameRetailQuoteSingularCaps, QuoteNumber));            

            // Links the base class's abort event to removing the tab, so an aborted download takes
            // its tab with it.
            OnAbortWork += new AbortWorkHandler(CloseParentTab);
        }

        /// <summary>
        /// Calls the base first, then switches the label from queued to now downloading, following
        /// the same rule about the quote number.
        /// </summary>
        public override void InitializeByDelegateOnly()
        {
            base.InitializeByDelegateOnly();

            if (string.IsNullOrEmpty(QuoteNumber))
                SetLabelValue(string.Format(CenterpointUIResources.Strings.ThisQuoteIsNowDownloading, AppObject.AppConfig.SystemNameRetailQuoteSingular));
            else
                SetLabelValue(string.Format(CenterpointUIResources.Strings.QuoteQuoteNumberIsNowDownloading,
                    AppObject.AppConfig.SystemNameRetailQuoteSingularCaps, QuoteNumber));
        }
        /// <summary>
        /// The base finishes its own shutdown before listeners hear the work is done.
        /// </summary>
        public override void TerminateByDelegateOnly()
        {
            base.TerminateByDelegateOnly();
            if (this.OnWorkCompleted != null)
            {
                this.OnWorkCompleted(this);
            }
        }
        public override void SetCurrentValue(int value)
        {
            base.SetCurrentValue(value);
            if (this.OnPercentCompleteChange != null)
            {
                if (progBarProgress.Maximum > 0)
                {
                    // The percentage is truncated toward zero: a value of 30 with a maximum of 120
                    // gives 25, and 119 of 120 gives 99.
                    this.OnPercentCompleteChange(this, (int)((float)value / (float)progBarProgress.Maximum * 100));
                }
                else
                {
                    // A maximum of zero or less reports 0 percent and never divides by it.
                    this.OnPercentCompleteChange(this, 0);
                }
            }
        }

         /// <summary>
         /// Does nothing when no ParentTab is set. Listeners are told before the tab is taken out
         /// of its parent container. The tab is only removed, not disposed, here.
         /// </summary>
         public void CloseParentTab()
        {
            if (ParentTab != null)
            {
                if (this.OnCloseParentTab != null)
                    this.OnCloseParentTab(this);
                
                if (ParentTab.Parent != null)
                    ParentTab.Parent.Controls.Remove(ParentTab);                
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

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DowloadingQuoteInTabControl));
            this.SuspendLayout();
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Name = "DowloadingQuoteInTabControl";
            this.UICreated = true;
            this.ResumeLayout(false);
        }
    }
}
