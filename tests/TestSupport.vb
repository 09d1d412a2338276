Imports System.Configuration
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports RALNETEC.DataAccess
Imports Xunit

' The library keeps shared state (one connection per data source, the expression evaluator's
' module fields), so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Friend Module TestSupport

    ''' <summary>
    ''' Runs the tests' own setup SQL on the stand-in database.
    ''' </summary>
    Friend Sub Exec(ByVal ParamArray paSql() As String)
        For Each lsSql As String In paSql
            clsDataAccessFunctions.UpdateData(lsSql, "TCDataSource")
        Next
    End Sub

    Friend Function Scalar(ByVal psSql As String) As Object
        Return clsDataAccessFunctions.GetValue(psSql, "TCDataSource")
    End Function

    Friend Function Rows(ByVal psSql As String) As DataRowCollection
        Return clsDataAccessFunctions.GetData(psSql, "", Nothing, "TCDataSource").Tables(0).Rows
    End Function

    ''' <summary>
    ''' Runs the call and returns what it appended to the library's error log.
    ''' </summary>
    Friend Function ErrorLogDuring(ByVal poCall As Action) As String
        Dim lsPath As String = ConfigurationManager.AppSettings("ErrorLogPath")
        Dim lsBefore As String = If(File.Exists(lsPath), File.ReadAllText(lsPath), "")
        poCall()
        Return If(File.Exists(lsPath), File.ReadAllText(lsPath), "").Substring(lsBefore.Length)
    End Function

    ''' <summary>
    ''' Runs the call while a second thread closes every message box it shows, and returns the
    ''' texts of those boxes.
    ''' </summary>
    Friend Function ClosingMessageBoxes(ByVal poCall As Action) As List(Of String)
        Dim laTexts As New List(Of String)
        Dim loClosed As New HashSet(Of Form)
        Dim loStop As New ManualResetEvent(False)
        Dim loWatcher As New Thread(
            Sub()
                Do Until loStop.WaitOne(20)
                    For Each loForm As Form In Application.OpenForms.Cast(Of Form)().ToList()
                        If loClosed.Add(loForm) Then
                            laTexts.Add(CStr(loForm.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(loForm)))
                            loForm.Invoke(New MethodInvoker(AddressOf loForm.Close))
                        End If
                    Next
                Loop
            End Sub)
        loWatcher.IsBackground = True
        loWatcher.Start()
        Try
            poCall()
        Finally
            loStop.Set()
            loWatcher.Join()
        End Try
        Return laTexts
    End Function

End Module
