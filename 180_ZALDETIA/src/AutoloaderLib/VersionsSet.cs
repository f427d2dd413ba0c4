/*
 * Tracks a local and a highest version number for one numbered set, with a copy method.
 */
namespace ZALDETIA.AutoloaderLib
{
    public class VersionsSet
    {
        public int SetNumber { get; set; }
        public int LocalCurrentVersion { get; set; }
        public int HighestCurrentVersion { get; set; }

        /// <summary>
        /// Also true when the two are equal: local 5 and highest 5 gives true.
        /// </summary>
        public bool IsLocalOutOfDate
        { get { return HighestCurrentVersion >= LocalCurrentVersion; } }

        public object Clone()
        {
            return new VersionsSet() {
                SetNumber = this.SetNumber,
                LocalCurrentVersion = this.LocalCurrentVersion,
                HighestCurrentVersion = this.HighestCurrentVersion
            };
        }
    }
}
