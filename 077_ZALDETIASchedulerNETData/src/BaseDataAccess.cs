// BaseDataAccess (used by the scheduler, purchasing and inventory screens of 009, 104, 122, 135, 199 and others). The
// scheduler's data access: set up once with the scheduler's configuration and the signed-in user (009's
// InitializeCalnoVioBusinessObjects), it opens the connections the configuration names and answers the user's scheduler
// rights. The queries each screen runs are added with their callers.
using System.Data.SqlClient;
using ZALDETIA.User;

namespace ZALDETIA.SchedulerNET
{
    public partial class BaseDataAccess
    {
        public BaseDataAccess()
        {
        }

        public void Initialize(SchedulerConfiguration schedulerConfiguration, clsUser user)
        {
            SchedulerConfiguration = schedulerConfiguration;
            User = user;
        }

        public SchedulerConfiguration SchedulerConfiguration { get; private set; }

        public clsUser User { get; private set; }

        /// <summary>Whether the user holds the scheduler right of that name (a user's security setting).</summary>
        public static bool GetUserSecurity(clsUser user, string securityName)
        {
            return user != null && user.ValidateSecurity(securityName);
        }

        /// <summary>
        /// A text box's key filter (104's load quantity): true rejects the key. Backspace and the digits pass; a '.'
        /// passes once, unless IgnoreFormat (whole numbers only).
        /// </summary>
        public static bool IsNumber(char pChr, string pTxt, bool IgnoreFormat)
        {
            if (pChr == 8 || (pChr >= '0' && pChr <= '9'))
            {
                return false;
            }
            return IgnoreFormat || pChr != '.' || pTxt.IndexOf('.') != -1;
        }

        /// <summary>An open connection to the FENMERO database of the configuration; the caller closes it.</summary>
        public SqlConnection GetFENMEROConn()
        {
            SqlConnection connection = new SqlConnection(SchedulerConfiguration.FENMEROConnectionString);
            connection.Open();
            return connection;
        }
    }
}
