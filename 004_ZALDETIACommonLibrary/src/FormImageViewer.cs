/*
 * Hosts the WPF ImageViewer in a Windows Forms dialog with help set to one topic, and hands it the
 * brand name, which its Loaded handler uses to pick the start folder.
 */
namespace ZALDETIA.CommonLibrary
{
	using System.Windows;
	using System.Windows.Controls;
	using System.Windows.Forms;

	/// <summary> 		  
	/// Summary description for FormImageViewer. 		  
	/// </summary> 		  
	public partial class FormImageViewer : Form
	{
		public FormImageViewer( string brandName )
		{ 
			// Must run first: it creates the host whose child receives the brand below.
			InitializeComponent();

			hpHelpProvider = new HelpProvider();
			HelpButton = true;
			hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
			hpHelpProvider.SetHelpKeyword( this, HELP_FILE_TOPIC );
			hpHelpProvider.SetHelpNavigator( this, HelpNavigator.Topic );
			hpHelpProvider.SetShowHelp( this, true );
			( ehImageViewer.Child as ImageViewer ).CurrentBrand = brandName;
		}
	}
}
