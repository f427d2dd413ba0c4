/*
 * A WPF user control that hosts two drawing views and shows one at a time: a Windows Forms
 * RenderControl placed in windowsFormsHostDrawing, and the ctrlRenderControl3D element. Setting
 * PrimeContainers chooses the view by checking whether the list holds 3D primes. It then passes
 * the list to that view, redraws it, and collapses the other view, handing it an empty list. Most
 * properties and events forward only to the 2D control, while selection events and active items go
 * to both. The m_bDisplaying3DDrawing flag records which view is showing, and Redraw and
 * SelectedImageIDs use it to pick their target.
 */
using DorroTo.RenderControl.Primes;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;

namespace DorroTo.RenderControl
{
	/// <summary>
	/// Interaction logic for RenderControlContainer.xaml
	/// </summary>
	public partial class RenderControlContainer : UserControl
	{
		#region Events
		/// <summary>
		/// The add and remove accessors attach handlers directly to the 2D control, so these events
		/// never come from the 3D view.
		/// </summary>
		public event RenderControl.DXFGenerationHandler BeforeDXFGeneration
		{
			add { m_ctrlRenderControl.BeforeDXFGeneration += value; }
			remove { m_ctrlRenderControl.BeforeDXFGeneration -= value; }
		}
		public event RenderControl.DXFGenerationHandler AfterDXFGeneration
		{
			add { m_ctrlRenderControl.AfterDXFGeneration += value; }
			remove { m_ctrlRenderControl.AfterDXFGeneration -= value; }
		}
		/// <summary>
		/// Handlers are attached to both controls, so they fire whichever view is showing, and
		/// removal must detach from both to match.
		/// </summary>
		public event RenderControl.BeforeSelectedOrUnselectedImageHandler BeforeSelectedOrUnselectedImage
		{
			add { m_ctrlRenderControl.BeforeSelectedOrUnselectedImage += value; ctrlRenderControl3D.BeforeSelectedOrUnselectedImage += value; }
			remove { m_ctrlRenderControl.BeforeSelectedOrUnselectedImage -= value; ctrlRenderControl3D.BeforeSelectedOrUnselectedImage -= value; }
		}
		public event RenderControl.OnSelectedImagesHandler OnSelectedImages
		{
			add { m_ctrlRenderControl.OnSelectedImages += value; ctrlRenderControl3D.OnSelectedImages += value; }
			remove { m_ctrlRenderControl.OnSelectedImages -= value; ctrlRenderControl3D.OnSelectedImages -= value; }
		}
		public event RenderControl.OnImageRotationHandler OnImageRotation
		{
			add { m_ctrlRenderControl.OnImageRotation += value; }
			remove { m_ctrlRenderControl.OnImageRotation -= value; }
		}
		public event EventHandler<CustomMenuItemClickedEventArgs> CustomMenuItemClicked
		{
			add { m_ctrlRenderControl.CustomMenuItemClicked += value; }
			remove { m_ctrlRenderControl.CustomMenuItemClicked -= value; }
		}
        #endregion
        #region Properties

        /// <summary>
        /// Only InitializeRenderControl sets this, and nothing in this class reads it.
        /// </summary>
        public bool RenderControlInitialized { get ; private set ; }

		public ArrayList PrimeContainers
		{
			get { return m_lPrimeContainers; }
			set
			{
				m_lPrimeContainers = value;
				// A null or empty list takes the 2D branch, so clearing the containers switches
				// the display back to the 2D control.
				if (m_lPrimeContainers != null && m_lPrimeContainers.Count > 0 &&
					PrimeContainerList.Contains3DPrimes(m_lPrimeContainers))
				{
					ctrlRenderControl3D.PrimeContainers = m_lPrimeContainers;
					ctrlRenderControl3D.Redraw();
					// This collapses the Forms host and gives the 2D control a new empty
					// ArrayList, so the hidden view no longer holds the previous drawing.
					SetRenderControl3DVisible(true);
				}
				else
				{
					m_ctrlRenderControl.PrimeContainers = m_lPrimeContainers;
					m_ctrlRenderControl.Redraw();
					SetRenderControlVisible(true);
				}
			}
		}
		[System.ComponentModel.Browsable(false)]
		public byte NotHotOpacity
		{
			get { return m_ctrlRenderControl.NotHotOpacity; }
			// The 2D control takes the raw byte, while the 3D control takes a fraction of 255, for
			// example 128 / 255 ≈ 0.502. The getter reports only the 2D value.
			set { m_ctrlRenderControl.NotHotOpacity = value; ctrlRenderControl3D.NotHotOpacity = (double)value / (double)byte.MaxValue; }
		}
		public bool AllowRotation
		{
			get { return m_ctrlRenderControl.AllowRotation; }
			set { m_ctrlRenderControl.AllowRotation = value; }
		}
		public string CustomBackgroundImage
		{
			// This is write-only and reaches only the 2D control.
			set
			{
				if (m_ctrlRenderControl != null)
				{
					m_ctrlRenderControl.CustomBackgroundImage = value;
				}
			}
		}
		[System.ComponentModel.Browsable(false)]
        public Color HotColor
        {
            get { return m_ctrlRenderControl.HotColor; }
            set { m_ctrlRenderControl.HotColor = value; }
        }
        public bool HideDimensions
        {
            get { return m_ctrlRenderControl.HideDimensions; }
            set { m_ctrlRenderControl.HideDimensions = value; }
        }
		[System.ComponentModel.Browsable(false)]
		public WindowFillOptions WindowFillOption
		{
			get { return m_ctrlRenderControl.WindowFillOption; }
			set { m_ctrlRenderControl.WindowFillOption = value; }
		}
		[System.ComponentModel.Browsable(false)]
		public Color WindowFillInnerColor
		{
			get { return m_ctrlRenderControl.WindowFillInnerColor; }
			set { m_ctrlRenderControl.WindowFillInnerColor = value; }
		}
		[System.ComponentModel.Browsable(false)]
		public Color WindowFillOuterColor
		{
			get { return m_ctrlRenderControl.WindowFillOuterColor; }
			set { m_ctrlRenderControl.WindowFillOuterColor = value; }
		}
		[System.ComponentModel.Browsable(false)]
		public bool WindowFillWithHotColor
		{
			get { return m_ctrlRenderControl.WindowFillWithHotColor; }
			set { m_ctrlRenderControl.WindowFillWithHotColor = value; }
		}

		[System.ComponentModel.Browsable(false)]
		public Color LineColorInsteadOfWhite
		{
			get { return m_ctrlRenderControl.LineColorInsteadOfWhite; }
			set { m_ctrlRenderControl.LineColorInsteadOfWhite = value; }
		}
		/// <summary>
		/// When something is hot, this is the color that will be used for the normal background.
		/// </summary>
		public Color FallbackBackgroundColor
		{
			get { return m_ctrlRenderControl.FallbackBackgroundColor; }
			set { m_ctrlRenderControl.FallbackBackgroundColor = value; }
		}
		/// <summary>
		/// This always reads and writes the 2D control, even while the 3D view is showing.
		/// </summary>
		public Guid SelectedImageID
		{
			get { return m_ctrlRenderControl.SelectedImageID; }
			set { m_ctrlRenderControl.SelectedImageID = value; }
		}
		public List<Guid> SelectedImageIDs
		{
			get
			{
				// Each call returns a new list copied from the visible view, so changing the
				// result does not change either control's selection.
				if (m_bDisplaying3DDrawing)
					return new List<Guid>(ctrlRenderControl3D.SelectedImageIDs);
				else
					return new List<Guid>(m_ctrlRenderControl.SelectedImageIDs);
			}
		}
		public bool ImageRotated
		{
			get { return m_ctrlRenderControl.ImageRotated; }
        }
        #endregion
        #region Member variables
        ArrayList m_lPrimeContainers;
		private RenderControl m_ctrlRenderControl;
		/// <summary>
		/// This stays false until a list with 3D primes is assigned, and SetRenderControlVisible
		/// resets it.
		/// </summary>
		bool m_bDisplaying3DDrawing = false;
		#endregion
		#region Methods
		public RenderControlContainer()
		{
			// InitializeComponent must run first so that windowsFormsHostDrawing exists before the
			// new control becomes its Child. Fill docking makes the control track the host's size.
			InitializeComponent();

			m_ctrlRenderControl = new RenderControl();
			m_ctrlRenderControl.Dock = System.Windows.Forms.DockStyle.Fill;
			m_ctrlRenderControl.Name = "drawingRenderControl";
			m_ctrlRenderControl.TabStop = false;
			windowsFormsHostDrawing.Child = m_ctrlRenderControl;
		}
		/// <summary>
		/// Each setting is copied onto the 2D control only, and ctrlRenderControl3D receives none
		/// of them.
		/// </summary>
		public void InitializeRenderControl(RenderControlConstructionParameters renderControlParameters)
		{
			m_ctrlRenderControl.SkipDuplicateCustomBackgroundSettings = renderControlParameters.SkipDuplicateCustomBackgroundSettings;
			m_ctrlRenderControl.RemoveLeadingSpace = renderControlParameters.RemoveLeadingSpace;
			m_ctrlRenderControl.HideDimensions = renderControlParameters.HideDimensions;
			m_ctrlRenderControl.HideTextPrimes = renderControlParameters.HideTextPrimes;
			m_ctrlRenderControl.DisableHotSelect = renderControlParameters.DisableHotSelect;
			m_ctrlRenderControl.AllowRotation = renderControlParameters.AllowRotation;
			m_ctrlRenderControl.MultiSelect = renderControlParameters.MultiSelect;
			m_ctrlRenderControl.HotColor = renderControlParameters.HotColor;
			m_ctrlRenderControl.GrilleCopyMirrorOptionVisible = renderControlParameters.GrilleCopyMirrorOptionVisible;
			RenderControlInitialized = true;
		}
		public void Redraw()
		{
			if (m_bDisplaying3DDrawing)
				ctrlRenderControl3D.Redraw();
			else
				m_ctrlRenderControl.Redraw();
		}

		/// <summary>
		/// Both views get the same IDs, so the active items carry over when PrimeContainers
		/// switches the visible view.
		/// </summary>
		public void SetActiveImageItems(List<Guid> windowIDs)
		{
			m_ctrlRenderControl.SetActiveImageItems(windowIDs);
			ctrlRenderControl3D.SetActiveImageItems(windowIDs);
		}
		/// <summary>
		/// The hosted Forms control is disposed before the host that contains it.
		/// </summary>
		public void Dispose()
		{
			// need to dispose of the controls and how they are hosted...
			m_ctrlRenderControl.Dispose();
			windowsFormsHostDrawing.Dispose();
		}
		/// <summary>
		/// Passing true shows the 2D host and passing false shows the 3D view. In both cases the
		/// hidden control's containers are replaced with an empty ArrayList rather than null.
		/// </summary>
		private void SetRenderControlVisible(bool visible)
		{
			if(visible)
			{
				windowsFormsHostDrawing.Visibility = System.Windows.Visibility.Visible;
				ctrlRenderControl3D.Visibility = System.Windows.Visibility.Collapsed;
				ctrlRenderControl3D.PrimeContainers = new ArrayList();
				m_bDisplaying3DDrawing = false;
			}
			else
			{
				windowsFormsHostDrawing.Visibility = System.Windows.Visibility.Collapsed;
				m_ctrlRenderControl.PrimeContainers = new ArrayList();
				ctrlRenderControl3D.Visibility = System.Windows.Visibility.Visible;
				m_bDisplaying3DDrawing = true;
			}
		}

        /// <summary>
        /// This inverts its argument, so passing false shows the 2D control and passing true shows
        /// the 3D view.
        /// </summary>
        private void SetRenderControl3DVisible(bool visible)
        {
            SetRenderControlVisible(!visible);
        }
        #endregion
    }

	/// <summary>
	/// A settings bag read once by InitializeRenderControl. Any property left unset keeps its
	/// default, which is false for the flags and the default Color for HotColor.
	/// </summary>
	public class RenderControlConstructionParameters
	{
		public bool SkipDuplicateCustomBackgroundSettings { get; set; }
		public bool RemoveLeadingSpace { get; set; }
		public bool HideDimensions { get; set; }
		public bool HideTextPrimes { get; set; }
		public bool DisableHotSelect { get; set; }
		public bool AllowRotation { get; set; }
		public bool MultiSelect { get; set; }
		public Color HotColor { get; set; }
		public bool GrilleCopyMirrorOptionVisible { get; set; }

		public RenderControlConstructionParameters() { }
	}
}
