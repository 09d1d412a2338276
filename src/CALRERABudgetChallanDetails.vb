' Represents one budget line of a challan (ChallanID, BudgetID, Amount, Area) stored in
' BPTMC_ChallanBudgetDetails, and reads the BPTMC_BudgetMaster tree of budget heads.
' CreateBudgetDetails and updateCALRERABudgetChallan each write one row without opening a
' transaction, then log and rethrow any error. getBudgetDetails turns every row of a challan into
' a new instance through Ini_BudgetDetails. GetBudgetMaster and GetBudgetMasterChallan build
' filtered queries over the master, where "ALL" or -1 means no filter. Both pass the ID list
' through ListOfIDs and the sort text through OrderByColumns before either reaches the SQL.
Imports System.Text
Imports System.Text.RegularExpressions
Imports RALNETEC.DataAccess.clsDataAccessFunctions
Imports RALNETEC.DataAccess.clsFunctions
Imports System.Data.SqlClient

Public Class CALRERABudgetChallanDetails
#Region "Class Variables"
    ''' <summary>
    ''' ChallanID together with BudgetID is the key that updateCALRERABudgetChallan uses to find its
    ''' row.
    ''' </summary>
    Private mlChallanID As Long
    Private mlBudgetID As Long
    Private mdAmount As Double
    Private mdArea As Double
#End Region

#Region "Public Properties"
    Public Property ChallanID() As Long
        Get
            Return mlChallanID
        End Get
        Set(ByVal Value As Long)
            mlChallanID = Value
        End Set
    End Property
    Public Property BudgetID() As Long
        Get
            Return mlBudgetID
        End Get
        Set(ByVal Value As Long)
            mlBudgetID = Value
        End Set
    End Property
    Public Property Amount() As Double
        Get
            Return mdAmount
        End Get
        Set(ByVal Value As Double)
            mdAmount = Value
        End Set
    End Property
    Public Property Area() As Double
        Get
            Return mdArea
        End Get
        Set(ByVal Value As Double)
            mdArea = Value
        End Set
    End Property

#End Region

#Region "Class Methods"

    ''' <summary>
    ''' Inserts the current four fields as a new row and returns ChallanID as an Object. It does not
    ''' begin or commit a transaction, so it joins whatever the connection's caller has open.
    ''' </summary>
    Public Function CreateBudgetDetails()
        Dim lsSql As String

        Try

            lsSql = " Insert Into BPTMC_ChallanBudgetDetails (ChallanID ,BudgetID,Amount, Area"
            lsSql = lsSql & ")" & vbNewLine & _
                "VALUES(" & mlChallanID & "," & mlBudgetID & "," & mdAmount & "," & mdArea
            lsSql = lsSql & ")" & vbNewLine
            AddData(lsSql, "BPTMC_ChallanBudgetDetails", "TCDataSource")

            Return mlChallanID
        Catch ex As Exception
            ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates.CALRERA", "CALRERABudgetChallanDetails", "CreateBudgetDetails", ex.Message)
            ' Unlike the read methods, a failure here reaches the caller after being logged.
            Throw ex
        Finally

        End Try

    End Function
    ''' <summary>
    ''' The text filters are compared to "ALL" after UCase, so "all" also means no filter. plID is
    ''' compared as written and must be exactly "ALL" to be skipped. When it is not "ALL", it is a
    ''' comma-separated list of numeric IDs.
    ''' </summary>
    Public Function GetBudgetMaster(Optional ByVal plID As String = "ALL", Optional ByVal psBudgetHead As String = "ALL", Optional ByVal plBudgetCode As Long = -1, Optional ByVal psType As String = "ALL", Optional ByVal psDescription As String = "ALL", Optional ByVal plParentID As Long = -1, Optional ByVal SortOrder As String = " SortID ", Optional ByVal Orderby As System.Windows.Forms.SortOrder = System.Windows.Forms.SortOrder.Ascending) As DataSet

        Dim lsSql As String

        Try
            lsSql = ""
            lsSql = "SELECT  " & _
                    " ID, BudgetHead, BudgetCode, Type, Description, ParentID, IsCalculated, SortID , " & _
                    " (SELECT COUNT(ID) FROM BPTMC_BudgetMaster WHERE ParentID = A.ID ) AS ChildCount "
            ' Starting from 1=1 lets every optional filter below be appended with a leading AND.
            lsSql = lsSql & " FROM BPTMC_BudgetMaster A WHERE  1=1 "

            ' This runs before any filter is added. Sort text that fails OrderByColumns raises
            ' ArgumentException, and the Catch below logs it and the method returns Nothing.
            If Len(Trim(SortOrder)) > 0 Then SortOrder = OrderByColumns(SortOrder)
            If plID <> "ALL" Then lsSql = lsSql & " AND A.ID in (" & ListOfIDs(plID) & ")"
            ' Doubling each single quote keeps a value such as O'Brien inside its string literal.
            If UCase(psBudgetHead) <> "ALL" Then lsSql = lsSql & " AND A.BudgetHead = '" & Replace(psBudgetHead, "'", "''") & "' "
            If plBudgetCode <> -1 Then lsSql = lsSql & " AND A.BudgetCode = " & plBudgetCode
            If UCase(psType) <> "ALL" Then lsSql = lsSql & " AND A.Type = '" & Replace(psType, "'", "''") & "' "
            If UCase(psDescription) <> "ALL" Then lsSql = lsSql & " AND A.Description = '" & Replace(psDescription, "'", "''") & "' "
            If plParentID <> -1 Then lsSql = lsSql & " AND A.ParentID = " & plParentID

            If Len(Trim(SortOrder)) > 0 Then
                ' The direction is added after the whole list, so it only affects the last
                ' column. For example, "BudgetHead, SortID" with Descending orders by
                ' BudgetHead ascending and SortID descending. A last column that carries its own
                ' direction keeps it.
                If Regex.IsMatch(SortOrder, "\s(ASC|DESC)\s*$", RegexOptions.IgnoreCase) Then
                    lsSql = lsSql & " order by " & SortOrder
                ElseIf (Orderby = System.Windows.Forms.SortOrder.Ascending) Then
                    lsSql = lsSql & " order by " & SortOrder & " ASC "
                Else
                    lsSql = lsSql & " order by " & SortOrder & " DESC "
                End If
            Else
                ' Blank sort text falls back to ordering by ID in the requested direction.
                If (Orderby = System.Windows.Forms.SortOrder.Ascending) Then
                    lsSql = lsSql & " order by ID ASC"
                Else
                    lsSql = lsSql & " order by ID DESC"
                End If
            End If

            Return GetData(lsSql, "", Nothing, "TCDataSource")
        Catch ex As Exception
            ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates.CALRERA", "CALRERABudgetChallanDetails", "GetBudgetMaster", ex.Message)
        Finally

        End Try

    End Function
    ''' <summary>
    ''' Returns an ArrayList, typed as Object, holding one new CALRERABudgetChallanDetails per row
    ''' of the challan. The list is empty when the challan has no rows, and the result is Nothing
    ''' after a logged exception.
    ''' </summary>
    Public Function getBudgetDetails(ByVal plChallanid As Long)
        Dim lsSql As New System.Text.StringBuilder
        Dim ayDataset As DataSet
        Dim lobjCALRERABudgetChallanDetails As CALRERABudgetChallanDetails
        Dim ayResultArray As New System.Collections.ArrayList
        Dim llCount As Integer



        Try
            lsSql.Append(" Select ChallanID ,BudgetID,Amount, Area ").Append(" From BPTMC_ChallanBudgetDetails where 1 = 1 ")
            lsSql.Append(" AND Challanid = ").Append(plChallanid)

            ayDataset = GetData(lsSql.ToString, "", Nothing, "TCDataSource")
            If ayDataset.Tables(0).Rows.Count <> 0 Then
                For llCount = 0 To ayDataset.Tables(0).Rows.Count - 1 Step 1
                    lobjCALRERABudgetChallanDetails = New CALRERABudgetChallanDetails

                    ' Each row fills a fresh instance, not Me, so the object this is called on is
                    ' never changed.
                    Call Ini_BudgetDetails(ayDataset.Tables(0).Rows(llCount), lobjCALRERABudgetChallanDetails)
                    ayResultArray.Add(lobjCALRERABudgetChallanDetails)
                Next
            Else
                plChallanid = 0
            End If
            Return ayResultArray
        Catch ex As Exception
            ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates.CALRERA", "CALRERABudgetChallanDetails", "getBudgetDetails", ex.Message)
        Finally
            ' The Finally block runs after the return value is taken. The list holds copied
            ' objects rather than DataRows, so disposing the DataSet does not affect it.
            If Not ayDataset Is Nothing Then
                ayDataset.Dispose()
            End If
            ayDataset = Nothing
            lsSql = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Copies the four columns into the given instance. The row is indexed with "ChallanId", which
    ''' DataRow resolves to the ChallanID column case-insensitively.
    ''' </summary>
    Friend Sub Ini_BudgetDetails(ByVal pyDataRow As DataRow, ByVal ayBudgetDetails As CALRERABudgetChallanDetails)
        With ayBudgetDetails
            .ChallanID = pyDataRow("ChallanId")
            .BudgetID = pyDataRow("BudgetID")
            .Amount = pyDataRow("Amount")
            .Area = pyDataRow("Area")
        End With
    End Sub
    ''' <summary>
    ''' Overwrites Amount and Area on the row matching BudgetID and ChallanID, without a transaction
    ''' of its own. Errors are logged and rethrown.
    ''' </summary>
    Public Function updateCALRERABudgetChallan()
        Dim lsSql As String

        Try

            lsSql = "UPDATE BPTMC_ChallanBudgetDetails SET "

            lsSql = lsSql & " Amount =  " & Amount & "," & vbNewLine & _
                 " Area =  " & Area

            lsSql = lsSql & " WHERE BudgetID = " & BudgetID & " AND ChallanID = " & ChallanID
            UpdateData(lsSql, "TCDataSource")


        Catch ex As Exception
            ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates.CALRERA", "CALRERABudgetChallanDetails", "updateCALRERABudgetChallan", ex.Message)
            Throw ex
        Finally

        End Try

    End Function
    ''' <summary>
    ''' Same filters and sorting as GetBudgetMaster, plus that challan's Amount and Area for each
    ''' head, shown as 0 where the head has no detail row. With the default plChallanID of -1, every
    ''' head shows 0 unless detail rows exist with ChallanId -1. Each scalar subquery must find at
    ''' most one row per BudgetID and ChallanId pair, or SQL Server raises an error.
    ''' </summary>
    Public Function GetBudgetMasterChallan(Optional ByVal plID As String = "ALL", Optional ByVal psBudgetHead As String = "ALL", Optional ByVal plBudgetCode As Long = -1, Optional ByVal psType As String = "ALL", Optional ByVal psDescription As String = "ALL", Optional ByVal plParentID As Long = -1, Optional ByVal SortOrder As String = " SortID ", Optional ByVal plChallanID As Long = -1, Optional ByVal Orderby As System.Windows.Forms.SortOrder = System.Windows.Forms.SortOrder.Ascending) As DataSet

        Dim lsSql As String

        Try
            lsSql = ""
            lsSql = "  SELECT  " & _
                    " ID, BudgetHead, BudgetCode, Type, Description, ParentID, IsCalculated, SortID , " & _
                    " (SELECT COUNT(ID) FROM BPTMC_BudgetMaster WHERE ParentID = A.ID ) AS ChildCount , isnull((Select Amount from BPTMC_ChallanBudgetDetails BD Where BD.BudgetID = A.ID AND BD.ChallanId =" & plChallanID & "),0) as Amount, " & _
                    "   isnull((Select Area from BPTMC_ChallanBudgetDetails BD Where BD.BudgetID = A.ID AND BD.ChallanId = " & plChallanID & "),0) as Area"
            lsSql = lsSql & " FROM BPTMC_BudgetMaster A WHERE  1=1 "

            If Len(Trim(SortOrder)) > 0 Then SortOrder = OrderByColumns(SortOrder)
            If plID <> "ALL" Then lsSql = lsSql & " AND A.ID in (" & ListOfIDs(plID) & ")"
            If UCase(psBudgetHead) <> "ALL" Then lsSql = lsSql & " AND A.BudgetHead = '" & Replace(psBudgetHead, "'", "''") & "' "
            If plBudgetCode <> -1 Then lsSql = lsSql & " AND A.BudgetCode = " & plBudgetCode
            If UCase(psType) <> "ALL" Then lsSql = lsSql & " AND A.Type = '" & Replace(psType, "'", "''") & "' "
            If UCase(psDescription) <> "ALL" Then lsSql = lsSql & " AND A.Description = '" & Replace(psDescription, "'", "''") & "' "
            If plParentID <> -1 Then lsSql = lsSql & " AND A.ParentID = " & plParentID

            If Len(Trim(SortOrder)) > 0 Then
                If Regex.IsMatch(SortOrder, "\s(ASC|DESC)\s*$", RegexOptions.IgnoreCase) Then
                    lsSql = lsSql & " order by " & SortOrder
                ElseIf (Orderby = System.Windows.Forms.SortOrder.Ascending) Then
                    lsSql = lsSql & " order by " & SortOrder & " ASC "
                Else
                    lsSql = lsSql & " order by " & SortOrder & " DESC "
                End If
            Else
                If (Orderby = System.Windows.Forms.SortOrder.Ascending) Then
                    lsSql = lsSql & " order by ID ASC"
                Else
                    lsSql = lsSql & " order by ID DESC"
                End If
            End If

            Return GetData(lsSql, "", Nothing, "TCDataSource")
        Catch ex As Exception
            ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates.CALRERA", "CALRERABudgetChallanDetails", "GetBudgetMaster", ex.Message)
        Finally

        End Try

    End Function

    ''' <summary>
    ''' Parses every comma-separated piece as a Long in invariant culture and joins them back, so
    ''' only plain integers reach the IN list. Example: " 4, 12" becomes "4,12". An empty or
    ''' non-numeric piece, as in "4,,5", raises FormatException, which the calling query method logs
    ''' and then returns Nothing.
    ''' </summary>
    Private Function ListOfIDs(ByVal psIDs As String) As String
        Dim lsParts() As String = psIDs.Split(","c)
        Dim lsResult As New StringBuilder
        Dim liIndex As Integer
        For liIndex = 0 To lsParts.Length - 1
            Dim llValue As Long = Long.Parse(Trim(lsParts(liIndex)), Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture)
            If liIndex > 0 Then lsResult.Append(",")
            lsResult.Append(llValue.ToString(Globalization.CultureInfo.InvariantCulture))
        Next
        Return lsResult.ToString()
    End Function

    ''' <summary>
    ''' Accepts one or more comma-separated column names made of word characters, dots and brackets,
    ''' each optionally followed by ASC or DESC. The text is returned unchanged. Example: "A.SortID,
    ''' BudgetHead desc" passes, while "SortID + 1" raises ArgumentException because + is not
    ''' allowed.
    ''' </summary>
    Private Function OrderByColumns(ByVal psColumns As String) As String
        If Not Regex.IsMatch(psColumns, "^\s*[\w\.\[\]]+(\s+(ASC|DESC))?\s*(,\s*[\w\.\[\]]+(\s+(ASC|DESC))?\s*)*$", RegexOptions.IgnoreCase) Then
            Throw New ArgumentException("Invalid sort columns.", "SortOrder")
        End If
        Return psColumns
    End Function
#End Region
End Class
