/*
 * Holds one signature's size, image bytes, type, signer name and date. The copy constructor, which
 * QuoteAttachmentBase.Clone uses, copies every property, but the image array is shared with the
 * source rather than duplicated.
 */
using System;

namespace ZALDETIA.CommonLibrary.Quotation
{
    public class SignedDocumentSignature
    {
        public Double width { get; set; }
        public Double height { get; set; }
        public byte[] image { get; set; }
        public WBCSignatureType SignatureType { get; set; }
        public String Name { get; set; }
        public DateTime SignatureDate { get; set; }

        public SignedDocumentSignature() { }
        public SignedDocumentSignature(SignedDocumentSignature Copied) 
            : this()
        {
            this.width = Copied.width;
            this.height = Copied.height;
            this.image = Copied.image;
            this.SignatureType = Copied.SignatureType;
            this.Name = Copied.Name;
            this.SignatureDate = Copied.SignatureDate;
        }
    }
}
