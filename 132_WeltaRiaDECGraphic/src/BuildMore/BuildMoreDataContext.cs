using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.UI;
using WeltaRia.BusinessLogic;
using WeltaRia.DECGraphic.DecGraphicResources;
using Microsoft.Win32;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Linq;
using System.Threading;
using System.Windows;
using System.Windows.Input;
using System.Windows.Media.Imaging;

namespace WeltaRia.DECGraphic.BuildMore
{
    public partial class BuildMoreDataContext : INotifyPropertyChanged, IDisposable
    {
        private WeltaRia.BusinessLogic.ConfigurationSession _configSession;

        private ICommand _acceptCommand;

        private bool? _dialogResult = null;

        private string _saveErrorMessage;

        private System.Collections.ObjectModel.ObservableCollection<BuildMoreRow> _rows;
        private System.Collections.ObjectModel.ObservableCollection<BuildMoreCell> _headerCells;

        private BitmapImage _lineItemImage;

        /// <summary>
        /// Fills the description, then the grid rows and headers, then the preview image. Rows is
        /// created before LoadRows because every BuildMoreRow keeps this same collection as its
        /// parent, which it uses to insert duplicates.
        /// </summary>
        public BuildMoreDataContext(BuildMoreParameters BuildMoreParam, ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster lineItemMaster, ZALDETIA.ApplicationObject.clsApplicationObject appObject, WeltaRia.BusinessLogic.ConfigurationSession configSession)
        {
            _description = string.Empty;
            _configSession = configSession;
            this.Rows = new System.Collections.ObjectModel.ObservableCollection<BuildMoreRow>();

            string description = lineItemMaster.Description;
            if (string.IsNullOrWhiteSpace(description))
            {
                foreach (ZALDETIA.CommonLibrary.Quotation.clsLineItem li in lineItemMaster.LineItems)
                {
                    // Each line item's description is followed by a line break. For example, items
                    // "A" and "B" give "A", break, "B", break, so the text ends with a trailing
                    // break.
                    description += li.Description + System.Environment.NewLine;
                }
            }
            this.Description = description;

            //Now create the rows
            LoadRows(BuildMoreParam, appObject.AppConfig.CommentRoomFieldLength);

            bool isWinEmbeddsImage = false;
            bool useSpecialOrderImageImport = false;
            string winEmbeddsImagePath = appObject.GetWindowAndDoorConfiguratorImagesPathForLineItemMasterVendor(lineItemMaster);
            if ((appObject.AppConfig != null) && appObject.AppConfig.AllowLIMDrawingImportForSpecialOrder)
            {
                useSpecialOrderImageImport = appObject.AppConfig.AllowLIMDrawingImportForSpecialOrder;
            }
            bool includeSubitems = true;
            bool includeBorder = true;
            int borderWidth = 1;

            int.TryParse(appObject.DataAccess.GetGlobalSetting("CartLineItemGridViewMaxImageSize"), out int maxImageSize);
            // Only exactly zero falls back to the default. A negative stored value is passed on
            // unchanged.
            if (maxImageSize == 0)
            {
                maxImageSize = 400;  // not set in db; default hardcoded image size
            }
            // Load the pre-rendered the image.
            LineItemImage = ZALDETIA.CommonLibrary.UI.ImageHelpers.CreateImage(lineItemMaster, maxImageSize, includeSubitems, includeBorder, borderWidth, System.Drawing.Color.Transparent, useSpecialOrderImageImport, winEmbeddsImagePath, appObject.AppConfig.UseWireFrameForCartLineImages, out isWinEmbeddsImage, useSpecialOrderImageImport);
        }

        private string _description;

        /// <summary>
        /// This will create all the rows that will be bound to our grid.  We'll use cartasian products to create the combinations for each row.
        /// For example, if we have two questions we'd want to display, we would create a row for each combination giving the user a "qty grid".
        /// </summary>
        /// <param name="BuildMoreParam">The parameters holding the question list that will be included.</param>
        /// <param name="commentMaxLength">The maximum length of the comment cells.</param>
        private void LoadRows(BuildMoreParameters BuildMoreParam, int commentMaxLength)
        {
            // Header order must match the cell order of every row: duplicate button, one column
            // per drop-down question, the quantity columns, the text columns, then the comment.
            // Rows are only made when at least one drop-down question has answers. Otherwise Rows
            // stays empty and CanAccept stays false. Example: drop-downs with 2 and 3 answers give
            // 2 x 3 = 6 rows.
            List<List<BuildMoreAnswer>> answerColumns = new List<List<BuildMoreAnswer>>();
            List<BuildMoreAnswer> qtyAnswers = new List<BuildMoreAnswer>();

            HeaderCells = new System.Collections.ObjectModel.ObservableCollection<BuildMoreCell>();

            // Keyed by the question's position among the drop-down questions. The row loop below
            // reads each question back by the answer's position within a combination.
            Dictionary<int, BuildMoreQuestion> completeColumnQuestions = new Dictionary<int, BuildMoreQuestion>();

            List<BuildMoreQuestion> dynamicColumnQuestions = new List<BuildMoreQuestion>();

            // qtyAnswers gathers the answers of every QtyOptions question. qtyQuestion only holds
            // the last Qty or QtyOptions question seen, and its default is used for all quantity
            // cells.
            BuildMoreQuestion qtyQuestion = null;

            // With no questions, neither rows nor headers are added, not even the comment header.
            if (BuildMoreParam.Questions != null && BuildMoreParam.Questions.Count > 0)
            {
                //Add the first header cell, which will always be the "Duplicate" row header.
                HeaderCells.Add(new BuildMoreCell(string.Empty, true, true));

                int columnCounter = 0;
                // A question is only used when its display type fits whether it has answers.
                // DropDown and QtyOptions need answers; Qty, QtyText and Text need none. Any other
                // pairing is skipped.
                foreach (BuildMoreQuestion q in BuildMoreParam.Questions)
                {
                    // Question has list of predefined answers
                    if (q.Answers != null && q.Answers.Count > 0)
                    {
                        if (q.QuestionDisplayType == BuildMoreQuestionDisplayType.DropDown)
                        {
                            //Add a cartasian product for this question
                            answerColumns.Add(q.Answers);

                            //Add a new header for this question
                            HeaderCells.Add(new BuildMoreCell(q.DisplayName, true, q.ToolTipText));

                            //Give the row the values for this question
                            completeColumnQuestions.Add(completeColumnQuestions.Count, q);
                        }
                        else if (q.QuestionDisplayType == BuildMoreQuestionDisplayType.QtyOptions)
                        {
                            qtyAnswers.AddRange(q.Answers);
                            qtyQuestion = q;
                        }
                    }
                    // Question does not have predefined answers
                    else
                    {
                        // These question types do not have a dropdown.
                        if (q.QuestionDisplayType == BuildMoreQuestionDisplayType.QtyText || q.QuestionDisplayType == BuildMoreQuestionDisplayType.Text)
                        {
                            //Give the row the values for this question
                            dynamicColumnQuestions.Add(q);
                        }
                        else if (q.QuestionDisplayType == BuildMoreQuestionDisplayType.Qty)
                        {
                            qtyQuestion = q;
                        }
                    }
                }

                // These flags let the quantity and text headers come from the first row only. Each
                // is added once, in the same order as the cells.
                bool headerAddedForQty = false;
                bool headerAddedForColumn = false;

                // We need a cartasian product from the answers first
                if (answerColumns.Count > 0)
                {
                    // Each combination holds one answer per drop-down question, in question order.
                    foreach (IEnumerable<BuildMoreAnswer> row in CartesianProduct(answerColumns))
                    {
                        BuildMoreRow newRow = new BuildMoreRow(this.Rows);
                        //Add the duplicate button first, since it's column 0.
                        BuildMoreCell cell = new BuildMoreCell("+", null, null, unchecked((BuildMoreQuestionDisplayType)(-1)), commentMaxLength, newRow, WeltaRia.DECGraphic.DecGraphicResources.Strings.BuildMoreDuplicateRowButtonToolTip, true);
                        newRow.Cells.Add(cell);

                        //Reset the column counter, since we're starting a new row
                        columnCounter = 0;

                        foreach (BuildMoreAnswer answer in row)
                        {
                            cell = new BuildMoreCell(answer.DisplayName, completeColumnQuestions[columnCounter], answer, BuildMoreQuestionDisplayType.DropDown, commentMaxLength, newRow);
                            newRow.Cells.Add(cell);
                            columnCounter++;
                        }

                        // Support multiple quantity configuration cells for this row.
                        if (qtyAnswers != null && qtyAnswers.Count > 0)
                        {
                            foreach (var answer in qtyAnswers)
                            {
                                // Quantity cells start from the question's default. A non-blank
                                // default therefore already counts as an entered quantity, both
                                // for CanAccept and for enabling the row's text and comment cells.
                                var displayValue = qtyQuestion?.DefaultValue;
                                cell = new BuildMoreCell(displayValue, qtyQuestion, answer, BuildMoreQuestionDisplayType.QtyOptions, commentMaxLength, newRow);
                                newRow.Cells.Add(cell);

                                if (!headerAddedForQty)
                                {
                                    cell = new BuildMoreCell(answer.DisplayName, true);
                                    HeaderCells.Add(cell);
                                }
                            }

                            // Set after the loop so that one header per quantity answer is added,
                            // on the first row only.
                            headerAddedForQty = true;
                        }
                        else if (qtyQuestion != null)
                        {
                            if (!headerAddedForQty)
                            {
                                cell = new BuildMoreCell(qtyQuestion.DisplayName, true, qtyQuestion.ToolTipText);
                                HeaderCells.Add(cell);
                                headerAddedForQty = true;
                            }

                            var displayValue = qtyQuestion?.DefaultValue;
                            cell = new BuildMoreCell(displayValue, qtyQuestion, null, BuildMoreQuestionDisplayType.Qty, commentMaxLength, newRow, qtyQuestion.ToolTipText);
                            newRow.Cells.Add(cell);
                        }

                        // Text cells are created after the quantity cells, so their validation in
                        // the constructor already sees the quantity values of this row.
                        foreach (var dynamicColumnQuestion in dynamicColumnQuestions)
                        {
                            if (!headerAddedForColumn)
                            {
                                cell = new BuildMoreCell(dynamicColumnQuestion.DisplayName, true, dynamicColumnQuestion.ToolTipText);
                                HeaderCells.Add(cell);
                            }

                            //Give the row the values for this question
                            cell = new BuildMoreCell(
                                dynamicColumnQuestion.DefaultValue,
                                dynamicColumnQuestion,
                                null,
                                dynamicColumnQuestion.QuestionDisplayType,
                                commentMaxLength,
                                newRow,
                                dynamicColumnQuestion.ToolTipText);
                            newRow.Cells.Add(cell);
                        }

                        headerAddedForColumn = true;

                        //Add the comment last, since it's the last column
                        cell = new BuildMoreCell(string.Empty, null, null, BuildMoreQuestionDisplayType.Comment, commentMaxLength, newRow);
                        newRow.Cells.Add(cell);
                        // GetBuildMoreLines reads CommentCell for every line made from this row.
                        newRow.CommentCell = cell;

                        this.Rows.Add(newRow);
                    }
                }
                // The comment header comes last to match the comment cell. It is added even when
                // no rows were built.
                HeaderCells.Add(new BuildMoreCell(WeltaRia.DECGraphic.DecGraphicResources.Strings.Comment, true));
            }
        }

        /// <summary>
        /// Returns an enumeration of all combinations for the list of lists, in no particular order.
        /// </summary>
        /// <example>{0,1},{2,3} would return {{0,2},{0,3},{1,2},{1,3}}</example>
        /// <param name="sequences"></param>
        /// <returns></returns>
        private IEnumerable<IEnumerable<BuildMoreAnswer>> CartesianProduct(IEnumerable<IEnumerable<BuildMoreAnswer>> sequences)
        {
            if (sequences == null)
                throw new ArgumentNullException("sequences");

            // Seeding with one empty combination lets each step extend every partial combination
            // by every item of the next list, with the first list varying slowest. An empty inner
            // list yields no combinations. The Where drops the single empty combination that an
            // empty outer list would give. The result is lazy and is recomputed each time it is
            // enumerated.
            IEnumerable<IEnumerable<BuildMoreAnswer>> emptyProduct = new[] { Enumerable.Empty<BuildMoreAnswer>() };
            return sequences.Aggregate(
              emptyProduct,
              (accumulator, sequence) =>
                from accseq in accumulator
                from item in sequence
                select accseq.Concat(new[] { item })).Where(x => x.Any());
        }

        public ICommand AcceptCommand
        {
            get
            {
                if (_acceptCommand == null)
                {
                    // Created once. CanAccept is the command's execute predicate, so the button
                    // follows the cells' errors and quantities.
                    _acceptCommand = new ZALDETIA.CommonLibrary.WPF.RelayCommand(() => this.Accept(), () => this.CanAccept());
                }
                return _acceptCommand;
            }
        }

        /// <summary>
        /// Determines if the Accept command can execute.  We'll mark this as only true when there are no validation errors in any of the cells
        /// and at least one quantity cell has a value.
        /// </summary>
        /// <returns></returns>
        public bool CanAccept()
        {
            // Only the inner loop stops at the first error; the outer loop breaks right after it.
            // Disabled cells never carry errors, so a required text cell only blocks once its row
            // has a quantity.
            bool result = true;
            bool containsQty = false;

            if (this.Rows != null && this.Rows.Count > 0)
            {
                foreach (BuildMoreRow row in this.Rows)
                {
                    if (row.Cells.Count > 0)
                    {
                        foreach (BuildMoreCell cell in row.Cells)
                        {
                            if (cell.HasErrors)
                            {
                                result = false;
                                break;
                            }

                            if (cell.DisplayType == BuildMoreQuestionDisplayType.QtyOptions || cell.DisplayType == BuildMoreQuestionDisplayType.Qty)
                            {
                                if (!string.IsNullOrWhiteSpace(cell.DisplayValue))
                                {
                                    containsQty = true;
                                }
                            }
                        }
                    }
                    if (!result)
                    {
                        break;
                    }
                }

                // Rows without errors still fail when every quantity cell is blank.
                if (result && !containsQty)
                {
                    result = false;
                }
            }
            else { result = false; }

            return result;
        }

        /// <summary>
        /// Executes the Accept command.
        /// </summary>
        public void Accept()
        {
            // The work runs on a pool thread and receives the box as its state. ShowDialog blocks
            // this thread until the box closes. The box is disposed before the error message is
            // read.
            using (ZALDETIAThreadBox4 box = new ZALDETIAThreadBox4(WeltaRia.DECGraphic.DecGraphicResources.Strings.BuildMoreCreatingLinesMessage, WeltaRia.DECGraphic.DecGraphicResources.Strings.BuildMore))
            {
                box.SetProgressBarStyleToMarquee();
                //Spawn a thread that will do the processing.  This thread will call SaveNewLines.
                ThreadPool.QueueUserWorkItem(SaveNewLines, box);

                //Now call this thread's ShowDialog().  This will now show a modal dialog box that shows our progress bar (which is busy, or pulsating)
                box.ShowDialog();
            }


            if (!string.IsNullOrEmpty(this.SaveErrorMessage))
            {
                MessageBox.Show(this.SaveErrorMessage, WeltaRia.DECGraphic.DecGraphicResources.Strings.BuildMore, MessageBoxButton.OK);
            }

            // DialogResult becomes true even when an error message was shown.
            this.DialogResult = true;
        }

        /// <summary>
        /// Runs on the pool thread that Accept starts: the session creates the lines that the rows'
        /// quantities ask for, on the box's UI thread, and its error message is kept; the box is
        /// closed in any case.
        /// </summary>
        private void SaveNewLines(object state)
        {
            ZALDETIAThreadBox4 box = (ZALDETIAThreadBox4)state;
            List<BuildMoreLine> lines = GetBuildMoreLines(this.Rows);
            try
            {
                RunDelegateOnThreadedUI(box, new Action(() => this.SaveErrorMessage = _configSession.CreateLinesForBuildMore(lines)), null);
            }
            finally
            {
                RunDelegateOnThreadedUI(box, new ZALDETIAThreadBox4.NoParameterDelegate(box.TerminateByDelegateOnly), null);
            }
        }

        private static List<BuildMoreLine> GetBuildMoreLines(IEnumerable<BuildMoreRow> rows)
        {
            // Makes one line per non-blank quantity cell. Example: a row whose two QtyOptions
            // cells hold "2" and "5" gives two lines, with quantities 2 and 5. Both share the
            // row's drop-down and text answers and its comment, and each also gets its own option
            // answer.
            List<BuildMoreLine> buildMoreLines = new List<BuildMoreLine>();
            foreach (BuildMoreRow row in rows)
            {
                // All Questions and Answers for the row
                List<Tuple<BuildMoreQuestion, BuildMoreAnswer>> allQuestionFullyQualifiedAnswerList = new List<Tuple<BuildMoreQuestion, BuildMoreAnswer>>();
                foreach (BuildMoreCell cell in row.Cells)
                {
                    if (cell.IsHeaderCell)
                    {
                        break;
                    }

                    if (cell.DisplayType == BuildMoreQuestionDisplayType.DropDown)
                    {
                        allQuestionFullyQualifiedAnswerList.Add(new Tuple<BuildMoreQuestion, BuildMoreAnswer>(cell.AssociatedQuestion, cell.AssociatedAnswer));
                    }
                    else if (cell.DisplayType == BuildMoreQuestionDisplayType.QtyText || cell.DisplayType == BuildMoreQuestionDisplayType.Text)
                    {
                        allQuestionFullyQualifiedAnswerList.Add(new Tuple<BuildMoreQuestion, BuildMoreAnswer>(cell.AssociatedQuestion, new BuildMoreAnswer(cell.DisplayValue, cell.DisplayValue)));
                    }
                }

                foreach (BuildMoreCell cell in row.Cells)
                {
                    if (cell.IsHeaderCell)
                    {
                        break;
                    }

                    if (cell.DisplayType == BuildMoreQuestionDisplayType.QtyOptions || cell.DisplayType == BuildMoreQuestionDisplayType.Qty)
                    {
                        if (!string.IsNullOrWhiteSpace(cell.DisplayValue))
                        {
                            BuildMoreLine buildMoreLine = new BuildMoreLine();
                            // Accept is only enabled while no cell has an error. A quantity cell
                            // without an error is either blank or a positive whole number.
                            buildMoreLine.Quantity = float.Parse(cell.DisplayValue);
                            buildMoreLine.RoomComment = row.CommentCell.DisplayValue;

                            // Add All Question Answer Pairs
                            foreach (var allQuestionFullyQualifiedAnswerListItem in allQuestionFullyQualifiedAnswerList)
                            {
                                BuildMoreLineQuestionAnswer questionAnswer = new BuildMoreLineQuestionAnswer
                                {
                                    Answer = allQuestionFullyQualifiedAnswerListItem.Item2.BackendName,
                                    CommonDescriptor = allQuestionFullyQualifiedAnswerListItem.Item1.CommonDescriptor,
                                    QuestionDisplayType = allQuestionFullyQualifiedAnswerListItem.Item1.QuestionDisplayType
                                };
                                buildMoreLine.QuestionAnswers.Add(questionAnswer);
                            }

                            // Add specific question answer pair for the given quantity
                            if (cell.DisplayType == BuildMoreQuestionDisplayType.QtyOptions)
                            {
                                BuildMoreLineQuestionAnswer questionAnswer = new BuildMoreLineQuestionAnswer
                                {
                                    Answer = cell.AssociatedAnswer.BackendName,
                                    CommonDescriptor = cell.AssociatedQuestion.CommonDescriptor,
                                    QuestionDisplayType = cell.AssociatedQuestion.QuestionDisplayType
                                };
                                buildMoreLine.QuestionAnswers.Add(questionAnswer);
                            }

                            buildMoreLines.Add(buildMoreLine);
                        }
                    }
                }
            }
            return buildMoreLines;
        }

        /// <summary>
        /// This will cause our dialog window to actually run (and block) an action that we wish to have run on the UI Thread.
        /// We will assume that we are there because we want to keep the progress window up while our heavy work is done on a thread,
        /// but don't wish to spawn a new UI thread at the same time, as it will lock out the UI anyways.
        /// </summary>
        /// <param name="threadedDialog"></param>
        /// <param name="inputDelegate"></param>
        /// <param name="options"></param>
        private void RunDelegateOnThreadedUI(ZALDETIAThreadBox4 threadedDialog, Delegate inputDelegate, object[] options)
        {
            // If the box has no UI yet or was canceled, the delegate is dropped without running
            // and without an error.
            if (threadedDialog.UICreated && !threadedDialog.Canceled)
            {
                if (options != null)
                {
                    threadedDialog.Invoke(inputDelegate, options);
                }
                else
                {
                    threadedDialog.Invoke(inputDelegate);
                }
            }
        }

        public bool? DialogResult
        {
            get
            {
                return _dialogResult;
            }
            set
            {
                // PropertyChanged is raised on every set, even when the value is the same.
                _dialogResult = value;
                OnPropertyChanged("DialogResult");
            }
        }

        public string SaveErrorMessage
        {
            get
            {
                return _saveErrorMessage;
            }
            set
            {
                // PropertyChanged is only raised when the text actually changes.
                if (_saveErrorMessage != value)
                {
                    _saveErrorMessage = value;
                    OnPropertyChanged("SaveErrorMessage");
                }
            }
        }

        public System.Collections.ObjectModel.ObservableCollection<BuildMoreRow> Rows
        {
            get
            {
                return _rows;
            }
            set
            {
                _rows = value;
                OnPropertyChanged("Rows");
            }
        }

        public System.Collections.ObjectModel.ObservableCollection<BuildMoreCell> HeaderCells
        {
            get
            {
                return _headerCells;
            }
            set
            {
                _headerCells = value;
                OnPropertyChanged("Cells");
            }
        }

        public string Title
        {
            get
            {
                return WeltaRia.DECGraphic.DecGraphicResources.Strings.BuildMoreHeader;
            }
        }

        public string Description
        {
            get
            {
                return _description;
            }
            set
            {
                _description = value;
                OnPropertyChanged("Description");
            }
        }

        public BitmapImage LineItemImage
        {
            get
            {
                return _lineItemImage;
            }
            set
            {
                _lineItemImage = value;
                OnPropertyChanged("LineItemImage");
            }
        }

        #region Help Members

        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// PropertyChanged event handler
        /// </summary>
        /// <param name="propertyName"></param>
        protected virtual void OnPropertyChanged(string propertyName)
        {
            if (PropertyChanged != null)
            {
                PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
            }
        }
        #endregion

        #region IDisposable Members

        public void Dispose()
        {
            // Rows is null afterwards; CanAccept treats that as having no rows.
            if (this.Rows != null)
            {
                foreach (BuildMoreRow row in this.Rows)
                {
                    row.Dispose();
                }

                this.Rows.Clear();
                this.Rows = null;
            }
        }
        #endregion
    }
}
