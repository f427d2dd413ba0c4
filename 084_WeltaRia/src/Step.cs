using System;
using System.Runtime.Remoting;

namespace WeltaRia
{
    /***********************************************************************\
    **    Step represents one step within a whole grille design.           **
    **    This object is a part of the recursive operation of grille       **
    **    design section within paradigm plus. A Step will contain         **
    **    window objects. The Sums of all objects within the window as     **
    **    well as some special sums and calculations are contained within  **
    **    the window. Grille bars are also contained within this object.   **
    \***********************************************************************/
    public class Step : MarshalByRefObject
    {
        #region Data Members
        /// <summary>
        /// saves a window
        /// </summary>
        AWindow owindow;
        /// <summary>
        /// saves a glass in the design
        /// </summary>
        Glass oglass;
        /// <summary>
        /// Holds the window set number
        /// </summary>
        int iwsnum;
        /// <summary>
        /// Holds the step number in the design
        /// </summary>
        int istepnum;
        /// <summary>
        /// Holds the row the step belongs to
        /// </summary>
        int irowid;

        #endregion

        #region Ctor
        /// <summary>
        ///  Default constructor creates an instance of a step
        /// </summary>
        public Step(){}
        /// <summary>
        /// Returning null gives the remoting lease no expiry, so a proxy held in another
        /// application domain keeps reaching this object for as long as its own domain is loaded.
        /// </summary>
        public override object InitializeLifetimeService()
        {
            return null; // give it a lifetime of infinity
        }
        #endregion

        #region Public Properties

        /// <summary>
        /// window variable gets or set the name of an existing window hook
        /// </summary>

        public AWindow window
        {
            // The window is stored as given with no null check. GetFirstStepWithBars reads it, so
            // a step with a null window throws there.
            set
            {
                this.owindow = value;
            }

            get
            {
                return this.owindow;
            }
        }

        /// <summary>
        /// Glass object gets or set the name of an existing glass hook
        /// </summary>
        public Glass glass
        {
            // Any Glass may be stored here, including a TDLGlass.
            set
            {
                this.oglass = value;
            }

            get
            {
                return this.oglass;
            }
        }

        /// <summary>
        /// Define what a windowSet belongs to
        /// </summary>
        public int WindowSetNumber
        {
            // WindowSetNumber, StepNumber and RowNumber are plain stored values that default to
            // zero. Nothing here checks their range or uniqueness.
            set
            {
                this.iwsnum = value;
            }

            get
            {
                return this.iwsnum;
            }
        }

        /// <summary>
        /// StepNumber associated with the StepList
        /// </summary>
        public int StepNumber
        {
            set
            {
                this.istepnum = value;
            }

            get
            {
                return this.istepnum;
            }
        }

        /// <summary>
        /// Row number associated with the step
        /// </summary>
        public int RowNumber
        {
            set
            {
                this.irowid = value;
            }

            get
            {
                return this.irowid;
            }
        }
        #endregion

    }// end class Step
}// end namespace WeltaRia
