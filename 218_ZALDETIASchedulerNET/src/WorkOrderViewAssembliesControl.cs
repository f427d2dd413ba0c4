/*
 * A Windows Forms control that shows a work order line item's assemblies in a list filling the top
 * and the chosen assembly's sequence in a panel docked at the bottom. Initialize must run after
 * construction. It stores the connection strings and IDs, builds one WorkOrderEditDataAccess that
 * both child controls share, and loads the line item's assemblies. After that, each selection in
 * the list is passed on to the sequence panel.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;

namespace ZALDETIA.SchedulerNET
{
	/// <summary>
	/// Summary description for WorkOrderViewAssembliesControl.
	/// </summary>
	public class WorkOrderViewAssembliesControl : System.Windows.Forms.UserControl
	{
		private string sSchedulerConnection;
		private string sCenterpointConnection;
		private WindowAssemblyDataList m_oWindowAssemblyDataList;
		private ZALDETIA.ApplicationObject.clsApplicationObject m_clsAppObject;
		private WorkOrderEditDataAccess oDA;
		private bool bLoading;
		private string gLineItemID;
		private string gWorkOrderID;
		private WorkOrderAssemblySeqControl workOrderAssemblySeqControl1;
		private WorkOrderAssembliesControl workOrderAssembliesControl1;
		private System.ComponentModel.Container components = null;

		public WorkOrderViewAssembliesControl()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();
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
			}
			base.Dispose( disposing );
		}

        public void Initialize(clsApplicationObject clsAppObject, BaseDataAccess DataAccess, SchedulerConfiguration config, string LineItemID, string WorkOrderID, WindowAssemblyDataList oWindowAssemblyDataList)
        {
            m_oWindowAssemblyDataList = oWindowAssemblyDataList;
            m_clsAppObject = clsAppObject;
            bLoading = true;
            // The handler is attached before the assemblies load, so every later selection reaches
            // the sequence panel.
            workOrderAssembliesControl1.AssemblySelected += new WorkOrderAssembliesControl.OnAssemblySelectedHandler(AssemblySelected);
            sSchedulerConnection = DataAccess.CalnovioConnectionString;
            sCenterpointConnection = DataAccess.CenterpointConnectionString;
            gLineItemID = LineItemID;
            gWorkOrderID = WorkOrderID;
            oDA = new WorkOrderEditDataAccess(DataAccess, config, m_clsAppObject);
            workOrderAssembliesControl1.Initialize(oDA, m_oWindowAssemblyDataList);
            // LineItemID must be a Guid string; otherwise the Guid constructor throws and
            // initialization stops before the assemblies load.
            workOrderAssemblySeqControl1.Initialize(m_clsAppObject, oDA, new Guid(LineItemID), DataAccess, config, WorkOrderID.ToString());
            workOrderAssembliesControl1.LoadAssemblies(LineItemID);
            bLoading = false;
        }

		#region Component Designer generated code
		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.workOrderAssemblySeqControl1 = new ZALDETIA.SchedulerNET.WorkOrderAssemblySeqControl();
			this.workOrderAssembliesControl1 = new ZALDETIA.SchedulerNET.WorkOrderAssembliesControl();
			this.SuspendLayout();
			// 
			// workOrderAssemblySeqControl1
			// 
			this.workOrderAssemblySeqControl1.Dock = System.Windows.Forms.DockStyle.Bottom;
			this.workOrderAssemblySeqControl1.Location = new System.Drawing.Point(0, 120);
			this.workOrderAssemblySeqControl1.Name = "workOrderAssemblySeqControl1";
			this.workOrderAssemblySeqControl1.Size = new System.Drawing.Size(704, 216);
			this.workOrderAssemblySeqControl1.TabIndex = 1;
			// 
			// workOrderAssembliesControl1
			// 
			this.workOrderAssembliesControl1.Dock = System.Windows.Forms.DockStyle.Fill;
			this.workOrderAssembliesControl1.Name = "workOrderAssembliesControl1";
			this.workOrderAssembliesControl1.Size = new System.Drawing.Size(704, 120);
			this.workOrderAssembliesControl1.TabIndex = 2;
			// 
			// WorkOrderViewAssembliesControl
			// 
			this.Controls.AddRange(new System.Windows.Forms.Control[] {
																		  this.workOrderAssembliesControl1,
																		  this.workOrderAssemblySeqControl1});
			this.Name = "WorkOrderViewAssembliesControl";
			this.Size = new System.Drawing.Size(704, 336);
			this.ResumeLayout(false);

		}
		#endregion

		/// <summary>
		/// Receives the selected assembly's ID from the list and reloads the sequence panel with
		/// it.
		/// </summary>
		private void AssemblySelected(string AssemblyID)
		{
			workOrderAssemblySeqControl1.LoadAssemblySeq(AssemblyID);
		}


	}

		public enum HistorySources
		{
			Unknown,
			WorkOrder,
			Assembly,
			Part
		}

}
