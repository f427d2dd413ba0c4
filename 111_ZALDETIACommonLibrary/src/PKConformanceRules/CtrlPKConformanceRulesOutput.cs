// CtrlPKConformanceRulesOutput, used by 269's ResultsControl: lists the conformance rules a test ran, one row each with
// its run status, failed record count and output message.
using System.Windows.Forms;

namespace ZALDETIA.CommonLibrary.PKConformanceRules
{
    public class CtrlPKConformanceRulesOutput : UserControl
    {
        private readonly ListView lvRules;

        public CtrlPKConformanceRulesOutput()
        {
            lvRules = new ListView { Dock = DockStyle.Fill, View = View.Details, FullRowSelect = true };
            lvRules.Columns.Add("Rule", 200);
            lvRules.Columns.Add("Status", 80);
            lvRules.Columns.Add("Failed", 60);
            lvRules.Columns.Add("Message", 400);
            Controls.Add(lvRules);
        }

        public void Initialize(PKConformanceRuleList rules)
        {
            lvRules.Items.Clear();
            if (rules == null)
                return;
            foreach (PKConformanceRule rule in rules)
            {
                ListViewItem item = new ListViewItem(rule.Name ?? string.Empty) { Tag = rule };
                item.SubItems.Add(rule.RunStatus.ToString());
                item.SubItems.Add(rule.FailedRecordCount.ToString());
                item.SubItems.Add(rule.RunOutputMessage ?? string.Empty);
                lvRules.Items.Add(item);
            }
        }
    }
}
