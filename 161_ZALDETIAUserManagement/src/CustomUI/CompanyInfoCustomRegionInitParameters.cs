/*
 * Holds the values handed to a custom company-info region when it is set up: layout direction,
 * company and client IDs, and the application object.
 */
using System;
using System.Windows.Forms;
using ZALDETIA.UserManagement;
using ZALDETIA.ApplicationObject;

namespace ZALDETIA.UserManagement.CustomUI
{
    public class CompanyInfoCustomRegionInitParameters
    {
        public FlowDirection FlowDirection { get; internal set; }
        public Guid CompanyID { get; internal set; }
        public Guid ClientID { get; set; }
        public clsApplicationObject AppObject { get; internal set; }
    }
}
