/*
 * Checks the static helpers that parse version text and compare versions, including five-part text
 * and null versions.
 */
using System;
using Xunit;
using ZALDETIA.AutoloaderLib.Versioning;

namespace Suite.Tests
{
    public class ApplicationVersioningTests
    {
        [Fact]
        public void FivePartVersionsFoldServicePackAndOsIntoTheRevisionAndCompare()
        {
            // The fourth and fifth parts fold into the revision as 1 × 65536 + 1 = 65537.
            Version v = ApplicationVersioning.CreateVersionFromText("11.0.0.1.1");

            Assert.Equal(new Version(11, 0, 0, 65537), v);
            // 11.0.0.0.5 folds to a revision of 0 × 65536 + 5 = 5, below 65537.
            Assert.True(ApplicationVersioning.VersionGreaterThan(v, ApplicationVersioning.CreateVersionFromText("11.0.0.0.5")));
            Assert.True(ApplicationVersioning.VersionLessThanOrEqualTo(ApplicationVersioning.CreateVersionFromText("12"), new Version(12, 0, 0, 0)));
        }

        [Fact]
        public void OldStyleVersionsCompareByBuildAndRevisionAndNullSortsFirst()
        {
            // 3.0.12.0 is the old numbering of 12.0: newer than 11.0.0.0.
            Assert.True(ApplicationVersioning.VersionGreaterThan(new Version(3, 0, 12, 0), new Version(11, 0, 0, 0)));
            // A null version is less than any version, and two nulls count as equal.
            Assert.True(ApplicationVersioning.VersionLessThan(null, new Version(1, 0)));
            Assert.True(ApplicationVersioning.VersionGreaterThanOrEqualTo(null, null));
        }
    }
}
