Imports System
Imports System.Text
Imports RALNETEC.DataAccess

''' <summary>
''' Holds one objection line of an objection head and moves it to and from NT_ObjectionDetails
''' through clsDataAccessFunctions on the TCDataSource connection. Create inserts the current
''' property values, Delete removes the lines of the current ObjHeadID, and getObjectionDetails
''' reads the lines of one head either as a raw DataSet or as an ArrayList of new instances filled
''' by Ini_NTObjectionDetails. GetObjectionMaster lists the master objections a line may refer to.
''' The methods that catch errors log them through clsFunctions.ErrorLog and then rethrow them. None
''' of them opens a transaction, so saving several lines as a unit depends on the caller.
''' </summary>
Public Class NTObjectionDetails
#Region "Propertes"
    ''' <summary>
    ''' Links the line to its head row; set it before Create or Delete, since both use it as the
    ''' key.
    ''' </summary>
    Private mlObjHeadID As Int64 = 0
    Public Property ObjHeadID() As Int64
        Get
            Return mlObjHeadID
        End Get
        Set(ByVal Value As Int64)
            mlObjHeadID = Value
        End Set
    End Property
    Private mlObjectionID As Int64 = 0
    Public Property ObjectionID() As Int64
        Get
            Return mlObjectionID
        End Get
        Set(ByVal Value As Int64)
            mlObjectionID = Value
        End Set
    End Property
    Private msRemarks As String
    Public Property Remarks() As String
        Get
            Return msRemarks
        End Get
        Set(ByVal Value As String)
            msRemarks = Value
        End Set
    End Property
#End Region
    ''' <summary>
    ''' Builds the INSERT text from the three properties and returns ObjHeadID rather than any key
    ''' produced by the insert, so the head key must already be set; the value AddData returns is
    ''' not used here.
    ''' </summary>
    Public Function Create()
        Dim lsSQL As New StringBuilder
        Try
            lsSQL.Append(" Insert Into NT_ObjectionDetails ")
            lsSQL.Append("(ObjHeadID,ObjectionID,Remarks )")
            lsSQL.Append(" Values (")
            lsSQL.Append(ObjHeadID)
            lsSQL.Append(",")
            lsSQL.Append(ObjectionID)
            lsSQL.Append(",")
            lsSQL.Append(clsFunctions.GetQuote(Remarks, False))
            lsSQL.Append(")")

            clsDataAccessFunctions.AddData(lsSQL.ToString, "NT_ObjectionDetails", "TCDataSource")
            Return ObjHeadID
        Catch ex As Exception
            Create = -1
            clsFunctions.ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates", "NTObjectionDetails", "Create", ex.Message)
            Throw ex
        Finally
            lsSQL = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Removes every line that shares ObjHeadID, not a single objection, which is what lets a head
    ''' replace its whole list by deleting and then re-creating it.
    ''' </summary>
    Public Function Delete()
        Dim lsSQL As New StringBuilder
        Try
            lsSQL.Append(" Delete From NT_ObjectionDetails Where ObjHeadID = ").Append(Me.ObjHeadID)
            clsDataAccessFunctions.DeleteData(lsSQL.ToString, "TCDataSource")
        Catch ex As Exception
            clsFunctions.ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates", "NTObjectionDetails", "Delete", ex.Message)
            Throw ex
        Finally
            lsSQL = Nothing
        End Try
    End Function
    ''' <summary>
    '''  getObjectionDetails()
    ''' </summary>
    ''' <param name="plObjHeadID"></param>
    ''' <param name="ReturnDs"></param>
    ''' <remarks></remarks>
    Public Function getObjectionDetails(ByVal plObjHeadID As Int64, Optional ByVal ReturnDs As Boolean = False)
        Dim lsSQL As New StringBuilder
        Dim ldsObjectionDetails As DataSet = New DataSet
        Dim larrObjectionDetails As New ArrayList
        Try
            ' The inner join drops lines whose ObjectionID has no master row and adds the master
            ' description as ObjDesc, which only the DataSet result keeps.
            lsSQL.Append(" select ObjHeadID, NT_ObjectionDetails.ObjectionID as ObjectionID, Remarks ,")
            lsSQL.Append(" NT_ObjectionMaster.ObjectionDesciption as ObjDesc from NT_ObjectionDetails ")
            lsSQL.Append(" Inner join NT_ObjectionMaster on NT_ObjectionDetails.ObjectionID = NT_ObjectionMaster.ObjectionID ")
            lsSQL.Append(" where ObjHeadID  = ").Append(plObjHeadID)

            ldsObjectionDetails = clsDataAccessFunctions.GetData(lsSQL.ToString, , Nothing, "TCDataSource")
            If ReturnDs Then
                getObjectionDetails = ldsObjectionDetails
            Else
                Dim lobjNTObjectionDetails As NTObjectionDetails
                ' With no rows the loop is skipped and an empty ArrayList is returned rather than
                ' Nothing.
                If ldsObjectionDetails.Tables(0).Rows.Count <> 0 Then
                    Dim liCount As Int32
                    For liCount = 0 To ldsObjectionDetails.Tables(0).Rows.Count - 1
                        lobjNTObjectionDetails = New NTObjectionDetails
                        Ini_NTObjectionDetails(ldsObjectionDetails.Tables(0).Rows(liCount), lobjNTObjectionDetails)
                        larrObjectionDetails.Add(lobjNTObjectionDetails)
                    Next
                End If
                getObjectionDetails = larrObjectionDetails
            End If
        Catch ex As Exception
            clsFunctions.ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates", "NTObjectionDetails", "getObjectionDetails", ex.Message)
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Copies the three columns into the given instance; ObjDesc is not copied. Each column must
    ''' hold a value convertible to its property type, so Remarks must not be null here.
    ''' </summary>
    Friend Sub Ini_NTObjectionDetails(ByVal pyDataRow As DataRow, ByVal ayObjectionDetails As NTObjectionDetails)
        With ayObjectionDetails
            .ObjHeadID = pyDataRow("ObjHeadID")
            .ObjectionID = pyDataRow("ObjectionID")
            .Remarks = pyDataRow("Remarks")
        End With
    End Sub

    ''' <summary>
    ''' Passing -1 for either argument leaves that filter out, and the WHERE 1=1 base lets each
    ''' added filter start with AND. For example, plDocumentID 5 with the default plObjectionID
    ''' yields WHERE 1=1 AND DocumentID = 5 order by ObjectionID ASC.
    ''' </summary>
    Public Function GetObjectionMaster(Optional ByVal plDocumentID As Int64 = -1, Optional ByVal plObjectionID As Int64 = -1) As DataSet
        Try
            Dim lsSQL As String = ""
            lsSQL = "SELECT   ObjectionID , ObjectionDesciption, DocumentName,  DocumentID "
            lsSQL += " FROM NT_ObjectionMaster WHERE  1=1 "
            If plDocumentID <> -1 Then lsSQL += " AND DocumentID = " & plDocumentID
            If plObjectionID <> -1 Then lsSQL += " AND ObjectionID  = " & plObjectionID
            lsSQL += " order by ObjectionID ASC "
            Return clsDataAccessFunctions.GetData(lsSQL, , Nothing, "TCDataSource")
        Catch ex As Exception
            clsFunctions.ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates", "NTObjectionDetails", "GetObjectionMaster", ex.Message)
            Throw ex
        Finally
        End Try
    End Function
End Class
