using System;
using System.Collections.Generic;
using System.Collections;
using WeltaRia;
using WeltaRia.BusinessLogic.Resources;

namespace WeltaRia.CommonQAManagement
{
  /// <summary>
  /// Holds one window group (oWG). Every overload that takes an index or no arguments reads it, so
  /// Initialize or the window-group constructor must run before those are called.
  /// </summary>
  public class Interrogator2Q : MarshalByRefObject, IInterrogator2Q
  {
    /// <summary>
    /// Mapping dictionary delimiter.
    /// </summary>
    public const string MAPPING_DICTIONARY_DELIMITER = "!-%-!";
    private AWindowGroup oWG;


    #region constructor
    /// <summary>
    /// Constructor for our QA Engine that takes no arguments
    /// </summary>
    public Interrogator2Q()
    {
    }

    /// <summary>
    /// Constructor for our QA Engine that takes in our current state as a
    /// WindowGroup. Provides it to the Q Engine.
    /// </summary>
    public Interrogator2Q(AWindowGroup oWG)
    {
      this.oWG = oWG;
    }
    #endregion




    /// <summary>
    /// Sets the WindowGroup for this interrogator.
    /// </summary>
    /// <param name="oWG">The new WindowGroup for this interrogator.</param>
    public void Initialize(AWindowGroup oWG)
    {
      this.oWG = oWG;
    }



    /// <summary>
    /// Makes common questions for the WindowSet.
    /// </summary>
    /// <param name="wl">The WindowList passed to this function.</param>
    /// <param name="ShowQuestionsEvenIfNotCommon">
    /// TRUE if we want to display all questions within the WindowList.
    /// FALSE if we want only common questions amongst all windows.
    /// </param>
    /// <param name="AffectedWindows">
    /// A dictionary containing AffectedWindowQuestions for each question.
    /// </param>
    /// <returns>The QuestionGroupList representing the common questions.</returns>
    public QuestionGroupList MakeCommonQuestions(WindowList wl, bool ShowQuestionsEvenIfNotCommon, 
      Dictionary<Question, AffectedWindowQuestionList> AffectedWindows)
    {
      return this.MakeCommonQuestions(wl, ShowQuestionsEvenIfNotCommon, AffectedWindows, false);
    }

    /// <summary>
    /// Makes common questions for the WindowList
    /// </summary>
    /// <param name="wl">The WindowList passed to this function.</param>
    /// <param name="DisplayQuestionsEvenIfNotCommon">
    /// TRUE if we want to display all questions within the WindowList.
    /// FALSE if we want only common questions amongst all windows.
    /// </param>
    /// <param name="AffectedWindows">
    /// A dictionary containing AffectedWindowQuestions for each question.
    /// </param>
    /// <param name="includeSubunitNameInQuestionName">
    /// Set to false to disable including subunit name in question's name. Defaults to true.
    /// </param>
    /// <returns>The QuestionGroupList representing the common questions.</returns>
		public QuestionGroupList MakeCommonQuestions(WindowList wl, bool DisplayQuestionsEvenIfNotCommon, 
      Dictionary<Question, AffectedWindowQuestionList> AffectedWindows, bool includeSubunitNameInQuestionName)
		{
			QuestionGroupList lCommon = CreateQGLFromWindowList(wl, DisplayQuestionsEvenIfNotCommon, AffectedWindows, includeSubunitNameInQuestionName);
			return lCommon;

    }

    /// <summary>
    /// Makes common questions for the WindowList
    /// </summary>
    /// <param name="wl">The WindowList we operate on</param>
    /// <param name="includeSubunitNameInQuestionName">Create questions with names that
    /// include the subunit name, if they belong to subunits.  This option is useful for
    /// subunits in a common sub-window</param>
    /// <returns>The QuestionGroupList representing the common questions</returns>
    public QuestionGroupList MakeCommonQuestions(WindowList wl, bool includeSubunitNameInQuestionName)
    {
      //From the questions in the group, generate the QuestionGroupList
      //from the WindowList
      QuestionGroupList lCommon = this.CreateQGLFromWindowList(wl, false, null, includeSubunitNameInQuestionName);


      return lCommon;
    }

    /// <summary>
    /// Makes common questions for the Windowset
    /// </summary>
    /// <param name="wl">The WindowList we operate on</param>
    /// <returns>The QuestionGroupList representing the common questions</returns>
    public QuestionGroupList MakeCommonQuestions(WindowList wl)
    {
      return MakeCommonQuestions(wl, false);
    }

    /// <summary>
    /// Makes common questions for the Windowset
    /// </summary>
    /// <param name="oWS">The Windowset we operate on</param>
    /// <returns>The QuestionGroupList representing the common questions</returns>
    public QuestionGroupList MakeCommonQuestions(AWindowset oWS)
    {
      // Tracking is off and commonality is enforced, so only questions common to the set's windows
      // are returned.
      QuestionGroupList lCommon = CreateQGLFromWindowList(oWS.Windows, false, null, false);


      return lCommon;

    }

    /// <summary>
    /// Makes common questions for the Windowset
    /// </summary>
    /// <param name="ixWindowSet">The index of the Windowset we want to operate on</param>
    /// <returns>The QuestionGroupList representing the common questions</returns>
    public QuestionGroupList MakeCommonQuestions(int ixWindowSet)
    {
      QuestionGroupList lCommon = new QuestionGroupList();
      // A negative index is not guarded and throws. An index at or past the count gives an empty
      // list.
      if(ixWindowSet < oWG.WindowSets.Count)
      {
        AWindowset oWS = oWG.WindowSets[ixWindowSet];
        lCommon = MakeCommonQuestions(oWS);
      }
      return lCommon;
    }




    /// <summary>
    /// Takes a window and makes the questions the window needs to ask.  This
    /// will gather all questions for its subunits (note that subunits
    /// that specify not to display in the same sub-window will not be
    /// queried for question)
    /// </summary>
    /// <param name="window">The AWindow from which we're making questions</param>
    /// <returns>A QuestionGroupList that represents questions for this window
    /// and questions for its sub-windows (optionally)</returns>
    public QuestionGroupList MakeQuestions(AWindow window)
    {
      return this.MakeQuestions(window, false);
    }

    /// <summary>
    /// Takes a window and makes the questions the window needs to ask.  This
    /// will gather all questions for its subunits (note that subunits
    /// that specify not to display in the same sub-window will not be
    /// queried for question)
    /// </summary>
    /// <param name="window">The AWindow from which we're making questions</param>
    /// <param name="includeSubunitNameInQuestionName">True to include the subunit
    /// name in the front of questions that belong to subunits.  This ensures that
    /// sub-windows with indentical questions won't overlap.  But it also
    /// creates a more convoluted name, so only use this when you need to</param>
    /// <returns>A QuestionGroupList that represents questions for this window
    /// and questions for its sub-windows (optionally)</returns>
    public QuestionGroupList MakeQuestions(AWindow window, bool includeSubunitNameInQuestionName)
    {
      // TopLevel is true, so the returned list holds the window's own groups rather than copies.
      return GetDisplayQuestions(window, true, includeSubunitNameInQuestionName);
    }

    #region GrilleApps

    #region Make Grille App Questions

    /// <summary>
    /// Makes common grilles for this Windowset.
    /// </summary>
    public void MakeCommonGrilles()
    {
      // Apps and patterns are made first because they store CommonGrilleApps, CommonGrillePatterns
      // and the current-common values on each window set. The app questions are built last.
      this.MakeCommonGrilleApps();
      this.MakeCommonGrillePatterns();

      //Now the QA for Grille Apps
      this.MakeCommonGrilleAppQuestions();
    }



    /// <summary>
    /// Makes common GrilleApps for the WindowSet.
    /// </summary>
    /// <param name="oWS">The desired WindowSet.</param>
    /// <returns>The GrilleAppList of common GrilleApps.</returns>
    public GrilleAppList MakeCommonGrilleApps(AWindowset oWS)
    {
      return CreateGALFromWindowset(oWS, oWS.Windows);
    }

    /// <summary>
    /// Makes common GrilleApps for the WindowSet.
    /// </summary>
    /// <param name="oWS">The desired WindowSet.</param>
    /// <param name="Windows">The windows to use in common grille app.</param>
    /// <returns>The GrilleAppList of common GrilleApps.</returns>
    public GrilleAppList MakeCommonGrilleApps(AWindowset oWS, WeltaRia.WindowList Windows)
    {
      return CreateGALFromWindowset(oWS, Windows);
    }

    /// <summary>
    /// Makes common GrilleApps for the Windowset.
    /// </summary>
    /// <param name="ixWindowSet">The index of the desired Windowset.</param>
    /// <returns>The GrilleAppList of common GrilleApps.</returns>
    public GrilleAppList MakeCommonGrilleApps(int ixWindowSet)
    {
      GrilleAppList gal = new GrilleAppList();
      // An index past the count gives an empty GrilleAppList. A negative index throws.
      if(ixWindowSet < oWG.WindowSets.Count)
      {
        AWindowset oWS = (AWindowset)oWG.WindowSets[ixWindowSet];
        gal = MakeCommonGrilleApps(oWS);
      }
      return gal;
    }

    /// <summary>
    /// Makes common GrilleApps that intersect with the given WindowList.
    /// </summary>
    /// <param name="windows">WindowList to restrict the common GrilleApps.</param>
    /// <returns>GrilleAppList of intersecting common GrilleApps.</returns>
    public GrilleAppList MakeCommonGrilleApps(WindowList windows)
    {
      GrilleAppList galOverall = new GrilleAppList();

      foreach(AWindowset ws in oWG.WindowSets)
      {
        if(this.HasWindow(ws, windows))
        {
          ws.CommonGrilleApps = this.MakeCommonGrilleApps(ws, windows);
          // The running list is refilled from the next window set whenever it is empty. This
          // covers the first matching set, and also any point after an intersection has emptied
          // it.
          if(galOverall.Count > 0)
          {
            galOverall = this.FilterApps(galOverall, ws.CommonGrilleApps);
          }
          else
          {
            galOverall.AddRange(ws.CommonGrilleApps);
          }
        }

        #region determine if this window set has a grille app common to all the windows passed in
        // Window sets with no windows skip this block and keep their previous
        // CurrentCommonGrilleApp.
        if (ws.Windows.Count > 0)
        {
          bool allHaveGrilleApp = true;
          AGrilleApp currentCommonGrillApp = null;
          AWindow window1 = ws.Windows[0];
          // CurrentCommonGrilleApp is set only when every window in the set is in the selection
          // and all have a grille app with the same GAI. If any window in the set is not selected,
          // or the first has no grille app, the result is null.
          if (windows.Contains(window1) && window1.Grilleapp != null)
          {
            currentCommonGrillApp = window1.Grilleapp;
            foreach (AWindow window2 in ws.Windows)
            {
              if (windows.Contains(window2))
              {
                if (window2.Grilleapp == null)
                  allHaveGrilleApp = false;
                else if (window2.Grilleapp.GAI != currentCommonGrillApp.GAI)
                  allHaveGrilleApp = false;
              }
              else
                allHaveGrilleApp = false;
            }
          }
          else
          {
            allHaveGrilleApp = false;
          }

          if (allHaveGrilleApp == true)
          {
            ws.CurrentCommonGrilleApp = currentCommonGrillApp;
          }
          else
          {
            ws.CurrentCommonGrilleApp = null;
          }
        }
        #endregion
      }

      return galOverall;
    }

    /// <summary>
    /// Makes common GrilleApps for all windows in all windowsets.
    /// </summary>
    /// <returns>GrilleAppList of common GrilleApps.</returns>
    public GrilleAppList MakeCommonGrilleApps()
    {
      // All windows of the group are selected, so each set's CurrentCommonGrilleApp depends only
      // on whether its own windows share one app.
      return MakeCommonGrilleApps(oWG.GetAllWindows());
    }

    /// <summary>
    /// Makes common GrilleAppQuestions for the WindowSet.
    /// </summary>
    /// <param name="oWS">The desired WindowSet.</param>
    /// <returns>The QuestionList of common GrilleAppQuestions.</returns>
    public QuestionList MakeCommonGrilleAppQuestions(AWindowset oWS)
    {
      return this.MakeCommonGrilleAppQuestions(oWS, oWS.Windows);
    }

    /// <summary>
    /// Makes common GrilleAppQuestions for the WindowSet.
    /// </summary>
    /// <param name="oWS">The desired WindowSet.</param>
    /// <param name="windows">The desired WindowList.</param>
    /// <returns>The QuestionList of common GrilleAppQuestions.</returns>
    public QuestionList MakeCommonGrilleAppQuestions(AWindowset oWS, WindowList windows)
    {
      return CreateGAQFromWindowset(oWS, windows);
    }

    /// <summary>
    /// Makes common GrilleAppQuestions for the Windowset.
    /// </summary>
    /// <param name="ixWindowSet">The index of the desired Windowset.</param>
    /// <returns>The QuestionList of common GrilleAppQuestions.</returns>
    public QuestionList MakeCommonGrilleAppQuestions(int ixWindowSet)
    {
      QuestionList lCommon = new QuestionList();
      if(ixWindowSet < oWG.WindowSets.Count)
      {
        AWindowset oWS = (AWindowset)oWG.WindowSets[ixWindowSet];
        lCommon = MakeCommonGrilleAppQuestions(oWS);
      }
      return lCommon;
    }

    /// <summary>
    /// Makes common GrilleAppQuestions based on the given WindowList.
    /// </summary>
    /// <param name="windows">The windows we want to display questions for.</param>
    /// <param name="ShowQuestionsEvenIfNotCommon">Whether or not we need to 
    /// enforce commonality.</param>
    /// <param name="AffectedWindows">Dictionary of the affected windows 
    /// (for learning the commonality).</param>
    /// <returns>The questions for the grille apps tied to the given WindowList.</returns>
    public QuestionList MakeCommonGrilleAppQuestions(
      WindowList windows, bool ShowQuestionsEvenIfNotCommon, 
      Dictionary<Question, AffectedWindowQuestionList> AffectedWindows)
    {
      //First create the QuestionList we're going to send back
      QuestionList lCommon = new QuestionList();
      Dictionary<string, Question> QuestionMapping = new Dictionary<string, Question>();

      //Then run through the windows in the selected sub, and we
      //need to process the grilleapp questions of each window
      foreach(AWindow oWin in windows)
      {
        if(oWin.Grilleapp!=null)
        {
          // Questions are merged across all given windows without regard to window set.
          // AffectedWindows may be null, in which case no affected-window tracking is done.
          foreach(Question oQWindow in oWin.Grilleapp.Questions)
          {
            ProcessQuestion(lCommon, QuestionMapping, oQWindow, ShowQuestionsEvenIfNotCommon, 
              oWin, AffectedWindows);
          }
        }
      }

      //Then after that returns, we need to screen out the questions that 
      //are visible = false We don't want to stop for those.
      RemoveUnwantedQuestions(lCommon);

      return lCommon;
    }

    /// <summary>
    /// Makes common GrilleAppQuestions based on the given WindowList.
    /// </summary>
    /// <param name="windows">The desired WindowList.</param>
    /// <returns>The QuestionList of common GrilleAppQuestions.</returns>
    public QuestionList MakeCommonGrilleAppQuestions(WindowList windows)
    {
      return MakeCommonGrilleAppQuestions(windows, false, null);
    }

    #endregion

    #region Grille Pattern Questions

    /// <summary>
    /// Makes common GrillePatternQuestions for the WindowSet.
    /// </summary>
    public QuestionList MakeCommonGrillePatternQuestions(AWindowset oWS)
    {
      return MakeCommonGrillePatternQuestions(oWS, oWS.Windows);
    }

    public QuestionList MakeCommonGrillePatternQuestions(
      WindowList windows, bool ShowQuestionsEvenIfNotCommon, 
      Dictionary<Question, AffectedWindowQuestionList> AffectedWindows)
    {
      //First, create the question list we're going to send back
      QuestionList lCommon = new QuestionList();

      Dictionary<string, Question> QuestionMapping = new Dictionary<string, Question>();
      List<Glass> CoveredGlasses = new List<Glass>();
      List<AWindow> CoveredAWindows = new List<AWindow>();

      //For each window in the LineWindows of our WindowSet...
      foreach(AWindow oWin in windows)
      {
        //For each glass in this LineWindow...grillepatterns are tied to glasses...
        foreach(Glass oGlass in oWin.glass)
        {
          //If we've haven't seen this glass before
          //and if there is a grille pattern in this glass...
          if (!CoveredGlasses.Contains(oGlass) && oWin.Grillepattern != null)
          {
            CoveredGlasses.Add(oGlass);
            CoveredAWindows.Add(oWin);
          }
        }
      }
      // CoveredGlasses and CoveredAWindows are parallel lists; index i in one pairs with index i
      // in the other. They must always be added to together.
      for (int i = 0; i < CoveredGlasses.Count; i++)
      {
        for (int j = 0; j < CoveredGlasses[i].Questions.Count; j++)
        {
          ProcessQuestion(lCommon, QuestionMapping, CoveredGlasses[i].Questions[j], 
            ShowQuestionsEvenIfNotCommon, CoveredAWindows[i], AffectedWindows);
        }
      }
      //then after that returns, we need to screen out the questions that 
      //are visible = false
      //we don't want to stop for those.
      RemoveUnwantedQuestions(lCommon);

      return lCommon;
    }

    public QuestionList MakeCommonGrillePatternQuestions(WindowList windows)
    {
      return MakeCommonGrillePatternQuestions(windows, false, null);
    }

    public QuestionList MakeCommonGrillePatternQuestions(int ixWindowSet)
    {
      QuestionList lCommon = new QuestionList();
      if(ixWindowSet < oWG.WindowSets.Count)
      {
        AWindowset oWS = (AWindowset)oWG.WindowSets[ixWindowSet];
        lCommon = MakeCommonGrillePatternQuestions(oWS);
      }

      return lCommon;
    }

    public QuestionList MakeCommonGrillePatternQuestions(AWindowset oWS, WindowList windows)
    {
      return CreateGPQFromWindowset(oWS, windows);
    }

    /// <summary>
    /// Makes common GrilleAppQuestions for all windows in all windowsets.
    /// </summary>
    public void MakeCommonGrilleAppQuestions()
    {
      // The returned list is not kept. Only the calls' effects on the questions remain.
      MakeCommonGrilleAppQuestions(oWG.GetAllWindows());
    }

    /// <summary>
    /// Makes common GrillePatterns for the WindowSet.
    /// </summary>
    /// <param name="oWS">The desired WindowSet.</param>
    /// <returns>The GrillePatternList of common GrillePatterns.</returns>
    public GrillePatternList MakeCommonGrillePatterns(AWindowset oWS)
    {
      return CreateGPLFromWindowset(oWS, oWS.Windows);
    }

    /// <summary>
    /// Makes common GrillePatterns for the WindowSet.
    /// </summary>
    /// <param name="oWS">The desired WindowSet.</param>
    /// <param name="windows">The desired WindowList.</param>
    /// <returns>The GrillePatternList of common GrillePatterns.</returns>
    public GrillePatternList MakeCommonGrillePatterns(AWindowset oWS, WindowList windows)
    {
      return CreateGPLFromWindowset(oWS, windows);
    }

    public GrillePatternList MakeCommonGrillePatterns(WindowList windows)
    {
      GrillePatternList gplOverall = new GrillePatternList();

      foreach(AWindowset ws in oWG.WindowSets)
      {
        if(this.HasWindow(ws, windows))
        {
          ws.CommonGrillePatterns = this.MakeCommonGrillePatterns(ws, windows);
          // An empty running pattern list is refilled from the next set rather than left empty.
          if(gplOverall.Count > 0)
          {
            gplOverall = this.FilterPatterns(gplOverall, ws.CommonGrillePatterns);
          }
          else gplOverall.AddRange(ws.CommonGrillePatterns);
        }

        #region determine if this window set has a grille pattern common to all the windows passed in

        // Window sets with no windows keep their previous CurrentCommonGrillePattern.
        if (ws.Windows.Count > 0)
        {
          bool allHaveGrilleApp = true;
          AWindow window1 = ws.Windows[0];
          AGrillePattern currentCommonGrillePattern = null;
          if (windows.Contains(window1))
          {
            currentCommonGrillePattern = window1.Grillepattern;
            foreach (AWindow window2 in ws.Windows)
            {
              if (windows.Contains(window2))
              {
                // A missing pattern counts as GPI -1, so a set whose selected windows all lack a
                // pattern matches and stores null as the common pattern. Every window in the set
                // must also be in the selection.
                int gpi1 = (currentCommonGrillePattern == null) ? -1 : currentCommonGrillePattern.GPI;
                int gpi2 = (window2.Grillepattern == null) ? -1 : window2.Grillepattern.GPI;
                if (gpi2 != gpi1)
                  allHaveGrilleApp = false;
              }
              else
                allHaveGrilleApp = false;
            }
          }
          else
          {
            allHaveGrilleApp = false;
          }

          if (allHaveGrilleApp == true)
          {
            ws.CurrentCommonGrillePattern = currentCommonGrillePattern;
          }
          else
          {
            ws.CurrentCommonGrillePattern = null;
          }
        }
        #endregion

      }

      return gplOverall;
    }

    /// <summary>
    /// Makes common GrillePatterns for the WindowSet.
    /// </summary>
    /// <param name="ixWindowSet">The index of the desired Windowset.</param>
    /// <returns>The GrillePatternList of common GrillePatterns.</returns>
    public GrillePatternList MakeCommonGrillePatterns(int ixWindowSet)
    {
      GrillePatternList gpl = new GrillePatternList();
      if(ixWindowSet < oWG.WindowSets.Count)
      {
        AWindowset oWS = (AWindowset)oWG.WindowSets[ixWindowSet];
        gpl = MakeCommonGrillePatterns(oWS);
      }
      return gpl;
    }

    public void MakeCommonGrillePatterns()
    {
      // The returned list is not kept. The per-set CommonGrillePatterns and
      // CurrentCommonGrillePattern values are what remain.
      MakeCommonGrillePatterns(oWG.GetAllWindows());
    }

    #endregion

    #endregion
    #region Mull Questions
    public ExtensibleMullQuestionList MakeCommonMullQuestions(MullList Mulls, bool ShowQuestionsEvenIfNotCommon, Dictionary<ExtensibleMullQuestion, AffectedMullQuestionList> AffectedMulls)
    {
      //First create the QuestionList we're going to send back
      ExtensibleMullQuestionList lCommon = new ExtensibleMullQuestionList();

      Dictionary<string, ExtensibleMullQuestion> QuestionMapping = new Dictionary<string, ExtensibleMullQuestion>();

      //For each question in the mulls...
      foreach(Mull oMull in Mulls)
      {
        // Only the questions for each mull's selected option take part. Other options' questions
        // never reach the common list.
        foreach(ExtensibleMullQuestion oQMull in oMull.QuestionsForSelectedOption)
        {
          ProcessQuestion(lCommon, QuestionMapping, oQMull, oMull, ShowQuestionsEvenIfNotCommon, AffectedMulls);
        }
      }

      //then after that returns, we need to screen out the questions that 
      //are visible = false
      //we don't want to stop for those.
      RemoveUnwantedQuestions(lCommon);

      return lCommon;
    }

    public ExtensibleMullQuestionList MakeCommonMullQuestions(MullList Mulls)
    {
      return MakeCommonMullQuestions(Mulls, false, null);
    }

    #endregion

    /// <summary>
    /// Makes the common questions of every Windowset in the WindowGroup and sorts them.
    /// </summary>
    public void MakeCommonQuestions()
    {
      foreach(AWindowset ws in oWG.WindowSets)
      {
        ws.CommonQuestions = MakeCommonQuestions(ws);
        // MakeCommonQuestions(AWindowset) always returns a list, so this null check never skips
        // the sort.
        if(ws.CommonQuestions != null)
        {
          ws.CommonQuestions.Sort();
        }
      }
    }

    /// <summary>
    /// Rebuilds the common dimensions, questions and optionally the grilles of the WindowGroup.
    /// </summary>
    /// <param name="WindowGroup">The WindowGroup to update.</param>
    /// <param name="DoSetupSteps">True to set up the grille engine steps.</param>
    /// <param name="DoGrilles">True to also make the common grilles.</param>
    public static void UpdateLegacyCommonStructures(AWindowGroup WindowGroup, bool DoSetupSteps = true, bool DoGrilles = true)
    {
      new Interrogator2D(WindowGroup).MakeCommonDimensions();
      if(DoSetupSteps)
      {
        // Dimensions are made before the grille steps are set up, and both happen before questions
        // are built. The steps run only when DoSetupSteps is set.
        WindowGroup.GrilleEngine.SetupSteps();
      }
      Interrogator2Q interrogator = new Interrogator2Q(WindowGroup);
      interrogator.MakeCommonQuestions();
      if(DoGrilles)
      {
        // Grilles are rebuilt only after the question lists, and only when DoGrilles is set.
        interrogator.MakeCommonGrilles();
      }
    }

    #region Grille Make Common and Remove unwanted, then a couple processes

    /// <summary>
    /// Takes a window and makes the questions the window needs to ask.  This
    /// will gather all questions for its subunits (note that subunits
    /// that specify not to display in the same sub-window will not be
    /// queried for question)
    /// </summary>
    /// <param name="window">The AWindow from which we're making questions</param>
    /// <param name="TopLevel">Attnetion, logic is counter-intuitive!  True
    /// if this is the window that called this function.  False if we are recursing
    /// into a subunit of that window</param>
    /// <param name="includeSubunitNameInQuestion">True to include the subunit
    /// name in the front of questions that belong to subunits.  This ensures that
    /// sub-windows with indentical questions won't overlap.  But it also
    /// creates a more convoluted name, so only use this when you need to</param>
    /// <returns>A QuestionGroupList that represents questions for this window
    /// and questions for its sub-windows (optionally)</returns>
    private QuestionGroupList GetDisplayQuestions(AWindow window, bool TopLevel, 
      bool includeSubunitNameInQuestion)
    {
      QuestionGroupList qglQuestions = null;

      //Step 1: Add this window's questions (We want its full list)
      if (TopLevel)
      {
        // The top-level list holds the window's own QuestionGroup objects, not copies. Renaming or
        // editing groups through this list changes the window itself.
        qglQuestions = new QuestionGroupList();
        //For the top level subunit, we know the QuestionGroupList has already had its
        //AllQuestions refreshed, and we don't want to do that again because
        //other things may have messed with the units since then and we don't
        //want to override what the question or stop or whatever is now
        qglQuestions.AddRange(window.QuestionGroups);
      }
      else
      {
        //For subunits, we work on a copy of the question groups so that
        //changes made here don't affect the subunit itself.
        qglQuestions = (QuestionGroupList)window.QuestionGroups.Clone();
      }

      //Step 2: For each subunit that we're going to display in the same subwindow,
      //        get their questions
      foreach(AWindow oSub in window.SubUnits)
      {
        // Subunits with SubUnitShownSeparate are skipped along with their whole subtree.
        if(!oSub.SubUnitShownSeparate)
        {
          // The query for each subunit of this subunit will prepend its name to the
          // Question group name.  We will not prepend out name (by virtue of not recalling the defined function).
          QuestionGroupList qglSubs = this.GetDisplayQuestions(oSub, false, 
            includeSubunitNameInQuestion);
          foreach( QuestionGroup qgSub in qglSubs)
          {
            qglQuestions.InsertInOrder(qgSub);
          }

          //Step 3: If there are multiple subunits of this type that can be in the
          //        subwindow, then we need to append our name to the sub
          //        question groups so that we know which subunit we are referring to
          if(window.SubUnits.GetByType(oSub.SubUnitType).Count>1)
          {
            // For example, a SubUnitDisplayName of "Left" turns the group "Hardware" into "Left -
            // Hardware".
            string subunitName = oSub.SubUnitDisplayName + @" - ";
            foreach(QuestionGroup qg in qglSubs)
            {
              if (subunitName != null)
                qg.Name = subunitName + qg.Name;
              //Optionally include the subunitName into the question name.  If we don't do
              //this it creates issues when a subwindow contains several subunits that have
              //the same questions and the user is trying to use the subwindow to address
              //all subunits.
              if(includeSubunitNameInQuestion)
              {
                //Only include the subunitName in the Question name if the QuestionGroup
                //contains a list of questions and there are questions in the question list.
                if(qg.Questions != null && qg.Questions.Count > 0)
                {
                  //Only include the subunitName in the Question name if there is
                  //an actual name to include.
                  if(!string.IsNullOrWhiteSpace(subunitName))
                  {
                    foreach(Question q in qg.Questions )
                    {
                      // The same prefix goes in front of each question's DisplayName. This lets
                      // several subunits with identical questions stay apart in one sub-window.
                      q.DisplayName = subunitName + q.DisplayName;
                    }
                  }
                }
              }
            }
          }
        }
      }

      return qglQuestions;
    }

    /// <summary>
    /// Creates a QuestionGroupList from the given WindowList.
    /// </summary>
    /// <param name="wl">The windows we're using to create the QuestionGroupList.</param>
    /// <param name="ShowQuestionsEvenIfNotCommon">If common find the questions in 
    /// all windows for a quoteunit.</param>
    /// <param name="AffectedWindows">The dictionary of the affects of each question
    /// on the QuestionGroupList.</param>
    /// <param name="includeSubunitNameInQuestionName">Create questions with names that
    /// include the subunit name, if they belong to subunits.  This option is useful for
    /// subunits in a common sub-window</param>
    /// <returns>The QuestionGroupList as defined by the given window WindowList.</returns>
    private QuestionGroupList CreateQGLFromWindowList(WindowList wl, bool ShowQuestionsEvenIfNotCommon, 
      Dictionary<Question, AffectedWindowQuestionList> AffectedWindows, bool includeSubunitNameInQuestionName)
    {
      //If we get passed an empty window list, return nothing
      if(wl == null || wl.Count == 0)
      {
        return new QuestionGroupList();
      }


      //First create the QuestionList we're going to send back
      QuestionGroupList lCommon = new QuestionGroupList();
      //For each question group in the window list passed to us...
      //then for each question group we find, process the questions in
      //the question group

      Dictionary<QuestionGroup, Dictionary<string, Question>> QuestionGroupMappings = new Dictionary<QuestionGroup, Dictionary<string, Question>>();

      foreach(AWindow window in wl)
      {

        // TopLevel is true, so each window's own groups are passed in. They are only read here and
        // are cloned before being added to the common list.
        QuestionGroupList qgWindow = this.GetDisplayQuestions(window, true, includeSubunitNameInQuestionName);
        foreach(QuestionGroup qgFromWindow in qgWindow)
        {
          ProcessQuestionGroup(lCommon, QuestionGroupMappings,
            qgFromWindow, ShowQuestionsEvenIfNotCommon, window, AffectedWindows);
        }
      }

      // Hidden questions are screened only after every window has been merged. Visibility depends
      // on all windows, so screening earlier would drop questions too soon.
      foreach(QuestionGroup qgCommon in lCommon)
      {
        RemoveUnwantedQuestions(qgCommon.Questions);
      }

      return lCommon;
    }

    /// <summary>
    /// Removes questions from the QuestionList that aren't common and therefore
    /// aren't wanted.
    /// </summary>
    /// <param name="lCommon">A QuestionList containing all questions.</param>
    private void RemoveUnwantedQuestions(QuestionList lCommon)
    {
      List<Question> lToBeRemoved = new List<Question>(lCommon.Count);

      // A hidden question is kept and made visible only when its logic is VisibleInBothCommonOnly.
      // Every other hidden question is removed. This runs after merging, so visibility here is the
      // merged result, not any single window's.
      foreach(Question oQ in lCommon)
      {
        if(oQ.Visible == false)
        {
          if(oQ.CommonLogicValue == CommonLogicValues.VisibleInBothCommonOnly)
          {
            oQ.Visible = true;
          }
          else
          {
            lToBeRemoved.Add(oQ);
          }
        }
      }

      // Removal is deferred to a second loop because the list cannot be changed while foreach is
      // enumerating it.
      foreach(Question oQ in lToBeRemoved)
      {
        lCommon.Remove(oQ);
      }
    }

    /// <summary>
    /// Removes questions from the QuestionList that aren't common and therefore
    /// aren't wanted.
    /// </summary>
    /// <param name="lCommon">A QuestionList containing all questions.</param>
    private void RemoveUnwantedQuestions(ExtensibleMullQuestionList lCommon)
    {
      List<ExtensibleMullQuestion> lToBeRemoved = new List<ExtensibleMullQuestion>(lCommon.Count);

      // Hidden mull questions with VisibleInBothCommonOnly are made visible; all other hidden ones
      // are removed.
      foreach(ExtensibleMullQuestion oQ in lCommon)
      {
        if(oQ.Visible == false)
        {
          if(oQ.CommonLogicValue == CommonLogicValues.VisibleInBothCommonOnly)
          {
            oQ.Visible = true;
          }
          else
          {
            lToBeRemoved.Add(oQ);
          }
        }
      }

      foreach(ExtensibleMullQuestion oQ in lToBeRemoved)
      {
        lCommon.Remove(oQ);
      }
    }

    /// <summary>
    /// Adds the given question group to the QuestionGroupList if it is properly mapped and ready to be added.
    /// </summary>
    /// <param name="lCommonGroups">The QuestionGroupList we want to place the question group in.</param>
    /// <param name="QuestionGroupMappings">The mappings of QuestionGroups to a dictionary of Questions 
    /// used to deterine commonality.</param>
    /// <param name="qgWindow">The QuestionGroup we want to place in our QuestionGroupList.</param>
    /// <param name="ShowQuestionsEvenIfNotCommon">Whether or not we want to show all the questions
    /// in all the QuestionGroups or only the questions that are common among them.</param>
    /// <param name="window">The window that the Question Group is from. (to track affected windows)</param>
    /// <param name="AffectedWindows">The collection of the windows that each question affected.</param>
    private void ProcessQuestionGroup(QuestionGroupList lCommonGroups, Dictionary<QuestionGroup, Dictionary<String, Question>> QuestionGroupMappings,
      QuestionGroup qgWindow, bool ShowQuestionsEvenIfNotCommon, AWindow window, 
      Dictionary<Question, AffectedWindowQuestionList> AffectedWindows)
    {
      //First, try to find a common question group that is named the same as the one
      //passed in.
      QuestionGroup qgCommon = null;
      // The loop does not stop at the first match, so if two common groups share a name, the last
      // one wins. Groups are matched by Name alone.
      foreach(QuestionGroup oFind in lCommonGroups)
      {
        if(qgWindow.Name == oFind.Name)
        {
          qgCommon = oFind;
        }
      }

      //If we can't find a common question group that is named the same as the one
      //passed in, then we know that we need to add a QuestionGroup named the
      //same as the one passed in. We need separate copies, because we're going
      //to modify the behavior of the thing, and we aren't sure yet then how
      //much we're going to modify the behavior.
      if (qgCommon == null)
      {
        // The first window to bring a group name supplies a deep clone. The common group can then
        // be merged without editing that window's group.
        qgCommon = qgWindow.Clone(true);
        lCommonGroups.InsertInOrder(qgCommon);
      }

      Dictionary<string, Question> QuestionMapping;
      // Each common group keeps its own question mapping. The same question key in two different
      // groups is therefore never merged across groups.
      if (!QuestionGroupMappings.TryGetValue(qgCommon, out QuestionMapping))
      {
        QuestionMapping = new Dictionary<string, Question>();
        QuestionGroupMappings[qgCommon] = QuestionMapping;
      }

      //We know that regardless, at this point we got assigned a new
      //question n the common
      foreach(Question oQWindow in qgWindow.Questions)
      {
        ProcessQuestion(qgCommon.Questions, QuestionMapping, oQWindow, ShowQuestionsEvenIfNotCommon, 
          window, AffectedWindows);
      }
      
    }

    /// <summary>
    /// Processes the given question and places it in the given QuestionList if it is properly mapped
    /// and ready to be added.
    /// </summary>
    /// <param name="lCommon">The QuestionList we want to place the question in.</param>
    /// <param name="QuestionMapping">The mapping of Questions to determine if the question is properly set.</param>
    /// <param name="qWindow">The question that is being placed in the QuestionList.</param>
    /// <param name="ShowQuestionsEvenIfNotCommon">Whether or not we want to show all the 
    /// questions or only those that are common among the question groups.</param>
    /// <param name="window">The window that the question is from (to track affected windows).</param>
    /// <param name="AffectedWindows">The collection of AffectedWindowQuestions, used to track 
    /// whether or not the question is common among the question groups.</param>
    private void ProcessQuestion(QuestionList lCommon, Dictionary<string, Question> QuestionMapping, 
      Question qWindow, bool ShowQuestionsEvenIfNotCommon, AWindow window, 
      Dictionary<Question, AffectedWindowQuestionList> AffectedWindows)
    {
      //Step 1: We don't really compare the value to the logic of a common logic
      //        rule in this interrogator. however, in the event that we are doing
      //        common questions as a discovery mechanism, we want to cheat things
      //        a little bit.  Instead of the always unchanging question as a rule
      //        for commonality, we may want to get what the question COULD be per
      //        our discovery rules
      CommonLogicValues CommonLogicValue = qWindow.CommonLogicValue;
      // With ShowQuestionsEvenIfNotCommon set, CommonIfPossible and SometimesVisible are both
      // treated as AlwaysVisible. This means the SometimesVisible early return below is only
      // reached when commonality is enforced. The question's own CommonLogicValue is not changed;
      // only this local copy is.
      if(ShowQuestionsEvenIfNotCommon)
      {
        if(CommonLogicValue == CommonLogicValues.CommonIfPossible||
          CommonLogicValue == CommonLogicValues.SometimesVisible)
        {
          CommonLogicValue = CommonLogicValues.AlwaysDisplay;
        }
      }

      //Step 2: Only allow questions that can be common if we need to, and discover
      //        what we can if we don't
      if(CommonLogicValue == CommonLogicValues.SometimesVisible)
      {
        return;
      }

      //Step 3: Build the search key we need to find the equivalent question
      string sSearchKey = qWindow.BackendName+MAPPING_DICTIONARY_DELIMITER
        +qWindow.CommonDescriptor+MAPPING_DICTIONARY_DELIMITER
        +((int)qWindow.QuestionType).ToString();

      //Step 4: Locate the equivalent question.  This will return the Question in
      //        lCommon that we're going to be using as the basis for merging the
      //        activity in qWindow into it
      Question qCommon;
      QuestionMapping.TryGetValue(sSearchKey, out qCommon);

      AffectedWindowQuestionList aql = null;

      //Step 5: If we couldn't find a common equivalent, add this question to the
      //        list of common questions for this window set...
      if(qCommon == null)
      {
        qCommon = this.CreateCommonQuestion(qWindow);
        lCommon.InsertInOrder(qCommon);
        QuestionMapping[sSearchKey] = qCommon;
        if(AffectedWindows!=null)
        {
          aql = new AffectedWindowQuestionList();
          AffectedWindows[qCommon]=aql;
          // The first window is recorded as affected only if the common copy is visible or is
          // VisibleInBothCommonOnly. A hidden question under the other rules starts with an empty
          // affected list.
          if(qCommon.Visible || 
             qCommon.CommonLogicValue == CommonLogicValues.VisibleInBothCommonOnly)
          {
            aql.Add(new AffectedWindowQuestion(window, qWindow));
          }
        }
      }
        //... however, if we DID find an equivlaent item, update the one in
        //    the qCommon list, so that it is worth out current knowledge
      else
      {
        if(AffectedWindows!=null)
        {
          // The indexer assumes every common question in QuestionMapping has an entry in
          // AffectedWindows. Callers must pass the same dictionary on every call that shares this
          // QuestionMapping, or the lookup throws KeyNotFoundException.
          aql = AffectedWindows[qCommon];
        }
        // The switch uses the local, possibly promoted logic value, not qCommon's stored one. An
        // AlwaysVisible result here can therefore come from a CommonIfPossible question in
        // discovery mode.
        switch(CommonLogicValue)
        {
          case CommonLogicValues.CommonIfPossible:
            // Once the common copy has been made invisible, later visible windows do not revive it
            // under CommonIfPossible. It stays hidden, and RemoveUnwantedQuestions drops it at the
            // end. A single window where the question is hidden is enough to remove it from the
            // common list.
            if(qCommon.Visible)
            {
              //Step 5.1-A: If the Question that we found as equivalent is visible,
              //            and if qWindow is also visible, then update the common
              //            question with whatever information we have so far
              if(qWindow.Visible)
              {
                UpdateCommonQuestion(qCommon, qWindow, window, AffectedWindows);
              }
              else
              {
                //Step 5.1-B: If the Question that we found as equivalent is visible,
                //            but this one shows up as invisible, make the total
                //            shown one invisible
                qCommon.Visible = false;
              }
            }
            break;
          case CommonLogicValues.AlwaysDisplay:
            //Step 5.2-A: In this logic, any question that is visible, then automatically 
            //            makes it visible in the logic group.  Visibility in all windows
            //            isn't required, only at least in one window.
            if(qWindow.Visible)
            {
              //Step 5.2-B: If the Question that we found as equivalent is already visible,
              //            then we're done.  Update the common question with whatever info
              //            is available.
              if(qCommon.Visible)
              {
                UpdateCommonQuestion(qCommon, qWindow, window, AffectedWindows);
              }
              else
              {
                //Step 5.2-C: Replace this question with a clone of this question, and use
                //            the clone as all future reference points
                if(AffectedWindows!=null)
                {
                  // The old common question is dropped from the dictionary, but its
                  // affected-window list is kept in aql and re-attached to the replacement.
                  // Windows already recorded therefore carry over.
                  AffectedWindows.Remove(qCommon);
                }
                Question qEquivalentReplacement = this.CreateCommonQuestion(qWindow);
                // The replacement takes the old entry's place in the list and in QuestionMapping.
                // Later windows with the same key then merge into the visible clone, and the list
                // order is kept.
                lCommon[lCommon.IndexOf(qCommon)] = qEquivalentReplacement;
                QuestionMapping[sSearchKey]=qEquivalentReplacement;
                if(AffectedWindows!=null)
                {
                  aql.Add(new AffectedWindowQuestion(window, qWindow));
                  AffectedWindows[qEquivalentReplacement]=aql;
                }
              }
            }
            break;
          case CommonLogicValues.VisibleInBothCommonOnly:
            //Step 5.3-A: As above, a question that is visible in this window makes
            //            the common question visible.
            if(qWindow.Visible)
            {
              //Step 5.3-B: Just as above, if this is already visible, then update
              //            the common copy, because we're already in step
              if(qCommon.Visible)
              {
                this.UpdateCommonQuestion(qCommon, qWindow, window, AffectedWindows);
              }
              else
              {
                //Step 5.3-C: Replace this question with a clone of this question, and use
                //            the clone as all future reference points
                if(AffectedWindows!=null)
                {
                  // This is the same replacement as in the AlwaysVisible case. The affected list
                  // is moved to the new common question so earlier windows stay recorded.
                  AffectedWindows.Remove(qCommon);
                }
                Question qEquivalentReplacement = this.CreateCommonQuestion(qWindow);
                lCommon[lCommon.IndexOf(qCommon)] = qEquivalentReplacement;
                QuestionMapping[sSearchKey] = qEquivalentReplacement;
                if(AffectedWindows!=null)
                {
                  aql.Add(new AffectedWindowQuestion(window, qWindow));
                  AffectedWindows[qEquivalentReplacement]=aql;
                }
              }
            }
            else
            {
              //Step 5.3-D: The question is invisible in this window, but this window
              //            is still recorded as affected by the common question.
              if(AffectedWindows!=null)
                aql.Add(new AffectedWindowQuestion(window, qWindow));
            }
            break;
        }
      }

    }

    /// <summary>
    /// Processes the given question and places it in the given QuestionList if it is properly mapped
    /// and ready to be added.
    /// </summary>
    /// <param name="lCommon">The QuestionList we want to place the question in.</param>
    /// <param name="QuestionMapping">The mapping of Questions to determine if the question is properly set.</param>
    /// <param name="qWindow">The question that is being placed in the QuestionList.</param>
    /// <param name="Mull">The mull that the question is from (to track affected windows).</param>
    /// <param name="DisplayQuestionsEvenIfNotCommon">Whether or not we want to show all the 
    /// questions or only those that are common among the question groups.</param>
    /// <param name="AffectedMulls">The collection of AffectedWindowQuestions, used to track 
    /// whether or not the question is common among the mulls.</param>
    private void ProcessQuestion(ExtensibleMullQuestionList lCommon, Dictionary<string, ExtensibleMullQuestion> QuestionMapping, 
      ExtensibleMullQuestion qWindow, Mull Mull, bool DisplayQuestionsEvenIfNotCommon, 
      Dictionary<ExtensibleMullQuestion, AffectedMullQuestionList> AffectedMulls)
    {
      //Step 1: We don't really compare the value to the logic of a common logic
      //        rule in this interrogator. however, in the event that we are doing
      //        common questions as a discovery mechanism, we want to cheat things
      //        a little bit.  Instead of the always unchanging question as a rule
      //        for commonality, we may want to get what the question COULD be per
      //        our discovery rules
      CommonLogicValues CommonLogicValue = qWindow.CommonLogicValue;
      // With DisplayQuestionsEvenIfNotCommon set, CommonIfPossible and SometimesVisible become
      // AlwaysVisible for this call only.
      if(DisplayQuestionsEvenIfNotCommon)
      {
        if(CommonLogicValue == CommonLogicValues.CommonIfPossible||
          CommonLogicValue == CommonLogicValues.SometimesVisible)
        {
          CommonLogicValue = CommonLogicValues.AlwaysDisplay;
        }
      }

      //Step 2: Only allow questions that can be common if we need to, and discover
      //        what we can if we don't
      if(CommonLogicValue == CommonLogicValues.SometimesVisible)
      {
        return;
      }

      //Step 3: Build the search key we need to find the equivalent question
      string sSearchKey = qWindow.BackendName+MAPPING_DICTIONARY_DELIMITER
        +qWindow.CommonDescriptor+MAPPING_DICTIONARY_DELIMITER
        +((int)qWindow.QuestionType).ToString();

      //Step 4: Locate the equivalent question.  This will return the Question in
      //        lCommon that we're going to be using as the basis for merging the
      //        activity in qWindow into it
      ExtensibleMullQuestion qCommon;
      QuestionMapping.TryGetValue(sSearchKey, out qCommon);

      AffectedMullQuestionList aml = null;

      //Step 5: If we couldn't find a common equivalent, add this question to the
      //        list of common questions for this ws...
      if(qCommon == null)
      {
        qCommon = this.CreateCommonQuestion(qWindow);
        lCommon.InsertInOrder(qCommon);
        QuestionMapping[sSearchKey] = qCommon;
        if(AffectedMulls != null)
        {
          aml = new AffectedMullQuestionList();
          AffectedMulls[qCommon]=aml;
          if(qCommon.Visible ||
            qCommon.CommonLogicValue == CommonLogicValues.VisibleInBothCommonOnly)
          {
            aml.Add(new AffectedMullQuestion(Mull, qWindow));
          }
        }
      }
        //... however, if we DID find an equivlaent item, update the one in
        //    the qCommon list, so that it is worth out current knowledge
      else
      {
        if(AffectedMulls != null)
        {
          // The indexer assumes every common mull question in QuestionMapping has an entry in
          // AffectedMulls. The same dictionary must be passed on every call that shares this
          // mapping.
          aml = AffectedMulls[qCommon];
        }
        switch(CommonLogicValue)
        {
          case CommonLogicValues.CommonIfPossible:
            // Once the common mull question is hidden, later visible mulls do not bring it back
            // under CommonIfPossible.
            if(qCommon.Visible)
            {
              //Step 5.1-A: If the Question that we found as equivalent is visible,
              //            and if qWindow is also visible, then update the common
              //            question with whatever information we have so far
              if(qWindow.Visible)
              {
                UpdateCommonQuestion(qCommon, qWindow, Mull, AffectedMulls);
              }
              else
              {
                //Step 5.1-B: If the Question that we found as equivalent is visible,
                //            but this one shows up as invisible, make the total
                //            shown one invisible
                qCommon.Visible = false;
              }
            }
            break;
          case CommonLogicValues.AlwaysDisplay:
            //Step 5.2-A: In this logic, any question that is visible, then automatically 
            //            makes it visible in the logic group.  Visibility in all windows
            //            isn't required, only at least in one window.
            if(qWindow.Visible)
            {
              //Step 5.2-B: If the Question that we found as equivalent is already visible,
              //            then we're done.  Update the common question with whatever info
              //            is available.
              if(qCommon.Visible)
              {
                UpdateCommonQuestion(qCommon, qWindow, Mull, AffectedMulls);
              }
              else
              {
                //Step 5.2-C: Replace this question with a clone of this question, and use
                //            the clone as all future reference points
                if(AffectedMulls != null)
                {
                  // The affected-mull list held in aml is moved to the replacement question below,
                  // so mulls already recorded are kept.
                  AffectedMulls.Remove(qCommon);
                }
                ExtensibleMullQuestion qEquivalentReplacement = this.CreateCommonQuestion(qWindow);
                lCommon[lCommon.IndexOf(qCommon)] = qEquivalentReplacement;
                QuestionMapping[sSearchKey]=qEquivalentReplacement;
                if(AffectedMulls != null)
                {
                  aml.Add(new AffectedMullQuestion(Mull, qWindow));
                  AffectedMulls[qEquivalentReplacement]=aml;
                }
              }
            }
            break;
          case CommonLogicValues.VisibleInBothCommonOnly:
            //Step 5.3-A: As above, a question that is visible in this mull makes
            //            the common question visible.
            if(qWindow.Visible)
            {
              //Step 5.3-B: Just as above, if this is already visible, then update
              //            the common copy, because we're already in step
              if(qCommon.Visible)
              {
                this.UpdateCommonQuestion(qCommon, qWindow, Mull, AffectedMulls);
              }
              else
              {
                //Step 5.3-C: Replace this question with a clone of this question, and use
                //            the clone as all future reference points
                if(AffectedMulls != null)
                {
                  AffectedMulls.Remove(qCommon);
                }
                ExtensibleMullQuestion qEquivalentReplacement = CreateCommonQuestion(qWindow);
                lCommon[lCommon.IndexOf(qCommon)] = qEquivalentReplacement;
                QuestionMapping[sSearchKey] = qEquivalentReplacement;
                if(AffectedMulls != null)
                {
                  aml.Add(new AffectedMullQuestion(Mull, qWindow));
                  AffectedMulls[qEquivalentReplacement]=aml;
                }
              }
            }
            else
            {
              //Step 5.3-D: The question is invisible in this mull, but this mull
              //            is still recorded as affected by the common question.
              if(AffectedMulls != null)
                aml.Add(new AffectedMullQuestion(Mull, qWindow));
            }
            break;
        }
      }
    }

    public Question CreateCommonQuestion(Question qWindow)
    {
      //Step 1: Make the Question, and filter all unwanted and non-visible answers away from it
      Question qResult = (Question)qWindow.Clone();
      this.FilterNonVisibleAnswers(qResult);

      //Step 2: per the QA technical specification, if a question is locked in all windows, then we
      //        show it as a locked question
      if(qResult.CommonLocked==CommonLock.Locked)
      {
        qResult.Locked=true;
      }
      else if(qResult.CommonLocked==CommonLock.Unlocked)
      {
        qResult.Locked=false;
      }

      //Step 3: return the question, ready for use in the common QuestionList
      return qResult;
    }

    private ExtensibleMullQuestion CreateCommonQuestion(ExtensibleMullQuestion qWindow)
    {
      //Step 1: Make the Question, and filter all unwanted and non-visible answers away from it
      ExtensibleMullQuestion qResult = (ExtensibleMullQuestion)qWindow.Clone();
      this.FilterNonVisibleAnswers(qResult);

      //Step 2: per the QA technical specification, if a question is locked in all windows, then we
      //        show it as a locked question
      if(qResult.CommonLocked==CommonLock.Locked)
      {
        qResult.Locked=true;
      }
      else if(qResult.CommonLocked==CommonLock.Unlocked)
      {
        qResult.Locked=false;
      }

      //Step 3: return the question, ready for use in the common QuestionList
      return qResult;
    }

		/// <summary>
		/// Updates the common question with the question shown in a specific window
		/// </summary>
		/// <param name="qCommon">The question to change</param>
    /// <param name="qWindow">The window for thecurrent question</param>
    /// <param name="window">The current window</param>
    /// <param name="AffectedWindows">The collection of AffectedWindowQuestions</param>
    public void UpdateCommonQuestion(Question qCommon, Question qWindow, AWindow window, 
      Dictionary<Question, AffectedWindowQuestionList> AffectedWindows)
		{
      //Step 1: If a question now has an answer that was invisible when we last saw
      //        the question, then remove it from the common knowledge.  We don't want
      //        to suddenly have it appear magically later in the process for this
      //        logic group
      List<Answer> lToBeRemoved = new List<Answer>(qCommon.Answers.Count);
      // Answers that qWindow does not have at all are kept. Only answers that qWindow has and
      // marks invisible are removed. The common answer set therefore shrinks to what every window
      // shows, among the answers the windows share.
      foreach(Answer oA in qCommon.Answers)
      {
        Answer oFind = qWindow.Answers[oA.BackendName];
        if(oFind!=null)
        {
          if(oFind.Visible==false)
          {
            lToBeRemoved.Add(oA);
          }
        }
      }
      // Removal happens in a second pass because removing from qCommon.Answers while enumerating
      // it would invalidate the enumerator.
      foreach(Answer oA in lToBeRemoved)
      {
        qCommon.Answers.Remove(oA);
      }

      //Step 2: If a question has the same answer across all windows, then
      //        we should keep that interpretation.  However, if something
      //        has different answers, then we mark it 
      if(qCommon.QuestionType==QuestionTypes.SingleChoice ||
         qCommon.QuestionType==QuestionTypes.Remark)
      {
        // A missing current answer on either side counts as a conflict, even when both are null.
        // Two unanswered windows therefore still mark the common question as Conflicting.
        if(qCommon.CurrentAnswer==null||qWindow.CurrentAnswer==null||
          qCommon.CurrentAnswer.BackendName != qWindow.CurrentAnswer.BackendName)
        {
          qCommon.SetCurrentAnswerAndAnsweredBy(null, AnsweredBy.Conflicting);
        }
      }
      else if(qCommon.QuestionType==QuestionTypes.Continuous)
      {
        // -666.666f is the value written to mark a conflicting continuous answer. Readers that
        // compare against it must use this exact literal. The tolerance comes from qWindow, not
        // qCommon.
        if(!TwoFloatsEqual(qCommon.CurrentFloatValue, qWindow.CurrentFloatValue, qWindow.CompareValueTolerance))
        {
          qCommon.SetCurrentFloatValueAndAnsweredBy(-666.666f, AnsweredBy.Conflicting);
        }
      }
      else if (qCommon.QuestionType==QuestionTypes.FreeText)
      {
        // Null and empty text count as equal here, so one window with no text and one with "" do
        // not conflict.
        string s1 = qCommon.CurrentStringValue;
        string s2 = qWindow.CurrentStringValue;
        if (s1 == null) s1 = string.Empty;
        if (s2 == null) s2 = string.Empty;

        if (s1 != s2)
        {
          // The conflict marker for free text is the Strings.AnswersDiffer resource text. It
          // replaces the value, so the common question no longer holds either window's text.
          qCommon.SetCurrentStringValueAndAnsweredBy(Strings.AnswersDiffer, AnsweredBy.Conflicting);
        }
      }

      //Step 3: Per the QA technical specification, if a question is locked in all windows, then we
      //        show it as a locked question
      if(qCommon.CommonLocked==CommonLock.Locked || qWindow.CommonLocked==CommonLock.Locked)
      {
        qCommon.CommonLocked=CommonLock.Locked;
        qCommon.Locked=true;
      }
      else if(qCommon.CommonLocked==CommonLock.Unlocked || qWindow.CommonLocked==CommonLock.Unlocked)
      {
        qCommon.CommonLocked=CommonLock.Unlocked;
        qCommon.Locked=false;
      }
      else if(qCommon.CommonLocked==CommonLock.Confirmation && qWindow.CommonLocked==CommonLock.Confirmation)
      {
        qCommon.CommonLocked=CommonLock.Confirmation;
        qCommon.Locked = qCommon.Locked || qWindow.Locked;
      }

      //Step 4: Leave the stricter of the stop types as the common value
      qCommon.StopType = CommonFunctions.GetStricterStopType(qCommon.StopType, qWindow.StopType);

      //Step 5: NULL check the AffectedWindows dictionary, then record that this Q is shared
      //        even between the current window and the one that we've been looking them up
      //        with all along
      if(AffectedWindows != null)
      {
        AffectedWindowQuestionList aql = AffectedWindows[qCommon];
        // A window is recorded at most once per common question, even if several of its question
        // groups supply the same key.
        if(aql.ContainsWindow(window)==false)
        {
          aql.Add(new AffectedWindowQuestion(window, qWindow));
        }
      }
    }

    private void UpdateCommonQuestion(ExtensibleMullQuestion qCommon, ExtensibleMullQuestion qWindow, Mull Mull, 
      Dictionary<ExtensibleMullQuestion, AffectedMullQuestionList> AffectedMulls)
    {
      //Step 1: If a question now has an answer that was invisible when we last saw
      //        the question, then remove it from the common knowledge.  We don't want
      //        to suddenly have it appear magically later in the process for this
      //        logic group
      List<ExtensibleMullAnswer> lToBeRemoved = new List<ExtensibleMullAnswer>(qCommon.Answers.Count);
      foreach(ExtensibleMullAnswer oA in qCommon.Answers)
      {
        // Answers missing from qWindow are kept. Only answers that qWindow marks invisible are
        // removed.
        ExtensibleMullAnswer oFind = qWindow.Answers[oA.BackendName];
        if(oFind!=null)
        {
          if(oFind.Visible==false)
          {
            lToBeRemoved.Add(oA);
          }
        }
      }
      foreach(ExtensibleMullAnswer oA in lToBeRemoved)
      {
        qCommon.Answers.Remove(oA);
      }

      //Step 2: If a question has the same answer across all mulls, then
      //        we should keep that interpretation.  However, if something
      //        has different answers, then we mark it 
      if(qCommon.QuestionType==QuestionTypes.SingleChoice ||
         qCommon.QuestionType==QuestionTypes.Remark)
      {
        // A null current answer on either side counts as a conflict, even when both are null.
        if(qCommon.CurrentAnswer==null||qWindow.CurrentAnswer==null||
          qCommon.CurrentAnswer.BackendName != qWindow.CurrentAnswer.BackendName)
        {
          qCommon.CurrentAnswer=null;
          qCommon.AnsweredBy = AnsweredBy.Conflicting;
        }
      }
      else if(qCommon.QuestionType==QuestionTypes.Continuous)
      {
        if(!TwoFloatsEqual(qCommon.CurrentFloatValue, qWindow.CurrentFloatValue, qWindow.CompareValueTolerance))
        {
          // -666.666f marks a conflicting continuous value, matching the window overload.
          qCommon.CurrentFloatValue=-666.666f;
          qCommon.AnsweredBy = AnsweredBy.Conflicting;
        }
      }
      else if(qCommon.QuestionType==QuestionTypes.FreeText)
      {
        string s1 = qCommon.CurrentStringValue;
        string s2 = qWindow.CurrentStringValue;
        if (s1 == null) s1 = string.Empty;
        if (s2 == null) s2 = string.Empty;

        if (s1 != s2)
        {
          qCommon.CurrentStringValue = Strings.AnswersDiffer;
          qCommon.AnsweredBy = AnsweredBy.Conflicting;
        }
      }

      //Step 3: Per the QA technical specification, if a question is locked in all windows, then we
      //        show it as a locked question
      if(qCommon.CommonLocked==CommonLock.Locked || qWindow.CommonLocked==CommonLock.Locked)
      {
        qCommon.CommonLocked=CommonLock.Locked;
        qCommon.Locked=true;
      }
      else if(qCommon.CommonLocked==CommonLock.Unlocked || qWindow.CommonLocked==CommonLock.Unlocked)
      {
        qCommon.CommonLocked=CommonLock.Unlocked;
        qCommon.Locked=false;
      }
      else if(qCommon.CommonLocked==CommonLock.Confirmation && qWindow.CommonLocked==CommonLock.Confirmation)
      {
        qCommon.CommonLocked=CommonLock.Confirmation;
        qCommon.Locked = qCommon.Locked || qWindow.Locked;
      }

      //Step 4: Leave the stricter of the stop types as the common value
      qCommon.StopType = CommonFunctions.GetStricterStopType(qCommon.StopType, qWindow.StopType);

      //Step 5: NULL check the AffectedWindows dictionary, then record that this Q is shared
      //        even between the current Mull and the one that we've been looking them up
      //        with all along
      if(AffectedMulls != null)
      {
        // This overload adds an entry on every call without checking whether the mull is already
        // listed. A mull that supplies the same key twice appears twice.
        AffectedMulls[qCommon].Add(new AffectedMullQuestion(Mull, qWindow));
      }
    }

    #endregion

    #region Grille Pattern Grille App FilterPatterns, FilterApps

    private GrillePatternList CreateGPLFromWindowset(AWindowset oWS, WindowList windows)
    {
      GrillePatternList gplOverall = null;
      // A set with no windows gives null, not an empty list. Callers that add or filter the result
      // must allow for null.
      if(oWS.Windows.Count>0)
      {
        //g create a master list to return
        //gplOverall does this.
        gplOverall = new GrillePatternList();

        AWindow oWindow = null;
        //g We look for the first window in the set that's also in our selected
        //g list
        foreach(AWindow awindow in oWS.Windows)
        {
          if(windows.Contains(awindow))
          {
            oWindow = awindow;
            break;
          }
        }

        //g Thek kill the list and set the content to exactly the one contained in
        //g the first window we found
        if(oWindow != null)
        {
          foreach(AGrillePattern pattern in oWindow.AllGrillePatterns)
          {
            if(pattern.Visible)
            {
              gplOverall.Add(pattern);
            }
          }
        }

        //g then we continue with any other windows we find, and we keep refining
        //g the master list, to haev any pattern not in either one removed
        foreach(AWindow awindow in oWS.Windows)
        {
          if(awindow!=oWindow)
          {
            if(windows.Contains(awindow))
            {
              // If no selected window is in the set, oWindow stays null. Every selected window
              // then differs from it, but none is in the set, so no intersection runs and the list
              // stays empty.
              IntersectGPL(ref gplOverall, awindow.AllGrillePatterns);
            }
          }
        }
      }
      return gplOverall;
    }

    private GrilleAppList CreateGALFromWindowset(AWindowset oWS, WindowList Windows)
    {
      GrilleAppList galOverall = null;
      // A set with no windows gives null rather than an empty list.
      if(oWS.Windows.Count>0)
      {
        //NOTE: The following line will not provide for the situation where
        //      there are no windows in the selected window list for the WindowSet.
        //      CreateGALFromWindowset doesn't get called if there aren't any windows in the
        //      selected window list in the first place.
        //First, we create a master list to return, gpgOverall does this.
        galOverall = new GrilleAppList();

        AWindow oWindow = null;
        //We look for the last window in the set that's also in our selected list
        foreach(AWindow awindow in oWS.Windows)
        {
          if(Windows.Contains(awindow))
          {
            oWindow = awindow;
          }
        }

        //We kill the list and set the content to exactly the one contained in
        //the window we found
        if(oWindow != null)
        {
          foreach(AGrilleApp pattern in oWindow.AllGrilleApps)
          {
            if(pattern.Visible)
            {
              galOverall.Add(pattern);
            }
          }
        }

        //then we continue with any other windows we find, and we keep refining
        //the master list, to have any pattern not in either one removed
        foreach(AWindow awindow in oWS.Windows)
        {
          if(awindow != oWindow)
          {
            if(Windows.Contains(awindow))
            {
              IntersectGAL(ref galOverall, awindow.AllGrilleApps);
            }
          }
        }
      }
      return galOverall;
    }

    private QuestionList CreateGAQFromWindowset(AWindowset oWS, WindowList windows)
    {
      //First create the QuestionList we're going to send back
      QuestionList lCommon = new QuestionList();

      Dictionary<string, Question> QuestionMapping = new Dictionary<string, Question>();

      //For each window in the LineWindows of our WindowSet...
      
      foreach(AWindow oWin in oWS.Windows)
      {
        //it it isn't one of the selected ones, skip it.
        if(!windows.Contains(oWin)) continue;

        //g ...only process questions if the copy has one
        if(oWin.Grilleapp!=null)
        {
          //g ...for each question in this grille app...
          foreach(Question oQWindow in oWin.Grilleapp.Questions)
          {
            //g ...process it.
            ProcessQuestion(lCommon, QuestionMapping, oQWindow, false, oWin, null);
          }
        }
      }

      //then after that returns, we need to screen out the questions that 
      //are visible = false
      //we don't want to stop for those.
      RemoveUnwantedQuestions(lCommon);

      return lCommon;
    }

    private QuestionList CreateGPQFromWindowset(AWindowset oWS, WindowList windows)
    {
      //First create the QuestionList we're going to send back
      QuestionList lCommon = new QuestionList();

      Dictionary<string, Question> QuestionMapping = new Dictionary<string, Question>();

      //For each window in the LineWindows of our WindowSet...
      foreach(AWindow oWin in oWS.Windows)
      {
        //it it isn't one of the selected ones, skip it.
        if(!windows.Contains(oWin)) continue;

        //For each glass in this LineWindow...grillepatterns are tied to glasses...
        foreach(Glass patternGlass in oWin.glass)
        {
          //Process each question in this glass or grille grill pattern
          foreach(Question oQWindow in patternGlass.Questions)
          {
            ProcessQuestion(lCommon, QuestionMapping, oQWindow, false, oWin, null);
          }
        }
      }

      //then after that returns, we need to screen out the questions that 
      //are visible = false
      //we don't want to stop for those.
      RemoveUnwantedQuestions(lCommon);

      return lCommon;
    }

    private QuestionList FilterGrilleAppQuestions(QuestionList ListOne, QuestionList ListTwo)
    {
      QuestionList qlOverall = new QuestionList();
      foreach(Question q1 in ListOne)
      {
        foreach(Question q2 in ListTwo)
        {
          // The first name match ends the inner search even if it is hidden. The item is kept only
          // when both sides are visible, and it comes from ListOne.
          if(q2.BackendName==q1.BackendName)
          {
            if(q1.Visible && q2.Visible)
            {
              qlOverall.Add(q1);
            }
            break;
          }
        }
      }
      return qlOverall;
    }

    private GrilleAppList FilterApps(GrilleAppList ListOne, GrilleAppList ListTwo)
    {
      GrilleAppList galOverall = new GrilleAppList();
      foreach(AGrilleApp gp1 in ListOne)
      {
        foreach(AGrilleApp gp2 in ListTwo)
        {
          // The first GAI match ends the search. The app is kept from ListOne only if both copies
          // are visible, and ListOne's order is preserved.
          if(gp1.GAI == gp2.GAI)
          {
            if(gp1.Visible && gp2.Visible)
            {
              galOverall.Add(gp1);
            }
            break;
          }
        }
      }
      return galOverall;
    }

    private GrillePatternList FilterPatterns(GrillePatternList ListOne, GrillePatternList ListTwo)
    {
      GrillePatternList gplOverall = new GrillePatternList();
      foreach(AGrillePattern gp1 in ListOne)
      {
        foreach(AGrillePattern gp2 in ListTwo)
        {
          // The first GPI match ends the search. The pattern from ListOne is kept only when both
          // copies are visible.
          if(gp1.GPI == gp2.GPI)
          {
            if(gp1.Visible && gp2.Visible)
            {
              gplOverall.Add(gp1);
            }
            break;
          }
        }
      }
      return gplOverall;
    }

    /// <summary>
    /// Intersects the grille pattern lists. This is used
    /// by the Make Common Grille Patterns.  At return,
    /// only those grille patterns that are present in both
    /// tables remain.
    /// </summary>
    /// <param name="oGPLMaster">The Grille Pattern List
    /// to be modified</param>
    /// <param name="oGPLSlave">The grille pattern list
    /// to be used as a reference</param>
    private void IntersectGPL(ref GrillePatternList oGPLMaster, GrillePatternList oGPLSlave)
    {
      //First we take the idea of the master list, and run
      //through a search pattern to determine which grille
      //patterns we need to remove
      GrillePatternList gplToBeRemoved = new GrillePatternList();
      foreach(AGrillePattern oGPMaster in oGPLMaster)
      {
        bool bFoundMasterInSlave=false;
        foreach(AGrillePattern oGPSlave in oGPLSlave)
        {
          // Only the master's Visible flag is checked. A hidden match in the slave list still
          // keeps the master entry.
          if(oGPMaster.GPI == oGPSlave.GPI)
          {
            if(oGPMaster.Visible == true)
            {
              bFoundMasterInSlave=true;
              break;
            }
          }
        }
        if(bFoundMasterInSlave==false)
        {
          gplToBeRemoved.Add(oGPMaster);
        }
      }

      //Step 2: Once we've determined which grille patterns need to
      //        be removed from the master list, we remove them
      foreach(AGrillePattern oGP in gplToBeRemoved)
      {
        // Removal runs after the scan so the master list is not changed while it is being
        // enumerated.
        oGPLMaster.Remove(oGP);
      }
    }

    /// <summary>
    /// Intersects the grille app lists. This is used
    /// by the Make Common Grille Apps.  At return,
    /// only those grille apps that are present in both
    /// tables remain.
    /// </summary>
    /// <param name="oGALMaster">The Grille App List
    /// to be modified</param>
    /// <param name="oGALSlave">The grille app list
    /// to be used as a reference</param>
    private void IntersectGAL(ref GrilleAppList oGALMaster, GrilleAppList oGALSlave)
    {
      GrilleAppList galToBeRemoved = new GrilleAppList();
      foreach(AGrilleApp oGAMaster in oGALMaster)
      {
        bool bFoundMasterInSlave = false;
        foreach(AGrilleApp oGASlave in oGALSlave)
        {
          if(oGAMaster.GAI == oGASlave.GAI)
          {
            // Only the master app's visibility matters; the slave's Visible flag is ignored.
            if(oGAMaster.Visible == true)
            {
              bFoundMasterInSlave=true;
              break;
            }
          }
        }
        if(bFoundMasterInSlave==false)
        {
          galToBeRemoved.Add(oGAMaster);
        }
      }

      //Step 2: Once we've determined which grille apps need to
      //        be removed from the master list, we remove them
      foreach(AGrilleApp oGA in galToBeRemoved)
      {
        // Removal is deferred until the scan has finished so that enumeration stays valid.
        oGALMaster.Remove(oGA);
      }
    }


    #endregion

    /// <summary>
    /// Calculates whether our Common WindowSets actually have the given
    /// windows
    /// </summary>
    private bool HasWindow(AWindowset aw, WindowList windows)
    {
      bool bFoundWith = false;
      // True as soon as any one of the given windows belongs to the set. An empty list gives
      // false.
      foreach(AWindow oWindow in windows)
      {
        if(aw.Windows.Contains(oWindow))
        {
          bFoundWith=true;
          break;
        }
      }

      return bFoundWith;
    }

    /// <summary>
    /// Floats are weird mathematically.  Thats why this function exists to cover
    /// the case where inspite of the roundoff error, the floats represent the
    /// same position in the number line to tolerance.  This way, we can use
    /// fTol as a trust range to decide whether two floats are really "equal" or not
    /// </summary>
    private bool TwoFloatsEqual(float fVal1, float fVal2, float fTol)
    {
      //Assume they are the same, unless we find out otherwise
      bool bRetVal = true;

      //Catch the case where via roundoff, they aren't really the same, but
      //by fTol at our worst fTol / sig(fVal1), then they're maths are the same
      if(System.Math.Abs((fVal1-fVal2)) > fTol)
      {
        //We based our retval on less than a full match between the two and that's not
        //what we were told to do
        bRetVal = false;
      }

      return bRetVal;
    }

    /// <summary>
    /// Filters a question's non-visible answers away from the question regardless
    /// of what kind of question it is.
    /// </summary>
    /// <param name="oQ">The question we're going to be working with</param>
    private void FilterNonVisibleAnswers(Question oQ)
    {
      //Work from the assumption that if even one window says the answer is not visible, then
      //make the answer not visible
      AnswerList al = oQ.Answers;
      ArrayList alAnswersToRemove = new ArrayList();
      foreach(Answer oA in al)
      {
        if(oA.Visible==false)
        {
          alAnswersToRemove.Add(oA);
        }
      }
      foreach(Answer oA in alAnswersToRemove)
      {
        // Contains guards against the same answer object being listed twice for removal.
        if(al.Contains(oA)) al.Remove(oA);
      }
    }

    private void FilterNonVisibleAnswers(ExtensibleMullQuestion oQ)
    {
      //Work from the assumption that if even one window says the answer is not visible, then
      //make the answer not visible
      ExtensibleMullAnswerList al = oQ.Answers;
      ArrayList alAnswersToRemove = new ArrayList();
      foreach(ExtensibleMullAnswer oA in al)
      {
        if(oA.Visible==false)
        {
          alAnswersToRemove.Add(oA);
        }
      }
      foreach(ExtensibleMullAnswer oA in alAnswersToRemove)
      {
        // Contains guards against removing an answer that has already been removed.
        if(al.Contains(oA)) al.Remove(oA);
      }
    }

  }
}
