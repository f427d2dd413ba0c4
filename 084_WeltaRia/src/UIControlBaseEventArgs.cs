/*
 * Two event argument types carry the before and after values of a change: one holds the old and
 * new Image, the other the old and new image path string.
 */
using System;
using System.Drawing;

namespace WeltaRia
{
    #region AppliedImageChangedEventArgs
    public class AppliedImageChangedEventArgs : EventArgs
    {
        private Image m_oOldImage = null;
        private Image m_oNewImage = null;

        public AppliedImageChangedEventArgs(Image NewOldImage, Image NewNewImage)
        {
            this.OldImage = NewOldImage;
            this.NewImage = NewNewImage;
        }
        public Image OldImage
        {
            get { return m_oOldImage; }
            // The setter is protected, so after construction only this class or a subclass can
            // change the value; handlers can only read it.
            protected set { m_oOldImage = value; }
        }
        public Image NewImage
        {
            get { return m_oNewImage; }
            protected set { m_oNewImage = value; }
        }
    }

    public class AppliedImagePathChangedEventArgs : EventArgs
    {
        /// <summary>
        /// Starts as an empty string, but the constructor overwrites it with whatever is passed,
        /// null included.
        /// </summary>
        private string m_sOldImagePath = string.Empty;
        private string m_sNewImagePath = string.Empty;

        public AppliedImagePathChangedEventArgs(string NewOldImagePath, string NewNewImagePath)
        {
            this.OldImagePath = NewOldImagePath;
            this.NewImagePath = NewNewImagePath;
        }
        public string OldImagePath
        {
            get { return m_sOldImagePath; }
            protected set { m_sOldImagePath = value; }
        }
        public string NewImagePath
        {
            get { return m_sNewImagePath; }
            protected set { m_sNewImagePath = value; }
        }
    }
    #endregion
}
