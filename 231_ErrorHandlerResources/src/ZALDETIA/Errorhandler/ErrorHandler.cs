// ErrorHandler, used as new ErrorHandler(ex), ShowDialog, Dispose (the login sets ErrorHandler.UserID). The error
// dialog: the message, and below it the error report that ErrorInformation gathers (exceptions, loaded assemblies,
// environment), for the user to copy.
using System;
using System.Reflection;
using System.Windows.Forms;

namespace ZALDETIA.Errorhandler
{
	/// <summary>
	/// Shows an exception to the user, with its error report.
	/// </summary>
	public class ErrorHandler : Form
	{
		/// <summary>
		/// The user logged in, named in each error report; empty before the login.
		/// </summary>
		public static Guid UserID { get; set; }

		private readonly ErrorInformation m_oErrorInformation;

		public ErrorHandler(Exception error)
		{
			m_oErrorInformation = new ErrorInformation(new ErrorConfig(), null, Application.StartupPath);
			m_oErrorInformation.Initialize(error, Assembly.GetEntryAssembly());

			Text = Application.ProductName;
			Width = 640;
			Height = 480;
			StartPosition = FormStartPosition.CenterParent;

			TextBox txtReport = new TextBox { Multiline = true, ReadOnly = true, ScrollBars = ScrollBars.Both, Dock = DockStyle.Fill,
				Text = "UserID: " + UserID + Environment.NewLine + m_oErrorInformation.GetSerialization() };
			AssemblyListControl assemblies = new AssemblyListControl { Dock = DockStyle.Bottom, Height = 120 };
			assemblies.Initialize(m_oErrorInformation);
			Label lblMessage = new Label { Dock = DockStyle.Top, Height = 48, Text = error.Message };
			Button btnOK = new Button { Dock = DockStyle.Bottom, Text = "OK", DialogResult = DialogResult.OK };
			Controls.Add(txtReport);
			Controls.Add(assemblies);
			Controls.Add(lblMessage);
			Controls.Add(btnOK);
			AcceptButton = btnOK;
		}

		/// <summary>
		/// The same dialog with the calling window's icon.
		/// </summary>
		public ErrorHandler(System.Drawing.Icon icon, Exception error) : this(error)
		{
			Icon = icon;
		}
	}
}
