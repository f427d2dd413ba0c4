/*
 * Settings holder for a button's visibility, enabled state, caption and tooltip, all of which
 * default to false or null.
 */
namespace WeltaRia.ProgrammingPoints
{
    public class CustomButtonSettings
    {
        public bool Visible { get; set; }
        public bool Enabled { get; set; }
        public string Caption { get; set; }
        public string ToolTip { get; set; }
    }
}
