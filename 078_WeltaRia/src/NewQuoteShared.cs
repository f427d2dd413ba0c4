/*
 * Static helpers that keep a quote's ProjectID and ProjectInfo in step. One assigns a project by
 * name; the other takes it from a project search.
 */
using System;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CenterpointUI;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia
{
    public static class NewQuoteShared
    {
        public static void SetProjectInfo(clsApplicationObject appObject, clsQuotation quote, string newProjectName)
        {
            // Rebuilds only when there is no project info, its name is empty, or it differs; with
            // current "A" and new "A" the quote is left as it is.
            if (quote.ProjectInfo == null ||
                String.IsNullOrEmpty(quote.ProjectInfo.ProjectName) ||
                quote.ProjectInfo.ProjectName != newProjectName)
            {
                int projectID = ProjectsDataControlBusinessLogic.GetProjectID(appObject, newProjectName, string.Empty);

                quote.ProjectInfo = new ProjectData(newProjectName);
                quote.ProjectInfo.ProjectID = projectID;
                quote.ProjectID = projectID;

                // Details are loaded only for a positive ID; otherwise ProjectInfo keeps just the
                // name and that ID.
                if (quote.ProjectID > 0)
                {
                    ProjectData projInfo = quote.ProjectInfo;
                    ProjectsDataControlBusinessLogic.LoadProject(appObject, ref projInfo);
                    quote.ProjectInfo = projInfo;
                }
            }
        }

        public static string PerformProjectSearch(clsApplicationObject appObject, clsQuotation quote)
        {
            int intProjectID = -1;
            string strProjectName = string.Empty;
            string strOppId = string.Empty;

            ProjectData projInfo = new ProjectData();

            if (ProjectsDataControlBusinessLogic.DoProjectSearch(appObject, ref intProjectID, ref strProjectName, ref strOppId))
            {
                projInfo.ProjectName = strProjectName;
                projInfo.ProjectID = intProjectID;
                projInfo.OpportunityID = strOppId;

                quote.ProjectID = intProjectID;
                quote.ProjectInfo = projInfo;
                return strProjectName;
            }
            // Null means the search returned false and the quote is left unchanged, which callers
            // can tell apart from an empty project name.
            return null;
        }

    }

}
