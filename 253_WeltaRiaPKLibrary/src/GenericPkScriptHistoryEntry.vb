' Gives this library its own script history entry type, adding nothing to the base.
Option Explicit On
Option Strict On
Option Infer On

Public Class GenericPkScriptHistoryEntry
    Inherits ZALDETIA.CommonLibrary.ScriptHistoryEntry

End Class
