/*
 * Draws one mull window group of a window group in a render control, chosen by Selected from the
 * group given to Initialize. Update is the only redraw path and passes three gates. While
 * SkipUpdates is set, the request is dropped and not remembered. While Hidden is set, the request
 * is noted and run when the control is shown again. An out-of-range Selected draws nothing. The
 * remaining properties pass their values straight to the render control, and the control's own
 * ImageRotation event relays rotation from it.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using DorroTo.RenderControl;
using DorroTo.RenderControl.Primes;
using WeltaRia;

namespace WeltaRia.Wrap
{
    /// <summary>
    /// The wrapping's drawing (used by the DEC screen, like the window group's DrawControl): the selected mull group's
    /// drawing in a render control. Updates wait while they are skipped, and one asked for while the control is hidden
    /// runs when it is shown again.
    /// </summary>
    public class WrapDrawControl : UserControl
    {
        /// <summary>
        /// The float parameter named Image carries the rotation angle from the render control.
        /// </summary>
        public delegate void OnImageRotationHandler(float Image);
        public event OnImageRotationHandler ImageRotation;

        private RenderControl drawControl1;
        private AWindowGroup oWG;
        /// <summary>
        /// Starts at 0, so the first mull group is drawn unless Selected changes it.
        /// </summary>
        private int m_iSelected;
        /// <summary>
        /// Requests made while this is true are lost; clearing it does not redraw, so the caller
        /// must call Update again.
        /// </summary>
        private bool m_SkipUpdates;
        private bool m_Hidden;
        /// <summary>
        /// Set when Update is called while the control is hidden, and cleared when the control is
        /// shown again.
        /// </summary>
        private bool m_UpdateCalledWhileHidden;

        public WrapDrawControl()
        {
            drawControl1 = new RenderControl();
            drawControl1.Dock = DockStyle.Fill;
            // Forwards the render control's rotation to this control's own ImageRotation event, if
            // anyone subscribes.
            drawControl1.OnImageRotation += new RenderControl.OnImageRotationHandler(delegate(float angle) { if (ImageRotation != null) ImageRotation(angle); });
            Controls.Add(drawControl1);
        }

        public void Initialize(AWindowGroup oWG)
        {
            this.oWG = oWG;
        }

        /// <summary>The index of the mull group whose wrapping is drawn.</summary>
        public int Selected
        {
            get { return m_iSelected; }
            set
            {
                m_iSelected = value;
                Update();
            }
        }

        public bool SkipUpdates
        {
            set { m_SkipUpdates = value; }
        }

        public bool Hidden
        {
            set
            {
                // m_Hidden is cleared before Update runs, otherwise Update would just note the
                // request again. For example, set Hidden to true, call Update (which sets the
                // flag), then set Hidden to false: both fields are cleared and the drawing
                // happens. Showing the control with no pending request only clears m_Hidden.
                if (m_Hidden && !value && m_UpdateCalledWhileHidden)
                {
                    m_Hidden = false;
                    m_UpdateCalledWhileHidden = false;
                    Update();
                }
                m_Hidden = value;
            }
        }

        /// <summary>
        /// The new modifier hides Control.Update only, so a call made through a Control reference
        /// runs the base method and skips these gates.
        /// </summary>
        public new void Update()
        {
            if (m_SkipUpdates)
            {
                return;
            }
            if (m_Hidden)
            {
                m_UpdateCalledWhileHidden = true;
                return;
            }
            // Also guards against mullWindowGroups shrinking after a recalculation. When the index
            // is -1 or is at or beyond Count, the previous drawing stays on screen.
            if (oWG == null || m_iSelected < 0 || m_iSelected >= oWG.mullWindowGroups.Count)
            {
                return;
            }
            // Replaces the render control's content with the selected group's prime containers,
            // then repaints it.
            drawControl1.PrimeContainers = oWG.mullWindowGroups[m_iSelected].GetPrimeContainers();
            drawControl1.Refresh();
        }

        public void SetRotationAngle(float Angle)
        {
            drawControl1.SetRotationAngle(Angle);
        }

        public string CustomRenderBackground
        {
            set { drawControl1.CustomBackgroundImage = value; }
        }

        public bool GrilleCopyMirrorOptionVisible
        {
            get { return drawControl1.GrilleCopyMirrorOptionVisible; }
            set { drawControl1.GrilleCopyMirrorOptionVisible = value; }
        }

        public WindowFillOptions WindowFillOption
        {
            set { drawControl1.WindowFillOption = value; }
        }

        public Color WindowFillInnerColor
        {
            set { drawControl1.WindowFillInnerColor = value; }
        }

        public Color WindowFillOuterColor
        {
            set { drawControl1.WindowFillOuterColor = value; }
        }

        public Color LineColorInsteadOfWhite
        {
            set { drawControl1.LineColorInsteadOfWhite = value; }
        }

        public Color FallbackBackgroundColor
        {
            set { drawControl1.FallbackBackgroundColor = value; }
        }
    }
}
