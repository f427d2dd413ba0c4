/*
 * Two delegate types supply combo box items, one without arguments, the other given an integer ID.
 */
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Data.SqlServerCe;
using System.Windows.Forms;

namespace ZALDETIA.CommonLibrary
{
    public delegate IEnumerable<ComboBoxItemData> ComboBoxDataSourceFunc();

    public delegate IEnumerable<ComboBoxItemData> ComboBoxDependentDataSourceFunc(int ID);
}
