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
                    Try
                        For Each loForm As Form In Application.OpenForms.Cast(Of Form)().ToList()
                            If loClosed.Add(loForm) Then
                                laTexts.Add(CStr(loForm.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(loForm)))
                                loForm.Invoke(New MethodInvoker(AddressOf loForm.Close))
                            End If
                        Next
                    Catch loEx As InvalidOperationException
                        ' The list of open forms changed while it was read: look again.
                    End Try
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

Friend Module DocumentRows

    ''' <summary>
    ''' The document master rows and the documents of case types 0 and 1 that the checklist and
    ''' objection tests share: 3 and 4 (ownership group), 20, and 41 and 42 under 4.
    ''' </summary>
    Friend Sub DocumentMaster()
        If CLng(Scalar("SELECT count(*) FROM NT_Document_Master WHERE DocumentID = 4")) > 0 Then Exit Sub
        Exec("INSERT INTO NT_Document_Master (DocumentID, DocumentName, ParentID, DocumentGroupID, SortID) VALUES " &
             "(3, 'Property card', NULL, 1, 1), (4, '7/12 extract', -1, 1, 2), (20, 'NA order', NULL, 2, 1), " &
             "(41, '7/12 extract page 1', 4, 1, 1), (42, '7/12 extract page 2', 4, 1, 2)",
             "INSERT INTO NT_Document_Process (DocumentProcessID, DocumentID, DocumentType) VALUES " &
             "(1, 3, 2), (1, 4, 1), (1, 20, 3), (1, 41, 1), (0, 3, 1), (0, 4, 1), (0, 20, 1)")
    End Sub

End Module
