// WorkOrderAssembliesControl (used by WorkOrderViewAssembliesControl, which shows a line item's assemblies above their
// sequences and loads the sequences of the assembly picked here); it reads the assemblies through
// WorkOrderEditDataAccess.GetAllAssembliesForEdit.
using System.Windows.Forms;

namespace ZALDETIA.SchedulerNET
{
	/// <summary>
	/// The assemblies of a line item (name, description, quantity, special order); picking one raises AssemblySelected.
	/// </summary>
	public class WorkOrderAssembliesControl : System.Windows.Forms.UserControl
	{
		public delegate void OnAssemblySelectedHandler(string AssemblyID);

		public event OnAssemblySelectedHandler AssemblySelected;

		private WorkOrderEditDataAccess m_oDA = null;
		private WindowAssemblyDataList m_oWindowAssemblyDataList = null;
		private System.Windows.Forms.ListView listView1;

		public WorkOrderAssembliesControl()
		{
			listView1 = new ListView();
			listView1.Dock = DockStyle.Fill;
			listView1.View = System.Windows.Forms.View.Details;
			listView1.FullRowSelect = true;
			listView1.HideSelection = false;
			listView1.MultiSelect = false;
			listView1.Columns.Add("Assembly", 200, HorizontalAlignment.Left);
			listView1.Columns.Add("Description", 250, HorizontalAlignment.Left);
			listView1.Columns.Add("Quantity", 80, HorizontalAlignment.Right);
			listView1.Columns.Add("Special Order", 90, HorizontalAlignment.Left);
			listView1.SelectedIndexChanged += new System.EventHandler(listView1_SelectedIndexChanged);
			Controls.Add(listView1);
		}

		public void Initialize(WorkOrderEditDataAccess oDA, WindowAssemblyDataList oWindowAssemblyDataList)
		{
			m_oDA = oDA;
			m_oWindowAssemblyDataList = oWindowAssemblyDataList;
		}

		/// <summary>Lists the assemblies of the line item and picks the first.</summary>
		public void LoadAssemblies(string LineItemID)
		{
			listView1.BeginUpdate();
			listView1.Items.Clear();
			foreach (ZALDETIAAssembly oAssembly in m_oDA.GetAllAssembliesForEdit(LineItemID, m_oWindowAssemblyDataList))
			{
				ListViewItem item = new ListViewItem(oAssembly.Name);
				item.SubItems.Add(oAssembly.Description);
				item.SubItems.Add(oAssembly.Qty.ToString());
				item.SubItems.Add(oAssembly.SpecialOrder.ToString());
				item.Tag = oAssembly;
				listView1.Items.Add(item);
			}
			listView1.EndUpdate();
			if (listView1.Items.Count > 0)
				listView1.Items[0].Selected = true;
		}

		private void listView1_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			if (listView1.SelectedItems.Count == 1 && AssemblySelected != null)
				AssemblySelected(((ZALDETIAAssembly)listView1.SelectedItems[0].Tag).ID);
		}
	}
}
