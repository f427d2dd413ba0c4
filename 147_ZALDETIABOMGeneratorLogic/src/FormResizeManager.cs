/*
 * Scales a stored set of controls in proportion when a form changes size. SetFormControls, or the
 * constructor that takes a collection, records the controls. The caller then sets BaseSize and
 * NewSize, and RecalculateProportions multiplies each control's current location and size by
 * NewSize / BaseSize on each axis. Because it scales the controls' current geometry, BaseSize must
 * be the size they are laid out for at the moment of the call.
 */
using System;
using System.Collections;
using System.Windows.Forms;
using System.Drawing;

namespace ZALDETIA.BOMGenerator.Logic
{
    public class FormResizeManager
    {
        #region Properties
        public Size BaseSize
        {
            get { return oBaseSize; }
            set { oBaseSize = value; }
        }
        public Size NewSize
        {
            get { return oNewSize; }
            set { oNewSize = value; }
        }
        public Size MinimumSize
        {
            get { return oMinimumSize; }
            set { oMinimumSize = value; }
        }
        #endregion

        #region Private Members
        private ArrayList oControls;
		private Size oBaseSize;
		private Size oNewSize;
		private	Size oMinimumSize;
		private float fWidthRatio;
		private float fHeightRatio;
        #endregion

		#region Class Constructors
		public FormResizeManager()
		{
		}

		public FormResizeManager(System.Windows.Forms.Control.ControlCollection FormControls)
			: this()
		{
			SetFormControls(FormControls);
		}
		#endregion

		/// <summary>
		/// Example: BaseSize 800x600 and NewSize 1000x0 give a width ratio of 1.25. A control at X
		/// 80 with width 200 moves to X 100 with width 250, while the zero height skips vertical
		/// scaling. Calling it again without updating BaseSize scales by 1.25 once more.
		/// </summary>
		public void RecalculateProportions()
		{
			fWidthRatio = 1.0f;
			fHeightRatio = 1.0f;
			RecalculateOldToNewWidthRatio();
			RecalculateOldToNewHeightRatio();
			// oControls is only created by SetFormControls, so that must have run before this
			// loop.
			foreach(Control oControl in oControls)
			{
				Point oNewLocation = new Point(oControl.Location.X, oControl.Location.Y);
				Size oNewSize = new Size(oControl.Size.Width, oControl.Size.Height);
				if(this.oNewSize.Width > 0)
				{
					oNewLocation.X = (int)Math.Round(oControl.Location.X * fWidthRatio);
					oNewSize.Width = (int)Math.Round(oControl.Width * fWidthRatio);
				}
				if(this.oNewSize.Height > 0)
				{
					oNewLocation.Y = (int)Math.Round(oControl.Location.Y * fHeightRatio);
					oNewSize.Height = (int)Math.Round(oControl.Height * fHeightRatio);
				}
				oControl.Location = oNewLocation;
				oControl.Size = oNewSize;
			}
		}

		public void SetFormControls(System.Windows.Forms.Control.ControlCollection FormControls)
		{
			// Each call replaces the earlier snapshot. Controls added to the form later, and
			// nested child controls, are not included.
			oControls = new ArrayList();
			foreach(Control oControl in FormControls)
			{
				oControls.Add(oControl);
			}
		}

		Size GetMinimumSize(System.Windows.Forms.Control.ControlCollection ControlPool)
		{
			Size MinimunSize = new Size();
			int iMaxX = int.MinValue;
			int iMaxY = int.MinValue;
			foreach(Control oControl in ControlPool)
			{
				if(oControl.Location.X > iMaxX) iMaxX=oControl.Location.X;
				if(oControl.Location.Y > iMaxY) iMaxY=oControl.Location.Y;
			}
			return MinimunSize;
		}

		        #region Private Methods
        private void RecalculateOldToNewWidthRatio()
        { fWidthRatio = ((float)oNewSize.Width / (float)oBaseSize.Width); }
        private void RecalculateOldToNewHeightRatio()
        { fHeightRatio = ((float)oNewSize.Height / (float)oBaseSize.Height); }
        private float GetWidthRatioForControl(Control SourceControl)
        { return SourceControl.Width / oNewSize.Width;	}
        private float GetHeightRatioForControl(Control SourceControl)
        { return SourceControl.Height / oNewSize.Height; }
        #endregion

    }
}
