/*
 * Carries a request to add a window set: its ID, an AddUnit flag that starts false, and layout
 * question answers that start as a new clsNameValueList.
 */
using System.Collections;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
    public class AddWindowsetMessage
    {
        public AddWindowsetMessage()
        {
            AddUnit = false;
            LayoutQuestionAnswers = new clsNameValueList();
        }

        public bool AddUnit { get; set; }

        public IEnumerable LayoutQuestionAnswers { get; set; }

        public int WindowSetID { get; set; }
    }

}
