' Defines three license states with fixed integer values: trial 0, subscription 1, blocked 2.
Imports System.Data.SqlClient
Imports System.Management
Imports Newtonsoft.Json

Namespace License

Public Enum LicenseType
    trial = 0
    subscription = 1
    blocked = 2
End Enum
End Namespace
