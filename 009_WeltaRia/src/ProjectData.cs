/*
 * Plain record of a project's name, its parent's name and an expanded flag; both names start
 * empty, not null.
 */
using System;

namespace WeltaRia
{
    class ProjectData
    {
#region Properties

        public String Name;
        public Boolean Expanded;
        public String ParentName;

#endregion //Properties

        public ProjectData()
        {
            Name = "";
            Expanded = false;
            ParentName = "";
        }

    }
}
