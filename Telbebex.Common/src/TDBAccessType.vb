''' <summary>
''' The database kinds, in the order of the database-type combo of the settings dialog, and the
''' access levels a permission string grants.
''' </summary>
Public Enum TDBAccessType
    Access = 0
    MSAccess = 0
    ADO = 0
    madbMSDE = 1
    daODBCSQL = 1
    MySQL = 2
    madbMySQL = 2
    daMySQL = 2
    SQLLite = 2
    SQLServer = 3
    madbMsSQLServer = 3
    daMSSQL = 3
    daOracle = 4

    NoAccess = 10
    ReadAccess
    WriteAccess
    ModifyAccess
    DeleteAccess
    FullAccess
End Enum
