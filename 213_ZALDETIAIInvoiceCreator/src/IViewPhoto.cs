using ZALDETIA.CommonLibrary;
using System.Linq;

namespace ZALDETIA.IInvoiceCreator
{
    /// <summary>
    /// Output class for retrieving photos
    /// </summary>
    public class GetPhotoOutput
    {
        /// <summary>
        /// the image in byte form, for packaging as a report
        /// </summary>
        public byte[] Image { get; }
        /// <summary>
        /// a consumer-friendly message stating whether there were any errors grabbing the image for whatever reason
        /// </summary>
        public string Message { get; }
        /// <summary>
        /// Creates a new instance of the output class for retrieving a photo.
        /// </summary>
        /// <param name="image">The image as a byte array</param>
        /// <param name="message">a message regarding the retrieval result</param>
        public GetPhotoOutput(byte[] image, string message)
        {
            // The array is stored as given rather than copied, so later changes to the caller's
            // array show through Image.
            Image = image;
            // Message is kept alongside Image so a failed retrieval can still report a readable
            // reason to the consumer.
            Message = message;
        }
    }

    /// <summary>
    /// Class for making calls to the photos endpoint if specified on a path to the IInvoiceCreator.
    /// </summary>
    public interface IViewPhotoDownloader
    {
        /// <summary>
        /// Gets the photo from the View Photo endpoint
        /// </summary>
        /// <param name="photo">the photo</param>
        /// <returns></returns>
        GetPhotoOutput GetPhoto(FENMEROWebViewPhoto photo);
        /// <summary>
        /// Gets the thumbnail photo from the View Photo endpoint
        /// </summary>
        /// <param name="photo">the photo</param>
        /// <returns></returns>
        GetPhotoOutput GetThumbnailPhoto(FENMEROWebViewPhoto photo);
    }
}
