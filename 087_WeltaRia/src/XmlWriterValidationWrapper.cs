// The invoice writer names the autoloader library's XML writer wrapper (124's ZALDETIA.AutoloaderLib.XmlWriterValidationWrapper,
// which drops the control characters XML can't hold) as ZALDETIA.CommonLibrary's: this is that class under that name.
namespace ZALDETIA.CommonLibrary
{
    public class XmlWriterValidationWrapper : ZALDETIA.AutoloaderLib.XmlWriterValidationWrapper
    {
        public XmlWriterValidationWrapper(System.Xml.XmlWriter writer) : base(writer) { }
    }
}
