' Declares the two sort directions, stored as integers zero and one.
Imports System
Imports System.Security.Cryptography.X509Certificates
Imports System.Data.SqlClient
Imports System.xml.serialization
Imports SEDataAccessLayer

Public Enum SortOrderEnum
    ASCENDING = 0
    DESCENDING = 1
End Enum
