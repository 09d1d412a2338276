Imports System.Text
Imports RALNETEC.DataAccess


''' <summary>
''' Represents one order row of NT_ULCOrder and, depending on UnderSection, the set of child records
''' that belongs to it. UnderSection picks the branch in create, GetULCOrderByID, Update and Delete.
''' US84Order works with ULCUS84HeadCALRERA objects held in ULCUS84, and US22 works with
''' ULCUS19DetailCALRERA objects held in ULCUS19. US20a1 has no child branch, so only the order row
''' is touched. Children are linked through ULCOrderID, which create takes from the insert and the
''' load takes from the read row, so that key must be in place before any child call. None of these
''' methods opens a transaction.
''' </summary>
Public Class NTULCORDERTMC

    ''' <summary>
    ''' Key of the parent record the order belongs to; GetULCOrderByID and Delete select by this
    ''' value rather than by ULCOrderID.
    ''' </summary>
    Private mlULCID As Int64
    ''' <summary>
    ''' Key of the order row itself, produced by the insert and copied into each child before the
    ''' child is saved.
    ''' </summary>
    Private mlULCOrderID As Int64
    ''' <summary>
    ''' Stored as Integer and exposed through the ULCUnderSection enum, so the numeric value is what
    ''' is written to the table.
    ''' </summary>
    Private miUnderSection As Integer
    Private msOrderNo As String
    Private msRemarks As String
    Private miBICheck As Integer
    Private miULDDATAVerified As Integer
    ''' <summary>
    ''' Only US84Order has an explicit value; the members after it take the following integers, so
    ''' US20a1 is 2 and US22 is 3, and these numbers are what the UnderSection column holds.
    ''' </summary>
    Enum ULCUnderSection
        US84Order = 1
        US20a1
        US22
    End Enum

    Public Property ULCID() As Int64
        Get
            Return mlULCID
        End Get
        Set(ByVal Value As Int64)
            mlULCID = Value
        End Set
    End Property

    Public Property ULCOrderID() As Int64
        Get
            Return mlULCOrderID
        End Get
        Set(ByVal Value As Int64)
            mlULCOrderID = Value
        End Set
    End Property

    Public Property UnderSection() As ULCUnderSection
        Get
            Return miUnderSection
        End Get
        Set(ByVal Value As ULCUnderSection)
            miUnderSection = Value
        End Set
    End Property

    Public Property OrderNo() As String
        Get
            Return msOrderNo
        End Get
        Set(ByVal Value As String)
            msOrderNo = Value
        End Set
    End Property

    Public Property Remarks() As String
        Get
            Return msRemarks
        End Get
        Set(ByVal Value As String)
            msRemarks = Value
        End Set
    End Property

    Public Property BICheck() As Integer
        Get
            Return miBICheck
        End Get
        Set(ByVal Value As Integer)
            miBICheck = Value
        End Set
    End Property

    Public Property ULDDATAVerified() As Integer
        Get
            Return miULDDATAVerified
        End Get
        Set(ByVal Value As Integer)
            miULDDATAVerified = Value
        End Set
    End Property


    Dim marrULCUS19 As ArrayList = New ArrayList
    Public Property ULCUS19() As ArrayList
        Get
            Return marrULCUS19
        End Get
        Set(ByVal Value As ArrayList)
            marrULCUS19 = Value
        End Set
    End Property


    Dim marrULCUS84 As ArrayList = New ArrayList
    Public Property ULCUS84() As ArrayList
        Get
            Return marrULCUS84
        End Get
        Set(ByVal Value As ArrayList)
            marrULCUS84 = Value
        End Set
    End Property


    Dim marrULDDATA As New ArrayList()
    Public Property ULDData() As ArrayList
        Get
            Return marrULDDATA
        End Get
        Set(ByVal Value As ArrayList)
            marrULDDATA = Value
        End Set
    End Property



    ''' <summary>
    ''' Inserts the order row and keeps the key returned by AddData in ULCOrderID for the child
    ''' inserts that follow. On failure mlULCID is set to -1 before the exception is rethrown, so
    ''' the instance no longer holds its parent key.
    ''' </summary>
    Private Function CreateWithNoTransaction()
        Dim lsSQL As New StringBuilder
        Try
            lsSQL.Append("Insert Into NT_ULCOrder ").Append("(ULCID, UnderSection,").Append("OrderNo, Remarks, BICheck,ULDDATAVerified ) ")
            lsSQL.Append(" Values (").Append(mlULCID & ", ").Append(miUnderSection & ", ").Append(clsFunctions.GetQuote(msOrderNo) & ", ")
            lsSQL.Append(clsFunctions.GetQuote(msRemarks) & ", ").Append(miBICheck & "," & ULDDATAVerified & ")")
            ULCOrderID = clsDataAccessFunctions.AddData(lsSQL.ToString, "NT_ULCOrder", "TCDataSource")
            Return ULCOrderID
        Catch ex As Exception
            CreateWithNoTransaction = -1
            mlULCID = -1
            clsFunctions.ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates", "NTULCOrder", "Create With No Trasaction", ex.Message)
            Throw (ex)
        Finally
            lsSQL = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the new ULCOrderID. Children are created only after the order insert so that they
    ''' can be given its key. A failure in a child insert reaches the caller after the order row has
    ''' already been written.
    ''' </summary>
    Public Function create()
        create = CreateWithNoTransaction()
        ' US20a1, or any other value, creates the order row alone.
        Select Case UnderSection
            Case ULCUnderSection.US84Order
                CreateUS84Details()
            Case ULCUnderSection.US22
                CreateUS19Details()
        End Select
    End Function


    ''' <summary>
    ''' Stamps each head in ULCUS84 with the order key before creating it; an empty list creates
    ''' nothing.
    ''' </summary>
    Public Function CreateUS84Details()
        Dim lobjULCUS84Head As ULCUS84HeadCALRERA
        For Each lobjULCUS84Head In ULCUS84
            lobjULCUS84Head.ULCOrderID = ULCOrderID
            lobjULCUS84Head.Create()
        Next
    End Function


    Private Function CreateUS19Details()
        Dim lobjULCUS19Detail As ULCUS19DetailCALRERA
        For Each lobjULCUS19Detail In ULCUS19
            lobjULCUS19Detail.ULCOrderID = ULCOrderID
            lobjULCUS19Detail.Create()
        Next
    End Function



    ''' <summary>
    ''' Reads by parent key, so when one ULCID has several orders only the first row returned is
    ''' loaded. The child is fetched after the row fields are set because the child lookup uses the
    ''' ULCOrderID from that row. When no row matches, ULCID becomes 0 and the other properties keep
    ''' their earlier values.
    ''' </summary>
    Public Function GetULCOrderByID(ByVal plULCID As Int64)
        Dim lds As DataSet
        Dim lsSQL As New StringBuilder
        Try
            ' ULDDATAVerified is not selected, so a loaded instance keeps whatever value it held
            ' before.
            lsSQL.Append(" Select ULCID, UnderSection,").Append("OrderNo, Remarks, BICheck,ULCOrderID  ")
            lsSQL.Append(" From NT_ULCOrder where 1 = 1 ")
            lsSQL.Append(" AND ULCID  = ").Append(plULCID)
            lds = clsDataAccessFunctions.GetData(lsSQL.ToString, , Nothing, "TCDataSource")

            If lds.Tables(0).Rows.Count <> 0 Then
                Ini_NTULCORDER(lds.Tables(0).Rows(0))
                Select Case UnderSection
                    Case ULCUnderSection.US22
                        getULCUnderSection19()
                    Case ULCUnderSection.US84Order
                        getULCUnderSection84()
                End Select

            Else
                mlULCID = 0
            End If
        Catch ex As Exception
            clsFunctions.ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates", "NTULCTMC", "GetULCOrderByID", ex.Message)
            Throw (ex)
        Finally
            ' lds is still Nothing if GetData failed, hence the check before Dispose.
            If lds IsNot Nothing Then lds.Dispose()
            lds = Nothing
            lsSQL = Nothing
        End Try
    End Function

    Friend Sub Ini_NTULCORDER(ByVal pyDataRow As DataRow)
        With Me
            .ULCID = pyDataRow("ULCID")
            .ULCOrderID = pyDataRow("ULCOrderID")
            .UnderSection = pyDataRow("UnderSection")
            .OrderNo = pyDataRow("OrderNo")
            .Remarks = pyDataRow("Remarks")
            .BICheck = pyDataRow("BICheck")
        End With
    End Sub


    ''' <summary>
    ''' Appends a new child to ULCUS19 without clearing the list, so each call adds another entry,
    ''' while updateUS19Details and deleteUS19 act only on the first one.
    ''' </summary>
    Friend Function getULCUnderSection19()
        Dim lobjULCUS19Detail As New ULCUS19DetailCALRERA
        lobjULCUS19Detail.GetULCUS19ByID(ULCOrderID)
        marrULCUS19.Add(lobjULCUS19Detail)
    End Function

    ''' <summary>
    ''' Same pattern as getULCUnderSection19: a new head is loaded by ULCOrderID, passing -1 as the
    ''' second argument, and appended to ULCUS84.
    ''' </summary>
    Friend Function getULCUnderSection84()
        Dim lobjULCUS84 As New ULCUS84HeadCALRERA
        lobjULCUS84.getUS84Head(ULCOrderID, -1)
        marrULCUS84.Add(lobjULCUS84)
    End Function

    ''' <summary>
    ''' Rewrites the order row keyed by ULCOrderID, leaving ULDDATAVerified as stored, then updates
    ''' only the first child of the list chosen by UnderSection.
    ''' </summary>
    Public Function Update()
        Dim lsSQL As New StringBuilder
        Try
            lsSQL.Append(" UPDate NT_ULCOrder set  ")
            lsSQL.Append(" ULCID = ").Append(ULCID).Append(",")
            lsSQL.Append(" UnderSection = ").Append(UnderSection).Append(",")
            lsSQL.Append(" OrderNo = ").Append(clsFunctions.GetQuote(OrderNo)).Append(",")
            lsSQL.Append(" Remarks = ").Append(clsFunctions.GetQuote(Remarks)).Append(",")
            lsSQL.Append(" BICheck = ").Append(BICheck)


            lsSQL.Append(" where ULCOrderID = ").Append(ULCOrderID)
            clsDataAccessFunctions.UpdateData(lsSQL.ToString, "TCDataSource")
            Select Case UnderSection
                Case ULCUnderSection.US84Order
                    updateUS84Details()
                Case ULCUnderSection.US22
                    updateUS19Details()
            End Select
        Catch ex As Exception
            clsFunctions.ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates", "NTULCORDER", "Update", ex.Message)
            Throw (ex)
        Finally
            lsSQL = Nothing
        End Try
    End Function

    Private Function updateUS19Details()
        Dim lobjULCUS19Details As ULCUS19DetailCALRERA
        If ULCUS19.Count <> 0 Then
            lobjULCUS19Details = ULCUS19(0) 'always one Record
            lobjULCUS19Details.Update()
        End If
    End Function

    Private Function updateUS84Details()
        Dim lobjULCUS84Details As ULCUS84HeadCALRERA
        If ULCUS84.Count <> 0 Then
            lobjULCUS84Details = ULCUS84(0) 'always one Record
            lobjULCUS84Details.Update()
        End If
    End Function
    ''' <summary>
    ''' Deletes the first loaded child, then every NT_ULCOrder row that carries this ULCID, which
    ''' removes all orders sharing that parent key. UnderSection and the child lists must already be
    ''' filled, normally by GetULCOrderByID; otherwise no child is deleted.
    ''' </summary>
    Public Function Delete()
        Dim lsSQL As New StringBuilder
        Try
            Select Case UnderSection
                Case ULCUnderSection.US84Order
                    deleteUS84()
                Case ULCUnderSection.US22
                    deleteUS19()
            End Select
            lsSQL.Append(" Delete From NT_ULCOrder Where ULCID = ").Append(ULCID)
            clsDataAccessFunctions.DeleteData(lsSQL.ToString, "TCDataSource")
        Catch ex As Exception
            clsFunctions.ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates", "NTULCORDER", "Delete", ex.Message)
            Throw ex
        Finally
            lsSQL = Nothing
        End Try
    End Function

    Private Function deleteUS19()
        Dim lobjULCUS19Details As ULCUS19DetailCALRERA
        If ULCUS19.Count <> 0 Then
            lobjULCUS19Details = ULCUS19(0) 'always one Record
            lobjULCUS19Details.Delete()
        End If
    End Function

    Private Function deleteUS84()
        Dim lobjULCUS84Details As ULCUS84HeadCALRERA
        If ULCUS84.Count <> 0 Then
            lobjULCUS84Details = ULCUS84(0) 'always one Record
            lobjULCUS84Details.Delete()
        End If
    End Function

    ''' <summary>
    ''' Passing -1 returns every order row, and any other value limits the result to that ULCID; for
    ''' example, 12 appends AND ULCID = 12 after the WHERE 1 = 1 base.
    ''' </summary>
    Public Function getULCORDERList(ByVal plULCID As Int64) As DataSet
        Dim lsSQL As New StringBuilder
        Try
            lsSQL.Append(" Select ULCID, ULCOrderID, UnderSection, OrderNo,Remarks, BICheck ")
            lsSQL.Append(" From NT_ULCOrder where 1 = 1 ")
            If plULCID <> -1 Then lsSQL.Append(" AND ULCID = ").Append(plULCID)
            Return clsDataAccessFunctions.GetData(lsSQL.ToString, , Nothing, "TCDataSource")
        Catch ex As Exception
            clsFunctions.ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates", "NTULCNOC", "getULCNOCList", ex.Message)
            Throw (ex)
        Finally
            lsSQL = Nothing
        End Try
    End Function
End Class
