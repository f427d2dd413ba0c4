/*
 * Four modes, add or edit, for assembly or part instructions, valued 0 to 3.
 */
using System.Windows.Forms;
using System.Data.SqlClient;

namespace ZALDETIA.CommonLibrary
{
    public enum FormAddEditInstructionMode
    {
        AddAssemblyInstruction,
        EditAssemblyInstruction,
        AddPartInstruction,
        EditPartInstruction
    }

}
