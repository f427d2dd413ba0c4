// IImageOverlay: an image shown over a product tree node between two dates (ImageOverlay in clsQuote.cs implements
// it; ProdNodeImageOverlay holds them).
using System;

namespace ZALDETIA.CommonLibrary
{
    public interface IImageOverlay
    {
        string ImageFileName { get; }
        DateTime StartDateTime { get; }
        DateTime EndDateTime { get; }
        bool IsValid();
    }
}
