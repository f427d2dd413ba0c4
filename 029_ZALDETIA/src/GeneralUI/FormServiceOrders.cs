/*
 * A dialog for picking a client whose lockup has not expired and then one lot of that client's
 * service orders; the choices are read back through the ClientsLockup and ServiceOrder properties.
 * The constructors load the clients with FillClients. Selecting a client raises
 * cmbClients_SelectedIndexChanged, which calls FillLots; FillLots groups the client's orders by
 * lot and keeps the lowest-ordered order of each group, ordered by SortableServiceOrder. Each
 * combo box is filled in step with a parallel list, so a combo index is also an index into
 * m_lstClientsLockup or m_lstServiceOrders. Create closes with OK and Cancel closes with Cancel.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.GeneralUI.GeneralUIResources;

namespace ZALDETIA.GeneralUI
{
	public class FormServiceOrders : Form
	{
		/// <summary>
		/// Wraps a ServiceOrder with its QuoteNumber parsed once, so it can be ordered. There are
		/// three forms: "INT" plus a number (any case), "front-after", or a plain number. Any part
		/// that fails to parse stays 0. A null QuoteNumber leaves both flags false and the front
		/// number 0, so it sorts as the plain number 0.
		/// </summary>
		private class SortableServiceOrder : IComparable<SortableServiceOrder>, IComparer<SortableServiceOrder>, IComparable
		{
			private Boolean m_ContainsDash;
			private Int32 m_iAfterNumber;
			private Int32 m_iFrontNumber;
			private Boolean m_IsInternalReq;

			public SortableServiceOrder(ServiceOrder serviceOrder)
			{
				ServiceOrder = serviceOrder;

				this.m_IsInternalReq = false;
				this.m_ContainsDash = false;

				if (serviceOrder.QuoteNumber != null)
				{
					if (serviceOrder.QuoteNumber.StartsWith("int", StringComparison.InvariantCultureIgnoreCase))
					{
						this.m_IsInternalReq = true;

						Int32 iFrontNum = 0;
						// Skips the three-letter prefix, so "INT42" gives 42 and "INTabc" leaves
						// the number at 0.
						if (Int32.TryParse(serviceOrder.QuoteNumber.Substring(3), out iFrontNum))
						{
							this.m_iFrontNumber = iFrontNum;
						}
					}
					else if (serviceOrder.QuoteNumber.Contains("-"))
					{
						this.m_ContainsDash = true;

						// Splits at the first dash only, so "12-3-4" gives front 12 and the text
						// "3-4", which fails to parse and leaves the after number at 0.
						String sFrontNumber = serviceOrder.QuoteNumber.Substring(0, serviceOrder.QuoteNumber.IndexOf("-"));
						String sAfterNumber = serviceOrder.QuoteNumber.Substring((serviceOrder.QuoteNumber.IndexOf("-") + 1));

						Int32 tmpValue = 0;
						if (Int32.TryParse(sFrontNumber, out tmpValue))
						{
							this.m_iFrontNumber = tmpValue;
						}

						if (Int32.TryParse(sAfterNumber, out tmpValue))
						{
							this.m_iAfterNumber = tmpValue;
						}
					}
					else
					{
						Int32 tmpValue = 0;
						if (Int32.TryParse(serviceOrder.QuoteNumber, out tmpValue))
						{
							this.m_iFrontNumber = tmpValue;
						}
					}
				}
			}

			public ServiceOrder ServiceOrder { get; private set; }

			#region IComparer<SortableServiceOrder> Members

			/// <summary>
			/// Null sorts before any non-null value. The first test compares front numbers when
			/// both are internal, when neither is internal nor dashed, or when either is dashed and
			/// the fronts differ. That third case beats the internal-first rule: "INT5" against
			/// "3-1" compares 5 with 3 and puts "3-1" first. Otherwise internal comes before
			/// non-internal, so "INT5" sorts before "7". Two dashed numbers with equal fronts
			/// compare by the after number ("12-3" before "12-10"). With equal fronts, a plain
			/// number sorts before a dashed one ("12" before "12-1").
			/// </summary>
			public Int32 Compare(SortableServiceOrder x, SortableServiceOrder y)
			{
				if ((x != null) && (y != null))
				{
					if (((x.m_IsInternalReq) && (y.m_IsInternalReq))
							|| ((!x.m_IsInternalReq) && (!y.m_IsInternalReq) && (!x.m_ContainsDash) && (!y.m_ContainsDash))
							|| ((x.m_ContainsDash || y.m_ContainsDash) && (x.m_iFrontNumber != y.m_iFrontNumber)))
					{
						return x.m_iFrontNumber.CompareTo(y.m_iFrontNumber);
					}
					else if ((x.m_IsInternalReq) && (!y.m_IsInternalReq))
					{
						return -1;
					}
					else if ((!x.m_IsInternalReq) && (y.m_IsInternalReq))
					{
						return 1;
					}
					else if ((x.m_ContainsDash) && (y.m_ContainsDash))
					{
						return x.m_iAfterNumber.CompareTo(y.m_iAfterNumber);
					}
					else if ((x.m_ContainsDash) && (!y.m_ContainsDash))
					{
						return 1;
					}
					else if ((!x.m_ContainsDash) && (y.m_ContainsDash))
					{
						return -1;
					}

					return 0;
				}
				else if (x != null)
				{
					return 1;
				}
				else if (y != null)
				{
					return -1;
				}

				return 0;
			}

			#endregion IComparer<SortableServiceOrder> Members

			#region IComparable<SortableServiceOrder> Members

			public Int32 CompareTo(SortableServiceOrder other)
			{
				return Compare(this, other);
			}

			#endregion IComparable<SortableServiceOrder> Members

			#region IComparable Members

			/// <summary>
			/// The non-generic form used by general-purpose sorting; it throws for null or any
			/// other type.
			/// </summary>
			public Int32 CompareTo(Object obj)
			{
				if (obj is SortableServiceOrder)
				{
					return CompareTo((SortableServiceOrder)obj);
				}

				throw new ArgumentException("obj must be of type SortableServiceOrder.");
			}

			#endregion IComparable Members
		}

		/// <summary>
		/// The item shown in the lot combo box, displayed as "lot - address".
		/// </summary>
		private class LotView
		{
			public LotView() { }

			public LotView(ServiceOrder serviceOrder)
			{
				Lot = serviceOrder.Lot;
				Address = serviceOrder.Address1;
			}

			public String Address { get; set; }
			public String Lot { get; set; }

			public override String ToString()
			{
				return String.Format("{0} - {1}", Lot, Address);
			}
		}

		private class ClientView
		{
			public ClientView() { }

			public String ClientName { get; set; }
			public String IntegrationID { get; set; }
			public Boolean PrependIntegrationID { get; set; }

			/// <summary>
			/// With PrependIntegrationID set this shows "IntegrationID - ClientName"; otherwise it
			/// shows only the name.
			/// </summary>
			public override String ToString()
			{
				if (PrependIntegrationID)
				{
					return String.Format("{0} - {1}", IntegrationID, ClientName);
				}

				return ClientName;
			}
		}

		#region Fields

		private clsApplicationObject m_oAppObject;
		/// <summary>
		/// Filled row by row together with cmbClients, so index i of this list belongs to combo
		/// item i.
		/// </summary>
		private List<ClientsLockup> m_lstClientsLockup;
		/// <summary>
		/// Holds one order per lot, in the same order as the items in cmbLots.
		/// </summary>
		private List<ServiceOrder> m_lstServiceOrders;
		private ClientsLockup m_oCurrentClientsLockup;
		private ServiceOrder m_oCurrentServiceOrder;
		private Boolean m_bIsLockup;

		private System.ComponentModel.IContainer components;
		private Button btnCreate;
		private ComboBox cmbClients;
		private Label lblClients;
		private Label lblLots;
		private GroupBox groupBox1;
		private ComboBox cmbLots;
		private Button btnCancel;

		#endregion Fields

		#region Constructors

		private HelpProvider hpHelpProvider;
		private const String HELP_FILE_NAME = "CenterPoint.chm";
		private const String HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";

		public FormServiceOrders()
		{
			InitializeComponent();

			this.hpHelpProvider = new HelpProvider();

			this.HelpButton = true;
			this.hpHelpProvider.HelpNamespace = FormServiceOrders.HELP_FILE_NAME;
			this.hpHelpProvider.SetHelpKeyword(this, FormServiceOrders.HELP_FILE_TOPIC);
			this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
			this.hpHelpProvider.SetShowHelp(this, true);
		}

		/// <summary>
		/// InitializeComponent has already wired the combo events, so the selection made inside
		/// FillClients loads the first client's lots.
		/// </summary>
		public FormServiceOrders(clsApplicationObject AppObject)
		{
			InitializeComponent();

			this.hpHelpProvider = new HelpProvider();

			this.HelpButton = true;
			this.hpHelpProvider.HelpNamespace = FormServiceOrders.HELP_FILE_NAME;
			this.hpHelpProvider.SetHelpKeyword(this, FormServiceOrders.HELP_FILE_TOPIC);
			this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
			this.hpHelpProvider.SetShowHelp(this, true);

			m_oAppObject = AppObject;
			m_lstClientsLockup = new List<ClientsLockup>();
			this.Text = m_oAppObject.AppConfig.ServiceOrderButtonCaption;

			FillClients();
		}

		/// <summary>
		/// Preselects the given client and disables the client combo so only that client's lots can
		/// be picked.
		/// </summary>
		public FormServiceOrders(clsApplicationObject AppObject, Guid gClientID)
		{
			InitializeComponent();

			this.hpHelpProvider = new HelpProvider();

			this.HelpButton = true;
			this.hpHelpProvider.HelpNamespace = FormServiceOrders.HELP_FILE_NAME;
			this.hpHelpProvider.SetHelpKeyword(this, FormServiceOrders.HELP_FILE_TOPIC);
			this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
			this.hpHelpProvider.SetShowHelp(this, true);

			m_oAppObject = AppObject;
			m_lstClientsLockup = new List<ClientsLockup>();

			FillClients(gClientID);

			cmbClients.Enabled = false;
		}

		/// <summary>
		/// The chained constructor fills the clients before the flag is set.
		/// </summary>
		public FormServiceOrders(clsApplicationObject AppObject, Boolean isLockup) : this(AppObject)
		{
			m_bIsLockup = isLockup;
		}

		public FormServiceOrders(clsApplicationObject AppObject, Guid gClientID, Boolean isLockup) : this(AppObject, gClientID)
		{
			m_bIsLockup = isLockup;
		}

		#endregion Constructors

		#region Properties

		/// <summary>
		/// Stays null if no valid client was loaded.
		/// </summary>
		public ClientsLockup ClientsLockup
		{
			get
			{
				return m_oCurrentClientsLockup;
			}
		}

		public ServiceOrder ServiceOrder
		{
			get
			{
				return m_oCurrentServiceOrder;
			}
		}

		#endregion Properties

		#region Methods

		/// <summary>
		/// A row with a null ExpirationDate counts as DateTime.MinValue and is skipped. A date of
		/// today or later is kept. Setting SelectedIndex to 0 raises SelectedIndexChanged, and that
		/// handler loads the lots.
		/// </summary>
		private void FillClients()
		{
			DataSet dsClientsLockup = m_oAppObject.RemoteDataAccessSQL.GetAllValidClientsLockup();
			ClientsLockup oClientsLockup;
			DateTime dtExpirationDate = DateTime.MinValue;

			cmbClients.Items.Clear();

			foreach (DataRow row in dsClientsLockup.Tables[0].Rows)
			{
				dtExpirationDate = DateTime.MinValue;
				if (row["ExpirationDate"] != System.DBNull.Value)
				{
					dtExpirationDate = Convert.ToDateTime(row["ExpirationDate"]);
				}

				if (dtExpirationDate >= DateTime.Today.Date)
				{
					cmbClients.Items.Add(new ClientView()
						{
							PrependIntegrationID = m_oAppObject.AppConfig.PrependClientIDToClientNameInSearch,
							ClientName = row["ClientName"] == DBNull.Value ? null : row["ClientName"].ToString(),
							IntegrationID = row["IntegrationID"] == DBNull.Value ? null : row["IntegrationID"].ToString()
						});

					oClientsLockup = new ClientsLockup();
					oClientsLockup.ClientID = new Guid(row["ClientID"].ToString());

					if (row["Cost"] != DBNull.Value)
					{
						oClientsLockup.Cost = Convert.ToDouble(row["Cost"]);
					}

					oClientsLockup.ExpirationDate = dtExpirationDate;

					if (row["Lockup"] != DBNull.Value)
					{
						oClientsLockup.Lockup = (Lockup)Convert.ToInt32(row["Lockup"]);
					}

					m_lstClientsLockup.Add(oClientsLockup);
				}
			}

			if (cmbClients.Items.Count > 0)
			{
				cmbClients.SelectedIndex = 0;
				m_oCurrentClientsLockup = m_lstClientsLockup[0];
				btnCreate.Enabled = true;
			}
			else
			{
				btnCreate.Enabled = false;
			}
		}

		/// <summary>
		/// iCount counts only the kept rows, so it tracks combo positions. If rows A (expired), B
		/// and C (the match) come back, the combo holds [B, C] and iSelectIndex becomes 1. With no
		/// match, the first client is selected.
		/// </summary>
		private void FillClients(Guid gClientID)
		{
			DataSet dsClientsLockup = m_oAppObject.RemoteDataAccessSQL.GetAllValidClientsLockup();
			ClientsLockup oClientsLockup;
			Int32 iSelectIndex = 0;
			Int32 iCount = 0;
			DateTime dtExpirationDate;

			cmbClients.Items.Clear();

			foreach (DataRow row in dsClientsLockup.Tables[0].Rows)
			{
				dtExpirationDate = row["ExpirationDate"] != DBNull.Value ? Convert.ToDateTime(row["ExpirationDate"]) : DateTime.MinValue;

				if (dtExpirationDate >= DateTime.Today.Date)
				{
					cmbClients.Items.Add(new ClientView()
						{
							PrependIntegrationID = m_oAppObject.AppConfig.PrependClientIDToClientNameInSearch,
							ClientName = row["ClientName"] == DBNull.Value ? null : row["ClientName"].ToString(),
							IntegrationID = row["IntegrationID"] == DBNull.Value ? null : row["IntegrationID"].ToString()
						});

					oClientsLockup = new ClientsLockup();
					oClientsLockup.ClientID = new Guid(row["ClientID"].ToString());

					if (oClientsLockup.ClientID == gClientID)
					{
						iSelectIndex = iCount;
					}

					if (row["Cost"] != DBNull.Value)
					{
						oClientsLockup.Cost = Convert.ToDouble(row["Cost"]);
					}

					oClientsLockup.ExpirationDate = dtExpirationDate;
					if (row["Lockup"] != DBNull.Value)
					{
						oClientsLockup.Lockup = (Lockup)Convert.ToInt32(row["Lockup"]);
					}
					m_lstClientsLockup.Add(oClientsLockup);
					iCount++;
				}
			}

			if (cmbClients.Items.Count > 0)
			{
				cmbClients.SelectedIndex = iSelectIndex;
				m_oCurrentClientsLockup = m_lstClientsLockup[iSelectIndex];
				btnCreate.Enabled = true;
			}
			else
			{
				btnCreate.Enabled = false;
			}
		}

		private void FillLots(Guid gClientID)
		{
			// The query is lazy and runs when the foreach below enumerates it.
			var sortableServiceOrders = m_oAppObject.RemoteDataAccessSQL
				.GetServiceOrders(gClientID)
				.Select(so => new SortableServiceOrder(so));

			// Rebuilt before the combo items change, so the lots handler never reads the previous
			// client's list.
			m_lstServiceOrders = new List<ServiceOrder>();
			cmbLots.Items.Clear();

			// GroupBy keeps lots in the order each one first appears. Min uses
			// SortableServiceOrder's ordering, so each lot is shown by the order with the lowest
			// quote number. For example, orders "12-3" and "12" on the same lot give the one with
			// "12".
			foreach (ServiceOrder serviceOrder in sortableServiceOrders
				.GroupBy(sso => sso.ServiceOrder.Lot)
				.Select(g => g.Min(m => m).ServiceOrder))
			{
				cmbLots.Items.Add(new LotView(serviceOrder));
				m_lstServiceOrders.Add(serviceOrder);
			}

			if (cmbLots.Items.Count > 0)
			{
				// This raises cmbLots_SelectedIndexChanged, which reads the list that was already
				// filled above.
				cmbLots.SelectedIndex = 0;
				m_oCurrentServiceOrder = m_lstServiceOrders[0];
				btnCreate.Enabled = true;
			}
			else
			{
				btnCreate.Enabled = false;
			}
		}

		#endregion Methods

		#region Events

		private void cmbClients_SelectedIndexChanged(object sender, EventArgs e)
		{
			// The range check protects the lookup in the parallel list; an index of -1, for
			// example after Clear, reaches the error branch.
			if ((cmbClients.SelectedIndex >= 0) && (cmbClients.SelectedIndex < m_lstClientsLockup.Count))
			{
				m_oCurrentClientsLockup = m_lstClientsLockup[cmbClients.SelectedIndex];
				FillLots(m_oCurrentClientsLockup.ClientID);
			}
			else
			{
				ZALDETIABox.Show(GeneralUIResources.Strings.InvalidClientSelected, GeneralUIResources.Strings.Error);
			}
		}

		private void cmbLots_SelectedIndexChanged(object sender, EventArgs e)
		{
			// Any selected index is also a position in m_lstServiceOrders, because both were
			// filled together in FillLots.
			if ((cmbLots.SelectedIndex >= 0) && (cmbLots.SelectedIndex < m_lstServiceOrders.Count))
			{
				m_oCurrentServiceOrder = m_lstServiceOrders[cmbLots.SelectedIndex];
			}
			else
			{
				ZALDETIABox.Show(GeneralUIResources.Strings.InvalidLotSelected, GeneralUIResources.Strings.Error);
			}
		}

		protected override void Dispose(Boolean disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		#endregion Events

		#region Windows Form Designer generated code

		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormServiceOrders));
			this.btnCreate = new Button();
			this.cmbClients = new ComboBox();
			this.lblClients = new Label();
			this.lblLots = new Label();
			this.groupBox1 = new GroupBox();
			this.cmbLots = new ComboBox();
			this.btnCancel = new Button();
			this.groupBox1.SuspendLayout();
			this.SuspendLayout();
			// 
			// btnCreate
			// 
			this.btnCreate.DialogResult = DialogResult.OK;
			resources.ApplyResources(this.btnCreate, "btnCreate");
			this.btnCreate.Name = "btnCreate";
			this.btnCreate.UseVisualStyleBackColor = true;
			// 
			// cmbClients
			// 
			this.cmbClients.DropDownStyle = ComboBoxStyle.DropDownList;
			this.cmbClients.FormattingEnabled = true;
			resources.ApplyResources(this.cmbClients, "cmbClients");
			this.cmbClients.Name = "cmbClients";
			this.cmbClients.SelectedIndexChanged += new EventHandler(this.cmbClients_SelectedIndexChanged);
			// 
			// lblClients
			// 
			resources.ApplyResources(this.lblClients, "lblClients");
			this.lblClients.Name = "lblClients";
			// 
			// lblLots
			// 
			resources.ApplyResources(this.lblLots, "lblLots");
			this.lblLots.Name = "lblLots";
			// 
			// groupBox1
			// 
			this.groupBox1.Controls.Add(this.cmbLots);
			this.groupBox1.Controls.Add(this.lblLots);
			this.groupBox1.Controls.Add(this.lblClients);
			this.groupBox1.Controls.Add(this.cmbClients);
			resources.ApplyResources(this.groupBox1, "groupBox1");
			this.groupBox1.Name = "groupBox1";
			this.groupBox1.TabStop = false;
			// 
			// cmbLots
			// 
			this.cmbLots.DropDownStyle = ComboBoxStyle.DropDownList;
			this.cmbLots.FormattingEnabled = true;
			resources.ApplyResources(this.cmbLots, "cmbLots");
			this.cmbLots.Name = "cmbLots";
			this.cmbLots.SelectedIndexChanged += new EventHandler(this.cmbLots_SelectedIndexChanged);
			// 
			// btnCancel
			// 
			this.btnCancel.DialogResult = DialogResult.Cancel;
			resources.ApplyResources(this.btnCancel, "btnCancel");
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.UseVisualStyleBackColor = true;
			// 
			// FormServiceOrders
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = AutoScaleMode.Font;
			this.Controls.Add(this.btnCancel);
			this.Controls.Add(this.groupBox1);
			this.Controls.Add(this.btnCreate);
			this.FormBorderStyle = FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "FormServiceOrders";
			this.ShowInTaskbar = false;
			this.groupBox1.ResumeLayout(false);
			this.groupBox1.PerformLayout();
			this.ResumeLayout(false);
		}

		#endregion Windows Form Designer generated code
	}
}
