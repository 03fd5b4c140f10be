' Declares an empty module and imports the SQLite data provider.
Imports System.Data.SQLite
Module Module1

End Module
