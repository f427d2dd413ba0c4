/*
 * Declares a callback that receives a set and version number, and the data provider kinds.
 */
using System;

namespace ZALDETIA.AutoloaderLib
{
    public delegate void ApplyingDBSchemaUpdateCallback(int Set, int Version);

    public enum DataProviderType
    {
        OleDb,
        SQLite,
        SQLCE,
        SQLServer
    }
}
