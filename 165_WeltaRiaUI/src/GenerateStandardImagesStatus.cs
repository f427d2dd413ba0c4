using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Imaging;
using System.Threading;
using System.Windows.Forms;

namespace WeltaRia.UI
{
	/// <summary>
	/// Status dialog for GenerateStandardImages.
	/// </summary>
	public class GenerateStandardImagesStatus : System.Windows.Forms.Form
	{
		/// <summary>
		/// Cleared as closing starts so that Terminate does not call Close a second time.
		/// </summary>
		private bool requiresClose = true;
		private Thread targetThread;
		private bool aborting;
		private bool bFinishedLoading;

		public event System.EventHandler UserCanceled;
		private System.Windows.Forms.ImageList imageList1;

		private System.ComponentModel.IContainer components;

		private const int	lineHeight = 15;
		private const int	minHeight = 16;
		private const int	imageColumnWidth = 4;
		private System.Windows.Forms.Button butCancel;
		private System.Windows.Forms.ListView listView1;
		private System.Windows.Forms.ColumnHeader columnHeader2;
		private System.Windows.Forms.Button butOK;
		private int iCurrentRow;

		/// <summary>
		/// Create a new status dialog
		/// </summary>
		public GenerateStandardImagesStatus()
		{
			// This call is required by the Windows Form Designer.
			InitializeComponent();
			
			//set up the event handlers
			this.listView1.DoubleClick += new System.EventHandler(this.listView1_DoubleClick);
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// Disposing aborts the worker if it is still registered.
			lock(this)
			{
				if( disposing )
				{
					if (targetThread != null)
					{
						targetThread.Abort();
						targetThread = null;
					}
					if (components != null) 
					{
						components.Dispose();
					}
				}
			}
			base.Dispose( disposing );
		}
		/// <summary>
		/// Any way of closing the dialog aborts the worker thread unless an abort is already under
		/// way.
		/// </summary>
		protected override void OnClosing(CancelEventArgs e) 
		{
			requiresClose = false;
			lock(this) 
			{
				if (!aborting) 
				{
					AbortWork();
				}
			}
			base.OnClosing(e);
		}
		#region Initialization

		/// <summary>
		/// Initialize the status dialog and capture the working thread
		/// </summary>
		/// <remarks>
		/// This method MUST be called from the working thread so that 
		/// it can be aborted if the user cancels.
		/// </remarks>
		public void Initialize(StandardList alList)
		{
			//show the list of standards to be processed, on the dialog's own thread
			this.Invoke(new MethodInvoker(delegate { this.LoadListview(alList); }));
			lock(this)
			{
				// capture the "current" thread so it can be interrupted
				// if the user cancels or a AbortWork is called.
				SetTargetThread(Thread.CurrentThread);
				
			}
		}
		#endregion 
		
		#region Interface Methods

		public System.Windows.Forms.Button OkButton
		{
			get
			{
				return this.butOK;
			}
			set
			{
				this.butOK = value;
			}
		}

		public System.Windows.Forms.Button cancelButton
		{
			get
			{
				return this.butCancel;
			}
			set
			{
				this.butCancel = value;
			}
		}

		public bool FinishedLoading
		{
			get
			{
				return this.bFinishedLoading;
			}
		}

		/// <summary>
		/// Close the status dialog.
		/// </summary>
		/// <remarks>Safe to call from any thread</remarks>
		public void Terminate() 
		{
			lock(this) 
			{
				if (requiresClose) 
				{
					Close();
				}
			}
		}

		/// <summary>
		/// Update a row in the listview
		/// </summary>
		/// <param name="irow"></param>
		/// <param name="sText"></param>
		/// <param name="itype">0=waiting, 1=ok, 2=error</param>
		public void UpdateRow(int irow, string sText, int itype)
		{
			try
			{
				this.listView1.BeginUpdate();

				//set image based upon the type the caller passed in
				ListViewItem lvi = this.listView1.Items[irow];
				lvi.SubItems[0].Text = sText;
				// Type 1 maps to image 2 and type 2 to image 1; any unknown type shows the same
				// image as an error.
				switch(itype)
				{
					case 0:
						lvi.ImageIndex = 0;
						break;
					case 1:
						lvi.ImageIndex = 2;
						break;
					case 2:
						lvi.ImageIndex = 1;
						break;
					default:
						lvi.ImageIndex = 1;
						break;
				}
				// Remembered so that Cancel can write its message on the row being processed.
				iCurrentRow = irow;
				this.listView1.EndUpdate();
			}
			catch
			{
			}
		}


		#endregion

		#region Private Methods
        
		private void LoadListview(StandardList alList)
		{
			//list the standards in the listview
			this.listView1.BeginUpdate();
			this.listView1.Items.Clear();
			foreach(Standard oStandard in alList)
			{
				ListViewItem lvi = new ListViewItem();
				lvi.Text = oStandard.Name+ " : waiting...";
				lvi.ImageIndex=0;
				this.listView1.Items.Add(lvi);
			}
			
			this.listView1.EndUpdate();
		}

		private void listView1_DoubleClick(object sender, EventArgs e)
		{
		}

		private void SetTargetThread(Thread target) 
		{
			lock(this) 
			{
				targetThread = target;
			}
		}
		
		private void AbortWork() 
		{
			// The lock keeps targetThread from changing while it is checked and aborted.
			lock(this) 
			{
				//lock so that the target thread can't be changed
				// while this method is being processed.
				aborting = true;
				
				//If the working thread hasn't finished on its own
				if (targetThread != null) 
				{
					// A thread that has already finished is left alone.
					if (targetThread.IsAlive) 
					{
						targetThread.Abort();
						targetThread = null;
					}
				}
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
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(GenerateStandardImagesStatus));
			this.imageList1 = new System.Windows.Forms.ImageList(this.components);
			this.butCancel = new System.Windows.Forms.Button();
			this.listView1 = new System.Windows.Forms.ListView();
			this.columnHeader2 = new System.Windows.Forms.ColumnHeader();
			this.butOK = new System.Windows.Forms.Button();
			this.SuspendLayout();
			// 
			// imageList1
			// 
			this.imageList1.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList1.ImageStream")));
			this.imageList1.TransparentColor = System.Drawing.Color.Transparent;
			this.imageList1.Images.SetKeyName(0, "");
			this.imageList1.Images.SetKeyName(1, "");
			this.imageList1.Images.SetKeyName(2, "");
			// 
			// butCancel
			// 
			resources.ApplyResources(this.butCancel, "butCancel");
			this.butCancel.Name = "butCancel";
			this.butCancel.Click += new System.EventHandler(this.butCancel_Click);
			// 
			// listView1
			// 
			this.listView1.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
																						this.columnHeader2});
			this.listView1.FullRowSelect = true;
			this.listView1.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable;
			this.listView1.LargeImageList = this.imageList1;
			resources.ApplyResources(this.listView1, "listView1");
			this.listView1.MultiSelect = false;
			this.listView1.Name = "listView1";
			this.listView1.SmallImageList = this.imageList1;
			this.listView1.UseCompatibleStateImageBehavior = false;
			this.listView1.View = System.Windows.Forms.View.Details;
			// 
			// columnHeader2
			// 
			resources.ApplyResources(this.columnHeader2, "columnHeader2");
			// 
			// butOK
			// 
			resources.ApplyResources(this.butOK, "butOK");
			this.butOK.Name = "butOK";
			this.butOK.Click += new System.EventHandler(this.butOK_Click);
			// 
			// GenerateStandardImagesStatus
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ControlBox = false;
			this.Controls.Add(this.butOK);
			this.Controls.Add(this.listView1);
			this.Controls.Add(this.butCancel);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "GenerateStandardImagesStatus";
			this.Load += new System.EventHandler(this.GlobalChangeStatus_Load);
			this.ResumeLayout(false);
		}
		#endregion

		private void butCancel_Click(object sender, System.EventArgs e)
		{
			// Without a subscriber, Cancel does nothing and stays enabled.
			if ( this.UserCanceled != null) 
			{
				this.UserCanceled(this, System.EventArgs.Empty);
				this.butCancel.Enabled = false;
				this.UpdateRow(this.iCurrentRow, "Canceling, please wait...", 0);
			}
		}

		private void GlobalChangeStatus_Load(object sender, System.EventArgs e)
		{
			this.bFinishedLoading = true;
		}

		private void butOK_Click(object sender, System.EventArgs e)
		{
			// Terminate closes the form, then Close runs again; the second call is ignored by
			// Close once the form is closed.
			this.SetTargetThread(null);
			this.Terminate();
			this.Close();
		}
	}
}
