/*
 * List of Plant whose CloneMe returns a new list holding a copy of each plant, in the same order.
 */
using System.Collections.Generic;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.SchedulerNET
{
    public class PlantList : List<Plant>
    {
        public PlantList CloneMe()
        {
            PlantList oTemp = new PlantList();
            foreach (Plant oPlant in this)
            {
                oTemp.Add(oPlant.CloneMe());
            }
            return oTemp;
        }
    }
}
