using System;
using System.Drawing;
using System.Windows.Forms;
using WeltaRia.BusinessLogic;
using WeltaRia.Data;
using ZALDETIA.CommonLibrary;

namespace WeltaRia.UI
{
	/// <summary>
	/// The layout questions of a chosen windowset (CustomControl), answered in place, and the windowset's standards
	/// (StandardControl) when it has any: OK with a standard selected on the standards page gives a standard unit,
	/// else a custom one.
	/// </summary>
	public class UnitInformation : System.Windows.Forms.Form
	{
		private readonly CustomControl customControl1 = new CustomControl();
		private readonly StandardControl standardControl1 = new StandardControl();
		private readonly TabControl tabUnit = new TabControl();
		private readonly TabPage tabStandard = new TabPage("Standard");

		/// <param name="ShowNumberWide">The number wide question is asked (not where stacking decides it).</param>
		/// <param name="NumberWideAnswer">Answers the number wide question beforehand (chosen from the product image).</param>
		public UnitInformation(AWindowset oWS, StandardList Standards, bool AddingStandard, bool ShowNumberWide, Icon FormIcon, ConfiguratorAppObject oConfigApp, Answer NumberWideAnswer = null)
		{
			Text = oWS.Name;
			if (FormIcon != null)
				Icon = FormIcon;
			Size = new Size(500, 450);
			StartPosition = FormStartPosition.CenterParent;

			Button btnOk = new Button { Text = "OK", DialogResult = DialogResult.OK };
			Button btnCancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel };
			FlowLayoutPanel pnlButtons = new FlowLayoutPanel { Dock = DockStyle.Bottom, FlowDirection = FlowDirection.RightToLeft, AutoSize = true };
			pnlButtons.Controls.Add(btnCancel);
			pnlButtons.Controls.Add(btnOk);
			AcceptButton = btnOk;
			CancelButton = btnCancel;

			customControl1.Dock = DockStyle.Fill;
			customControl1.Initialize(oWS, ShowNumberWide, null, false, oConfigApp, NumberWideAnswer);
			TabPage tabCustom = new TabPage("Custom");
			tabCustom.Controls.Add(customControl1);
			tabUnit.Dock = DockStyle.Fill;
			tabUnit.TabPages.Add(tabCustom);
			if (Standards != null && Standards.Count > 0)
			{
				standardControl1.Dock = DockStyle.Fill;
				standardControl1.Initialize(Standards);
				tabStandard.Controls.Add(standardControl1);
				tabUnit.TabPages.Add(tabStandard);
				if (AddingStandard)
					tabUnit.SelectedTab = tabStandard;
			}
			Controls.Add(tabUnit);
			Controls.Add(pnlButtons);
		}

		public bool HasAnyQuestionsOtherThanNumberWide
		{
			get { return customControl1.HasAnyQuestionsOtherThanNumberWide; }
		}

		private bool StandardChosen
		{
			get { return tabUnit.SelectedTab == tabStandard && standardControl1.SelectedStandard != null; }
		}

		public EUnitType UnitType
		{
			get { return StandardChosen ? EUnitType.Standard : EUnitType.Custom; }
		}

		public Standard SelectedStandard
		{
			get { return StandardChosen ? standardControl1.SelectedStandard : null; }
		}

		public Guid StandardID
		{
			get { return StandardChosen ? standardControl1.StandardID : Guid.Empty; }
		}
	}
}
