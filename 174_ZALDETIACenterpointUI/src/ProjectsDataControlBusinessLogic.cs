/*
 * Static helpers that find, load, lock, save, rename and release project data on a server. Each
 * operation branches on `appObject.User.Manufacturer`: those users go straight to
 * `RemoteDataAccessSQL`, while others use `RemoteDataAccess` and keep a local copy through
 * `LocalDataAccess`. A negative `ProjectID` means the server ID is not yet known, and several
 * methods first resolve it by project name and opportunity. `CheckForUpdatesAndGetLock` and
 * `SaveProject` compare the server's last-update stamp and hash with the project's
 * `LastServerUpdate` and `GetHashCode()` to detect a newer server copy before taking the lock.
 * `ReleaseProject` or the unlock step at the end of a save or rename then frees that lock.
 */
using System;
using System.Globalization;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.GeneralUI;
using ZALDETIA.IDataAccess;
using WeltaRia.WebCommon;

namespace ZALDETIA.CenterpointUI
{
  public static class ProjectsDataControlBusinessLogic
  {
    /// <summary>
    /// Returns true when the question should be shown for this business segment. As a side effect,
    /// a null `curProjQ` is replaced through the ref with an empty answer for the question, even
    /// when the segment test then returns false.
    /// </summary>
    internal static bool QuestionShouldBeAdded(ProjectConfigQuestion curConfigQ, ref ProjectAnswer curProjQ, int busSeg)
    {
      bool retVal = false;
      // A deleted configuration question is kept only when the project already holds a non-empty
      // answer for it.
      retVal = !curConfigQ.Deleted
        || (curProjQ != null && !string.IsNullOrEmpty(curProjQ.Answer));

      if (retVal)
      {

        if (curProjQ == null)
        {
          curProjQ = new ProjectAnswer();
          curProjQ.QuestionID = curConfigQ.ID;
          curProjQ.DisplayName = curConfigQ.Display;
        }

        // A negative segment on either side matches everything. For example, question segment 3
        // with `busSeg` 5 gives false, and with `busSeg` -1 gives true.
        retVal = curConfigQ.BusinessSegment < 0
            || busSeg < 0
            || busSeg == curConfigQ.BusinessSegment;
      }

      return retVal;
    }

    public static void ReleaseProject(ProjectData project, ApplicationObject.clsApplicationObject appObject)
    {
      // Nothing is unlocked while offline or for a project ID of zero or below.
      if (project.ProjectID > 0 && appObject.NetworkIsAvailable)
      {
        if (appObject.User.Manufacturer)
          appObject.RemoteDataAccessSQL.UnlockProject(project.ProjectID);
        else
        {
          bool retVal = false;
          appObject.RemoteDataAccess.UnlockProject(project.ProjectID, ref retVal);
        }
      }
    }

    /// <summary>
    /// Does nothing while the network is unavailable, leaving `readOnly` and `projectUpdated` as
    /// the caller passed them. `project` may be replaced through the ref by a fresh server load.
    /// </summary>
    internal static void CheckForUpdatesAndGetLock(ref ProjectData project, ApplicationObject.clsApplicationObject appObject, bool allowUpdate, ref bool readOnly, ref bool projectUpdated)
    {
      bool newProject = true;
      bool projectOutOfDate = false;

      int serverHash = -1;
      DateTime lastUpdate = DateTime.MinValue;

      //See if there is a newer copy on the server and update if necessary.
      if (appObject.NetworkIsAvailable)
      {
        // This may also fill in `ProjectID` when the project is found on the server by name, so
        // `newProject` is judged after the lookup.
        GetLastServerUpdateAndServerHash(project, appObject, ref serverHash, ref lastUpdate);

        newProject = project.ProjectID < 0;
        // The comparison runs only when the server returned a real stamp and hash; otherwise the
        // project is not treated as out of date.
        if (project.ProjectID >= 0 && lastUpdate > DateTime.MinValue && serverHash != -1)
        {
          if (lastUpdate > project.LastServerUpdate)
          {
            // A newer stamp with identical content only advances the local stamp. For example, a
            // local 10:00 and server 10:05 with equal hashes sets `LastServerUpdate` to 10:05 and
            // forces no reload.
            if (serverHash == project.GetHashCode())
              project.LastServerUpdate = lastUpdate;
            else
              projectOutOfDate = true;
          }
        }

        //Now we want to lock the project.

        //We'll default the result to locked.
        LockReason result = LockReason.Locked, reason = LockReason.NotLocked;

        // Only this path can take over another user's lock, by calling again with the steal flag
        // set to true after the user answers Yes.
        if (appObject.User.Manufacturer)
        {
          result = appObject.RemoteDataAccessSQL.GetProjectLock(project.ProjectID, appObject.User.UserID, false, out reason);
          //If result is locked by other user, then see if we are allowed to steal it.
          if ((result == LockReason.LockedByAnotherUser) && allowUpdate)
          {
            if (DialogResult.Yes == ZALDETIABox.Show(CenterpointUIResources.Strings.ProjectIsLockedAndWouldYouLikeToStealMessage, CenterpointUIResources.Strings.ProjectInformation, MessageBoxButtons.YesNo))
              result = appObject.RemoteDataAccessSQL.GetProjectLock(project.ProjectID, appObject.User.UserID, true, out reason);
          }
        }
        else
        {
          appObject.RemoteDataAccess.GetProjectLock(project.ProjectID, appObject.User.UserID, false, ref result, ref reason);
        }

        //If project lock really came back as locked, that means the project is already locked and we should choose
        // to edit it or read only.
        if ((result != LockReason.NotLocked) && (!newProject))
        {
          // New projects are never made read-only, because they have no server copy to be locked
          // against.
          readOnly = true;
          //The project is considered readonly and will not be saved, but we don't want to popup the message
          // if they never got to actually choose to edit it.
          if (allowUpdate)
          {
            //allow update is false when releasing the project and we should never get here then.
            ZALDETIABox.Show(CenterpointUIResources.Strings.TheProjectIsLockedByAnotherUserAndWillBeOpenedReadonlyPleaseTryAgainLaterForEditing,
              CenterpointUIResources.Strings.ProjectInformation);
          }
        }

        if (projectOutOfDate && allowUpdate) //if allow update is false we are releasing the lock so no need to reload the project.
        {
          // The warning comes before the reload because the caller's unsaved edits are discarded
          // when `project` is replaced.
          ZALDETIABox.Show(CenterpointUIResources.Strings.TheProjectIsOutOfDateAndWillBeUpdatedAnyChangesYouHaveMadeWillBeLostAndYouWillNeedToModifyTheProjectAgain, CenterpointUIResources.Strings.ProjectInformation);
          if (appObject.User.Manufacturer)
          {
            project = appObject.RemoteDataAccessSQL.LoadProject(project.ProjectID);
            projectUpdated = true;
          }
          else
          {
            // The server load fills `tmp`, and the caller's reference is swapped only when it
            // returns Success, so a failed load leaves the original project in place.
            ProjectData tmp = new ProjectData(project);
            if (appObject.RemoteDataAccess.LoadProject(project.ProjectID, ref tmp) == ReturnCodes.Success)
            {
              project = tmp;
              projectUpdated = true;
              // Refreshes the local copy so later local loads see the server version.
              appObject.LocalDataAccess.AddProject(project, true);
            }
          }
        }
      }
    }

    /// <summary>
    /// Resolves an unknown project ID by name and opportunity and writes it back to `project`. If
    /// the ID is still negative, the ref outputs are left untouched, so callers keep their defaults
    /// of -1 and `DateTime.MinValue`.
    /// </summary>
    private static void GetLastServerUpdateAndServerHash(ProjectData project, 
      ApplicationObject.clsApplicationObject appObject, 
      ref int iServerHash, ref DateTime dtServerLastUpdate)
    {
      if (appObject.User.Manufacturer)
      {
        if (project.ProjectID < 0)
        {
          int tmpProjID;

          // Only this lookup passes the `ProjectLevelDataForOpportunities` setting; the other path
          // looks up by name and opportunity alone.
          tmpProjID = appObject.RemoteDataAccessSQL.GetProjectID(project.ProjectName, project.OpportunityID, appObject.AppConfig.ProjectLevelDataForOpportunities);

          if (tmpProjID >= 0)
            project.ProjectID = tmpProjID;
        }

        if (project.ProjectID >= 0)
          appObject.RemoteDataAccessSQL.GetProjectLastServerUpdateAndHashcode(project.ProjectID, out dtServerLastUpdate, out iServerHash);
      }
      else
      {
        if (project.ProjectID < 0)
        {
          int tmpProjID = -1;
          appObject.RemoteDataAccess.GetProjectID(project.ProjectName, project.OpportunityID, ref tmpProjID);
          if (tmpProjID >= 0)
            project.ProjectID = tmpProjID;
        }
        if (project.ProjectID >= 0)
        {
          bool wasAdded = false;
          appObject.RemoteDataAccess.GetProjectLastServerUpdateAndHashCode(project.ProjectID, out dtServerLastUpdate, out iServerHash, out wasAdded);
        }
      }
    }

    /// <summary>
    /// Order matters: refresh the server stamp and hash, take the lock without stealing, refuse if
    /// another user holds it or the server copy has different newer content, save, then unlock.
    /// Messages are appended to `failMsg`, so a caller can collect several.
    /// </summary>
    public static void SaveProject(ApplicationObject.clsApplicationObject appObject, ProjectData project, ref string failMsg)
    {
      bool saveWasSuccessful = false;
      int tmpServerHash = -1;
      DateTime tmpLastUpdate = DateTime.MinValue;

      LockReason reason = LockReason.NotLocked;
      LockReason getLockResult = LockReason.Locked;

      string outOfDateMsg = string.Empty;

      GetLastServerUpdateAndServerHash(project, appObject, ref tmpServerHash, ref tmpLastUpdate);

      //First make sure that we own the lock before attempting to unlock.
      if (appObject.User.Manufacturer)
        getLockResult = appObject.RemoteDataAccessSQL.GetProjectLock(project.ProjectID,
          appObject.User.UserID, false, out reason);
      else
        appObject.RemoteDataAccess.GetProjectLock(project.ProjectID,
          appObject.User.UserID, false, ref getLockResult, ref reason);

      //If it isn't locked, we can't save.
      if (getLockResult != LockReason.NotLocked)
      {
        // Any lock result other than NotLocked blocks the save, so another user's edits are not
        // overwritten.
        outOfDateMsg = CenterpointUIResources.Strings.ProjectNotSaved + CenterpointUIResources.Strings.ProjectLockedByOtherUser;
      }
      else if (tmpLastUpdate > project.LastServerUpdate)
      {
        // Same hash means the newer server copy matches ours, so the stamp is advanced and the
        // save proceeds.
        if (tmpServerHash == project.GetHashCode())
        {
          project.LastServerUpdate = tmpLastUpdate;
        }
        else
        {
          outOfDateMsg = CenterpointUIResources.Strings.ProjectNotSaved + CenterpointUIResources.Strings.ProjectChangedAndIsOutOfDate;
        }
      }

      // This calls might throw an exception if a timeout or anything else occurs.
      if (string.IsNullOrEmpty(outOfDateMsg))
      {
        if (appObject.User.Manufacturer)
        {
          DateTime dtUpdateStamp;
          int tmpProjectID;
          // The stamp comes from the server clock, so it can be compared with later values from
          // `GetProjectLastServerUpdateAndHashcode`.
          dtUpdateStamp = GetServerTimeForInternalUser(appObject);

          saveWasSuccessful = appObject.RemoteDataAccessSQL.AddOrSaveProject(project, out tmpProjectID, dtUpdateStamp);
          if (saveWasSuccessful)
          {
            // An add returns the newly assigned ID, which must be kept so later saves update the
            // same record.
            project.ProjectID = tmpProjectID;
            project.LastServerUpdate = dtUpdateStamp;
          }
        }
        else
        {
          bool wasAdded = true;
          // `wasAdded` reports whether a new server record was created; only then is the project
          // added to the local store.
          ReturnCodes result = appObject.RemoteDataAccess.AddOrSaveProject(ref project, ref wasAdded);
          saveWasSuccessful = (ReturnCodes.Success == result);

          if (saveWasSuccessful && wasAdded)
          {
            appObject.LocalDataAccess.AddProject(project, true);
          }
        }

        if (!saveWasSuccessful)
          failMsg += CenterpointUIResources.Strings.ProjectNotSaved;

        // Unlocks only when this call actually obtained the lock, and does so whether the save
        // succeeded or not.
        if (reason == LockReason.NotLocked && getLockResult == LockReason.NotLocked)
        {
          if (appObject.User.Manufacturer)
            appObject.RemoteDataAccessSQL.UnlockProject(project.ProjectID);
          else
          {
            bool success = false;
            appObject.RemoteDataAccess.UnlockProject(project.ProjectID, ref success);
          }
        }
      }
      else
      {
        // Nothing was written to the server in this branch; only the reason is reported.
        failMsg += outOfDateMsg;
      }
    }

    public static DateTime GetServerTimeForInternalUser(ApplicationObject.clsApplicationObject appObject)
    {
      // Formatting and re-parsing drops fractions of a second, so 12:30:45.678 becomes 12:30:45.
      return DateTime.ParseExact(appObject.RemoteDataAccessSQL.GetServerTime().ToString("yyyy-MM-dd HH:mm:ss",
        CultureInfo.InvariantCulture), "yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture);

    }

    /// <summary>
    /// For the SQL path, `ProjectID` and `LastServerUpdate` are assigned even when the save fails.
    /// On success the project is also written to the local store.
    /// </summary>
    public static bool AddProject(ApplicationObject.clsApplicationObject appObject, ref ProjectData project)
    {
      bool success = false;

      if (appObject.User.Manufacturer)
      {
        int projID;
        DateTime dtUpdateStamp = GetServerTimeForInternalUser(appObject);
        success = appObject.RemoteDataAccessSQL.AddOrSaveProject(project, out projID, dtUpdateStamp);
        project.ProjectID = projID;
        project.LastServerUpdate = dtUpdateStamp;
      }
      else
      {
        ReturnCodes result = appObject.RemoteDataAccess.AddOrSaveProject(ref project, ref success);
        // Success needs both the ref flag set by the call and a Success return code; Success with
        // the flag left false gives false.
        success &= result == ReturnCodes.Success;
      }

      if (success)
      {
        appObject.LocalDataAccess.AddProject(project, true);
      }
      return success;
    }

    /// <summary>
    /// Loads the project, resolves its ID, and renames it on the server under the lock. A project
    /// not found on the server is instead added under the new name, and no lock is taken for it.
    /// Any failure is shown in a message box and returns false.
    /// </summary>
    public static bool RenameProject(ApplicationObject.clsApplicationObject appObject, 
        ProjectData project, string newName)
    {
      bool retVal = true;
      bool added = false;
      LockReason reason = LockReason.NotLocked, getLockResult = LockReason.Locked;

      string failMsg = string.Empty;

      // Loading may already resolve `ProjectID` from the name, which the lookups below depend on.
      LoadProject(appObject, ref project);     

      if (!appObject.User.Manufacturer)
      {
        if (project.ProjectID == -1)
        {
          int tmpProjectID = GetProjectID(appObject, project.ProjectName, project.OpportunityID);
          if (tmpProjectID != -1)
          {
            project.ProjectID = tmpProjectID;
          }
          else
          {
            project.ProjectName = newName;
            added = AddProject(appObject, ref project);
          }

          // Covers both a failed lookup and an add that left the ID at -1.
          if (project.ProjectID == -1)
          {
            failMsg = CenterpointUIResources.Strings.ThereWasAnErrorWhileAttemptingToRenameTheProject + " " +
              CenterpointUIResources.Strings.TheProjectIDWasUnableToBeRetrieved;
          }
        }

        if (string.IsNullOrEmpty(failMsg) && project.ProjectID != -1 && !added)
        {
          // The return code only shows that the lock call itself worked; whether the lock was
          // granted is read from `getLockResult`.
          if (appObject.RemoteDataAccess.GetProjectLock(project.ProjectID,
            appObject.User.UserID, false, ref getLockResult, ref reason) == ReturnCodes.Success)
          {
            if (getLockResult == LockReason.NotLocked)
            {
              bool success = false;
              if (appObject.RemoteDataAccess.UpdateProjectName(project.ProjectID,
                  newName, ref success) == ReturnCodes.Success && success)
              {
                // Keeps the local copy's name in step with the server.
                appObject.LocalDataAccess.UpdateProjectName(project, newName);
              }
              else
                failMsg = CenterpointUIResources.Strings.ThereWasAnErrorWhileAttemptingToRenameTheProject + " " +
                  CenterpointUIResources.Strings.TheProjectNameWasUnableToBeUpdatedOnTheServer;
            }
            else
            {
              failMsg = CenterpointUIResources.Strings.ThereWasAnErrorWhileAttemptingToRenameTheProject + " " +
                CenterpointUIResources.Strings.ProjectLockedByOtherUser;
            }
          }
          else
            failMsg = CenterpointUIResources.Strings.ThereWasAnErrorWhileAttemptingToRenameTheProject + " " +
              CenterpointUIResources.Strings.TheProjectLockWasUnableToBeRetrieved;
        }
      }
      else
      {
        if (project.ProjectID == -1)
        {
          int tmpProjectID = appObject.RemoteDataAccessSQL.GetProjectID(project.ProjectName, project.OpportunityID, appObject.AppConfig.ProjectLevelDataForOpportunities);
          if (tmpProjectID != -1)
          {
            project.ProjectID = tmpProjectID;
          }
          else
          {
            project.ProjectName = newName;
            added = AddProject(appObject, ref project);
            // Unlike the other path, this one reports an error only when the add itself fails.
            if (!added)
              failMsg = CenterpointUIResources.Strings.ThereWasAnErrorWhileAttemptingToRenameTheProject + " " +
                CenterpointUIResources.Strings.TheProjectIDWasUnableToBeRetrieved;
          }
        }

        if (string.IsNullOrEmpty(failMsg) && project.ProjectID != -1 && !added)
        {
          getLockResult = appObject.RemoteDataAccessSQL.GetProjectLock(project.ProjectID, appObject.User.UserID, false, out reason);
          if (getLockResult == LockReason.NotLocked)
          {
            if (!appObject.RemoteDataAccessSQL.UpdateProjectName(project.ProjectID, newName))
              failMsg = CenterpointUIResources.Strings.ThereWasAnErrorWhileAttemptingToRenameTheProject + " " +
                CenterpointUIResources.Strings.TheProjectNameWasUnableToBeUpdatedOnTheServer;
          }
          else
            failMsg = CenterpointUIResources.Strings.ThereWasAnErrorWhileAttemptingToRenameTheProject + " " +
              CenterpointUIResources.Strings.ProjectLockedByOtherUser;
        }
      }

      if (!string.IsNullOrEmpty(failMsg))
      {
        retVal = false;
        ZALDETIABox.Show(failMsg, CenterpointUIResources.Strings.RenameProject);
      }
      // `getLockResult` starts as Locked, so when no lock was requested this is false and no
      // unlock happens. After a granted lock, both values are NotLocked and the project is
      // unlocked, even if the rename failed.
      if (!added && reason == LockReason.NotLocked && getLockResult == LockReason.NotLocked)
      {
        if (!appObject.User.Manufacturer)
        {
          bool success = false;
          appObject.RemoteDataAccess.UnlockProject(project.ProjectID, ref success);
        }
        else
          appObject.RemoteDataAccessSQL.UnlockProject(project.ProjectID);

      }

      return retVal;
    }

    /// <summary>
    /// Shows the project search dialog. Returns true only when the dialog closed with OK and a
    /// project name was chosen. `projectName` and `opportunityID` are overwritten even on cancel,
    /// and `projectID` is set only when a name was chosen.
    /// </summary>
    public static bool DoProjectSearch(ApplicationObject.clsApplicationObject appObj, ref int projectID, ref string projectName, ref string opportunityID)
    {
      bool retVal = true;
      if (appObj.ApplicationDisabled)
      {
        return false;
      }

      FormQuoteSearch quoteSearch = new FormQuoteSearch(appObj.DataAccess,
                                          appObj,
                                          appObj.User.Manufacturer,
                                          true,
                                          false,
                                          true,
                                          false,
                                          false,
                                          false);

      quoteSearch.SearchContext = QuoteSearchContext.Projects;
      DialogResult result = quoteSearch.ShowDialog();

      projectName = quoteSearch.ProjectName;
      opportunityID = quoteSearch.OpportunityID;
      // `retVal` is true here when no name was chosen, so the meaning is inverted until the
      // return.
      retVal = string.IsNullOrEmpty(projectName);

      if (!retVal)
      {
        projectID = GetProjectID(appObj, projectName, opportunityID);
      }

      return (result == DialogResult.OK && !retVal);
    }

    /// <summary>
    /// Returns -1 when no lookup finds the project. Non-SQL users check the local store first and
    /// ask the server only on a miss.
    /// </summary>
    public static int GetProjectID(ApplicationObject.clsApplicationObject appObj,
      string projectName, string opportunityID)
    {
      int retVal = -1;
      if (appObj.User.Manufacturer)
      {
        retVal = appObj.RemoteDataAccessSQL.GetProjectID(projectName, opportunityID, appObj.AppConfig.ProjectLevelDataForOpportunities);
      }
      else
      {
        retVal = appObj.LocalDataAccess.GetProjectID(projectName, opportunityID);
        if (retVal < 0)
        {
          appObj.RemoteDataAccess.GetProjectID(projectName, opportunityID, ref retVal);
        }
      }

      return retVal;
    }

    /// <summary>
    /// Returns false without loading when the ID is negative and no name is set to resolve it by.
    /// Non-SQL users load from the local file and fall back to the server, caching a server copy
    /// locally.
    /// </summary>
    public static bool LoadProject(ApplicationObject.clsApplicationObject appObj, ref ProjectData project)
    {
      bool retVal = true;

      if (project.ProjectID < 0 && !string.IsNullOrEmpty(project.ProjectName))
        project.ProjectID = GetProjectID(appObj, project.ProjectName, project.OpportunityID);

      retVal = project.ProjectID >= 0;

      if (retVal)
      {
        if (!appObj.User.Manufacturer)
        {
          if (!appObj.LocalDataAccess.LoadProjectFile(project.ProjectID, ref project))
          {
            retVal = appObj.RemoteDataAccess.LoadProject(project.ProjectID, ref project) == ReturnCodes.Success;
            if (retVal)
              appObj.LocalDataAccess.AddProject(project, true);
          }
        }
        else
        {
          // The whole object is replaced, so success is judged by the returned project's ID.
          project = appObj.RemoteDataAccessSQL.LoadProject(project.ProjectID);
          retVal = project.ProjectID >= 0;
        }
      }

      return retVal;
    }

    public static bool ProjectTabEnabled(ApplicationObject.clsApplicationObject appobj, clsQuotation quote)
    {
      // All four conditions must hold. With opportunity-level data on, the quote also needs an
      // opportunity whose ID is neither empty nor "-1".
      return appobj.AppConfig.UseProjectLevelData 
        && appobj.User.ValidateSecurity("ShowProjectTab")
        && appobj.ProjectQuestions.AnyQuestionsToDisplay(quote.BusinessSegment)
        && (!appobj.AppConfig.ProjectLevelDataForOpportunities || (quote.Opportunity != null && !String.IsNullOrEmpty(quote.Opportunity.ID) && quote.Opportunity.ID != "-1"));
    }
  }
}
