' Builds SQL text fragments and hands out sequential ids per table. GetComma and
' GetDateRangeFilteration return strings for callers to splice into queries. GetNextID reads the
' ClassIdentity counter row for a table and then inserts or updates it, so each call consumes one
' id.
Imports RALNETEC.DataAccess
Imports System.Data
Imports System.Data.SqlClient

Module mdlFunctions

    Public Const TCDataSource As String = "TCDataSource"

    Public Function GetComma(ByVal psInputString As String) As String
        ' Only the ends are trimmed, so " a, b " gives 'a',' b' with the inner space kept.
        psInputString = Trim(psInputString)
        Return ("'" & Replace(psInputString, ",", "','") & "'")
    End Function

    Public Function GetNextID(ByVal psTableName As String, Optional ByVal psFieldName As String = "") As Long
        Dim lnId As Long

        Dim lsSql As String

        lsSql = "SELECT Id FROM ClassIdentity WHERE TableName = " & clsFunctions.GetQuote(psTableName)
        Dim ldtGetMaxData As DataTable = clsDataAccessFunctions.GetData(lsSql, "", Nothing, "DataSource").Tables(0)

        Try
            ' The first id for a new table is 1. The new row's ClsId is one below the smallest
            ' existing ClsId, or -1 when ClassIdentity is empty.
            If ldtGetMaxData.Rows.Count = 0 Then
                lnId = 1
                lsSql = "DECLARE @aiMinCnt INT " & vbCrLf & _
                    " SET @aiMinCnt = (SELECT ISNULL(MIN(ClsId), 0) FROM ClassIdentity) " & vbCrLf & _
                    " SET @aiMinCnt = @aiMinCnt - 1 " & vbCrLf & _
                    " INSERT INTO ClassIdentity(ClsId, TableName, Id) " & _
                    "VALUES(@aiMinCnt, " & clsFunctions.GetQuote(psTableName) & ", " & lnId & ")"
                clsDataAccessFunctions.AddData(lsSql, "ClassIdentity", TCDataSource)
            Else
                ' The stored Id is the last one issued, so 41 becomes 42, and 42 is written back
                ' before being returned.
                lnId = ldtGetMaxData.Rows(0).Item(0) + 1
                lsSql = "UPDATE ClassIdentity SET Id = " & lnId & " " & _
                    "WHERE TableName = " & clsFunctions.GetQuote(psTableName)
                clsDataAccessFunctions.UpdateData(lsSql, TCDataSource)
            End If
            Return lnId
        Catch loEx As Exception
            clsFunctions.ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates", "LORRETORProposal", "GetNextId", loEx.Message)
        Finally
            ldtGetMaxData = Nothing
        End Try
    End Function

    Public Function GetDateRangeFilteration(ByVal pdtStartDate As Date, ByVal pdtEndDate As Date, ByVal psDatabaseFieldName As String, Optional ByVal psOperator As String = " AND ", Optional ByVal psRangeOperator As String = " BETWEEN ") As String
        Dim ldtEmptyDate As Date
        Dim sWhere As String = ""

        ' An empty string is returned when both dates equal 1900-01-01.
        If pdtStartDate <> #1/1/1900# Or pdtEndDate <> #1/1/1900# Then
            Dim lsWhere As String

            lsWhere = sWhere & " " & psOperator & psDatabaseFieldName & " " & psRangeOperator & " "
            ' A default Date start becomes the text 1900-1-1, and a default Date end becomes the
            ' unquoted expression Date(GetDate()). With the default operators the result reads "
            ' AND Field BETWEEN start AND end" followed by a line break.
            sWhere = lsWhere & clsFunctions.GetQuote(IIf(pdtStartDate = ldtEmptyDate, " 1900-1-1", pdtStartDate.ToString("yyyy-MM-dd"))) & " AND " & IIf(pdtEndDate = ldtEmptyDate, " Date(GetDate()) ", clsFunctions.GetQuote(pdtEndDate.ToString("yyyy-MM-dd"))) & vbCrLf
        End If
        Return sWhere
    End Function

End Module
