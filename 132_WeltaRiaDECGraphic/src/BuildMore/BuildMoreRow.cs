/*
 * Groups the cells of one grid row and keeps a reference to the observable collection holding the
 * row, which a cell's duplicate command uses to insert a copy next to it.
 */
using System;
using System.ComponentModel;

namespace WeltaRia.DECGraphic.BuildMore
{
    public class BuildMoreRow : INotifyPropertyChanged, IDisposable
    {
        /// <summary>
        /// Points at the row's comment cell, which is also one of Cells; whoever fills the row sets
        /// it, not the constructor.
        /// </summary>
        private BuildMoreCell _commentCell;
        private System.Collections.ObjectModel.ObservableCollection<BuildMoreCell> _cells;

        /// <summary>
        /// Starts with an empty cell collection; cells are added by the caller afterwards.
        /// </summary>
        public BuildMoreRow(System.Collections.ObjectModel.ObservableCollection<BuildMoreRow> parentCollection)
        {
            this.Cells = new System.Collections.ObjectModel.ObservableCollection<BuildMoreCell>();
            this.ParentCollection = parentCollection;
        }

        public BuildMoreCell CommentCell
        {
            get
            {
                return _commentCell;
            }
            set
            {
                _commentCell = value;
                OnPropertyChanged("CommentCell");
            }
        }

        public System.Collections.ObjectModel.ObservableCollection<BuildMoreRow> ParentCollection { get; set; }

        public System.Collections.ObjectModel.ObservableCollection<BuildMoreCell> Cells
        {
            get
            {
                return _cells;
            }
            set
            {
                _cells = value;
                OnPropertyChanged("Cells");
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

        /// <summary>
        /// Only the back reference to the collection is dropped; the cells are neither disposed nor
        /// cleared here.
        /// </summary>
        public void Dispose()
        {
            this.ParentCollection = null;
        }
        #endregion
    }
}
