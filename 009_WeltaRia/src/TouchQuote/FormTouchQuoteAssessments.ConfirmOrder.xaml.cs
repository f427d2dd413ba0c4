/*
 * Takes a quote tile's quote through the checks and confirmations needed to submit it as an order,
 * then either hands it to a workflow or places the order directly. The BeforeSendInQuote
 * programming point runs first and can warn or let the user back out. Business, header-data and
 * pending-order validation then share one ValidQuoteResult, and any of them clearing IsValid stops
 * the method. After the user confirms, ShouldOrderStartWorkflowQueue picks the path. The workflow
 * path starts a workflow, saves and uploads. The direct path saves, orders, saves again and resets
 * the quote's local error and dirty state.
 */
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.GeneralUI;
using ZALDETIA.HelperClasses;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.QuoteManagement;
using ZALDETIA.WorkflowProject;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using C = ZALDETIA.CommonLibrary;
using DialogResult = System.Windows.Forms.DialogResult;
using MessageBoxButtons = System.Windows.Forms.MessageBoxButtons;
using Task = System.Threading.Tasks.Task;
using static ZALDETIA.HelperClasses.SubmitOrderHelper;

namespace WeltaRia.TouchQuote
{
    /// <summary>
    /// Interaction logic for FormTouchQuoteAssessments.xaml
    /// </summary>
    public partial class FormTouchQuoteAssessments : WPFWindowWrapper, IAssessmentConfiguratorController, ITouchQuoteForWindowHost
    {
        private enum CurrentFormView { ProjectList, ProjectInformation, QuoteList, AssessmentLineGrid, Presentations };
        private enum UploadResult { NoUpload, UploadCanceled, UploadHalted, UploadCompleted };

        /// <summary>
        /// Every message box is awaited, so each step waits for the user's answer before the next
        /// one runs. The tile is refreshed only when the method reaches its end without an early
        /// return.
        /// </summary>
        private async Task ShowConfirmOrderStandardTdrForm(TouchQuoteQuoteTileViewModel ViewModel)
        {
            var quoteToCreate = ViewModel.Quote;

            #region raise BeforeSendInQuote programming point
            BeforeSendInQuoteParam oBeforeSendInQuoteParam = new BeforeSendInQuoteParam(AppObject, quoteToCreate);
            ProgrammingPoints.BeforeSendInQuote(oBeforeSendInQuoteParam);

            // A null or empty Results list means the programming point raised nothing, and the
            // flow goes straight to validation.
            if (oBeforeSendInQuoteParam.Results != null && oBeforeSendInQuoteParam.Results.Count > 0)
            {
                //Show warnings without the yes|no
                bool bShowWarningOnly = false;

                StringBuilder warningMessage = new StringBuilder();
                foreach (BeforeSendInQuoteResults item in oBeforeSendInQuoteParam.Results)
                {
                    warningMessage.AppendLine(item.Message);

                    // One Error-level result is enough to switch the dialog to OK only, and the
                    // loop keeps going so that every message is still listed.
                    if (item.MessageType == MessageLevel.Error)
                    {
                        bShowWarningOnly = true;
                    }
                }

                warningMessage.AppendLine();
                warningMessage.AppendLine(CenterpointResources.Strings.ContinuePrompt);

                // With either button set, the method goes on only when OK comes back, and any
                // other answer returns before validation.
                var warningDialogResult = await ShowMessageBoxAsync(warningMessage.ToString(), bShowWarningOnly ? MessageBoxButtons.OK : MessageBoxButtons.OKCancel);

                if(warningDialogResult != System.Windows.Forms.DialogResult.OK)
                {
                    return;
                }
            }
            #endregion raise BeforeSendInQuote programming point

            var oQuoteBusinessLogic = new QuoteBusinessLogic(null, AppObject, ProgrammingPoints);

            ValidQuoteResult oValidQuoteResult = new ValidQuoteResult();
            // ValidQuoteBizLogic updates oValidQuoteResult while yielding messages, and the
            // messages are shown one at a time. IsValid is read only after the whole sequence has
            // been enumerated.
            foreach (InvalidQuoteMessage item in oQuoteBusinessLogic.ValidQuoteBizLogic(quoteToCreate, QuoteStatus.Ordered, oValidQuoteResult, DirtyStatus.None))
            {
                await ShowMessageBoxAsync(item);
            }

            if (!oValidQuoteResult.IsValid)
            {
                return;
            }

            // ToList forces the header validation to run in full so that oValidQuoteResult is
            // updated. Only the count is used: a nonzero count shows one generic message built
            // from the configured system and application names, not the individual messages.
            if (oQuoteBusinessLogic.TouchQuoteValidateHeaderData(quoteToCreate, oValidQuoteResult).ToList().Count > 0)
            {
                var strMessage = string.Format(CenterpointResources.Strings.ThisQuoteIsMissingRequiredDataItMustBeOrderedFrom,
                                     AppObject.AppConfig.SystemNameRetailQuoteSingular,
                                     AppObject.AppConfig.ApplicationName);
                await ShowMessageBoxAsync(new InvalidQuoteMessage(oValidQuoteResult, strMessage, ErrorTypes.ErrorOK, false));
            }

            // This is checked again because the header validation received the same result object
            // and can clear IsValid.
            if (!oValidQuoteResult.IsValid)
            {
                return;
            }

            // Pending-order validation runs last, and its messages are shown before IsValid is
            // checked a third time.
            foreach (InvalidQuoteMessage item in SubmitOrderHelper.ValidatePendingOrderAfterUpdateLines(AppObject, ProgrammingPoints, quoteToCreate, oValidQuoteResult))
            {
                await ShowMessageBoxAsync(item);
            }

            if (!oValidQuoteResult.IsValid)
            {
                return;
            }

            // This final yes/no is asked only after every validation has passed.
            DialogResult dialogResult = await ShowMessageBoxAsync(CenterpointResources.Strings.TQ4WinOSSubmitThisQuoteAsAnOrder,
                                                                 MessageBoxButtons.OKCancel);

            if (dialogResult != System.Windows.Forms.DialogResult.OK)
                return;

            if (SubmitOrderHelper.ShouldOrderStartWorkflowQueue(AppObject, quoteToCreate, ProgrammingPoints))
            {
                #region raise BeforeStartWorkflow programming point
                BeforeStartWorkflowParams oProgrammingPointsParams = new BeforeStartWorkflowParams(AppObject, quoteToCreate);
                // A false return cancels before anything is saved, and the tile is not refreshed.
                if (!m_oProgrammingPoints.BeforeStartWorkflow(oProgrammingPointsParams))
                {
                    return;
                }
                #endregion raise BeforeStartWorkflow programming point

                //start workflow engine to start processing this particular quote
                WorkflowHelper oWorkflowHelper = new WorkflowHelper(null, AppObject);
                string strWorkFlowReturnMessage = oWorkflowHelper.StartWorkflow(quoteToCreate, m_oProgrammingPoints);

                // A null return means the workflow started. Any other string is error text, shown
                // to the user without saving or uploading.
                if (strWorkFlowReturnMessage == null)
                {
                    // DoSaveProjectOrQuoteAsync returns a collection of failures. A non-empty one
                    // only shows a message, and the upload below still runs.
                    if ((await DoSaveProjectOrQuoteAsync(new List<SaveProjectOrQuoteInfo>() { new SaveProjectOrQuoteInfo(quoteToCreate, true) }, false)).Count > 0)
                    {
                        await ShowMessageBoxAsync(CenterpointResources.Strings.FailedToSaveTheQuote, MessageBoxButtons.OK);
                    }
                    
                    await UploadProjectsAndQuotesToServerAsync(new List<System.Guid>() { quoteToCreate.QuotationID }, false);
                }
                else
                {
                    //show error message if workflow path was not found.
                    await ShowMessageBoxAsync(strWorkFlowReturnMessage, MessageBoxButtons.OK);
                }
            }
            else
            {
                string strOrderID;
                string strOrderName;
                int? orderRecordsAffected = null;
                QuoteOrder oQuoteOrder = new QuoteOrder(AppObject);

                // The current status is recorded before the save so that the save below includes
                // it.
                quoteToCreate.PreServerProcessingStatus = quoteToCreate.Status;
                if ((await DoSaveProjectOrQuoteAsync(new List<SaveProjectOrQuoteInfo>() { new SaveProjectOrQuoteInfo(quoteToCreate, true) }, false)).Count > 0)
                {
                    await ShowMessageBoxAsync(CenterpointResources.Strings.FailedToSaveTheQuote, MessageBoxButtons.OK);
                }
                // DoOrder reports the order id and affected record count through out parameters.
                // When the id is null or empty, no id message is shown, but the second save and
                // the local cleanup still run.
                oQuoteOrder.DoOrder(quoteToCreate, true, out strOrderID, out strOrderName, out orderRecordsAffected);

                if (!string.IsNullOrEmpty(strOrderID))
                {
                    await ShowMessageBoxAsync(strOrderID, MessageBoxButtons.OK, orderRecordsAffected);
                }

                // Saving again after DoOrder stores the quote as it stands once ordering has run.
                if ((await DoSaveProjectOrQuoteAsync(new List<SaveProjectOrQuoteInfo>() { new SaveProjectOrQuoteInfo(quoteToCreate, true) }, false)).Count > 0)
                {
                    await ShowMessageBoxAsync(CenterpointResources.Strings.FailedToSaveTheQuote, MessageBoxButtons.OK);
                }
                // The stored error for this quote is cleared and its local dirty bit is reset to
                // None, whatever the order id was.
                AppObject.LocalDataAccess.ClearQuoteError(quoteToCreate.QuotationID);
                AppObject.LocalDataAccess.UpdateQuoteDirtyBit(quoteToCreate.QuotationID, LocalQuoteDirtyBit.None);
            }

            // The tile's view model re-reads the quote so that the tile shows the new state.
            ViewModel.RefreshFromQuote();
        }
    }
}
