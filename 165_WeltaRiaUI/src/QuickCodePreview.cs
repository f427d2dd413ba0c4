/*
 * Shows a preview panel for a quick code of type ProductTreeSelect, with brand, display name, code
 * and a drawing loaded off the UI thread. UpdateQuickCodePreviewDisplay hides the control when the
 * code, drop-down or select state, or schema version rule it out. Otherwise it fills the labels,
 * clears the old image and starts a BackgroundWorker. DoWork reads the drawing stream into a
 * frozen BitmapImage. RunWorkerCompleted applies that image only if the run was not cancelled and
 * came from the current worker, and hides the panel when no image could be made.
 */
using System;
using Entities = WeltaRia.Data;
using System.Windows.Controls;
using System.Windows.Media.Imaging;
using WeltaRia.BusinessLogic;
using System.ComponentModel;

namespace WeltaRia.UI
{
    public partial class QuickCodePreview : UserControl
    {

        /// <summary>
        /// Holds the one worker whose result may reach the image. It is replaced whenever a new
        /// load starts while the old one is still busy.
        /// </summary>
        BackgroundWorker m_oQuickCodePreviewImageLoader;

        public QuickCodePreview()
        {
            this.InitializeComponent();
            this.Visibility = System.Windows.Visibility.Hidden;
        }

        #region Properties
        /// <summary>
        /// False from the start of a new load until the current worker's completion handler runs.
        /// It lets a repeat call for the same quick code tell "still loading" from "loaded with no
        /// drawing".
        /// </summary>
        private Boolean ImageLoaded
        {
            get;
            set;
        }
        private Boolean HasImage
        {
            get
            {
                return ImageLoaded && imgQuickCodePreviewDrawing.Source != null;
            }
        }
        private QuickCode CurrentQuickCode
        {
            get;
            set;
        }
        #endregion

        public void UpdateQuickCodePreviewDisplay(QuickCode QuickCode, Boolean QuickCodeDropDownActive, Boolean QuickCodeSelectActive, MultiBrandDataAccess DataAccessDictionary, ParadigmPlusAppConfig AppConfig)
        {
            if (QuickCode == null
                || QuickCode.QuickCodeType != QuickCodeTypes.ProductTreeSelect
                || (QuickCodeDropDownActive == false && QuickCodeSelectActive == false))
            {
                this.Visibility = System.Windows.Visibility.Hidden;
                return;
            }
            if (QuickCode == CurrentQuickCode)
            {
                // The same quick code was already set up, so no reload happens. The panel stays
                // visible while the load is pending or an image exists, and is hidden once loading
                // ended without an image.
                System.Windows.Visibility eVisibility = !ImageLoaded || HasImage ? System.Windows.Visibility.Visible : System.Windows.Visibility.Hidden;
                this.Visibility = eVisibility;
                return;
            }

            Int32 nBrandID = QuickCode.BrandID;
            Entities.IDataAccess oDataAccess = DataAccessDictionary.All[nBrandID];
            // This returns before CurrentQuickCode is set, so a later call with the same quick
            // code runs these checks again.
            if ((int)oDataAccess.CurrentSchemaVersion < 35)
            {
                this.Visibility = System.Windows.Visibility.Hidden;
                return;
            }

            String sBrand = null;
            // The brand label is filled only with more than one product selection brand and both
            // product tree options on. Otherwise sBrand stays null and the label is collapsed.
            if (DataAccessDictionary.ProductSelectionBrands.Count > 1 && AppConfig.LoadAllBrandsIntoProductTree && AppConfig.EachBrandUsesSeparateNodeInProductTree)
            {
                CommonLibrary.Brands.Brand oBrand = AppConfig.Brands.Find(nBrandID);
                sBrand = oBrand == null ? null : oBrand.DisplayName;
            }

            // The state is reset before the worker starts, so HasImage is false during the load. A
            // repeat call in that window takes the visible branch above.
            CurrentQuickCode = QuickCode;
            ImageLoaded = false;
            imgQuickCodePreviewDrawing.Source = null;
            
            //update the display
            Boolean bBrandVisible = !String.IsNullOrEmpty(sBrand);
            lblBrand.Content = sBrand;
            lblBrand.Visibility = bBrandVisible ? System.Windows.Visibility.Visible : System.Windows.Visibility.Collapsed;

            String sDisplayName = QuickCode.ProductTreeDisplayName;
            Boolean bDisplayNameVisible = !String.IsNullOrEmpty(sDisplayName);
            lblDisplayName.Content = sDisplayName;
            lblDisplayName.Visibility = bDisplayNameVisible ? System.Windows.Visibility.Visible : System.Windows.Visibility.Collapsed;

            String sCode = QuickCode.Code;
            lblCode.Content = sCode;
            
            this.Visibility = System.Windows.Visibility.Visible;

            Boolean bLoadNewImageWorker = false;
            if (m_oQuickCodePreviewImageLoader == null)
            {
                bLoadNewImageWorker = true;
            }
            else if (m_oQuickCodePreviewImageLoader.IsBusy)
            {
                // A busy BackgroundWorker cannot be started again, so it is asked to cancel and
                // unhooked, and a fresh one is built. A worker that is not busy is reused with its
                // handlers still attached.
                m_oQuickCodePreviewImageLoader.CancelAsync();
                m_oQuickCodePreviewImageLoader.DoWork -= new DoWorkEventHandler(m_oQuickCodePreviewImageLoader_DoWork);
                m_oQuickCodePreviewImageLoader.RunWorkerCompleted -= new RunWorkerCompletedEventHandler(m_oQuickCodePreviewImageLoader_RunWorkerCompleted);
                bLoadNewImageWorker = true;
            }

            if (bLoadNewImageWorker)
            {
                m_oQuickCodePreviewImageLoader = new BackgroundWorker();
                m_oQuickCodePreviewImageLoader.WorkerSupportsCancellation = true;
                m_oQuickCodePreviewImageLoader.DoWork += new DoWorkEventHandler(m_oQuickCodePreviewImageLoader_DoWork);
                m_oQuickCodePreviewImageLoader.RunWorkerCompleted += new RunWorkerCompletedEventHandler(m_oQuickCodePreviewImageLoader_RunWorkerCompleted);
            }

            QuickCodeImageLoadingArguments oQCILS = new QuickCodeImageLoadingArguments(QuickCode, oDataAccess);
            m_oQuickCodePreviewImageLoader.RunWorkerAsync(oQCILS);
        }

        void m_oQuickCodePreviewImageLoader_DoWork(object sender, DoWorkEventArgs e)
        {
            BackgroundWorker oWorker = (BackgroundWorker)sender;
            QuickCodeImageLoadingArguments oArgs = (QuickCodeImageLoadingArguments)e.Argument;
            QuickCode oQC = oArgs.QuickCode;
            Entities.IDataAccess oDataAccess = oArgs.DataAccess;

            BitmapImage oQCImage = null;
            try
            {
                System.IO.Stream ms = oDataAccess.GetQuickCodeDrawing(oQC);
                // The drawing fetch may be slow. Checking here skips building a bitmap that a
                // newer request has already replaced.
                if (oWorker.CancellationPending)
                {
                    e.Cancel = true;
                    return;
                }

                if (ms != null)
                {
                    //create the bitmap and set the source
                    oQCImage = new BitmapImage();
                    oQCImage.BeginInit();
                    oQCImage.StreamSource = ms;
                    oQCImage.EndInit();
                    // Freezing lets the bitmap, built on the worker thread, be used by the Image
                    // control on the UI thread.
                    oQCImage.Freeze();
                }
            }
            catch
            {
                // Any failure while reading or decoding gives a null image. The completion handler
                // then treats it the same as a quick code without a drawing.
                oQCImage = null;
            }

            if (oWorker.CancellationPending)
            {
                e.Cancel = true;
                return;
            }

            oArgs.ResultImage = oQCImage;
            e.Result = oArgs;
        }

        void m_oQuickCodePreviewImageLoader_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            // Cancelled runs and runs from a worker that is no longer current are ignored, so an
            // older load cannot overwrite the newer quick code's preview.
            if (!e.Cancelled && sender == this.m_oQuickCodePreviewImageLoader)
            {
                QuickCodeImageLoadingArguments oArgs = (QuickCodeImageLoadingArguments)e.Result;
                BitmapImage oQCImage = oArgs.ResultImage;

                ImageLoaded = true;

                if (oQCImage == null)
                {
                    // With ImageLoaded now true and Source null, later calls for this quick code
                    // keep the panel hidden.
                    this.Visibility = System.Windows.Visibility.Hidden;
                    imgQuickCodePreviewDrawing.Source = null;
                    return;
                }

                imgQuickCodePreviewDrawing.Source = oQCImage;
            }
        }
    }
}
