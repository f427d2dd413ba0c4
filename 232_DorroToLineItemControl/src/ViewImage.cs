using System.Drawing;
using System.Collections;
using System.Windows.Forms;
using System.ComponentModel;
using DorroTo.RenderControl;
using DorroTo.RenderControl.Primes;
using System.Windows.Media;
using Color = System.Drawing.Color;

namespace DorroTo.LineItemControl
{
	/// <summary>
	/// Summary description for ViewImage.
	/// </summary>
	public partial class ViewImage : Form
	{
		System.Windows.Forms.HelpProvider hpHelpProvider;
		private const string HELP_FILE_NAME = "CenterPoint.chm";
		private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";

		/// <summary>
		/// Null or empty primes leave the designer's null PrimeContainers in place, so the window
		/// opens with nothing drawn.
		/// </summary>
		public ViewImage(System.Drawing.Icon icon, System.Collections.ArrayList primes)
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();


			hpHelpProvider = new System.Windows.Forms.HelpProvider();
			this.HelpButton = true;
			hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
			hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
			// Topic navigation treats the help keyword as a page path inside the help file rather
			// than as an index entry.
			hpHelpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
			hpHelpProvider.SetShowHelp(this, true);

			this.Icon = icon;

			//Assign image primes to the RenderControl
			if (primes != null && primes.Count > 0)
			{
				//Use the existing RenderControl in this form and then redraw the image
				this.renderControl1.PrimeContainers = primes;
				// Redraw follows the assignment so the new primes show.
				this.renderControl1.Redraw();
			}
		}
	}
}
