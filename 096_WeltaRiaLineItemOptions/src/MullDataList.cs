using System.Collections.Generic;

namespace WeltaRia.LineItemOptions
{
    /***********************************************/
    /* Collection class for storing mull data
    /***********************************************/
    public class MullDataList : List<MullData>
    {
    }

}
