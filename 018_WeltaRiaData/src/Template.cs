/*
 * A plain data record with a template's ID, display and backend names and image path. The empty
 * constructor leaves all strings null.
 */
namespace WeltaRia.Data
{
    public class Template
    {
        public int ID { get; set; }
        public string DisplayName { get; set; }
        public string ImagePath { get; set; }
        public string BackendName { get; set; }

        public Template()
        {

        }
    }
}
