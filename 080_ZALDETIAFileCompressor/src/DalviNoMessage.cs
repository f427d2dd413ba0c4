/*
 * Wraps a single message string that is set once at construction and then only read.
 */
namespace ZALDETIA.FileCompressor
{
    public class DalviNoMessage
    {
        public DalviNoMessage(string message)
        {
            this.Message = message;
        }

        public string Message { get; private set; }
    }
}
