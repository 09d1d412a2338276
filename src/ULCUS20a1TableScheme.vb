' Represents one NT_ULCUS20a1TableScheme row, which links a parent ULCUS20a1ID to a ValueID in
' NT_US20TableScheme_Master and carries two tenement counts. Create and Delete write to
' TCDataSource without opening a transaction of their own, and ULCUS20a1 calls them inside its
' transaction. getUS20aTableSchemeDetails reads rows back, filling one new object per row through
' Ini_NTULCUS20aTableScheme. GetTableSchemMaster lists the master entries that a ValueID can refer
' to.
Option Explicit On

Imports System.Text
Imports RALNETEC.DataAccess.clsFunctions
Imports RALNETEC.DataAccess.clsDataAccessFunctions

Public Class ULCUS20a1TableScheme
    ''' <summary>
    ''' The parent key is shared by all rows of one header, and the value ID is joined against the
    ''' ID column of NT_US20TableScheme_Master when reading.
    ''' </summary>
    Dim mlULCUS20a1ID, mlValueID As Long
    Dim mdNoofTenemets, mdNoofTenemetsToSold As Double
 
    Sub New()
        mlULCUS20a1ID = 0
        mlValueID = 0
        mdNoofTenemets = 0
        mdNoofTenemetsToSold = 0
    End Sub
    Public Property ULCUS20a1ID() As Long
        Get
            Return mlULCUS20a1ID
        End Get
        Set(ByVal Value As Long)
            mlULCUS20a1ID = Value
        End Set
    End Property
    Public Property ValueID() As Long
        Get
            Return mlValueID
        End Get
        Set(ByVal Value As Long)
            mlValueID = Value
        End Set
    End Property

    Public Property NoofTenemets() As Double
        Get
            Return mdNoofTenemets
        End Get
        Set(ByVal Value As Double)
            mdNoofTenemets = Value
        End Set
    End Property
    Public Property NoofTenemetsToSold() As Double
        Get
            Return mdNoofTenemetsToSold
        End Get
        Set(ByVal Value As Double)
            mdNoofTenemetsToSold = Value
        End Set
    End Property

    ''' <summary>
    ''' Inserts this row with whatever ULCUS20a1ID is set, so the parent must assign it first, as
    ''' the ULCUS20a1 save loops do. Returns that parent ID rather than anything from AddData, whose
    ''' result is discarded.
    ''' </summary>
    Public Function Create()
        Dim lsSql As New StringBuilder
        Try
            lsSQL.Append(" Insert Into NT_ULCUS20a1TableScheme ") _
            .Append("(ULCUS20a1ID, ValueID, NoofTenemets, NoofTenemetsToSold )") _
            .Append(" Values (") _
            .Append(ULCUS20a1ID).Append(",") _
            .Append(ValueID).Append(",") _
            .Append(NoofTenemets).Append(",") _
            .Append(NoofTenemetsToSold).Append(")")
            AddData(lsSQL.ToString, "NT_ULCUS20a1TableScheme", "TCDataSource")
            Return ULCUS20a1ID
        Catch loExp As Exception
            Create = -1
            ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates", "ULCUS20a1TableScheme", "Create", loExp.Message)
            Throw (loExp)
        Finally
            lsSql = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Removes every row that has the current ULCUS20a1ID, not a single row; ValueID and the counts
    ''' play no part.
    ''' </summary>
    Public Function Delete()
        Dim lsSql As New StringBuilder
        Try
            lsSQL.Append(" Delete From NT_ULCUS20a1TableScheme Where ULCUS20a1ID = ").Append(ULCUS20a1ID)
            RALNETEC.DataAccess.clsDataAccessFunctions.DeleteData(lsSQL.ToString, "TCDataSource")
        Catch loExp As Exception
            ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates", "ULCUS20a1TableScheme", "Delete", loExp.Message)
            Throw (loExp)
        Finally
            lsSql = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Returns an ArrayList of ULCUS20a1TableScheme, or the raw DataSet when ReturnDs is True. Only
    ''' the DataSet also carries TSDesc. If no rows match, the list is empty. On error, it logs and
    ''' rethrows.
    ''' </summary>
    Public Function getUS20aTableSchemeDetails(ByVal plULCUS20a1ID As Long, Optional ByVal ReturnDs As Boolean = False)
        Dim lsSql As New StringBuilder
        Dim loDs As New DataSet
        Dim tmpULCUS20a1TableScheme As ULCUS20a1TableScheme
        Dim larrULCUS20aTable As New ArrayList
        Try
            ' The inner join drops any row whose ValueID has no matching master ID. Both the list
            ' and the DataSet can therefore hold fewer rows than the table stores for this parent.
            lsSQL.Append(" select ULCUS20a1ID,ValueID,NoofTenemets,NoofTenemetsToSold,") _
               .Append("  NT_US20TableScheme_Master.Description as TSDesc from NT_ULCUS20a1TableScheme ") _
               .Append(" Inner join NT_US20TableScheme_Master on NT_ULCUS20a1TableScheme.valueID =  NT_US20TableScheme_Master.id ") _
               .Append(" where ULCUS20a1ID = ").Append(plULCUS20a1ID)
            loDs = RALNETEC.DataAccess.clsDataAccessFunctions.GetData(lsSQL.ToString, , , "TCDataSource")
            ' Returns before any objects are built, so ReturnDs callers get the DataSet from
            ' GetData as it is.
            If ReturnDs = True Then Return loDs
            If loDs.Tables(0).Rows.Count <> 0 Then
                For i As Integer = 0 To loDs.Tables(0).Rows.Count - 1
                    tmpULCUS20a1TableScheme = New ULCUS20a1TableScheme
                    Ini_NTULCUS20aTableScheme(loDs.Tables(0).Rows(i), tmpULCUS20a1TableScheme)
                    larrULCUS20aTable.Add(tmpULCUS20a1TableScheme)
                Next i
            End If
            getUS20aTableSchemeDetails = larrULCUS20aTable
        Catch loExp As Exception
            ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates", "ULCUS20a1TableScheme", "getUS20aTableSchemeDetails", loExp.Message)
            Throw (loExp)
        End Try
    End Function
    ''' <summary>
    ''' Fills the given object in place. A DBNull in any column makes CType throw.
    ''' </summary>
    Friend Sub Ini_NTULCUS20aTableScheme(ByVal pyDataRow As DataRow, ByVal ayULCUS20aTableScheme As ULCUS20a1TableScheme)
        ayULCUS20aTableScheme.ULCUS20a1ID = CType(pyDataRow.Item("ULCUS20a1ID"), Long)
        ayULCUS20aTableScheme.ValueID = CType(pyDataRow.Item("ValueID"), Long)
        ayULCUS20aTableScheme.NoofTenemets = CType(pyDataRow.Item("NoofTenemets"), Double)
        ayULCUS20aTableScheme.NoofTenemetsToSold = CType(pyDataRow.Item("NoofTenemetsToSold"), Double)
    End Sub
    ''' <summary>
    ''' Lists master entries as TSID, TSDESC and TSTYPE, ordered by ID. A plID of 0 means no ID
    ''' filter, and so does psType "ALL" in any letter case. WHERE 1=1 lets each filter be added
    ''' with a plain AND; for example, plID 5 and type x'y produce "AND ID = 5 AND Type = 'x''y'".
    ''' </summary>
    Public Function GetTableSchemMaster(Optional ByVal plID As Long = 0, Optional ByVal psType As String = "ALL") As DataSet
        Try
            Dim lsSql As String = ""
            lsSql = "SELECT   ID as TSID ," & _
                        "   Description As TSDESC, Type   As TSTYPE"
            lsSql &= " FROM NT_US20TableScheme_Master  WHERE  1=1 "

            If (plID <> 0) Then
                lsSql &= " AND ID = " & plID
            End If

            If UCase(psType) <> "ALL" Then
                ' Single quotes in the type are doubled so they stay inside the SQL string
                ' literal.
                lsSql &= " AND Type  = '" & Replace(psType, "'", "''") & "' "
            End If
            lsSql &= " order by  ID  ASC "
            Return RALNETEC.DataAccess.clsDataAccessFunctions.GetData(lsSql, , , "TCDataSource")
        Catch loExp As Exception
            ' The error is logged but not rethrown, so on failure the caller receives Nothing
            ' instead of a DataSet.
            ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates", "ULCUS20a1TableScheme", "GetTableSchemMaster", loExp.Message)
        End Try
    End Function

   
End Class
