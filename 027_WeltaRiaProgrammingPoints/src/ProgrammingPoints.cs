/*
 * Declares a concrete ProgrammingPoints subclass of AProgrammingPoints that adds no members of its
 * own.
 */
using System.Windows.Forms;
using System.Timers;
using WeltaRia.ProgrammingPoints;
using System.Web;
using System.Windows.Input;
using Cursor = System.Windows.Forms.Cursor;
using Cursors = System.Windows.Forms.Cursors;




namespace WeltaRia.ProgrammingPoints
{
    public class ProgrammingPoints : AProgrammingPoints
    {
        /// <summary>
        /// Only forwards to the parameterless base constructor, so all setup happens there.
        /// </summary>
        public ProgrammingPoints() : base() {
        }

    }
}
