/*
 * Declares the abstract grille engine and the option types passed to its copy and mirror calls.
 * The engine is remotable through MarshalByRefObject and holds the window sets, the windows and a
 * step list with a current step. It declares how grille apps, grille patterns and connection
 * points are applied to one window, one window set or all window sets. Its only bodies are an
 * unlimited lifetime and an empty, overridable Dispose. CopyGrilleOptions carries four flags that
 * all start true; MirrorGrilleOptions carries none.
 */
using System;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary;
using System.Collections;
using ZALDETIA.User;

namespace WeltaRia
{
    /// <summary>
    /// Summary description for AGrilleEngine.
    /// </summary>
    public abstract class AGrilleEngine
        : System.MarshalByRefObject
    {
        #region Instance Properties

        public abstract ParadigmPerformanceList paradigmPerformanceList { get; set; }
        public abstract Hashtable PropertyBag { get; set; }

        public abstract object ParadigmPlusAppConfig { get; set; }
        public abstract ParadigmPlusAppConfig ParadigmPlusAppConfigTyped { get; }
        public abstract bool RemoteMode { get; set; }
        public abstract bool DebugMode { get; set; }

        public abstract MIREVELLibrary LibraryObject { get; set; }
        public abstract ClientInfo clientInfo { get; set; }
        public abstract WindowSetList WindowSets { get; set; }
        public abstract WindowList Windows { get; set; }
        public abstract StepList Steps { get; set; }
        public abstract Step CurrentStep { get; set; }
        public abstract EmailMessageList EmailMessages { get; set; }

        // Responsible for creating the Step list that will guide the User
        // through the application.
        public abstract void SetupSteps();

        // Method is responsible for applying the GrilleApps in the ProductApp.
        public abstract void ApplyGrilles();

        // Traverse through the list of steps
        public abstract void GetNextStep();

        // Traverse through the list of steps
        public abstract void GetPreviousStep();
        
        // Traverse through the list of steps
        public abstract bool IsLastStep();
        
        // Traverse through the list of steps
        public abstract bool IsFirstStep();

        // Returns ValidateGrilleBarsTruncation used with GrilleApp
        public abstract GrilleBarList ValidateGrilleBarsTruncation(GrilleBarList truncatedBars, AWindow window );

        // Returns all of the bars belonging to the given glass.
        public abstract GrilleBarList VerticalGrilleBars();
        /// <summary>
        /// These overloads take a window, a glass, or both as the scope for the bars returned.
        /// </summary>
        public abstract GrilleBarList VerticalGrilleBars(AWindow window);
        public abstract GrilleBarList VerticalGrilleBars(Glass glass);
        public abstract GrilleBarList VerticalGrilleBars(AWindow window, Glass glass);

        // Returns all of the bars belonging to the given glass.
        public abstract GrilleBarList HorizontalGrilleBars();
        public abstract GrilleBarList HorizontalGrilleBars(AWindow window);
        public abstract GrilleBarList HorizontalGrilleBars(Glass glass);
        public abstract GrilleBarList HorizontalGrilleBars(AWindow window, Glass glass);

        /// <summary>
        /// Grille apps can be applied at three scopes: a single window, one window set, or every
        /// window set. Each call reports success as a bool.
        /// </summary>
        public abstract bool ApplyGrilleAppToWindow(AWindow window, AGrilleApp grilleapp);
        public abstract bool ApplyCommonGrilleAppToAllWindowSets(AGrilleApp grilleapp );
        public abstract bool ApplyCommonGrilleAppToWindowSet(AGrilleApp grilleapp, AWindowset windowset );

        /// <summary>
        /// The same three scopes exist for grille patterns.
        /// </summary>
        public abstract bool ApplyGrillePatternToWindow(AWindow window, AGrillePattern grillepattern);
        public abstract bool ApplyCommonGrillePatternToAllWindowSets(AGrillePattern grillepattern );
        public abstract bool ApplyCommonGrillePatternToWindowSet(AGrillePattern grillepattern, AWindowset windowset );

        /// <summary>
        /// Connection points are set, read and tested separately for a single window and for a
        /// window set.
        /// </summary>
        public abstract void ApplyConnectionPointsToWindow(AWindow window, PointList points);
        public abstract void ApplyConnectionPointsToWindowSet(AWindowset windowset, PointList points);
        public abstract PointList GetConnectionPointsWindow(AWindow window);
        public abstract PointList GetConnectionPointsWindowSet(AWindowset windowset);
        public abstract bool HasConnectionPointsWindow(AWindow oW);
        public abstract bool HasConnectionPointsWindowSet(AWindowset oWS);

        #region GrilleEngine Security
        public abstract bool ValidateSecurity(String Action);
        public abstract String UserSecurityXML { get; set; }
        public abstract ConfigNameValue ConfigNameValues { get; set; }
        public abstract clsUser UserObject { get; set; }
        public abstract bool GrilleButtonEnabled { get; set; }
        #endregion
        #endregion

        #region ICopyMirrorGrille Members

        /// <summary>
        /// Each copy or mirror action has a matching Can check. The action takes a caller-owned
        /// IList&lt;String&gt; that the implementation can fill with messages, alongside its bool
        /// result.
        /// </summary>
        public abstract bool CanCopyGrilles(AWindow SourceWindow, AWindow TargetWindow);
        public abstract bool CanMirrorGrilles(AWindow SourceWindow, AWindow TargetWindow);
        public abstract bool CopyGrilles(AWindow SourceWindow, AWindow TargetWindow, CopyGrilleOptions CopyOptions, IList<String> ErrorMessages);
        public abstract bool MirrorGrilles(AWindow SourceWindow, AWindow TargetWindow, MirrorGrilleOptions MirrorOptions, MirrorGrilleDirections MirrorDirection, IList<String> ErrorMessages);

        #endregion

        public override object InitializeLifetimeService()
        {
            // This method is configured to never expire
            return null;
        }

        /// <summary>
        /// This Dispose is virtual, unlike AGrilleApp.Dispose, so a subclass can override it; the
        /// base does nothing.
        /// </summary>
        public virtual void Dispose()
        {
	    }
    }

    /// <summary>
    /// Empty base shared by CopyGrilleOptions and MirrorGrilleOptions.
    /// </summary>
    public abstract class ACopyMirrorGrilleOptions
    {

    }
    /// <summary>
    /// All four flags start true, so a new instance has every copy flag set until a caller clears
    /// one.
    /// </summary>
    public class CopyGrilleOptions : ACopyMirrorGrilleOptions
    {
        private bool m_bCopyGrilleApp = true; // CopyGrilleApp
        public bool CopyGrilleApp
        {
            get { return m_bCopyGrilleApp; }
            set
            {
                // The inequality check only skips a redundant write; after set, the field holds
                // the new value either way. The other three setters follow the same pattern.
                if (m_bCopyGrilleApp != value)
                    m_bCopyGrilleApp = value;
            }
        }

        private bool m_bCopyGrillePattern = true; // CopyGrillePattern
        public bool CopyGrillePattern
        {
            get { return m_bCopyGrillePattern; }
            set
            {
                if (m_bCopyGrillePattern != value)
                    m_bCopyGrillePattern = value;
            }
        }

        private bool m_bCopyGrilleAppQnA = true;
        public bool CopyGrilleAppQnA
        {
            get { return m_bCopyGrilleAppQnA; }
            set
            {
                if (m_bCopyGrilleAppQnA != value)
                    m_bCopyGrilleAppQnA = value;
            }
        }

        private bool m_bCopyGrillePatternQnA = true;
        public bool CopyGrillePatternQnA
        {
            get { return m_bCopyGrillePatternQnA; }
            set
            {
                if (m_bCopyGrillePatternQnA != value)
                    m_bCopyGrillePatternQnA = value;
            }
        }
    }
    /// <summary>
    /// Declares no members, so a MirrorGrilleOptions instance carries no settings of its own.
    /// </summary>
    public class MirrorGrilleOptions : ACopyMirrorGrilleOptions
    {
    }
}
