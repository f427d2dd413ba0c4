// CommonLibrary's local database factory (ZALDETIA.LocalDataAccess.DBFactory, internal) serves the local data access
// assembly, whose namespace it shares.
[assembly: System.Runtime.CompilerServices.InternalsVisibleTo("ZALDETIA.LocalDataAccess")]
