// FENMEROApplicationVersion, used by 005's clsApplicationObject and 216: one application (its version file's name) and
// its version.
namespace WeltaRia.WebCommon
{
    public class FENMEROApplicationVersion
    {
        public string Name { get; set; }
        public string Version { get; set; }
    }
}
