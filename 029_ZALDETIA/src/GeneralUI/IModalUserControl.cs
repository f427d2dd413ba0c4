namespace ZALDETIA.GeneralUI {
    public interface IModalUserControl {
        /// <summary>
        /// Signalled when the hosted control finishes, so a waiting caller can resume after the
        /// modal dialog closes.
        /// </summary>
        System.Threading.ManualResetEvent ResetEvent { get; }
        /// <summary>
        /// Null leaves the dialog at its own size; a value sizes it by this height to width ratio.
        /// </summary>
        double? ExpandToHeightWidthRatio { get;  }
        /// <summary>
        /// this method is implemented in this interface, which is implemented the container classes for the
        /// usercontrols.  The purpose of this method is to provide a way in the BG3000 Touch Quote UI where the
        /// modal dialogs can be gracefully cancelled, as all of the modal dialogs are, by design, supposed to
        /// be closed by using the buttons in the modal dialogs.  There is no user click outside the boundary
        /// event handled by default, and this had been a pain point for a while.  Now this interface method
        /// is added, and will be called from the Spinner framework if any user clicks on the window that 
        /// internally hosts the modal dialogs.
        /// </summary>
        void HandleClickOutsideBounds();
    }
}
