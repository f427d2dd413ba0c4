/*
 * List of TemporaryDataKey that is searched linearly, either by one key or by all five.
 */
using System;
using System.Collections.Generic;

namespace ZALDETIA.SchedulerNET
{
    public class TemporaryDataKeyList:List<TemporaryDataKey>
    {
        /// <summary>
        /// Returns the first item whose Key1 equals the argument by ordinal, case-sensitive string
        /// equality, or null if none does.
        /// </summary>
        public TemporaryDataKey FindBy(String Key1)
        {
          for (int i = 0; i<this.Count; i++){
              TemporaryDataKey oItem = (TemporaryDataKey)this[i];
              if(oItem.Key1==Key1){
                return (TemporaryDataKey)oItem;
              }
          }
          return null;
        }
        /// <summary>
        /// All five keys must match. For example, an item with keys A, B, C, D, E is found by (A,
        /// B, C, D, E) but not by (A, B, C, D, X). The first match wins.
        /// </summary>
        public TemporaryDataKey FindBy(String Key1, String Key2, String Key3, String Key4, String Key5)
        {
            for (int i = 0; i < this.Count; i++)
            {
                TemporaryDataKey oItem = (TemporaryDataKey)this[i];
                if (oItem.Key1 == Key1
                    && oItem.Key2 == Key2
                    && oItem.Key3 == Key3
                    && oItem.Key4 == Key4
                    && oItem.Key5 == Key5)
                {
                    return (TemporaryDataKey)oItem;
                }
            }
            return null;
        }

    }
}
