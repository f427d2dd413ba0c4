/*
 * Holds one edited value, stored as an untyped object.
 */
namespace DorroTo.LineItemControl
{
    public class LineItemEditedData
    {
        public LineItemEditedData(object data)
        {
            NewData = data;
        }
        
        public object NewData { get; set; }
    }
}
