/*
 * Shows the choices for one configuration item as a list of large icons, and reports which choice
 * the user picks. Once Initialize has supplied the configuration, each SelectData call stores an
 * AnswerControlData, clears the list, and sends LoadData to one loader picked by the data's Type.
 * The loader adds the items, marks the current answer as selected and assigns image keys, taken
 * either from a static image list or from files in the configurator images folder. When threading
 * is allowed, images are first given a placeholder key and are then filled in by a background
 * worker, while the UI thread pumps messages and waits. A left click, a double click, or Enter or
 * Space on an item goes through ChooseItem, which raises the typed event for the current Type; the
 * m_bLoading and m_bSettingData flags stop selection changes from being handled while the list is
 * being filled or an event is running.
 */
using System;
using System.Runtime;
using System.IO;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using WeltaRia.BusinessLogic.Resources;
using WeltaRia.UI;

namespace WeltaRia.DECGraphic
{

    public partial class AnswerImageControl : System.Windows.Forms.UserControl
    {
        /// <summary>
        /// Raised by ChooseItem for question and dimension types, with the ID of the DisplayAnswer
        /// stored in the chosen item's Tag.
        /// </summary>
        public delegate void OnAnswerChangedHandler(Guid answerID);
        public event OnAnswerChangedHandler AnswerChanged;

        /// <summary>
        /// Raised by ChooseItem for the GrilleApp type, with the GAI of the AGrilleApp stored in
        /// the chosen item's Tag.
        /// </summary>
        public delegate void OnGrilleAppChangedHandler(int GAI);
        public event OnGrilleAppChangedHandler GrilleAppChanged;

        /// <summary>
        /// Raised by ChooseItem for the GrillePattern type, with the GPI of the AGrillePattern
        /// stored in the chosen item's Tag.
        /// </summary>
        public delegate void OnGrillePatternChangedHandler(int GPI);
        public event OnGrillePatternChangedHandler GrillePatternChanged;

        /// <summary>
        /// Raised for both WindowFacing and WSFacing, with the FacingTypes value stored in the
        /// item's Tag.
        /// </summary>
        public delegate void OnFacingChangedHandler(FacingTypes type);
        public event OnFacingChangedHandler FacingChanged;

        /// <summary>
        /// Raised with the bool Tag of the True or False item that the X override loader built.
        /// </summary>
        public delegate void OnStartXOverRideChangedHandler(bool value);
        public event OnStartXOverRideChangedHandler StartXOverRideChanged;

        /// <summary>
        /// Raised with the bool Tag of the True or False item that the Y override loader built.
        /// </summary>
        public delegate void OnStartYOverRideChangedHandler(bool value);
        public event OnStartYOverRideChangedHandler StartYOverRideChanged;

        /// <summary>
        /// Receives the item's Tag, which holds the fixed strings "Grow as needed" or "Keep size"
        /// and not the localized label that the list displays.
        /// </summary>
        public delegate void OnStartGrowSizeChangedHandler(string value);
        public event OnStartGrowSizeChangedHandler GrowSizeChanged;

        /// <summary>
        /// Raised only for F6, F7 and F8, both from the list and from the control itself, so that
        /// the host can handle those keys wherever the focus sits inside the control.
        /// </summary>
        public delegate void KeyDownHandler(Keys key);
        public event KeyDownHandler UserKeyDown;
      
        /// <summary>
        /// Set only in Initialize. Nearly every loader reads it without a null check, so Initialize
        /// has to run before the first SelectData call.
        /// </summary>
        private DecGraphicConfiguration m_oDECConfiguration = null;
        /// <summary>
        /// Built from the configuration in Initialize. Used to convert answer text for display and
        /// to test whether every unit in a window set is selected.
        /// </summary>
        private HelperFunctions m_oHelperFunctions = null;
        /// <summary>
        /// True while the list is being filled. Loaders set Selected on items, which raises
        /// SelectedIndexChanged, and this flag makes that handler and ChooseItem ignore those
        /// changes.
        /// </summary>
        private bool m_bLoading = false;
        /// <summary>
        /// Folder read from the data access object. Help image file names are joined to it with a
        /// backslash both when testing for a file and when loading one.
        /// </summary>
        private string m_sImageDirectory = null;
        /// <summary>
        /// True while ChooseItem is raising an event. A selection change or a second choice made
        /// during that time is ignored.
        /// </summary>
        private bool m_bSettingData = false;
        /// <summary>
        /// Only the write-only AllowThreadedLoad property sets this. LoadData combines it with the
        /// caller's flag and with whether the image list is empty.
        /// </summary>
        private bool m_bAllowThreadedLoad = false;
        /// <summary>
        /// Source of the placeholder, facing, sizing and true/false images. They are copied into
        /// imageListAnswers under the same keys. Dispose releases this list.
        /// </summary>
        private ImageList imageListStatic = null;

        /// <summary>
        /// These names serve both as keys into imageListStatic and as ImageKey values in
        /// imageListAnswers.
        /// </summary>
        private const string m_sFalseImage = "XPFalse.jpg";
        private const string m_sGrowImage = "XPGrowAsNeeded.jpg";
        private const string m_sKeepSizeImage = "XPKeepSize.jpg";
        private const string m_sLeftFacingImage = "XPLeftFacing.jpg";
        /// <summary>
        /// Given to an item whose help image file is absent or fails to load.
        /// </summary>
        private const string m_sMissingImage = "XPMissingImage.jpg";
        /// <summary>
        /// Given to an item whose answer has no help image.
        /// </summary>
        private const string m_sNoImage = "ComingSoon.jpg";
        private const string m_sRightFacingImage = "XPRightFacing.jpg";
        private const string m_sTrueImage = "XPTrue.jpg";
        /// <summary>
        /// Placeholder key given to every answer item when images are left for the background
        /// worker.
        /// </summary>
        private const string m_eEmptyImage = "Empty.jpg";

        /// <summary>
        /// The item currently shown; null means the list is empty. SameData compares incoming data
        /// with it, and ChooseItem switches on its Type.
        /// </summary>
        private AnswerControlData m_oAnswerControlData = null;

        /// <summary>
        /// Raised through SetActiveQuestion with the title of the question being shown, and with an
        /// empty string when the list is cleared.
        /// </summary>
        public event OnActiveQuestionSet ActiveQuestionSet;
        public delegate void OnActiveQuestionSet(string DisplayName);
        
        /// <summary>
        /// Hooks up the list's input and drawing handlers. OwnerDraw is needed so that DrawItem can
        /// draw a border around the item that holds the current answer.
        /// </summary>
        public AnswerImageControl()
        {
            InitializeComponent();
            this.imageListStatic = new WeltaRia.BusinessLogic.GraphicDECStaticImages(false).Images;

            listViewAnswers.SelectedIndexChanged += new EventHandler(listViewAnswers_SelectedIndexChanged);
            listViewAnswers.KeyPress += new KeyPressEventHandler(listViewAnswers_KeyPress);
            listViewAnswers.MouseClick += new MouseEventHandler(listViewAnswers_MouseClick);
            listViewAnswers.MouseDoubleClick += new MouseEventHandler(listViewAnswers_MouseDoubleClick);
            listViewAnswers.KeyDown += new KeyEventHandler(listViewAnswers_KeyDown);
            listViewAnswers.DrawItem += new DrawListViewItemEventHandler(listViewAnswers_DrawItem);
            // DrawItem sets DrawDefault, so the items are still drawn in the normal way, and the
            // border is drawn on top of them.
            listViewAnswers.OwnerDraw = true;
        }

        /// <summary>
        /// Has to run before SelectData. It stores the configuration and reads the images folder,
        /// and the helper is built from the same configuration.
        /// </summary>
        public void Initialize(DecGraphicConfiguration DECConfiguration)
        {
            m_oDECConfiguration = DECConfiguration;
            m_oHelperFunctions = new HelperFunctions(m_oDECConfiguration);
            m_sImageDirectory = ((WeltaRia.Data.IDataAccess)m_oDECConfiguration.DataAccess).ConfiguratorImagesPath;
            // The images are square. For example, an AnswerImageSize of 64 gives 64 by 64 images,
            // and the ImageList scales every image added to it to that size.
            imageListAnswers.ImageSize = new System.Drawing.Size(m_oDECConfiguration.AppConfig.AnswerImageSize, m_oDECConfiguration.AppConfig.AnswerImageSize);
        }

        /// <summary>
        /// Empties the list and resets the question title. When ClearImages is false, the cached
        /// images stay, so reloading the same item does not read the files again.
        /// </summary>
        public void ClearSelections(bool ClearImages)
        {
            // The old flag is saved and later put back instead of being set to false, so a caller
            // such as SelectData that already set loading keeps it set afterwards.
            bool loading = m_bLoading;
            m_bLoading = true;

            // With no data, ChooseItem does nothing until new data is assigned.
            m_oAnswerControlData = null;

            listViewAnswers.BeginUpdate();
            listViewAnswers.Items.Clear();
            listViewAnswers.EndUpdate();

            // Tells listeners that no question is active by raising the event with an empty title.
            SetActiveQuestion(string.Empty);

            if (ClearImages)
            {
                imageListAnswers.Images.Clear();
            }

            m_bLoading = loading;
        }

        /// <summary>
        /// Replaces the shown item and rebuilds the list. UseThreadForAnswers asks for images to be
        /// loaded in the background, which LoadData allows only under further conditions.
        /// </summary>
        public void SelectData(AnswerControlData data, bool UseThreadForAnswers)
        {
            m_bLoading = true;

            // SameData has to run before ClearSelections, because ClearSelections sets
            // m_oAnswerControlData to null. If the same dimension or question is shown again, the
            // image cache is kept. Otherwise it is cleared, and that empty cache is what lets
            // LoadData load images in the background.
            if (SameData(data))
            {
                ClearSelections(false);
            }
            else
            {
                ClearSelections(true);
            }
            // Assigned after clearing, because clearing nulls the field and LoadData reads it.
            m_oAnswerControlData = data;

            LoadData(UseThreadForAnswers);
            // Loading ends only after LoadData returns, and that includes any wait for the
            // background worker, so every selection made during the fill is ignored.
            m_bLoading = false;
        }

        #region public properties

        /// <summary>
        /// Write-only switch read by LoadData. The caller also has to ask for threading, and the
        /// image cache has to be empty.
        /// </summary>
        public bool AllowThreadedLoad
        {
            set
            {
                m_bAllowThreadedLoad = value;
            }
        }
        #endregion

        #region private methods

        /// <summary>
        /// Counts as the same item only when both objects exist and either both have a dimension
        /// with the same DimensionID, or, when at least one has no dimension, both have a question
        /// with the same QuestionID. For example, if the old data has a dimension and the new data
        /// does not, the two are compared by their questions instead.
        /// </summary>
        private bool SameData(AnswerControlData data)
        {
            bool bSame = false;
            if (m_oAnswerControlData != null && data != null)
            {
                if (m_oAnswerControlData.SelectedDimension != null && data.SelectedDimension != null)
                {
                    if (m_oAnswerControlData.SelectedDimension.DimensionID == data.SelectedDimension
                            .DimensionID)
                    {
                        bSame = true;
                    }
                }
                else if (m_oAnswerControlData.SelectedQuestion != null && data.SelectedQuestion != null)
                {
                    if (m_oAnswerControlData.SelectedQuestion.QuestionID == data.SelectedQuestion
                            .QuestionID)
                    {
                        bSame = true;
                    }
                }
            }
            return bSame;
        } //SameData

        /// <summary>
        /// Rebuilds the list from m_oAnswerControlData. It stops any running worker, calls the
        /// loader for the current Type, optionally loads images in the background, then bolds the
        /// current answer and picks a default item to select and focus.
        /// </summary>
        private void LoadData(bool UseThreadForAnswers)
        {
            bool bUseThreadForImages = false;
            // Background image loading happens only when the owner allows it, the caller asks for
            // it, and the cache is empty. Reloading the same item keeps its cached images, so
            // those images are set inline.
            if (m_bAllowThreadedLoad & UseThreadForAnswers && imageListAnswers.Images.Count == 0)
            {
                bUseThreadForImages = true;
            }

            // The worker reaches the list through Invoke, which needs the UI thread to run the
            // call. Pumping messages with DoEvents lets those calls finish while the worker sees
            // the cancel request. The list is then cleared again, because the old worker was still
            // setting image keys on its items.
            if (backgroundWorker1.IsBusy)
            {
                backgroundWorker1.CancelAsync();
                while (backgroundWorker1.IsBusy)
                {
                    Application.DoEvents();
                }
                listViewAnswers.BeginUpdate();
                listViewAnswers.Items.Clear();
                listViewAnswers.EndUpdate();
            }
            ListViewItem DefaultAnswer = null;
            bool SelectedAnswerIsBlankAnswer = false;
            // Enabled is reset on every load, and some loaders turn it off again when the item is
            // locked or must not be resized.
            listViewAnswers.Enabled = true;
            if (m_oAnswerControlData != null)
            {
                // Makes sure the placeholder, missing and empty images are in the cache before any
                // loader assigns those keys to items.
                LoadEmptyAnswers();

                // Each Type has its own loader. WrappingCommentRoom only sets the title and adds
                // no items, and a Type not listed here leaves the list empty.
                switch (m_oAnswerControlData.Type)
                {
                    case AnswerControlDataTypes.WindowQuestion:
                    case AnswerControlDataTypes.GrillePatternQuestion:
                    case AnswerControlDataTypes.GrilleAppQuestion:
                    case AnswerControlDataTypes.WrappingQuestion:
                        if (m_oAnswerControlData.SelectedQuestion != null)
                        {
                            // Only the question loader reports a default answer. For every other
                            // Type, DefaultAnswer stays null until the fallback below picks one.
                            LoadAnswers(m_oAnswerControlData.SelectedQuestion, bUseThreadForImages, out DefaultAnswer, out SelectedAnswerIsBlankAnswer);
                        }
                        break;

                    case AnswerControlDataTypes.GrilleApp:
                        // The cast depends on the data object being the subclass that matches its
                        // Type. If it is not, the cast throws InvalidCastException.
                        LoadGrilleData((AnswerControlGrilleApp) m_oAnswerControlData, out SelectedAnswerIsBlankAnswer);
                        break;

                    case AnswerControlDataTypes.GrillePattern:
                        LoadGrilleData((AnswerControlGrillePattern) m_oAnswerControlData, out SelectedAnswerIsBlankAnswer);
                        break;

                    case AnswerControlDataTypes.WindowDimension:
                        if (m_oAnswerControlData.SelectedDimension != null)
                        {
                            LoadWAnswers(m_oAnswerControlData.SelectedDimension, bUseThreadForImages);
                        }
                        break;

                    case AnswerControlDataTypes.WSDimension:
                        if (m_oAnswerControlData.SelectedDimension != null)
                        {
                            LoadWSAnswers(m_oAnswerControlData.SelectedDimension, bUseThreadForImages);
                        }
                        break;

                    case AnswerControlDataTypes.WGDimension:
                        if (m_oAnswerControlData.SelectedDimension != null)
                        {
                            LoadWGAnswers(m_oAnswerControlData.SelectedDimension, bUseThreadForImages);
                        }
                        break;

                    case AnswerControlDataTypes.WindowFacing:
                        LoadWindowFacing();
                        break;

                    case AnswerControlDataTypes.WSFacing:
                        LoadWSFacing();
                        break;

                    case AnswerControlDataTypes.WSSizing:
                        LoadWSSizing();
                        break;

                    case AnswerControlDataTypes.WSStartXOverRide:
                        LoadWSStartXOverRide();
                        break;

                    case AnswerControlDataTypes.WSStartYOverRide:
                        LoadWSStartYOverRide();
                        break;

                    case AnswerControlDataTypes.WrappingCommentRoom:
                        // The title comes from the application configuration instead of from a
                        // question object.
                        SetActiveQuestion(m_oDECConfiguration.AppConfig.CommentRoomFieldTitle);
                        break;
                    case AnswerControlDataTypes.WGSizing:
                        LoadWGSizing();
                        break;
                }
            }

            // Starts the worker if it is idle. Otherwise it waits for the worker to finish,
            // pumping messages so that its Invoke calls can run, and then starts it.
            if (!backgroundWorker1.IsBusy & bUseThreadForImages)
            {
                LoadDataThread();
            }
            else if (bUseThreadForImages)
            {
                while (backgroundWorker1.IsBusy)
                {
                    Application.DoEvents();
                }
                LoadDataThread();
            }

            // Loaders mark the current answer by selecting it. The first selected item is bolded,
            // and that bold font is what later tells DetermineIfHitEnterVisible and DrawItem which
            // item is the current answer.
            bool bSelectedAnswerFound = false;
            foreach (ListViewItem item in listViewAnswers.Items)
            {
                if (item.Selected)
                {
                    item.Font = new System.Drawing.Font(item.Font, System.Drawing.FontStyle.Bold);
                    item.EnsureVisible();
                    item.Focused = true;
                    bSelectedAnswerFound = true;
                    break;
                }
            }
            // If no item holds the current answer and the loader gave no default, the first item
            // becomes the default. For example, a grille list with no selected app ends up with
            // its first app selected.
            if (!bSelectedAnswerFound && DefaultAnswer == null && listViewAnswers.Items.Count > 0)
            {
                DefaultAnswer = listViewAnswers.Items[0];
            }

            bool bItemFocused = false;
            // The default is selected when there is no current answer, or when the current answer
            // is the blank one. For example, if the current answer is blank and the default is a
            // named answer, the blank item stays bold but the default takes the selection, because
            // MultiSelect is off. The hint label then shows, because the selected item is not
            // bold.
            if (DefaultAnswer != null & (!bSelectedAnswerFound | SelectedAnswerIsBlankAnswer))
            {
                // Any exception thrown by Focus is swallowed, and the selection still goes ahead.
                if (!listViewAnswers.ContainsFocus)
                {
                    try
                    {
                        listViewAnswers.Focus();
                    }
                    catch
                    {
                    }
                }

                DefaultAnswer.EnsureVisible();
                DefaultAnswer.Selected = true;
                DefaultAnswer.Focused = true;

                DetermineIfHitEnterVisible();
                bItemFocused = true;
            }

            // With no default selected, the "hit enter" hint is hidden.
            if (!bItemFocused)
            {
                lblHitEnter.Visible = false;
            }
        } //LoadData		

        /// <summary>
        /// Runs the worker while the UI thread waits for it. The list is disabled and its painting
        /// is suspended during the wait, and the Invoke calls the worker makes are run by DoEvents
        /// inside the wait loop. Enabled is restored to its earlier value instead of true, so a
        /// loader that disabled the list keeps it disabled.
        /// </summary>
        private void LoadDataThread()
        {
            bool oldListViewEnabled = listViewAnswers.Enabled;
            listViewAnswers.Enabled = false;
            listViewAnswers.BeginUpdate();
            backgroundWorker1.RunWorkerAsync();

            while (backgroundWorker1.IsBusy)
            {
                Application.DoEvents();
            }
            listViewAnswers.Enabled = oldListViewEnabled;
            listViewAnswers.EndUpdate();
        }

        /// <summary>
        /// Offers Left and Right for the window whose ID is first in Windows, and selects whichever
        /// one matches that window's current facing. If no window is found, nothing is added.
        /// </summary>
        private void LoadWindowFacing()
        {
            if (m_oAnswerControlData != null)
            {
                AWindow oWindow = m_oDECConfiguration.WindowGroup.GetWindow(m_oAnswerControlData.Windows[0]);
                if (oWindow != null)
                {
                    // The title is a fixed English string and does not come from the resources.
                    SetActiveQuestion("Facing");
                    ListViewItem lvi = new ListViewItem();
                    lvi.Text = FacingTypes.Left.ToString();
                    lvi.Tag = FacingTypes.Left;
                    listViewAnswers.Items.Add(lvi);
                    if (oWindow.Facing == FacingTypes.Left)
                    {
                        lvi.Selected = true;
                    }
                    // Copies the facing image from the static list and sets the key on the item.
                    SetImage(lvi, FacingTypes.Left);

                    lvi = new ListViewItem();
                    lvi.Text = FacingTypes.Right.ToString();
                    lvi.Tag = FacingTypes.Right;
                    listViewAnswers.Items.Add(lvi);
                    if (oWindow.Facing == FacingTypes.Right)
                    {
                        lvi.Selected = true;
                    }
                    SetImage(lvi, FacingTypes.Right);
                }
            }
        } //LoadWindowFacing

        /// <summary>
        /// Same two facing items as for a single window, but the current value comes from the
        /// window set that WindowSetID identifies. If no window set has that ID, nothing is added.
        /// </summary>
        private void LoadWSFacing()
        {
            if (m_oAnswerControlData != null)
            {
                AWindowset oWindowSet = GetWindowSet(m_oAnswerControlData.WindowSetID);
                if (oWindowSet != null)
                {
                    SetActiveQuestion("Facing");
                    ListViewItem lvi = new ListViewItem();
                    lvi.Text = FacingTypes.Left.ToString();
                    lvi.Tag = FacingTypes.Left;
                    listViewAnswers.Items.Add(lvi);
                    if (oWindowSet.Facing == FacingTypes.Left)
                    {
                        lvi.Selected = true;
                    }
                    SetImage(lvi, FacingTypes.Left);

                    lvi = new ListViewItem();
                    lvi.Text = FacingTypes.Right.ToString();
                    lvi.Tag = FacingTypes.Right;
                    listViewAnswers.Items.Add(lvi);
                    if (oWindowSet.Facing == FacingTypes.Right)
                    {
                        lvi.Selected = true;
                    }
                    SetImage(lvi, FacingTypes.Right);
                }
            }
        } //LoadWSFacing

        /// <summary>
        /// Offers the two sizing choices for the window set. The selection is made by comparing
        /// each localized label with the label chosen from GrowSize. For example, GrowSize true
        /// gives the GrowAsNeeded label, so only the first item is selected.
        /// </summary>
        private void LoadWSSizing()
        {
            if (m_oAnswerControlData != null)
            {
                AWindowset oWindowSet = GetWindowSet(m_oAnswerControlData.WindowSetID);
                if (oWindowSet != null)
                {
                    SetActiveQuestion(WeltaRia.BusinessLogic.Resources.Strings.Sizing);
                    string value = oWindowSet.GrowSize ? WeltaRia.BusinessLogic.Resources.Strings.GrowAsNeeded : WeltaRia.BusinessLogic.Resources.Strings.KeepSize;

                    ListViewItem lvi = new ListViewItem();
                    lvi.Text = WeltaRia.BusinessLogic.Resources.Strings.GrowAsNeeded;
                    // This fixed string, not the localized text, is what GrowSizeChanged receives.
                    lvi.Tag = "Grow as needed";
                    listViewAnswers.Items.Add(lvi);
                    if (lvi.Text == value)
                    {
                        lvi.Selected = true;
                    }
                    // Copies the static image under the same key on each call, because the cache
                    // may have been cleared since the last load.
                    imageListAnswers.Images.Add(m_sGrowImage, imageListStatic.Images[m_sGrowImage]);
                    lvi.ImageKey = m_sGrowImage;

                    lvi = new ListViewItem();
                    lvi.Text = WeltaRia.BusinessLogic.Resources.Strings.KeepSize;
                    lvi.Tag = "Keep size";
                    listViewAnswers.Items.Add(lvi);
                    if (lvi.Text == value)
                    {
                        lvi.Selected = true;
                    }
                    imageListAnswers.Images.Add(m_sKeepSizeImage, imageListStatic.Images[m_sKeepSizeImage]);
                    lvi.ImageKey = m_sKeepSizeImage;
                }
            }
        } //LoadWSSizing

        /// <summary>
        /// Same two sizing items as for a window set, but GrowSize is read from the window group
        /// held in the data. Nothing is added if that group is null.
        /// </summary>
        private void LoadWGSizing()
        {
            if (m_oAnswerControlData != null)
            {
                if (m_oAnswerControlData.WindowGroup != null)
                {
                    SetActiveQuestion(WeltaRia.BusinessLogic.Resources.Strings.Sizing);
                    string value = m_oAnswerControlData.WindowGroup.GrowSize ? WeltaRia.BusinessLogic.Resources.Strings.GrowAsNeeded : WeltaRia.BusinessLogic.Resources.Strings.KeepSize;

                    ListViewItem lvi = new ListViewItem();
                    lvi.Text = WeltaRia.BusinessLogic.Resources.Strings.GrowAsNeeded;
                    lvi.Tag = "Grow as needed";
                    listViewAnswers.Items.Add(lvi);
                    if (lvi.Text == value)
                    {
                        lvi.Selected = true;
                    }
                    imageListAnswers.Images.Add(m_sGrowImage, imageListStatic.Images[m_sGrowImage]);
                    lvi.ImageKey = m_sGrowImage;

                    lvi = new ListViewItem();
                    lvi.Text = WeltaRia.BusinessLogic.Resources.Strings.KeepSize;
                    lvi.Tag = "Keep size";
                    listViewAnswers.Items.Add(lvi);
                    if (lvi.Text == value)
                    {
                        lvi.Selected = true;
                    }
                    imageListAnswers.Images.Add(m_sKeepSizeImage, imageListStatic.Images[m_sKeepSizeImage]);
                    lvi.ImageKey = m_sKeepSizeImage;
                }
            }
        } //LoadWGSizing

        /// <summary>
        /// Offers True and False for the window set's X offset override. The item text comes from
        /// bool.ToString, which gives "True" and "False", and the Tag holds the bool value itself.
        /// </summary>
        private void LoadWSStartXOverRide()
        {
            if (m_oAnswerControlData != null)
            {
                AWindowset oWindowSet = GetWindowSet(m_oAnswerControlData.WindowSetID);
                if (oWindowSet != null)
                {
                    SetActiveQuestion("Start X Override");

                    ListViewItem lvi = new ListViewItem();
                    lvi.Text = true.ToString();
                    lvi.Tag = true;
                    listViewAnswers.Items.Add(lvi);
                    if (oWindowSet.XOffSetOverRide == true)
                    {
                        lvi.Selected = true;
                    }
                    imageListAnswers.Images.Add(m_sTrueImage, imageListStatic.Images[m_sTrueImage]);
                    lvi.ImageKey = m_sTrueImage;

                    lvi = new ListViewItem();
                    lvi.Text = false.ToString();
                    lvi.Tag = false;
                    listViewAnswers.Items.Add(lvi);
                    if (oWindowSet.XOffSetOverRide == false)
                    {
                        lvi.Selected = true;
                    }
                    imageListAnswers.Images.Add(m_sFalseImage, imageListStatic.Images[m_sFalseImage]);
                    lvi.ImageKey = m_sFalseImage;
                }
            }//not null
        } //LoadWSStartXOverRide

        /// <summary>
        /// Same as the X override, but the selection follows YOffSetOverRide and
        /// StartYOverRideChanged receives the chosen value.
        /// </summary>
        private void LoadWSStartYOverRide()
        {
            if (m_oAnswerControlData != null)
            {
                AWindowset oWindowSet = GetWindowSet(m_oAnswerControlData.WindowSetID);
                if (oWindowSet != null)
                {
                    SetActiveQuestion("Start Y Override");
                    ListViewItem lvi = new ListViewItem();
                    lvi.Text = true.ToString();
                    lvi.Tag = true;
                    listViewAnswers.Items.Add(lvi);
                    if (oWindowSet.YOffSetOverRide == true)
                    {
                        lvi.Selected = true;
                    }
                    imageListAnswers.Images.Add(m_sTrueImage, imageListStatic.Images[m_sTrueImage]);
                    lvi.ImageKey = m_sTrueImage;

                    lvi = new ListViewItem();
                    lvi.Text = false.ToString();
                    lvi.Tag = false;
                    listViewAnswers.Items.Add(lvi);
                    if (oWindowSet.YOffSetOverRide == false)
                    {
                        lvi.Selected = true;
                    }
                    imageListAnswers.Images.Add(m_sFalseImage, imageListStatic.Images[m_sFalseImage]);
                    lvi.ImageKey = m_sFalseImage;
                }
            }//not null
        }//LoadWSStartYOverRide

        /// <summary>
        /// Lists the visible grille apps, matching the selection by GAI. The title is taken from
        /// the grille type question of the selected app's window, or of the first window in the
        /// data when there is no selected app, and is "Grille Type" when neither window has a
        /// grille question group. Each image is taken from the cache or loaded from the images
        /// folder; a file that is absent or fails to load gets the missing image, and an app with
        /// no help image gets the placeholder.
        /// </summary>
        private void LoadGrilleData(AnswerControlGrilleApp data, out bool SelectedAnswerIsBlankAnswer)
        {
            SelectedAnswerIsBlankAnswer = false;

            // When DisplayUnansweredAnswer is true, entries with a blank name are listed as well.
            // When it is false, they are hidden.
            bool bShowEmpty = m_oDECConfiguration.AppConfig.DisplayUnansweredAnswer;

            listViewAnswers.BeginUpdate();

            //populate answers
            string questionName = "Grille Type";
            AWindow window = null;
            if (data.SelectedGrilleApp != null)
            {
                window = data.SelectedGrilleApp.window;
            }
            if ((window == null) && (data.Windows != null) && (data.Windows.Count > 0))
            {
                window = m_oDECConfiguration.WindowGroup.GetWindow(data.Windows[0]);
            }
            if ((window != null) && (window.GrilleQuestionGroup != null))
            {
                questionName = window.GrilleQuestionGroup.GrilleTypeQuestion.DisplayName;
            }
            SetActiveQuestion(questionName);

            foreach (AGrilleApp oGrilleApp in data.GrilleApps)
            {
                if (oGrilleApp.Visible)
                {
                    // An entry counts as blank when its name is null or only whitespace.
                    if (bShowEmpty || (oGrilleApp.DisplayName != null && oGrilleApp.DisplayName.Trim().Length != 0))

                    {
                        ListViewItem lvi = new ListViewItem();
                        lvi.Text = oGrilleApp.DisplayName;
                        lvi.Tag = oGrilleApp;
                        lvi.ToolTipText = oGrilleApp.HelpDescription;
                        listViewAnswers.Items.Add(lvi);
                        if (data.SelectedGrilleApp != null && data.SelectedGrilleApp.GAI == oGrilleApp.GAI)
                        {
                            // Tells LoadData that the current choice is the blank entry, so that
                            // the default is still selected over it.
                            SelectedAnswerIsBlankAnswer = (oGrilleApp.DisplayName == null || oGrilleApp.DisplayName.Trim().Length == 0);
                            lvi.Selected = true;
                        }
                        if (oGrilleApp.HasHelp)
                        {
                            // The cache is keyed by the help image file name, so several entries
                            // that share one file load it only once.
                            if (imageListAnswers.Images.ContainsKey(oGrilleApp.HelpImage))
                            {
                                lvi.ImageKey = oGrilleApp.HelpImage;
                            }
                            else
                            {
                                if (File.Exists(m_sImageDirectory + "\\" + oGrilleApp.HelpImage))
                                {
                                    try
                                    {
                                        imageListAnswers.Images.Add(oGrilleApp.HelpImage, System.Drawing.Image.FromFile(m_sImageDirectory + "\\" + oGrilleApp.HelpImage));
                                        lvi.ImageKey = oGrilleApp.HelpImage;
                                        continue;
                                    }
                                    catch
                                    {
                                        // Any exception from reading the image file is caught, and
                                        // the entry shows the missing image.
                                        lvi.ImageKey = m_sMissingImage;
                                    }
                                }
                                else
                                {
                                    lvi.ImageKey = m_sMissingImage;
                                }
                            }
                        }
                        else
                        {
                            // An entry with no help image gets the placeholder image.
                            lvi.ImageKey = m_sNoImage;
                        }
                    }
                }
            }
            listViewAnswers.EndUpdate();
        } //LoadGrilleData

        /// <summary>
        /// Same steps as the grille app overload, but for grille patterns: the selection is matched
        /// by GPI, the title comes from the grille pattern question, and the fallback title is
        /// "Grille Pattern".
        /// </summary>
        private void LoadGrilleData(AnswerControlGrillePattern data, out bool SelectedAnswerIsBlankAnswer)
        {
            SelectedAnswerIsBlankAnswer = false;

            bool bShowEmpty = m_oDECConfiguration.AppConfig.DisplayUnansweredAnswer;

            listViewAnswers.BeginUpdate();

            //populate answers
            string questionName = "Grille Pattern";
            AWindow window = null;
            if (data.SelectedGrillePattern != null)
            {
                window = data.SelectedGrillePattern.window;
            }
            if ((window == null) && (data.Windows != null) && (data.Windows.Count > 0))
            {
                window = m_oDECConfiguration.WindowGroup.GetWindow(data.Windows[0]);
            }
            if ((window != null) && (window.GrilleQuestionGroup != null))
            {
                questionName = window.GrilleQuestionGroup.GrillePatternQuestion.DisplayName;
            }
            SetActiveQuestion(questionName);

            foreach (AGrillePattern oGrillePattern in data.GrillePatterns)
            {
                if (oGrillePattern.Visible)
                {
                    if (bShowEmpty || (oGrillePattern.DisplayName != null && oGrillePattern.DisplayName.Trim().Length != 0))

                    {
                        ListViewItem lvi = new ListViewItem();
                        lvi.Text = oGrillePattern.DisplayName;
                        lvi.Tag = oGrillePattern;
                        lvi.ToolTipText = oGrillePattern.HelpDescription;
                        listViewAnswers.Items.Add(lvi);
                        if (data.SelectedGrillePattern != null && data.SelectedGrillePattern.GPI == oGrillePattern.GPI)
                        {
                            SelectedAnswerIsBlankAnswer = (oGrillePattern.DisplayName == null || oGrillePattern.DisplayName.Trim().Length == 0);
                            lvi.Selected = true;
                        }
                        if (oGrillePattern.HasHelp)
                        {
                            if (imageListAnswers.Images.ContainsKey(oGrillePattern.HelpImage))
                            {
                                lvi.ImageKey = oGrillePattern.HelpImage;
                            }
                            else
                            {
                                if (File.Exists(m_sImageDirectory + "\\" + oGrillePattern.HelpImage))
                                {
                                    try
                                    {
                                        imageListAnswers.Images.Add(oGrillePattern.HelpImage, System.Drawing.Image.FromFile(m_sImageDirectory + "\\" + oGrillePattern.HelpImage));
                                        lvi.ImageKey = oGrillePattern.HelpImage;
                                    }
                                    catch
                                    {
                                        lvi.ImageKey = m_sMissingImage;
                                    }
                                }
                                else
                                {
                                    lvi.ImageKey = m_sMissingImage;
                                }
                            }
                        }
                        else
                        {
                            lvi.ImageKey = m_sNoImage;
                        }
                    }
                }
            }
            listViewAnswers.EndUpdate();
        } //LoadGrilleData

        /// <summary>
        /// Fills the list for a window dimension. Items are added only for dimensions with
        /// QuestionType Single; other types get only the title. The list is then disabled when the
        /// dimension is locked, when not all required units are selected, or when stacked units may
        /// not be resized.
        /// </summary>
        private void LoadWAnswers(Dimension oDimension, bool bUseThreadForImages)
        {
            bool bShowEmpty = m_oDECConfiguration.AppConfig.DisplayUnansweredAnswer;
            listViewAnswers.BeginUpdate();

            //populate answers
            if (oDimension != null)
            {
                SetActiveQuestion(oDimension.DisplayName);
                if (oDimension.QuestionType == QuestionTypes.Single)
                {
                    m_oHelperFunctions.ConvertForDisplay(
                        (oDimension.CurrentAnswer != null) ? oDimension.CurrentAnswer.DisplayName : "", oDimension);
                    // Enabled follows the lock here, and the checks below can only turn it off.
                    listViewAnswers.Enabled = (oDimension.Locked == false);

                    foreach (Answer oAnswer in oDimension.Answers)
                    {
                        if (oAnswer.Visible)
                        {
                            if (bShowEmpty || (oAnswer.IsBlankAnswer() == false))
                            {
                                DisplayAnswer oDisplayAnswer = oAnswer.CloneForDisplay();
                                // The display copy is converted using the selected dimension in
                                // the data, which is the dimension LoadData passes in.
                                m_oHelperFunctions.ConvertForDisplay(oDisplayAnswer, m_oAnswerControlData.SelectedDimension);
                                ListViewItem lvi = new ListViewItem();
                                lvi.Text = oDisplayAnswer.DisplayName;
                                lvi.Tag = oDisplayAnswer;
                                lvi.ToolTipText = oDisplayAnswer.HelpDescription;
                                listViewAnswers.Items.Add(lvi);
                                // When an answer has both an info link and its icon, a second
                                // tooltip line is added. It uses the answer's own message when one
                                // is defined, otherwise the application's default message, and
                                // nothing when the default is empty.
                                if (oDisplayAnswer.InfoLinkDefined()
                                    && oDisplayAnswer.InfoLinkIconDefined())
                                {
                                    if (oDisplayAnswer.InfoLinkToolTipMessageDefined())
                                    {
                                        lvi.ToolTipText += "\n" + oDisplayAnswer.InfoLinkToolTipMessage;
                                    }
                                    else if (!string.IsNullOrEmpty(m_oDECConfiguration.AppConfig.InfoLinkDefaultToolTipMessage))
                                    {
                                        lvi.ToolTipText += "\n" + m_oDECConfiguration.AppConfig.InfoLinkDefaultToolTipMessage;
                                    }
                                }
                                // This loader matches the current answer by ID, whereas the window
                                // set and window group loaders use Equals.
                                if (oDimension.CurrentAnswer != null && oAnswer.ID == oDimension.CurrentAnswer.ID)
                                {
                                    lvi.Selected = true;
                                }
                                // When images are threaded, this sets only the placeholder key,
                                // and the worker loads the real image later.
                                SetImage(lvi, oDisplayAnswer, bUseThreadForImages);
                            }
                        }
                    }
                }
                if (oDimension.RequireAllUnitsInWindowSetSelected)
                {
                    if (m_oHelperFunctions.AllUnitsSelected(m_oAnswerControlData.Windows, oDimension) == false)
                    {
                        listViewAnswers.Enabled = false;
                    }
                }

                // For example, with two window sets, AllowResizingOfStackedUnits false, no custom
                // mulling on the first set, and a Height dimension, the list is disabled unless
                // the current window set is center stacked.
                if (m_oDECConfiguration.WindowGroup.WindowSets.Count > 1)
                {
                    if (m_oDECConfiguration.AppConfig.AllowResizingOfStackedUnits == false && m_oDECConfiguration.WindowGroup.WindowSets[0].CustomMulling == false)
                    {
                        if (oDimension.MeasurementKind == MeasurementTypes.Height || oDimension.MeasurementKind == MeasurementTypes.Area)
                        {
                            if (IsCenterStacked() == false)
                            {
                                listViewAnswers.Enabled = false;
                            }
                        }
                    }
                }
            }
            listViewAnswers.EndUpdate();
        } //LoadWAnswers

        /// <summary>
        /// Fills the list for a window set dimension. A tip-to-tip mull type greater than zero
        /// disables the list regardless of the lock, and height and area dimensions in a group of
        /// several window sets are then limited further.
        /// </summary>
        private void LoadWSAnswers(Dimension oDimension, bool bUseThreadForImages)
        {
            bool bShowEmpty = m_oDECConfiguration.AppConfig.DisplayUnansweredAnswer;
            listViewAnswers.BeginUpdate();

            //populate answers
            if (oDimension != null)
            {
                SetActiveQuestion(oDimension.DisplayName);
                AWindowset oWindowSet = GetWindowSet(m_oAnswerControlData.WindowSetID);
                if (oDimension.QuestionType == QuestionTypes.Single)
                {
                    m_oHelperFunctions.ConvertForDisplay((oDimension.CurrentAnswer != null) ? oDimension.CurrentAnswer.DisplayName : "", oDimension);

                    // Any of these four tip-to-tip types disables the list, even when the
                    // dimension is not locked.
                    if ((oWindowSet.TipToTipType == TipToTipTypes.ThinMullGt0) ||
                        (oWindowSet.TipToTipType == TipToTipTypes.NailingFlangeMullGt0) ||
                        (oWindowSet.TipToTipType == TipToTipTypes.AluminumShimMullGt0) ||
                        (oWindowSet.TipToTipType == TipToTipTypes.MediumMullGt0))
                    {
                        listViewAnswers.Enabled = false;
                    }
                    else
                    {
                        listViewAnswers.Enabled = (oDimension.Locked == false);
                    }

                    foreach (Answer oAnswer in oDimension.Answers)
                    {
                        if (oAnswer.Visible)
                        {
                            if (bShowEmpty || (oAnswer.IsBlankAnswer() == false))
                            {
                                DisplayAnswer oDisplayAnswer = oAnswer.CloneForDisplay();
                                m_oHelperFunctions.ConvertForDisplay(oDisplayAnswer, m_oAnswerControlData.SelectedDimension);
                                ListViewItem lvi = new ListViewItem();
                                lvi.Text = oDisplayAnswer.DisplayName;
                                lvi.Tag = oDisplayAnswer;
                                lvi.ToolTipText = oDisplayAnswer.HelpDescription;
                                listViewAnswers.Items.Add(lvi);
                                if (oDisplayAnswer.InfoLinkDefined()
                                    && oDisplayAnswer.InfoLinkIconDefined())
                                {
                                    if (oDisplayAnswer.InfoLinkToolTipMessageDefined())
                                    {
                                        lvi.ToolTipText += "\n" + oDisplayAnswer.InfoLinkToolTipMessage;
                                    }
                                    else if (!string.IsNullOrEmpty(m_oDECConfiguration.AppConfig.InfoLinkDefaultToolTipMessage))
                                    {
                                        lvi.ToolTipText += "\n" + m_oDECConfiguration.AppConfig.InfoLinkDefaultToolTipMessage;
                                    }
                                }
                                // Selection uses Equals with the dimension's current answer.
                                if (oAnswer.Equals(oDimension.CurrentAnswer))
                                {
                                    lvi.Selected = true;
                                }
                                SetImage(lvi, oDisplayAnswer, bUseThreadForImages);
                            }
                        }
                    }
                }
                // This check comes after the lock and tip to tip checks; for height and area the
                // setting can disable the list, but never re-enables a locked or fixed dimension.
                if (m_oDECConfiguration.WindowGroup.WindowSets.Count > 1)
                {
                    // Unlike LoadWAnswers, this reads CustomMulling from this window set instead
                    // of the first one. For example, with resizing allowed, an unlocked Height
                    // dimension stays enabled unless the tip-to-tip check has already disabled it.
                    if (oWindowSet.CustomMulling == false)
                    {
                        if (oDimension.MeasurementKind == MeasurementTypes.Height || oDimension.MeasurementKind == MeasurementTypes.Area)
                        {
                            if (m_oDECConfiguration.AppConfig.AllowResizingOfStackedUnits == false)
                            {
                                listViewAnswers.Enabled = false;
                            }
                            else
                            {
                                listViewAnswers.Enabled = listViewAnswers.Enabled && (oDimension.Locked == false);
                            }
                        }
                    }
                }
            }
            listViewAnswers.EndUpdate();
        } //LoadWSAnswers

        /// <summary>
        /// Fills the list for a window group dimension. The same tip-to-tip test is made on the
        /// group held in the data, but there is no check on stacked units or on all units being
        /// selected.
        /// </summary>
        private void LoadWGAnswers(Dimension oDimension, bool bUseThreadForImages)
        {
            bool bShowEmpty = m_oDECConfiguration.AppConfig.DisplayUnansweredAnswer;
            listViewAnswers.BeginUpdate();

            //populate answers
            if (oDimension != null)
            {
                SetActiveQuestion(oDimension.DisplayName);
                if (oDimension.QuestionType == QuestionTypes.Single)
                {
                    m_oHelperFunctions.ConvertForDisplay(
                        (oDimension.CurrentAnswer != null) ? oDimension.CurrentAnswer.DisplayName : "", oDimension);

                    if ((m_oAnswerControlData.WindowGroup.TipToTipType == TipToTipTypes.ThinMullGt0) ||
                        (m_oAnswerControlData.WindowGroup.TipToTipType == TipToTipTypes.NailingFlangeMullGt0) ||
                        (m_oAnswerControlData.WindowGroup.TipToTipType == TipToTipTypes.AluminumShimMullGt0) ||
                        (m_oAnswerControlData.WindowGroup.TipToTipType == TipToTipTypes.MediumMullGt0))
                    {
                        listViewAnswers.Enabled = false;
                    }
                    else
                    {
                        listViewAnswers.Enabled = (oDimension.Locked == false);
                    }

                    foreach (Answer oAnswer in oDimension.Answers)
                    {
                        if (oAnswer.Visible)
                        {
                            if (bShowEmpty || (oAnswer.IsBlankAnswer() == false))
                            {
                                DisplayAnswer oDisplayAnswer = oAnswer.CloneForDisplay();
                                m_oHelperFunctions.ConvertForDisplay(oDisplayAnswer, m_oAnswerControlData.SelectedDimension);
                                ListViewItem lvi = new ListViewItem();
                                lvi.Text = oDisplayAnswer.DisplayName;
                                lvi.Tag = oDisplayAnswer;
                                lvi.ToolTipText = oDisplayAnswer.HelpDescription;
                                listViewAnswers.Items.Add(lvi);
                                if (oDisplayAnswer.InfoLinkDefined()
                                    && oDisplayAnswer.InfoLinkIconDefined())
                                {
                                    if (oDisplayAnswer.InfoLinkToolTipMessageDefined())
                                    {
                                        lvi.ToolTipText += "\n" + oDisplayAnswer.InfoLinkToolTipMessage;
                                    }
                                    else if (!string.IsNullOrEmpty(m_oDECConfiguration.AppConfig.InfoLinkDefaultToolTipMessage))
                                    {
                                        lvi.ToolTipText += "\n" + m_oDECConfiguration.AppConfig.InfoLinkDefaultToolTipMessage;
                                    }
                                }
                                if (oAnswer.Equals(oDimension.CurrentAnswer))
                                {
                                    lvi.Selected = true;
                                }
                                SetImage(lvi, oDisplayAnswer, bUseThreadForImages);
                            }
                        }
                    }
                }
            }
            listViewAnswers.EndUpdate();
        } //LoadWGAnswers

        /// <summary>
        /// Fills the list for a question and reports the default answer item and whether the
        /// current answer is blank. Continuous answers keep their text unchanged, while Single
        /// answers are converted for display. Enabled is set from the question's lock after the
        /// fill.
        /// </summary>
        private void LoadAnswers(Question question, bool bUseThreadForImages, out ListViewItem DefaultAnswer, out bool SelectedAnswerIsBlankAnswer)
        {
            SelectedAnswerIsBlankAnswer = false;

            bool bShowEmpty = m_oDECConfiguration.AppConfig.DisplayUnansweredAnswer;

            DefaultAnswer = null;
            listViewAnswers.BeginUpdate();

            //populate answers
            SetActiveQuestion(question.DisplayName);
            QuestionTypes qt = question.QuestionType;
            string sDefaultAnswer = question.DefaultAnswer;
            switch (qt)
            {
                case QuestionTypes.Continuous:
                    foreach (Answer oAnswer in question.Answers)
                    {
                        if (oAnswer.Visible)
                        {
                            if (bShowEmpty || (oAnswer.IsBlankAnswer() == false))
                            {
                                DisplayAnswer oDisplayAnswer = oAnswer.CloneForDisplay();
                                ListViewItem lvi = new ListViewItem();
                                lvi.Text = oDisplayAnswer.DisplayName;
                                lvi.Tag = oDisplayAnswer;
                                lvi.ToolTipText = oDisplayAnswer.HelpDescription;
                                if (oDisplayAnswer.InfoLinkDefined()
                                    && oDisplayAnswer.InfoLinkIconDefined())
                                {
                                    if (oDisplayAnswer.InfoLinkToolTipMessageDefined())
                                    {
                                        lvi.ToolTipText += "\n" + oDisplayAnswer.InfoLinkToolTipMessage;
                                    }
                                    else if (!string.IsNullOrEmpty(m_oDECConfiguration.AppConfig.InfoLinkDefaultToolTipMessage))
                                    {
                                        lvi.ToolTipText += "\n" + m_oDECConfiguration.AppConfig.InfoLinkDefaultToolTipMessage;
                                    }
                                }
                                // Marks the current answer and notes whether it is the blank one,
                                // which lets LoadData select the default over it.
                                if (oAnswer.Equals(question.CurrentAnswer))
                                {
                                    SelectedAnswerIsBlankAnswer = oAnswer.IsBlankAnswer();
                                    lvi.Selected = true;
                                }
                                SetImage(lvi, oDisplayAnswer, bUseThreadForImages);
                                // Only the first answer that matches the default is kept.
                                if (DefaultAnswer == null && oAnswer.IsDefaultAnswer(sDefaultAnswer, qt))
                                {
                                    DefaultAnswer = lvi;
                                }
                                // When ApplyUnansweredInsteadOfDefaultAnswer is set, the default
                                // item is moved to the front. For example, answers A, B (the
                                // default) and C are listed as B, A, C.
                                if (m_oDECConfiguration.AppConfig.ApplyUnansweredInsteadOfDefaultAnswer && DefaultAnswer == lvi)
                                {
                                    listViewAnswers.Items.Insert(0, lvi);
                                }
                                else
                                {
                                    listViewAnswers.Items.Add(lvi);
                                }
                            }
                        }
                    }
                    break;

                case QuestionTypes.Single:
                    foreach (Answer oAnswer in question.Answers)
                    {
                        if (oAnswer.Visible)
                        {
                            if (bShowEmpty || (oAnswer.IsBlankAnswer() == false))
                            {
                                DisplayAnswer oDisplayAnswer = oAnswer.CloneForDisplay();
                                m_oHelperFunctions.ConvertForDisplay(oDisplayAnswer, question);
                                ListViewItem lvi = new ListViewItem();
                                lvi.Text = oDisplayAnswer.DisplayName;
                                lvi.Tag = oDisplayAnswer;
                                lvi.ToolTipText = oDisplayAnswer.HelpDescription;
                                if (oDisplayAnswer.InfoLinkDefined()
                                    && oDisplayAnswer.InfoLinkIconDefined())
                                {
                                    if (oDisplayAnswer.InfoLinkToolTipMessageDefined())
                                    {
                                        lvi.ToolTipText += "\n" + oDisplayAnswer.InfoLinkToolTipMessage;
                                    }
                                    else if (!string.IsNullOrEmpty(m_oDECConfiguration.AppConfig.InfoLinkDefaultToolTipMessage))
                                    {
                                        lvi.ToolTipText += "\n" + m_oDECConfiguration.AppConfig.InfoLinkDefaultToolTipMessage;
                                    }
                                }
                                if (oAnswer.Equals(question.CurrentAnswer))
                                {
                                    SelectedAnswerIsBlankAnswer = oAnswer.IsBlankAnswer();
                                    lvi.Selected = true;
                                }
                                SetImage(lvi, oDisplayAnswer, bUseThreadForImages);
                                if (DefaultAnswer == null)
                                {
                                    if (oAnswer.IsDefaultAnswer(sDefaultAnswer, qt))
                                    {
                                        DefaultAnswer = lvi;
                                    }
                                }
                                if (m_oDECConfiguration.AppConfig.ApplyUnansweredInsteadOfDefaultAnswer && DefaultAnswer == lvi)
                                {
                                    listViewAnswers.Items.Insert(0, lvi);
                                }
                                else
                                {
                                    listViewAnswers.Items.Add(lvi);
                                }
                            }
                        }
                    }
                    break;
            }

            listViewAnswers.EndUpdate();
            // This replaces the Enabled value that LoadData set before calling the loader. The
            // check on all units selected can then only turn it off.
            listViewAnswers.Enabled = !(question.Locked);
            if (question.RequireAllUnitsInWindowSetSelected)
            {
                if (m_oHelperFunctions.AllUnitsSelected(
                    m_oAnswerControlData.Windows, question, m_oAnswerControlData.SelectedQuestionGroup) == false)
                {
                    listViewAnswers.Enabled = false;
                }
            }
        } //LoadAnswers

        /// <summary>
        /// Copies the left or right facing image from the static list and assigns it to the item.
        /// Any other facing value leaves the item without an image.
        /// </summary>
        private void SetImage(ListViewItem lvi, FacingTypes type)
        {
            if (type == FacingTypes.Left)
            {
                imageListAnswers.Images.Add(m_sLeftFacingImage, imageListStatic.Images[m_sLeftFacingImage]);
                lvi.ImageKey = m_sLeftFacingImage;
            }
            else if (type == FacingTypes.Right)
            {
                imageListAnswers.Images.Add(m_sRightFacingImage, imageListStatic.Images[m_sRightFacingImage]);
                lvi.ImageKey = m_sRightFacingImage;
            }
        } //SetImage

        /// <summary>
        /// Sets an answer item's image. When SetEmptyImage is true, it sets only the placeholder,
        /// which is the first pass of a threaded load; the worker later calls it again with false.
        /// The cache key is the help image name, followed by the info icon name when the answer has
        /// both an info link and an icon, so that the version with the icon is cached apart from
        /// the plain one.
        /// </summary>
        private void SetImage(ListViewItem lvi, DisplayAnswer answer, bool SetEmptyImage)
        {
            if (SetEmptyImage)
            {
                lvi.ImageKey = m_eEmptyImage;
                return;
            }

            if (answer.HasHelp)
            {
                // On the worker thread, every access to the image cache or to an item goes through
                // Invoke. Invoke blocks until the UI thread, waiting in LoadDataThread's DoEvents
                // loop, runs the call.
                if (this.InvokeRequired)
                {
                    GetPropertyDelegateByName d = new GetPropertyDelegateByName(this.IsAnswerInList);
                    object[] paramsd = new object[] { answer.HelpImage + ((answer.InfoLinkIconDefined() && answer.InfoLinkDefined()) ? answer.InfoLinkIconURL : string.Empty) };
                    bool containsKey = (bool)(this.Invoke(d, paramsd));

                    // For example, help image "a.jpg" with info icon "i.png" gives the key
                    // "a.jpgi.png".
                    string keyName = answer.HelpImage + ((answer.InfoLinkIconDefined() && answer.InfoLinkDefined()) ? answer.InfoLinkIconURL : string.Empty);
                    if (containsKey)
                    {
                        SetImageKeyDelegate setKeyd = new SetImageKeyDelegate(this.SetImageKey);
                        object[] paramsKey = new object[] { lvi, keyName };
                        this.Invoke(setKeyd, paramsKey);
                    }
                    else
                    {
                        // File.Exists does not touch the control, so it runs directly on the
                        // worker thread.
                        if (File.Exists(m_sImageDirectory + "\\" + answer.HelpImage))
                        {
                            object[] paramLoad = new object[] { answer.HelpImage, (answer != null && answer.InfoLinkIconDefined() && answer.InfoLinkDefined()) ? answer.InfoLinkIconURL : string.Empty };
                            try
                            {
                                SetPropertyDelegate loadAnswerImage = new SetPropertyDelegate(this.LoadAnswerImage);
                                // Invoke rethrows on this thread any exception that
                                // LoadAnswerImage throws, so an unreadable file falls into the
                                // catch below and the item gets the missing image.
                                this.Invoke(loadAnswerImage, paramLoad);
                                SetImageKeyDelegate setKeyd = new SetImageKeyDelegate(this.SetImageKey);
                                object[] paramsKey = new object[] { lvi, keyName };
                                this.Invoke(setKeyd, paramsKey);
                            }
                            catch
                            {
                                SetImageKeyDelegate setKeyd = new SetImageKeyDelegate(this.SetImageKey);
                                object[] paramsKey = new object[] { lvi, m_sMissingImage };
                                this.Invoke(setKeyd, paramsKey);
                            }
                        }
                        else
                        {
                            SetImageKeyDelegate setKeyd = new SetImageKeyDelegate(this.SetImageKey);
                            object[] paramsKey = new object[] { lvi, m_sMissingImage };
                            this.Invoke(setKeyd, paramsKey);
                        }
                    }
                }
                else
                {
                    // On the UI thread, the same steps run directly without marshalling.
                    string keyName = answer.HelpImage + (answer.InfoLinkIconDefined() && answer.InfoLinkDefined() ? answer.InfoLinkIconURL : string.Empty);
                    if (imageListAnswers.Images.ContainsKey(keyName))
                    {
                        lvi.ImageKey = keyName;
                    }
                    else
                    {
                        if (File.Exists(m_sImageDirectory + "\\" + answer.HelpImage))
                        {
                            try
                            {
                                // The info icon is drawn as a 30 by 30 square in the bottom-right
                                // corner of the help image. For example, on a 200 by 150 image it
                                // covers x 170 to 200 and y 120 to 150; MouseClick tests a 40
                                // pixel square in the same corner to detect clicks on it.
                                if (answer.InfoLinkIconDefined() && answer.InfoLinkDefined())
                                {
                                    System.Drawing.Image img = System.Drawing.Image.FromFile(m_sImageDirectory + "\\" + answer.HelpImage);
                                    System.Drawing.Graphics graph = System.Drawing.Graphics.FromImage(img);
                                    System.Drawing.Image infoImg = System.Drawing.Image.FromFile(m_sImageDirectory + "\\" + answer.InfoLinkIconURL);
                                    graph.DrawImage(infoImg, img.Width - 30, img.Height - 30, 30, 30);
                                    if (!imageListAnswers.Images.ContainsKey(answer.HelpImage + answer.InfoLinkIconURL))
                                    {
                                        imageListAnswers.Images.Add(answer.HelpImage + answer.InfoLinkIconURL, img);
                                    }
                                    lvi.ImageKey = answer.HelpImage + answer.InfoLinkIconURL;
                                    graph.Dispose();
                                    img.Dispose();
                                    infoImg.Dispose();
                                }
                                else
                                {
                                    imageListAnswers.Images.Add(answer.HelpImage, System.Drawing.Image.FromFile(m_sImageDirectory + "\\" + answer.HelpImage));
                                    lvi.ImageKey = answer.HelpImage;
                                }
                            }
                            catch
                            {
                                // Any exception while loading or drawing leaves the item with the
                                // missing image.
                                lvi.ImageKey = m_sMissingImage;
                            }
                        }
                        else
                        {
                            lvi.ImageKey = m_sMissingImage;
                        }
                    }
                }
            }
            else
            {
                // An answer with no help image gets the placeholder, through Invoke when the call
                // comes from the worker thread.
                if (this.InvokeRequired)
                {
                    SetImageKeyDelegate setKeyd = new SetImageKeyDelegate(this.SetImageKey);
                    object[] paramsKey = new object[] { lvi, m_sNoImage };
                    this.Invoke(setKeyd, paramsKey);
                }
                else
                {
                    lvi.ImageKey = m_sNoImage;
                }
            }
        }
        /// <summary>
        /// Called through Invoke from the worker. It returns object so that it matches
        /// GetPropertyDelegateByName, and the caller unboxes the bool.
        /// </summary>
        public object IsAnswerInList(string name)
        {
            return imageListAnswers.Images.ContainsKey(name);
        }

        /// <summary>
        /// UI-thread half of the worker's image load. It loads the help image, and when an info
        /// icon name is given it draws that icon in the corner and caches the result under the name
        /// followed by the icon name. Exceptions are not caught here; they return to the worker
        /// through Invoke.
        /// </summary>
        public void LoadAnswerImage(string name, string infoLinkIconName)
        {
            string keyName = name;
            if (!string.IsNullOrEmpty(infoLinkIconName))
            {
                System.Drawing.Image img = System.Drawing.Image.FromFile(m_sImageDirectory + "\\" + name);
                string fullInfoImgPath = m_sImageDirectory + "\\" + infoLinkIconName;
                System.Drawing.Graphics graph = System.Drawing.Graphics.FromImage(img);
                System.Drawing.Image infoImg = System.Drawing.Image.FromFile(fullInfoImgPath);
                graph.DrawImage(infoImg, img.Width - 30, img.Height - 30, 30, 30);

                imageListAnswers.Images.Add(keyName + infoLinkIconName, img);

                img.Dispose();
                infoImg.Dispose();
                graph.Dispose();
            }
            else
            {
                imageListAnswers.Images.Add(name, System.Drawing.Image.FromFile(m_sImageDirectory + "\\" + name));
            }
        }

        /// <summary>
        /// Lets the worker set an item's image key on the UI thread through Invoke.
        /// </summary>
        public void SetImageKey(ListViewItem item, string key)
        {
            item.ImageKey = key;
        }

        /// <summary>
        /// Adds the three placeholder images, each at most once, because the cache may survive
        /// reloads when ClearSelections keeps the images.
        /// </summary>
        private void LoadEmptyAnswers()
        {
            if (!imageListAnswers.Images.ContainsKey(m_sNoImage))
            {
                imageListAnswers.Images.Add(m_sNoImage, imageListStatic.Images[m_sNoImage]);
            }
            if (!imageListAnswers.Images.ContainsKey(m_sMissingImage))
            {
                imageListAnswers.Images.Add(m_sMissingImage, imageListStatic.Images[m_sMissingImage]);
            }
            if (!imageListAnswers.Images.ContainsKey(m_eEmptyImage))
            {
                imageListAnswers.Images.Add(m_eEmptyImage, imageListStatic.Images[m_eEmptyImage]);
            }
        }

        /// <summary>
        /// Linear search of the group's window sets by ID; returns null when none matches.
        /// </summary>
        private AWindowset GetWindowSet(Guid ID)
        {
            foreach (AWindowset oWindowSet in m_oDECConfiguration.WindowGroup.WindowSets)
            {
                if (oWindowSet.ID == ID)
                {
                    return oWindowSet;
                }
            }
            return null;
        }

        /// <summary>
        /// Returns false when the data has no window set ID, and otherwise the CenterStacked flag
        /// of that set.
        /// </summary>
        private bool IsCenterStacked()
        {
            bool bCenterStack = false;
            if (m_oAnswerControlData.WindowSetID != Guid.Empty)
            {
                AWindowset oWindowSet = GetWindowSet(m_oAnswerControlData.WindowSetID);
                bCenterStack = oWindowSet.CenterStacked;
            }
            return bCenterStack;
        } //IsCenterStacked

        /// <summary>
        /// Sends the title to the host if anyone subscribes.
        /// </summary>
        private void SetActiveQuestion(string DisplayName)
        {
            if (ActiveQuestionSet != null)
            {
                ActiveQuestionSet(DisplayName);
            }
        }

        /// <summary>
        /// The hint shows when the selected item is not bold, meaning the selection differs from
        /// the current answer, and it hides when the current answer is selected. With nothing
        /// selected, its visibility is left as it was.
        /// </summary>
        private void DetermineIfHitEnterVisible()
        {
            if (listViewAnswers.SelectedItems.Count > 0)
            {
                bool oldValue = false;
                if (!listViewAnswers.SelectedItems[0].Font.Bold)
                {
                    oldValue = true;
                }
                lblHitEnter.Visible = oldValue;
            }
        }

        #endregion

        #region control events

        /// <summary>
        /// Selection changes made while loading or while raising a choice do not update the hint.
        /// </summary>
        private void listViewAnswers_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (!(m_bLoading || m_bSettingData))
            {
                DetermineIfHitEnterVisible();
            }
        }

        /// <summary>
        /// Passes F6, F7 and F8 to the host while the list has focus.
        /// </summary>
        private void listViewAnswers_KeyDown(object sender, KeyEventArgs e)
        {
            Keys eKey = e.KeyCode;
            {
                if (eKey == Keys.F6 || eKey == Keys.F7 || eKey == Keys.F8)
                {
                    if (UserKeyDown != null)
                    {
                        UserKeyDown(e.KeyCode);
                    }
                }
            }
        }

        /// <summary>
        /// Enter, which arrives as a carriage return, or Space chooses the selected item. Nothing
        /// happens when no item is selected.
        /// </summary>
        private void listViewAnswers_KeyPress(object sender, KeyPressEventArgs e)
        {
            char key = e.KeyChar;
            if (key == '\r' || key == ' ')
            {
                if (listViewAnswers.SelectedItems.Count > 0)
                {
                    ChooseItem(listViewAnswers.SelectedItems[0]);
                }
            }
        }

        /// <summary>
        /// A left double click on an item hides the hint and chooses that item. Clicks on empty
        /// space are ignored.
        /// </summary>
        private void listViewAnswers_MouseDoubleClick(object sender, MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Left)
            {
                ListViewItem lvi = listViewAnswers.GetItemAt(e.X, e.Y);
                if (lvi != null)
                {
                    lblHitEnter.Visible = false;
                    ChooseItem(lvi);
                }
            }
        }

        /// <summary>
        /// A left click chooses the item under the pointer, unless the click lands in the 40 by 40
        /// square at the bottom-right of an answer whose info icon is defined. For example, for
        /// bounds Left 10, Width 100, Top 20 and Height 120, that square spans x 70 to 110 and y
        /// 100 to 140.
        /// </summary>
        private void listViewAnswers_MouseClick(object sender, MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Left)
            {
                int x = e.X;
                int y = e.Y;

                ListViewItem lvi = listViewAnswers.GetItemAt(x, y);
                bool infoSelected = false;
                if (lvi != null)
                {
                    DisplayAnswer displayAnswer = null;
                    // This is an exact type comparison; items for facing, sizing, overrides and
                    // grille entries carry other Tag types and skip the info check.
                    if (lvi.Tag.GetType() == typeof(DisplayAnswer))
                    {
                        displayAnswer = (DisplayAnswer)lvi.Tag;
                    }

                    if (displayAnswer != null && displayAnswer.InfoLinkIconDefined())
                    {
                        int infoBoxLeft = lvi.Bounds.Left + lvi.Bounds.Width;
                        int infoBoxLeftMinusSpace = infoBoxLeft - 40;
                        int infoBoxTop = lvi.Bounds.Top + lvi.Bounds.Height;
                        int infoBoxTopMinusSpace = infoBoxTop - 40;
                        infoSelected = (x <= infoBoxLeft && x >= infoBoxLeftMinusSpace
                            && y <= infoBoxTop && y >= infoBoxTopMinusSpace);
                    }

                    // A click in the corner opens the viewer only when the link is also defined;
                    // with an icon but no link the click does nothing.
                    if (!infoSelected)
                    {
                        lblHitEnter.Visible = false;
                        ChooseItem(lvi);
                    }
                    else if (displayAnswer.InfoLinkDefined()
                        && displayAnswer.InfoLinkIconDefined())
                    {
                        // Opens the info link viewer with the link, the application configuration,
                        // the parent form and its icon, and the images folder.
                        InfoLinkViewerForm.LaunchInfoLinkViewerForm(displayAnswer.InfoLinkURL, 
                            m_oDECConfiguration.AppConfig, ParentForm, ParentForm.Icon, m_sImageDirectory, null);
                    }
                }
            }
        }

        /// <summary>
        /// Draws each item in the normal way. A bold item, which marks the current answer, also
        /// gets a 3 pixel dark blue border around its bounds.
        /// </summary>
        private void listViewAnswers_DrawItem(object sender, DrawListViewItemEventArgs e)
        {
            e.DrawDefault = true;
            if (e.Item.Font.Bold)
            {
                System.Drawing.Color color = System.Drawing.Pens.DarkBlue.Color;
                float width = 3;
                System.Drawing.Pen pen = new System.Drawing.Pen(color, width);
                e.Graphics.DrawRectangle(pen, e.Bounds);
            }
        }

        #endregion

        #region private methods

        /// <summary>
        /// Raises the event that matches the data's Type, using the item's Tag cast to the type
        /// that the matching loader stored there. It does nothing while loading or while an earlier
        /// choice is still being raised, because a handler may call SelectData and rebuild the
        /// list.
        /// </summary>
        private void ChooseItem(ListViewItem lvi)
        {
            if (!(m_bLoading || m_bSettingData))
            {
                m_bSettingData = true;
                if (m_oAnswerControlData != null)
                {
                    switch (m_oAnswerControlData.Type)
                    {
                        case AnswerControlDataTypes.WindowQuestion:
                        case AnswerControlDataTypes.WindowDimension:
                        case AnswerControlDataTypes.WSDimension:
                        case AnswerControlDataTypes.WGDimension:
                        case AnswerControlDataTypes.GrillePatternQuestion:
                        case AnswerControlDataTypes.GrilleAppQuestion:
                        case AnswerControlDataTypes.WrappingQuestion:
                            if (AnswerChanged != null)
                            {
                                // For every question and dimension Type, the loaders store a
                                // DisplayAnswer in the Tag.
                                DisplayAnswer da = (DisplayAnswer)lvi.Tag;
                                AnswerChanged(da.ID);
                            }
                            break;

                        case AnswerControlDataTypes.GrilleApp:
                            if (GrilleAppChanged != null)
                            {
                                GrilleAppChanged(((AGrilleApp) lvi.Tag).GAI);
                            }
                            break;

                        case AnswerControlDataTypes.GrillePattern:
                            if (GrillePatternChanged != null)
                            {
                                GrillePatternChanged(((AGrillePattern) lvi.Tag).GPI);
                            }
                            break;

                        case AnswerControlDataTypes.WindowFacing:
                        case AnswerControlDataTypes.WSFacing:
                            if (FacingChanged != null)
                            {
                                FacingChanged((FacingTypes) lvi.Tag);
                            }
                            break;

                        case AnswerControlDataTypes.WSSizing:
                        case AnswerControlDataTypes.WGSizing:
                            if (GrowSizeChanged != null)
                            {
                                // The Tag is the fixed English sizing string set by the sizing
                                // loaders.
                                GrowSizeChanged((string) lvi.Tag);
                            }
                            break;

                        case AnswerControlDataTypes.WSStartXOverRide:
                            if (StartXOverRideChanged != null)
                            {
                                StartXOverRideChanged((bool) lvi.Tag);
                            }
                            break;

                        case AnswerControlDataTypes.WSStartYOverRide:
                            if (StartYOverRideChanged != null)
                            {
                                StartYOverRideChanged((bool) lvi.Tag);
                            }
                            break;
                    }
                }
                // Reset once the event has returned, so that later choices are handled again.
                m_bSettingData = false;
            }
        }

        /// <summary>
        /// Runs on the worker thread. It reads the item count and each item through Invoke and
        /// replaces the placeholder on each answer item by calling SetImage with false. It checks
        /// for cancellation before each item, and does nothing when the control has no window
        /// handle, since Invoke needs one.
        /// </summary>
        private void backgroundWorker1_DoWork(object sender, System.ComponentModel.DoWorkEventArgs e)
        {
            if (this.IsHandleCreated)
            {
                System.ComponentModel.BackgroundWorker worker = (System.ComponentModel.BackgroundWorker)sender;
                GetPropertyDelegate d = new GetPropertyDelegate(this.GetListViewItemCount);
                // The count is read once. GetListViewItem returns null for an index past the
                // current count, so items removed during the loop are skipped.
                int count = (int)(this.Invoke(d));

                for (int i = 0; i < count; i++)
                {
                    if (worker.CancellationPending)
                    {
                        return;
                    }

                    GetPropertyDelegateByIndex d2 = new GetPropertyDelegateByIndex(this.GetListViewItem);
                    object[] paramsd2 = new object[] { i };

                    object lvis = this.Invoke(d2, paramsd2);

                    ListViewItem lvi = (ListViewItem)lvis;
                    if (lvi != null)
                    {
                        if (lvi.Tag != null)
                        {
                            // Only answer items had placeholders set; the other Tag types already
                            // carry their final image.
                            if (lvi.Tag is DisplayAnswer)
                            {
                                DisplayAnswer displayAnswer = (DisplayAnswer)lvi.Tag;
                                SetImage(lvi, displayAnswer, false);
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Returns the count boxed as object so that it matches GetPropertyDelegate for Invoke.
        /// </summary>
        public object GetListViewItemCount()
        {
            return listViewAnswers.Items.Count;
        }

        /// <summary>
        /// Returns null instead of throwing when the list has shrunk below the index.
        /// </summary>
        public ListViewItem GetListViewItem(int index)
        {
            if (listViewAnswers.Items.Count > index)
            {
                return listViewAnswers.Items[index];
            }
            return null;
        }

        /// <summary>
        /// These delegate types let the worker call the methods above through Control.Invoke.
        /// </summary>
        private delegate object GetPropertyDelegate();

        private delegate object GetPropertyDelegateByIndex(int index);

        private delegate object GetPropertyDelegateByName(string name);

        private delegate void SetImageKeyDelegate(ListViewItem item, string key);

        private delegate void SetPropertyDelegate(string name, string infolinkIconName);
        #endregion


        /// <summary>
        /// Passes the same three function keys to the host when the control itself, and not the
        /// list, gets the key press.
        /// </summary>
        private void AnswerImageControl_KeyDown(object sender, KeyEventArgs e)
        {
            Keys eKey = e.KeyCode;
            {
                if (eKey == Keys.F6 || eKey == Keys.F7 || eKey == Keys.F8)
                {
                    if (UserKeyDown != null)
                    {
                        UserKeyDown(e.KeyCode);
                    }
                }
            }
        }

        #region control disposal

        /// <summary>
        /// Detaches the list handlers and releases the designer's components, which hold
        /// imageListAnswers because the designer created it with that container. The static image
        /// list is released as well.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                listViewAnswers.KeyPress -= new KeyPressEventHandler(listViewAnswers_KeyPress);
                listViewAnswers.MouseClick -= new MouseEventHandler(listViewAnswers_MouseClick);
                listViewAnswers.MouseDoubleClick -= new MouseEventHandler(listViewAnswers_MouseDoubleClick);
                listViewAnswers.KeyDown -= new KeyEventHandler(listViewAnswers_KeyDown);

                if (components != null)
                {
                    components.Dispose();
                }
                if (imageListStatic != null)
                {
                    imageListStatic.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        #endregion
    }
}
