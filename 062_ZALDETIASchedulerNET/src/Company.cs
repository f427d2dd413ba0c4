/*
 * Holds a company's numeric ID and name; ToString returns the name.
 */
using System;

namespace ZALDETIA.SchedulerNET
{
    public class Company
    {
        public Int32 ID;
        public String Name;

        public override string ToString()
        {
 	        return Name;
        }
    }
}
