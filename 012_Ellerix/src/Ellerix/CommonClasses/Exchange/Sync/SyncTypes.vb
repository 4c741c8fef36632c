' Defines numbered column collation modes and column data types, using SQLite's names.
Namespace Ellerix.CommonClasses.Exchange.Sync
Public Enum CollationTypes
    None = 0
    BINARY = 1
    NOCASE = 2
    RTRIM = 3
End Enum

Public Enum ColumnTypes
    TEXT = 0
    [INTEGER] = 1
    BLOB = 2
    REAL = 3
End Enum
End Namespace
