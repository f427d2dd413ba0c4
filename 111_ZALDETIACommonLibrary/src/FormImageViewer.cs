using System.Windows.Forms;
using System.Windows;
using Ionic.Zip;

namespace ZALDETIA.CommonLibrary
{
  public partial class FormImageViewer : Form
  {
    private HelpProvider hpHelpProvider;
    private const string HELP_FILE_NAME = "Product Knowledge.chm";
    private const string HELP_FILE_TOPIC = "Product_Knowledge/The_Tools_Menu/The_Tools_Menu.htm";

    /// <summary>
    /// The WPF ImageViewer is hosted in ehImageViewer and only exists after InitializeComponent, so
    /// the brand is set through the host's Child afterwards.
    /// </summary>
    public FormImageViewer(string brandName)
    {
      InitializeComponent();
      //attach help
      hpHelpProvider = new HelpProvider();
      HelpButton = true;
      hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
      hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
      hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
      hpHelpProvider.SetShowHelp(this, true);

      //have to get a reference to the user's control (the ImageViewer memeber) and set the brand to display
      ((ImageViewer)ehImageViewer.Child).CurrentBrand = brandName;
    } //constructor
  } //class FormImageViewer
} //namespace ZALDETIA.CommonLibrary
