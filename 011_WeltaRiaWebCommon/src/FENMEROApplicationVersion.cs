// FENMEROApplicationVersion: missing from the first commit; written from its callers (005's clsApplicationObject, 216):
// one application (its version file's name) and its version.
namespace WeltaRia.WebCommon
{
    public class FENMEROApplicationVersion
    {
        public string Name { get; set; }
        public string Version { get; set; }
    }
}
