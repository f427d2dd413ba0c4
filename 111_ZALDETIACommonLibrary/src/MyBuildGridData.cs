/*
 * Plain holder of a status flag, a bitmap icon and a string-to-string dictionary of custom values;
 * the constructor starts the dictionary empty rather than null.
 */
using System.Drawing;
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    public class MyBuildGridData
    {
        public MyBuildGridData()
        {
            Custom = new System.Collections.Generic.Dictionary<string, string>();
        }
        public bool Status { get; set; }
        public Bitmap Icon { get; set; }
        public Dictionary<string, string> Custom { get; set; }
    }
}
