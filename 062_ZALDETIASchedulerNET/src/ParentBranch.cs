/*
 * ParentBranch has the same address and contact fields as Branch. It adds a shipping branch ID,
 * default boneyard location and group IDs, and a default-branch flag. It has no serialization, and
 * ToString returns Name.
 */
using System;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.SchedulerNET
{
    public class ParentBranch
    {
        //Members
        public int ID;
        public string Name;
        public string Code;
        public string Address1;
        public string Address2;
        public string City;
        public string State;
        public string Zip;
        public int CountryCode;
        public string Phone;
        public string Fax;
        public string Email;
        public int CompanyID;
        /// <summary>
        /// Kept as a string. The constructor sets it to the text form of Guid.Empty rather than an
        /// empty string, so it holds GUID-formatted text from the start.
        /// </summary>
        public string ShippingBranchID;
        public int BoneyardDefaultLocationID;
        public int BoneyardDefaultGroupID;
        public bool DefaultBranch;
        /// <summary>
        /// Set to true twice, by this initializer and again in the constructor.
        /// </summary>
        public bool IsActive = true;

        public ParentBranch()
        {
            ID = 0;
            Name = string.Empty;
            Code = string.Empty;
            Address1 = string.Empty;
            Address2 = string.Empty;
            City = string.Empty;
            State = string.Empty;
            Zip = string.Empty;
            CountryCode = 0;
            Phone = string.Empty;
            Fax = string.Empty;
            Email = string.Empty;
            IsActive = true;
            CompanyID = 0;
            ShippingBranchID = System.Guid.Empty.ToString();
            BoneyardDefaultGroupID = 0;
            BoneyardDefaultLocationID = 0;
            // A new ParentBranch is not marked as the default branch.
            DefaultBranch = false;
        }

        /// <summary>
        /// To String of Branch is the branch name.
        /// </summary>
        public override string ToString()
        {
            return Name;
        }

    }
}
