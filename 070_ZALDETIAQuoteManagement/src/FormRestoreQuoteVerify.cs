// FormRestoreQuoteVerify, used by RestoreQuotesFromSQLArchive.RestoreQuotesForExternalUsers (new
// FormRestoreQuoteVerify(quoteNumber, icon), ShowDialog, Result). Asks whether an archived quote is restored: Restore,
// Restore All, Skip, Skip All (RestoreSkipResult).
using System;
using System.Drawing;
using System.Windows.Forms;

namespace ZALDETIA.QuoteManagement
{
	/// <summary>
	/// Asks the user whether to restore one archived quote, or all remaining ones, or to skip it or all remaining ones.
	/// </summary>
	public class FormRestoreQuoteVerify : System.Windows.Forms.Form
	{
		private RestoreSkipResult m_eResult = RestoreSkipResult.Skip;

		public FormRestoreQuoteVerify(string quoteNumber, Icon formIcon)
		{
			this.Icon = formIcon;
			this.Text = "Restore Quote";
			this.FormBorderStyle = FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.StartPosition = FormStartPosition.CenterParent;
			this.ClientSize = new Size(420, 110);

			Label lblMessage = new Label { Left = 12, Top = 12, Width = 396, Height = 48,
				Text = "Quote " + quoteNumber + " is archived. Do you want to restore it?" };
			this.Controls.Add(lblMessage);

			int left = 12;
			foreach (RestoreSkipResult choice in new RestoreSkipResult[] { RestoreSkipResult.Restore, RestoreSkipResult.RestoreAll, RestoreSkipResult.Skip, RestoreSkipResult.SkipAll })
			{
				RestoreSkipResult buttonResult = choice;
				Button btn = new Button { Left = left, Top = 70, Width = 93, Text = ChoiceText(choice), Tag = choice };
				btn.Click += delegate { m_eResult = buttonResult; this.DialogResult = DialogResult.OK; };
				this.Controls.Add(btn);
				left += 101;
			}
		}

		/// <summary>
		/// The user's choice; Skip when the window is closed without one.
		/// </summary>
		public RestoreSkipResult Result
		{
			get { return m_eResult; }
		}

		private static string ChoiceText(RestoreSkipResult choice)
		{
			switch (choice)
			{
				case RestoreSkipResult.Restore: return "Restore";
				case RestoreSkipResult.RestoreAll: return "Restore All";
				case RestoreSkipResult.SkipAll: return "Skip All";
				default: return "Skip";
			}
		}
	}
}
