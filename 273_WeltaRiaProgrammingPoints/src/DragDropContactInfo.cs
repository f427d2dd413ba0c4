using System;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Data for a hook that handles a contact dropped onto a quote.
    /// </summary>
    public class DragDropContactInfo : BaseQuoteProgrammingPointParams
    {
        #region constructors
        /// <summary>
        /// Constructor
        /// </summary>
        public DragDropContactInfo(clsApplicationObject appObject, clsQuotation quote, ClientsStruct newContact, Boolean keepJobInfoAndCommentForNewContact)
            : base(appObject, quote)
        {
            // The contact is held as given, and the hook uses it to create the new customer.
            NewContact = newContact;
            KeepJobInfoAndCommentForNewContact = keepJobInfoAndCommentForNewContact;
            // Starts false, so the quote header is not changed unless the hook sets this.
            UpdateQuoteHeader = false;
        }
        #endregion

        #region public properties

        /// <summary>
        /// Structure encapsulting values from new contact that will be used to create new Customer.
        /// </summary>
        public ClientsStruct NewContact { get; set; }

        /// <summary>
        /// Should the programing point implementation update the quote data to use the new customer?
        /// </summary>
        public Boolean UpdateQuoteHeader { get; set; }

        /// <summary>
        /// Should the programming point copy the job and comments from the old JobSite/Customer, or set both to empty?
        /// </summary>
        public Boolean KeepJobInfoAndCommentForNewContact { get; set; }        
        #endregion
    }
}
