/*
 * Builds the build-more dialog. It loads the build-more resource dictionaries from the assembly's
 * folder, hands itself to the main control, and binds a data context made from the parameters, the
 * line item master, the application object and the session. On closing it disposes that context
 * and settles the dialog result: true by default, false if the main control set false first or if
 * the close is cancelled.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.WPF;
using WeltaRia.BusinessLogic;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Reflection;
using System.Windows;

namespace WeltaRia.DECGraphic.BuildMore
{
    /// <summary>
    /// Interaction logic for BuildMoreWindow.xaml
    /// </summary>
    public partial class BuildMoreWindow : System.Windows.Window
    {
        #region Constructors

        public BuildMoreWindow(BuildMoreParameters buildMoreParams, clsApplicationObject appObject, ConfiguratorLineItemMasterParams multiParams, ConfigurationSession configSession)
        {
            InitializeComponent();

            Title = DecGraphicResources.Strings.BuildMore;

            var executionLocation = Assembly.GetExecutingAssembly().Location;
            // Cuts the file name off the assembly path, so C:\App\X.dll becomes C:\App, the folder
            // the dictionaries are read from.
            executionLocation = executionLocation.Substring(0, executionLocation.LastIndexOf(@"\"));

            Collection<ResourceDictionary> mergedDictionaries = ResourceDictionaryManager.GetMergedResourceDictionaries(
                executionLocation,
                new List<string> { "BuildMoreResourceDictionary.xaml", "CustomBuildMoreResourceDictionary.xaml" });

            if (mergedDictionaries != null)
            {
                foreach (ResourceDictionary resourceDictionary in mergedDictionaries)
                {
                    this.Resources.MergedDictionaries.Add(resourceDictionary);
                }
            }

            // Gives the main control this window so that its cancel button can set the result and
            // close it.
            BuildMoreMainControl.Initialize(this);

            var buildMoreDataContext = new BuildMoreDataContext(buildMoreParams, multiParams.LineItemMaster, appObject, configSession);
            DataContext = buildMoreDataContext;
        }


        #endregion

        #region Events

        #region Event Handlers

        private void Window_Closing(object sender, CancelEventArgs e)
        {
            // Clearing the context after disposing it means a second Closing call finds null and
            // skips the dispose. The dispose runs before e.Cancel is checked, so it happens even
            // when the close is cancelled.
            if (DataContext != null)
            {
                ((BuildMoreDataContext)DataContext).Dispose();
                DataContext = null;
            }

            // Closing keeps any DialogResult set earlier: a close that is not cancelled
            // reports true only when no result was set before.
            if (e.Cancel == false)
            {
                if (DialogResult == null)
                {
                    DialogResult = true;
                }
            }
            else
            {
                DialogResult = false;
            }
        }

        #endregion

        #endregion
    }
}
