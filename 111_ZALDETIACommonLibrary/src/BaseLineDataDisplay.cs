/*
 * Display shape of baseline data, with no serialization. Unlike BaseLineData, the test case and
 * test group IDs are strings, and PK versions, test cases and test groups come as lists.
 */
using System;
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
     public class BaseLineDataDisplay
    {
         public DateTime TestSessionRunDateTime { get; set; }

         public int TestSessionID { get; set; }

         public string SessionLabel { get; set; }

         public string TestCaseID { get; set; } //String to hold concatenated testcase IDs

         public string TestGroupID { get; set; }  //String to hold concatenated testSessionGroup IDs

         public int BaseLineSessionID { get; set; }

         public List<int> PKVersions { get; set; }

         public List<int> PKTestCaseList { get; set; }

         public List<int> PKTestGroupList { get; set; }

    }
}
