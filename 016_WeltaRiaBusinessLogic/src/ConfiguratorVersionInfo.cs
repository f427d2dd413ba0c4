/*
 * Holds version data for one configurator: its ID, an overall version ID and number, and int-keyed
 * maps of brand configurator version IDs and brand PK version numbers.
 */
using ZALDETIA.CommonLibrary;
using WeltaRia.Data;
using System;
using System.Collections.Generic;

namespace WeltaRia.BusinessLogic
{
    public class ConfiguratorVersionInfo
    {
        public Guid ConfiguratorID { get; set; }

        public Guid OverallVersionID { get; set; }

        public int OverallVerionNumber { get; set; }

        public Dictionary<int, Guid> BrandConfiguratorVersions { get; set; }

        public Dictionary<int, int> BrandPKVersions { get; set; }
    }
}
