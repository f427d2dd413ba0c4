/*
 * Backs one cell of an editable quantity grid for WPF binding: it holds a display value, the
 * question and answer it stands for, and a display type that drives both validation and the
 * template the selector picks. An edit to DisplayValue raises PropertyChanged and re-runs
 * validation, storing any error in a per-property dictionary exposed through INotifyDataErrorInfo.
 * It then asks every cell of the parent row to refresh IsEnabled, because text and comment cells
 * are enabled, and validated, only while some quantity cell in the same row holds a value. The
 * duplicate command inserts a copy of the parent row directly after it.
 */
using ZALDETIA.CommonLibrary.WPF;
using Microsoft.Win32;
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Input;

namespace WeltaRia.DECGraphic.BuildMore
{
    /// <summary>
    /// Cells come in two kinds: header cells, built by the header constructors with no question or
    /// row, and body cells, built with a question, answer and parent row.
    /// </summary>
    public class BuildMoreCell : INotifyPropertyChanged, INotifyDataErrorInfo, IDisposable
    {
        private string _displayValue = string.Empty;

        private BuildMoreAnswer _associatedAnswer;

        private BuildMoreQuestion _associatedQuestion;

        private bool _isHeaderCell;

        private BuildMoreQuestionDisplayType _displayType;

        private int _commentMaxLength;

        private string _toolTipText;

        /// <summary>
        /// AddError stores a one-item list per property name, so a later error for the same
        /// property replaces the earlier one; HasErrors is true while any name has an entry.
        /// </summary>
        private readonly Dictionary<string, List<string>> _errors = new Dictionary<string, List<string>>();

        /// <summary>
        /// Assigns the backing field rather than DisplayValue, so construction raises no
        /// PropertyChanged and walks no row cells; validation runs last because IsEnabled reads
        /// DisplayType and ParentRow, which must already be set.
        /// </summary>
        public BuildMoreCell(string displayValue, BuildMoreQuestion question, BuildMoreAnswer answer, BuildMoreQuestionDisplayType displayType, int commentMaxLength, BuildMoreRow parentRow, string toolTipText = null, bool isDuplicateRowButton = false)
        {
            this.DisplayType = displayType;
            _displayValue = displayValue ?? string.Empty;
            this.AssociatedAnswer = answer;
            this.AssociatedQuestion = question;
            this.CommentMaxLength = commentMaxLength;
            this.ToolTipText = toolTipText;
            this.IsDuplicateRowButton = isDuplicateRowButton;
            this.ParentRow = parentRow;
            ValidateDisplayValue();
        }

        /// <summary>
        /// Passing false throws ArgumentException. DisplayValue goes through the property here,
        /// which validates, but ParentRow is still null so no row refresh happens.
        /// </summary>
        public BuildMoreCell(string header, bool isHeaderCell, bool isDuplicateRowButton, string toolTipText = null)
        {
            if (!isHeaderCell)
            {
                throw new ArgumentException("Must be true.", "isHeaderCell");
            }

            this.DisplayValue = header;
            this.IsHeaderCell = isHeaderCell;
            this.ToolTipText = toolTipText;
            this.IsDuplicateRowButton = isDuplicateRowButton;
        }

        public BuildMoreCell(string header, bool isHeaderCell, string toolTipText = null)
            : this(header, isHeaderCell, false, toolTipText)
        {
        }

        public BuildMoreAnswer AssociatedAnswer
        {
            get
            {
                return _associatedAnswer;
            }
            private set
            {
                _associatedAnswer = value;
            }
        }

        public BuildMoreQuestion AssociatedQuestion
        {
            get
            {
                return _associatedQuestion;
            }
            private set
            {
                _associatedQuestion = value;
            }
        }

        public bool IsHeaderCell
        {
            get
            {
                return _isHeaderCell;
            }
            set
            {
                _isHeaderCell = value;
                OnPropertyChanged("IsHeaderCell");
            }
        }

        public BuildMoreQuestionDisplayType DisplayType
        {
            get
            {
                return _displayType;
            }
            set
            {
                _displayType = value;
                OnPropertyChanged("DisplayType");
            }
        }

        public string DisplayValue
        {
            get
            {
                return _displayValue;
            }
            set
            {
                // Only a real change does any work, so rebinding the same text raises no events
                // and triggers no row refresh.
                if (this.DisplayValue != value)
                {
                    _displayValue = value;
                    OnPropertyChanged("DisplayValue");
                    ValidateDisplayValue();

                    //We also need to update all other cells for this row in regards to their IsEnabled value
                    if (this.ParentRow != null)
                    {
                        // Every cell of the row, this one included, re-raises IsEnabled and
                        // re-validates: typing 3 into a Qty cell enables a blank required Text
                        // cell in that row, which then shows the required-value error; clearing
                        // the 3 disables it and clears that error.
                        foreach (BuildMoreCell cell in this.ParentRow.Cells)
                        {
                            cell.RefreshIsEnabled();
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Ensures that our DisplayValue, if changed, is valid and parsable to whatever values we'll need it to be parsable to.
        /// </summary>
        private void ValidateDisplayValue()
        {
            // Clearing first, plus the early returns below, leaves at most one DisplayValue error
            // after each run.
            string col = "DisplayValue";
            RemoveError(col);

            // Disabled cells keep no error, so a row with no quantity does not block Accept.
            if (this.IsEnabled)
            {
                string displayValue = this.DisplayValue;
                int qty = 0;
                float num = 0.0f;

                // Qty and QtyOptions accept blank or a positive whole number: "12" passes, while
                // "0" and "-2" fail the qty <= 0 test and "1.5" fails int.TryParse.
                if (this.DisplayType == BuildMoreQuestionDisplayType.QtyOptions || this.DisplayType == BuildMoreQuestionDisplayType.Qty)
                {
                    if (!string.IsNullOrWhiteSpace(displayValue))
                    {
                        //Qty is ONLY allowed blank or as an integer.  Nothing else
                        if (!(int.TryParse(displayValue, out qty)) || qty <= 0)
                        {
                            //If we have a value for this row but the quantity is not valid, we can't add this row to save properties, so display the error.
                            AddError(col, WeltaRia.DECGraphic.DecGraphicResources.Strings.BuildMoreValidationQuantity);
                            return;
                        }
                    }
                }
                else if (this.DisplayType == BuildMoreQuestionDisplayType.QtyText)
                {
                    if (!string.IsNullOrWhiteSpace(displayValue))
                    {
                        // QtyText accepts blank or any non-negative float: "2.5" and "0" pass,
                        // "-1" and "abc" fail.
                        if (!(float.TryParse(displayValue, out num)) || num < 0)
                        {
                            //If we have a value for this row but the quantity is not valid, we can't add this row to save properties, so display the error.
                            AddError(col, WeltaRia.DECGraphic.DecGraphicResources.Strings.BuildMoreValidationNumeric);
                            return;
                        }
                    }
                }

                // Reached only after the numeric check passed, so a blank required QtyText value
                // gets the required-value error here.
                if (this.DisplayType == BuildMoreQuestionDisplayType.QtyText || this.DisplayType == BuildMoreQuestionDisplayType.Text)
                {
                    if (this.AssociatedQuestion.Required && string.IsNullOrWhiteSpace(displayValue))
                    {
                        AddError(col, WeltaRia.DECGraphic.DecGraphicResources.Strings.QuestionRequiresValue);
                        return;
                    }
                }
            }
        }

        public int CommentMaxLength
        {
            get
            {
                return _commentMaxLength;
            }
            set
            {
                _commentMaxLength = value;
                OnPropertyChanged("CommentMaxLength");
            }
        }

        public bool IsDuplicateRowButton { get; private set; }

        public string ToolTipText
        {
            get
            {
                return _toolTipText;
            }
            set
            {
                _toolTipText = value;
                OnPropertyChanged("ToolTipText");
            }
        }

        public BuildMoreRow ParentRow { get; private set; }

        public bool HasErrors
        {
            get
            {
                return _errors.Count > 0;
            }
        }

        public bool IsValid
        {
            get
            {
                return !this.HasErrors;
            }
        }

        /// <summary>
        /// We need to add an error
        /// </summary>
        /// <param name="propertyName"></param>
        /// <param name="error"></param>
        public void AddError(string propertyName, string error)
        {
            _errors[propertyName] = new List<string>() { error };
            NotifyErrorsChanged(propertyName);
        }

        /// <summary>
        /// Remove an error
        /// </summary>
        /// <param name="propertyName"></param>
        public void RemoveError(string propertyName)
        {
            // Raises ErrorsChanged even when nothing was stored, so the binding rechecks the
            // property on every validation pass.
            if (_errors.ContainsKey(propertyName))
            {
                _errors.Remove(propertyName);
            }
            NotifyErrorsChanged(propertyName);
        }

        #region INotifyDataErrorInfo Members

        /// <summary>
        /// Raises ErrorsChanged for the passed in property
        /// </summary>
        /// <param name="propertyName"></param>
        public void NotifyErrorsChanged(string propertyName)
        {
            if (ErrorsChanged != null)
            {
                ErrorsChanged(this, new DataErrorsChangedEventArgs(propertyName));
            }
        }

        public event PropertyChangedEventHandler PropertyChanged;
        public event EventHandler<DataErrorsChangedEventArgs> ErrorsChanged;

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

        public IEnumerable GetErrors(string propertyName)
        {
            // Returns null rather than an empty sequence for a null, empty or error-free property
            // name.
            if (string.IsNullOrEmpty(propertyName) || !_errors.ContainsKey(propertyName))
                return null;

            return _errors[propertyName];
        }
        #endregion

        #region DuplicateButtonClick Command
        private ICommand _duplicateCommand;
        /// <summary>
        /// Gets the Duplicate command.  This command will add a copy of this cell's row right after it.
        /// </summary>
        public ICommand DuplicateButtonClick
        {
            get
            {
                // Created once and cached, so every read of the property yields the same command.
                if (_duplicateCommand == null)
                {
                    _duplicateCommand = new RelayCommand(() => this.DuplicateAction(), () => this.CanDuplicate());
                }
                return _duplicateCommand;
            }
        }

        public bool CanDuplicate()
        {
            //We can always duplicate
            return true;
        }

        /// <summary>
        /// Creates a deep copy of the current row, then adds it to the row list at the current selected index + 1.
        /// </summary>
        public void DuplicateAction()
        {
            BuildMoreCell duplicateCell = null;
            BuildMoreRow row = null;
            bool foundRow = false;

            // Looks for this cell's row in the parent collection by reference; if it is not there,
            // nothing is copied or inserted.
            for (int i = 0; i < this.ParentRow.ParentCollection.Count; i++)
            {
                row = this.ParentRow.ParentCollection[i];
                if (row == this.ParentRow)
                {
                    foundRow = true;
                    break;
                }
            }
            if (foundRow)
            {
                BuildMoreRow duplicateRow = new BuildMoreRow(this.ParentRow.ParentCollection);
                foreach (BuildMoreCell cell in row.Cells)
                {
                    // The duplicate-button cell and DropDown cells keep their text, so the copy
                    // has the same answer combination; quantity, text and comment cells restart
                    // from their question's DefaultValue, and the comment cell, having no
                    // question, starts empty.
                    duplicateCell = new BuildMoreCell(cell.IsDuplicateRowButton || cell.DisplayType == BuildMoreQuestionDisplayType.DropDown ? cell.DisplayValue : cell.AssociatedQuestion?.DefaultValue, cell.AssociatedQuestion, cell.AssociatedAnswer, cell.DisplayType, cell.CommentMaxLength, duplicateRow, cell.ToolTipText, cell.IsDuplicateRowButton);
                    duplicateRow.Cells.Add(duplicateCell);
                    // CommentCell must point at the copy's own comment cell, since the room
                    // comment is read from it when lines are built.
                    if (duplicateCell.DisplayType == BuildMoreQuestionDisplayType.Comment)
                    {
                        duplicateRow.CommentCell = duplicateCell;
                    }
                }

                //Now add it to the parent collection at some index
                if (row == this.ParentRow.ParentCollection[this.ParentRow.ParentCollection.Count - 1])
                {
                    // Both branches place the copy directly below the source row: with rows A, B,
                    // C, duplicating B inserts at index 2, before C.
                    this.ParentRow.ParentCollection.Add(duplicateRow);
                }
                else
                {
                    this.ParentRow.ParentCollection.Insert(row.ParentCollection.IndexOf(row) + 1, duplicateRow);
                }
            }
        }

        /// <summary>
        /// IsEnabled is computed, so this notification is how the view learns it may have changed.
        /// </summary>
        public void RefreshIsEnabled()
        {
            OnPropertyChanged("IsEnabled");
            ValidateDisplayValue();
        }

        /// <summary>
        /// Only Text, QtyText and Comment body cells that have a parent row can be disabled; they
        /// are enabled when any Qty or QtyOptions cell in the row is non-blank. All other cells are
        /// enabled.
        /// </summary>
        public bool IsEnabled
        {
            get
            {
                if (!this.IsHeaderCell)
                {
                    if (this.DisplayType == BuildMoreQuestionDisplayType.QtyText || this.DisplayType == BuildMoreQuestionDisplayType.Text || this.DisplayType == BuildMoreQuestionDisplayType.Comment)
                    {
                        if (this.ParentRow != null)
                        {
                            foreach (BuildMoreCell cell in this.ParentRow.Cells)
                            {
                                if (cell.DisplayType == BuildMoreQuestionDisplayType.Qty || cell.DisplayType == BuildMoreQuestionDisplayType.QtyOptions)
                                {
                                    if (!string.IsNullOrWhiteSpace(cell.DisplayValue))
                                    {
                                        //We must have this cell's display value set to enable this cell.
                                        return true;
                                    }
                                }
                            }

                            return false;
                        }
                    }
                }

                return true;
            }
        }

        #endregion


        #region IDisposable Members

        /// <summary>
        /// With ParentRow gone, later edits no longer refresh sibling cells and IsEnabled returns
        /// true.
        /// </summary>
        public void Dispose()
        {
            if (this.ParentRow != null)
            {
                this.ParentRow = null;
            }
        }
        #endregion
    }
}
