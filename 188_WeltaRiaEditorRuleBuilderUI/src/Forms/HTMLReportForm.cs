/*
 * Hosts an error report control that fills the form, passing source rules and report options
 * straight through to it. The Load handler refreshes the report once, so set both properties
 * before showing the form.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using WeltaRiaEditor.PKScriptGenerator;
using TenTec.Windows.iGridLib;
using System.Data.SqlTypes;

namespace WeltaRiaEditor.RuleBuilder.UI.Forms {
	public class HTMLReportForm : Form {
		private System.ComponentModel.IContainer components = null;
		private ErrorReportControl ctlErrorReport;

		public HTMLReportForm() {
			InitializeComponent();
		}

		public IEnumerable<SimpleRule> SourceRules {
			get { return ctlErrorReport.SourceRules; }
			set { ctlErrorReport.SourceRules = value; }
		}

		public HTMLErrorReportOptions ReportOptions {
			get { return ctlErrorReport.ReportOptions; }
			set { ctlErrorReport.ReportOptions = value; }
		}

		/// <summary>
		/// Call this after changing SourceRules or ReportOptions on a form that is already shown.
		/// </summary>
		public void RefreshReport() { ctlErrorReport.RefreshReport(); }

		private void HTMLReportForm_Load(object sender, EventArgs e) { RefreshReport(); }

		protected override void Dispose(bool disposing) {
			if (disposing && (components != null)) {
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// Starts with no source rules, hidden edit and delete links, and an unspecified detail
		/// level.
		/// </summary>
		private void InitializeComponent() {
			HTMLErrorReportOptions reportOptions = new HTMLErrorReportOptions();
			this.ctlErrorReport = new ErrorReportControl();
			this.SuspendLayout();
			// 
			// ctlErrorReport
			// 
			this.ctlErrorReport.Dock = System.Windows.Forms.DockStyle.Fill;
			this.ctlErrorReport.Location = new System.Drawing.Point(0, 0);
			this.ctlErrorReport.Name = "ctlErrorReport";
			reportOptions.DetailLevel = HTMLErrorReportDetailLevels.NotSpecified;
			reportOptions.ShowDeleteLink = false;
			reportOptions.ShowEditLink = false;
			this.ctlErrorReport.ReportOptions = reportOptions;
			this.ctlErrorReport.Size = new System.Drawing.Size(458, 435);
			this.ctlErrorReport.SourceRules = null;
			this.ctlErrorReport.TabIndex = 0;
			// 
			// HTMLReportForm
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(458, 435);
			this.Controls.Add(this.ctlErrorReport);
			this.Name = "HTMLReportForm";
			this.Text = "Report";
			this.Load += new System.EventHandler(this.HTMLReportForm_Load);
			this.ResumeLayout(false);
		}
	}
}
