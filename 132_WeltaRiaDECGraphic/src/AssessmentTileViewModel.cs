using WeltaRia.BusinessLogic;
using System;
using System.ComponentModel;

namespace WeltaRia.DECGraphic
{
    public class AssessmentTileViewModel : INotifyPropertyChanged
    {
        #region Properties

        private string m_sMismatchURI;
        private string m_sNotesURI;

        #endregion // Properties

        #region Public Properties

        public QuestionSectionInformation Section { get; set; }

        public string HeaderText { get; set; }

        public string AnswerText { get; set; }

        public object AnswerImageURI { get; set; }

        /// <summary>
        /// Property that returns whether there is an
        /// answer image or not.
        /// </summary>
        public bool HasAnswerImage
        {
            get
            {
                return this.AnswerImageURI != null;
            }
        }

        public string MismatchURI 
        { 
            get
            {
                return this.m_sMismatchURI;
            }
            set
            {
                if (!String.Equals(this.m_sMismatchURI, value))
                {
                    this.m_sMismatchURI = value;

                    #region Events

                    #region PropertyChanged Event

                    if (this.PropertyChanged != null)
                    {
                        this.PropertyChanged(this, new PropertyChangedEventArgs("MismatchURI"));
                    }

                    if (this.PropertyChanged != null)
                    {
                        this.PropertyChanged(this, new PropertyChangedEventArgs("HasMismatch"));
                    }

                    #endregion // PropertyChanged Event

                    #endregion // Events
                }
            }
        }

        public bool HasMismatch
        {
            get
            {
                return !String.IsNullOrEmpty(this.MismatchURI);
            }
        }

        public string NotesURI 
        { 
            get
            {
                return this.m_sNotesURI;
            }
            set
            {
                if (!String.Equals(this.m_sNotesURI, value))
                {
                    this.m_sNotesURI = value;

                    #region Events

                    #region PropertyChanged Event

                    if (this.PropertyChanged != null)
                    {
                        this.PropertyChanged(this, new PropertyChangedEventArgs("NotesURI"));
                    }

                    if (this.PropertyChanged != null)
                    {
                        this.PropertyChanged(this, new PropertyChangedEventArgs("HasNotes"));
                    }

                    #endregion // PropertyChanged Event

                    #endregion // Events
                }
            }
        }

        public bool HasNotes
        {
            get
            {
                return !String.IsNullOrEmpty(this.NotesURI);
            }
        }

        #endregion // Public Properties

        #region Events & Delegates

        #region Delegates

        #endregion // Delegates

        #region PropertyChanged Event

        public event PropertyChangedEventHandler PropertyChanged;

        #endregion // PropertyChanged Event

        #region CollectionChanged Event

        #endregion // CollectionChanged Event

        #endregion // Events & Delegates
    }
}
