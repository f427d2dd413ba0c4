using System;

namespace ZALDETIA.GlobalChanges
{
    /// <summary>
    /// This is the struct that is in the ListBox.  We need three different ID's b/c of the way line numbers work.
    /// </summary>
    public struct LineItem
    {
        public Guid limID;
        public int limNumber;
        public Guid liID;
        public int liNumber;
        public string liDescription;
        public bool isRetentionOnlyLine;

        public override string ToString()
        {
            string returnValue = this.limNumber.ToString();
            if(this.liNumber != -1)
            {
                returnValue += "-" + this.liNumber.ToString();
            }
            if(!string.IsNullOrEmpty(this.liDescription))
            {
                // Line breaks and tabs are removed so the description fits on one list row.
                returnValue += " - " + this.liDescription.Replace("\n", "").Replace("\r", "").Replace("\t", "");
            }

            if(this.isRetentionOnlyLine)
            {
                // Retention-only lines are marked with a leading asterisk.
                returnValue = "*" + returnValue;
            }

            return returnValue;
        }
    }
}
