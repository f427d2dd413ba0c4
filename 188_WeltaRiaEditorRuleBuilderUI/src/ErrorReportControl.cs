using System;
using System.Text;
using System.Net;
using System.Windows.Forms;
using System.Collections.Generic;
using WeltaRiaEditor.PKScriptGenerator;
using WeltaRiaEditor.TemplatesLogicCore;

namespace WeltaRiaEditor.RuleBuilder.UI
{
    public partial class ErrorReportControl : UserControl
    {
        /// <summary>
        /// Prepares a new instance of the control
        /// </summary>
        public ErrorReportControl()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Gets and sets the list of SimpleRule objects that is to be
        /// reviewed
        /// </summary>
        public IEnumerable<PKScriptGenerator.SimpleRule> SourceRules
        {
            get { return this.oSourceRules; }
            set
            {
                // Compares references only. A collection changed in place raises no change
                // notification and needs RefreshReport.
                if (! object.ReferenceEquals(this.oSourceRules, value))
                {
                    this.oSourceRules = value;

                    this.OnSourceRulesChanged();
                }
            }
        }

        /// <summary>
        /// Gets or sets the HTML error report options 
        /// </summary>
        public HTMLErrorReportOptions ReportOptions
        {
            get { return this.oReportOptions; }
            set
            {
                // Compares references only. Changing the existing options object in place does not
                // call OnReportOptionsChanged.
                if (! object.ReferenceEquals(this.oReportOptions, value))
                {
                    this.oReportOptions = value;
                    this.OnReportOptionsChanged();
                }
            }
        }

        /// <summary>
        /// Call this to programatically reload the error report
        /// <para></para>
        /// Call this if for some reason you have made changes to
        /// any of the rules in the error report that are not instantly
        /// reflected in the report
        /// </summary>
        /// <returns>True = ok, False = there was a problem generating the report</returns>
        public bool RefreshReport()
        {
                // Rebuilds the whole page and replaces DocumentText. SourceRules must be set
                // first, because a null collection throws in the loop below.
                StringBuilder sb = new StringBuilder();
                sb.Append("<html><head><style>");
                sb.Append("BODY { font-family: gill, helvetica, sans-serif; font-size:9pt}");
                sb.Append("TABLE { border=\"0\" }");
                sb.Append("A:link {color:blue}");
                sb.Append("A:Visited {color:blue}");
                sb.Append("td{color:black; font-size:9pt;}");
                sb.Append("td.ID{font-style:italic;}");
                sb.Append("td.Header{font-weight: bold}");
                sb.Append("td.Description{}");
                sb.Append("td.Errors{}");
                sb.Append("td.Title{font-weight: bold; color:white}");
                sb.Append("td.Action{}");
                sb.Append("</style></head><body>");
                sb.Append("<table border=\"1\" width=\"100%\">");

                foreach (var oRule in this.SourceRules)
                {
                    sb.Append("<tr>");
                    sb.Append("<td>");
                    sb.Append("<H2>" + "Rule #" + oRule.ID.ToString() + "</H2>");
                    sb.Append("</td>");
                    sb.Append("<td>");
                    sb.Append("<table border=\"1\">");

                    sb.Append("<tr>");
                    sb.Append("<td align=\"left\" valign=\"top\">");
                    sb.Append("<H4>" + "Description" + "</H4>");
                    sb.Append("</td>");
                    sb.Append("<td valign=\"top\">");
                    sb.Append("<text>" + WebUtility.HtmlEncode(oRule.Description) + "</text>");
                    sb.Append("</td>");
                    sb.Append("</tr>");

                    string[] arrErrors;

                    // put any errors in the first cell
                    if (!CoreRoutines.IsRuleValid(oRule, out arrErrors))
                    {
                        sb.Append("<tr>");
                        sb.Append("<td align=\"left\" valign=\"top\">");
                        sb.Append("<H4>" + "Errors" + "</H4>");
                        sb.Append("</td>");
                        sb.Append("<td valign=\"top\">");
                        sb.Append("<text>" + string.Join("\r\n", arrErrors) + "</text>");
                        sb.Append("</td>");
                        sb.Append("</tr>");
                    }

                    sb.Append("</table>");
                    sb.Append("</td>");
                    sb.Append("</tr>");
                }

                sb.Append("</table>");
                sb.Append("</body></html>");
                this.ctlWebBrowser.DocumentText = sb.ToString();

            return true;
        }

        /// <summary>
        /// Triggers when the SourceRules property changes
        /// </summary>
        protected virtual void OnSourceRulesChanged()
        {
        }

        /// <summary>
        /// Triggers when the ReportOptions property changes
        /// </summary>
        protected virtual void OnReportOptionsChanged()
        {
        }
    }
}
