/*
 * Defines a pluggable contact search: a parameter bag, a set of request kinds, and an interface
 * whose implementation is loaded by reflection. The assembly and class names come from the
 * application configuration. A caller gets an implementation from CreateCustomSearch, fills a
 * CustomContactSearchParameters with a RequestType and context objects, and passes it to one of
 * the interface methods.
 */
using System;
using System.Collections.Generic;
using System.Reflection;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.CustomContactSearch
{

    public class CustomContactSearchParameters {

        /// <summary>
        /// Request starts at None (-1) rather than the enum's default of 0, which would mean
        /// ContactSearch. The unset bools stay false and RestrictedCustomerID stays null.
        /// </summary>
        public CustomContactSearchParameters()
        {
            this.Request = RequestType.None;
            this.AppObject = null;
            this.Quote = null;
            this.CustomerContacts = null;
            this.CustomerInfo = null;
        }

        public RequestType  Request { get; set; }
        public clsApplicationObject         AppObject { get; set; }
        public clsQuotation         Quote { get; set; }
        public List<ZALDETIA.CommonLibrary.CustomerContact> CustomerContacts { get; set; }
        public ClientsStruct CustomerInfo { get; set; }
        public bool InstallAtExists { get; set; }
        public bool OptionalSuccessFlag { get; set; }
        public string RestrictedCustomerID { get; set; }

    }

    /// <summary>
    /// Members without explicit values count upward. GetCustomerContacts is 13 and
    /// customProjectOwnerInstallAtExists is 20, and after EditContact = 21 come 22 and 23, so no
    /// two members share a value.
    /// </summary>
    public enum RequestType  {
        None = -1,
        ContactSearch = 0,
        ContactCreation = 1,
        ProjectOwnerSearch = 2,
        ProjectOwnerCreation = 3,
        ProjectContactSearch = 4,
        ProjectContactCreation = 5,
        DefaultContactSearch = 6,
        ContactEditOrView = 7,
        ProjectOwnerEditOrView = 8,
        ProjectSameAsCustomer = 9,
        InstallAtCopyFromShipping = 10,
        InstallAtAddChange = 11,
        InstallAtEdit = 12,
        // Named by 078 (CenterpointQuoteControls).
        GetCustomerContacts = 13, ViewAndSelectCustomer, SearchForCustomer, AddNew, ViewAndSelectProjectOwner, SearchForProjectOwner, AddProjectOwner, customProjectOwnerInstallAtExists,
        // Named by 009 (Form1).
        EditContact = 21, SearchAndAddCustomers, SearchCustomers
    }

    public static class CustomContactSearchHelper
    {
        public static ICustomContactSearch CreateCustomSearch(clsApplicationObject appObject)
        {
            ICustomContactSearch search = null;

            // Assembly.Load resolves a display name and throws if the assembly cannot be found.
            var assembly = System.Reflection.Assembly.Load(appObject.AppConfig.CustomerSearchAssembly);

            if (assembly != null)
            {
                // Class-name lookup ignores case. A type that does not implement
                // ICustomContactSearch makes the cast throw InvalidCastException.
                search = (ICustomContactSearch)(assembly.CreateInstance(appObject.AppConfig.CustomerSearchClass, true));
                // Null here means no type with that name exists in the loaded assembly.
                if (search == null)
                {
                    throw new ApplicationException("Could not create custom " + appObject.AppConfig.SystemNameContactSingular + " search " + appObject.AppConfig.CustomerSearchAssembly + "." + appObject.AppConfig.CustomerSearchClass);
                }
            }

            return search;
        }
    }

    public interface ICustomContactSearch
    {
        ClientsStruct DoRequest(CustomContactSearchParameters param);
        Opportunity OpportunityRequest(CustomContactSearchParameters param);
        bool RequestServicesAvailable(CustomContactSearchParameters param);
        bool DefaultCustomerForUser(CustomContactSearchParameters param);
    }
}
