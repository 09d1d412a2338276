' Stand-in for clsFunctions and clsDBFunctions of the maker's data-access library
' RALNETEC.DataAccess, which is not available here. GetQuote's Boolean, which callers pass as False
' or leave out, means "an empty or missing text is written as NULL": with False it is written as ''.
Imports System.Configuration
Imports System.Globalization
Imports System.IO

Namespace RALNETEC.DataAccess

    Public Class clsFunctions

        ''' <summary>
        ''' A SQL literal: a date as 'yyyy-MM-dd HH:mm:ss', a number as it is, and anything else
        ''' as quoted text with its quotes doubled.
        ''' </summary>
        Public Shared Function GetQuote(ByVal pvValue As Object, Optional ByVal pbEmptyAsNull As Boolean = False) As String
            If TypeOf pvValue Is Date Then Return "'" & CDate(pvValue).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) & "'"
            If TypeOf pvValue Is ValueType AndAlso IsNumeric(pvValue) Then Return Convert.ToString(pvValue, CultureInfo.InvariantCulture)
            Dim lsText As String = If(pvValue Is Nothing, "", pvValue.ToString())
            If pbEmptyAsNull AndAlso lsText = "" Then Return "NULL"
            Return "'" & lsText.Replace("'", "''") & "'"
        End Function

        ''' <summary>
        ''' Appends one line to the file that the ErrorLogPath setting names; without it nothing is
        ''' written.
        ''' </summary>
        Public Shared Sub ErrorLog(ByVal pdtDate As Date, ByVal psAssembly As String, ByVal psClassName As String, ByVal psMethod As String, ByVal psMessage As String)
            Dim lsPath As String = ConfigurationManager.AppSettings("ErrorLogPath")
            If String.IsNullOrEmpty(lsPath) Then Exit Sub
            File.AppendAllText(lsPath, String.Join(vbTab, pdtDate.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture), psAssembly, psClassName, psMethod, psMessage.Replace(vbCr, " ").Replace(vbLf, " ")) & Environment.NewLine)
        End Sub

    End Class

    Public Class clsDBFunctions

        Public Shared Function GetDatabaseName(Optional ByVal psDataSource As String = "DataSource") As String
            Return New Npgsql.NpgsqlConnectionStringBuilder(clsDataAccessFunctions.ConnectionString(psDataSource)).Database
        End Function

    End Class

End Namespace
