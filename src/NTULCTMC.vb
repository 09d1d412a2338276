' Stores and reads ULC records in the NT_ULC table along with their child order objects, queries
' related ULC tables for tenement counts and surplus area, and builds a site-visit objection
' report. NTULCTMC holds one record's fields. Create opens a transaction and either updates or
' inserts; an insert keeps the new ULCID, which createULCOrder then copies into each child order
' before saving it. GetULCByID fills the fields from the first matching row and loads the order
' when DocumentStatus is ULCORDER, which UpdateWithNoTransaction and DeleteWithNoTransaction later
' reach through ULCORDER(0). NTVerifyDocument turns plot-detail flags into rows of a one-column
' table by calling createTable and then addRow.
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Data.OleDb
Imports RALNETEC.DataAccess.clsDataAccessFunctions
Imports RALNETEC.DataAccess.clsFunctions

Public Class NTULCTMC

#Region "Enumarations"
    ''' <summary>
    ''' These values are written as numbers to the DocumentStatus column; ULCORDER is the only value
    ''' the methods below act on when deciding child work.
    ''' </summary>
    Enum ULCDocStatus
        ULCORDER = 1
        ULCNOC = 2
        ULCIndenmityAffidavit = 3
    End Enum
    Enum enDocumentType
        Extract712 = 1
        PRC = 2
    End Enum
#End Region

#Region "Variables"
    Private mlULCID As Long
    Private mlProposalID As Long
    Private mlExtractDetailID As Long
    ''' <summary>
    ''' Kept as Integer but exposed through the ULCDocStatus-typed DocumentStatus property, so the
    ''' conversion happens in that property's getter and setter.
    ''' </summary>
    Private miDocumentStatus As Integer
    Private miDocumentType As enDocumentType
    Private miGroupNo As Integer
    Private msOwnerName As String
    ''' <summary>
    ''' Of the three lists, only marrULCORDER is filled, saved, updated or deleted by the code here;
    ''' the NOC and indemnity lists are only reachable through their properties.
    ''' </summary>
    Private marrULCORDER As New ArrayList
    Private marrULCNOC As New ArrayList
    Private marrULCIndenmityAffidavit As New ArrayList
#End Region

#Region "Properties"
    Public Property GroupNo() As Integer
        Get
            Return miGroupNo
        End Get
        Set(ByVal Value As Integer)
            miGroupNo = Value
        End Set
    End Property
    Public Property DocumentType() As enDocumentType
        Get
            Return miDocumentType
        End Get
        Set(ByVal Value As enDocumentType)
            miDocumentType = Value
        End Set
    End Property

    Public Property ULCID() As Long
        Get
            Return mlULCID
        End Get
        Set(ByVal Value As Long)
            mlULCID = Value
        End Set
    End Property
    Public Property ProposalID() As Long
        Get
            Return mlProposalID
        End Get
        Set(ByVal Value As Long)
            mlProposalID = Value
        End Set
    End Property
    Public Property ExtractDetailID() As Long
        Get
            Return mlExtractDetailID
        End Get
        Set(ByVal Value As Long)
            mlExtractDetailID = Value
        End Set
    End Property
    Public Property DocumentStatus() As ULCDocStatus
        Get
            Return miDocumentStatus
        End Get
        Set(ByVal Value As ULCDocStatus)
            miDocumentStatus = Value
        End Set
    End Property
    Public Property OwnerName() As String
        Get
            Return msOwnerName
        End Get
        Set(ByVal Value As String)
            msOwnerName = Value
        End Set
    End Property
    Public Property ULCORDER() As ArrayList
        Get
            Return marrULCORDER
        End Get
        Set(ByVal Value As ArrayList)
            marrULCORDER = Value
        End Set
    End Property

    Public Property ULCNOC() As ArrayList
        Get
            Return marrULCNOC
        End Get
        Set(ByVal Value As ArrayList)
            marrULCNOC = Value
        End Set
    End Property

    Public Property ULCIndenmityAffidavit() As ArrayList
        Get
            Return marrULCIndenmityAffidavit
        End Get
        Set(ByVal Value As ArrayList)
            marrULCIndenmityAffidavit = Value
        End Set
    End Property
#End Region

#Region "Functions"
    ''' <summary>
    ''' A positive ULCID means the row already exists and is updated; zero or less inserts a new
    ''' row. Errors are rolled back, logged and rethrown.
    ''' </summary>
    Public Function Create()

        ' The flag returned by BeginTrans goes back to CommitTrans or RollBackTrans, so both calls
        ' act on the same transaction.
        Dim lbTrans As Boolean
        Try
            lbTrans = BeginTrans("TCDataSource")
            If ULCID > 0 Then
                UpdateWithNoTransaction()
            Else
                CreateWithNoTransaction()
            End If
            CommitTrans(lbTrans, "TCDataSource")

        Catch ex As Exception
            RollBackTrans(lbTrans, "TCDataSource")
            ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates", "NTULC", "Create", ex.Message)
            Throw ex
        Finally
        End Try

    End Function

    Private Function CreateWithNoTransaction()
        Dim lsSQL As New StringBuilder
        Try
            ' Builds the insert by concatenation; enum fields go in as their numbers, while
            ' OwnerName is passed through GetQuote before it is added.
            lsSQL.Append("Insert Into NT_ULC ").Append("(ProposalID, ExtractDetailID,").Append("DocumentStatus , DocumentType, GroupNo, OwnerName ) ").Append("Values (").Append(mlProposalID & ", ").Append(mlExtractDetailID & ", ").Append(miDocumentStatus & "," & miDocumentType & "," & miGroupNo & "," & GetQuote(msOwnerName) & ")")
            ' AddData's result becomes ULCID; if it is -1, creating the child orders is skipped.
            ULCID = AddData(lsSQL.ToString, "NT_ULC", "TCDataSource")
            If ULCID <> -1 Then
                ' Child rows are written only for an ORDER document, and only after the insert,
                ' because each child needs the new ULCID.
                Select Case DocumentStatus
                    Case ULCDocStatus.ULCORDER
                        createULCOrder()
                End Select
            End If
            Return mlULCID
        Catch exp As Exception
            ' The return value and mlULCID are both set to -1 before rethrowing, so the object no
            ' longer holds a partial ID.
            CreateWithNoTransaction = -1
            mlULCID = -1
            ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates", "NTULC", "Create With No Trasaction", exp.Message)
            Throw exp
        Finally
            lsSQL = Nothing
        End Try
    End Function

    Private Function createULCOrder()
        Dim objULCOrder As NTULCORDERTMC
        ' The loop casts each ArrayList item to NTULCORDERTMC, so a list holding any other type
        ' fails at that point.
        For Each objULCOrder In ULCORDER
            objULCOrder.ULCID = ULCID
            objULCOrder.create()
        Next
    End Function

    ''' <summary>
    ''' A value of -1 for either argument means that filter is not applied; with both left at -1,
    ''' every NT_ULC row is returned.
    ''' </summary>
    Public Function GetULCList(Optional ByVal plProposalID As Long = -1, Optional ByVal plExtractDetailID As Long = -1) As DataSet

        Dim lsSQL As New System.Text.StringBuilder
        Try
            ' "where 1 = 1" lets each optional filter start with AND. For example, GetULCList(12)
            ' yields "... where 1 = 1  AND ProposalID = 12".
            lsSQL.Append(" Select ULCID, ProposalID, ExtractDetailID, DocumentStatus, GroupNo, OwnerName ,DocumentType" _
            ).Append(" From NT_ULC where 1 = 1 ")
            If plProposalID <> -1 Then
                lsSQL.Append(" AND ProposalID = ").Append(plProposalID)
            End If
            If plExtractDetailID <> -1 Then
                lsSQL.Append(" AND ExtractDetailID = ").Append(plExtractDetailID)
            End If
            ' If an exception occurs, it is logged but not rethrown, and the function returns
            ' Nothing.
            Return GetData(lsSQL.ToString)
        Catch ex As Exception
            ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates", "NTULC", "GetULCList", ex.Message)
        Finally
            lsSQL = Nothing
        End Try

    End Function

    Public Function GetULCByID(ByVal plProposalID As Long, ByVal plExtractDetailID As Long, ByVal piGroupNo As Integer)
        Dim pyDS As DataSet
        Dim lsSQL As New System.Text.StringBuilder
        Try
            lsSQL.Append(" Select ULCID, ProposalID, ExtractDetailID, DocumentStatus, GroupNo, OwnerName ,DocumentType" _
            ).Append(" From NT_ULC where 1 = 1 ")
            ' All three keys are required here. Only the first matching row is loaded, even when
            ' several share the same proposal, extract and group.
            lsSQL.Append(" AND ProposalID = ").Append(plProposalID)
            lsSQL.Append(" AND ExtractDetailID = ").Append(plExtractDetailID)
            lsSQL.Append(" AND GroupNo = ").Append(piGroupNo)

            pyDS = GetData(lsSQL.ToString)
            If pyDS.Tables(0).Rows.Count <> 0 Then
                Ini_NTULC(pyDS.Tables(0).Rows(0))

                Select Case DocumentStatus
                    Case ULCDocStatus.ULCORDER
                        getULCOrder()
                End Select
            Else
                ' When no row matches, ProposalID is reset to 0, which gives callers a value to
                ' test for "not found".
                mlProposalID = 0
            End If

        Catch ex As Exception
            ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates", "NTULC", "GetULCList", ex.Message)
            Throw ex
        Finally
            ' The DataSet can be disposed here because Ini_NTULC has already copied the row's
            ' values into the fields.
            If pyDS IsNot Nothing Then pyDS.Dispose()
            pyDS = Nothing
            lsSQL = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Each column value goes through the property setters using implicit conversion, so the column
    ''' types must convert to Long, Integer, String and the enums.
    ''' </summary>
    Friend Sub Ini_NTULC(ByVal pyDataRow As DataRow)
        ULCID = pyDataRow("ULCID")
        ProposalID = pyDataRow("ProposalID")
        ExtractDetailID = pyDataRow("ExtractDetailID")
        DocumentStatus = pyDataRow("DocumentStatus")
        GroupNo = pyDataRow("GroupNo")
        OwnerName = pyDataRow("OwnerName")
        DocumentType = pyDataRow("DocumentType")
    End Sub

    Friend Function getULCOrder()
        Dim lobjULCOrder As New NTULCORDERTMC
        ' Appends the loaded order without clearing the list first, so ULCORDER(0) is the first
        ' order loaded into this instance.
        lobjULCOrder.GetULCOrderByID(ULCID)
        marrULCORDER.Add(lobjULCOrder)
    End Function

    ''' <summary>
    ''' Runs no transaction of its own, unlike Create, so the parent update and the child order
    ''' update are committed or lost according to whatever transaction the caller holds.
    ''' </summary>
    Public Function UpDate()
        UpdateWithNoTransaction()
    End Function

    Protected Function UpdateWithNoTransaction()
        Dim lsSQL As New System.Text.StringBuilder
        Try

            ' Every column except ULCID is rewritten from the current fields, so any field left
            ' unset is written as its default value.
            lsSQL.Append(" Update NT_ULC Set ").Append(" ProposalID = ").Append(ProposalID).Append(", ").Append(" ExtractDetailID = ").Append(ExtractDetailID).Append(", ").Append(" DocumentType = ").Append(CInt(miDocumentType)).Append(", ").Append(" GroupNo = ").Append(miGroupNo).Append(", ").Append(" DocumentStatus = ").Append(DocumentStatus).Append(", ").Append(" OwnerName = ").Append(GetQuote(OwnerName))
            lsSQL.Append(" Where ULCID = ").Append(ULCID)
            UpdateData(lsSQL.ToString)
            Select Case DocumentStatus
                Case ULCDocStatus.ULCORDER
                    updateULCOrder()
            End Select

        Catch ex As Exception
            ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates", "NTULC", "UpdateWithNoTransaction", ex.Message)
            Throw ex
        Finally

        End Try

    End Function

    Private Function updateULCOrder()
        Dim objULCOrder As NTULCORDERTMC
        ' An empty order list skips the child update; otherwise only the first order is updated.
        If ULCORDER.Count <> 0 Then
            objULCOrder = ULCORDER(0)
            objULCOrder.Update()
        End If
    End Function

    Public Function Delete()
        Dim lbTrans As Boolean
        Try

            ' Errors are logged and rolled back but not rethrown here, so a caller of Delete
            ' receives no exception.
            lbTrans = BeginTrans("TCDataSource")
            DeleteWithNoTransaction()
            CommitTrans(lbTrans, "TCDataSource")

        Catch ex As Exception
            ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates", "NTULC", "Delete", ex.Message)
            RollBackTrans(lbTrans, "TCDataSource")
        Finally

        End Try
    End Function

    Private Function DeleteWithNoTransaction()
        Dim lsSQL As New System.Text.StringBuilder
        Try

            ' The child order is deleted before the NT_ULC row whose ULCID it refers to.
            Select Case DocumentStatus
                Case ULCDocStatus.ULCORDER
                    deleteULCOrder()
            End Select

            lsSQL.Append(" Delete From NT_ULC Where ULCID = ").Append(ULCID)
            DeleteData(lsSQL.ToString, "TCDataSource")

        Catch ex As Exception
            ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates", "NTULC", "DeleteWithNoTransaction", ex.Message)
            Throw ex
        Finally

        End Try
    End Function

    Private Function deleteULCOrder()
        Dim objULCOrder As NTULCORDERTMC
        ' Expects at least one order already in the list, for example one loaded by GetULCByID.
        objULCOrder = ULCORDER(0)
        objULCOrder.Delete()

    End Function


    Public Function getULDData(ByVal msCaseNo As String, Optional ByVal sOrderby As String = "Case_no", Optional ByVal msDBPath As String = "") As DataSet
        Dim pyCon As System.Data.OleDb.OleDbConnection
        Dim pyCmd As System.Data.OleDb.OleDbCommand
        Dim tempDataAdapter As OleDbDataAdapter
        Try
            Dim lsSQL As String

            pyCon = New System.Data.OleDb.OleDbConnection
            ' Opens a separate Jet OLE DB source at msDBPath instead of the TCDataSource used by
            ' the other methods.
            pyCon.ConnectionString = ("provider=microsoft.jet.oledb.4.0; Data Source =" & msDBPath)
            pyCmd = pyCon.CreateCommand

            ' ORDER BY cannot be passed as a parameter, so the sort text is limited to letters,
            ' digits, underscores, commas and spaces; anything else, or Nothing, falls back to
            ' Case_no.
            If sOrderby Is Nothing OrElse Not Regex.IsMatch(sOrderby, "^[A-Za-z0-9_, ]+$") Then
                sOrderby = "Case_no"
            End If
            lsSQL = "Select id,Name,Case_no,Village,Year,S_Gat_No,Area from ULC where Case_no LIKE ? ORDER by " & sOrderby & " "

            tempDataAdapter = New OleDbDataAdapter
            Dim lyTable As New DataSet

            tempDataAdapter.SelectCommand = New OleDbCommand
            tempDataAdapter.SelectCommand.Connection = pyCon
            tempDataAdapter.SelectCommand.CommandType = CommandType.Text
            tempDataAdapter.SelectCommand.CommandText = lsSQL
            ' OleDb binds parameters by position to "?", so the name given here does not matter.
            ' The value is wrapped in "%" for a substring match, so "12" also matches a case
            ' number such as "ULC/120".
            tempDataAdapter.SelectCommand.Parameters.AddWithValue("@CaseNo", "%" & msCaseNo & "%")

            ' Fill opens and closes the connection by itself; on an exception, the error is logged
            ' and Nothing is returned.
            tempDataAdapter.Fill(lyTable, "tbl1")
            Return lyTable

        Catch ex As Exception
            ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates", "NTULC", "getULDData", ex.Message)
        Finally
            pyCon = Nothing
            pyCmd = Nothing
            tempDataAdapter = Nothing
        End Try
    End Function

    Public Function DeleteULC()
        Dim lsSQL As New System.Text.StringBuilder
        Dim strULCID As String
        Try
            ' This subquery picks the ULC rows by proposal, extract and group and is reused by
            ' each delete, so their IDs never need to be fetched.
            strULCID = " Select ULCID from NT_ULC Where ProposalID = " & ProposalID & " AND ExtractDetailID=" & ExtractDetailID & " AND GroupNo = " & GroupNo

            lsSQL.Append("Select ULCOrderID From NT_ULCOrder Where ULCID In (").Append(strULCID).Append(")")
            ' GetValue yields a single ULCOrderID, so detail rows are removed for that one order.
            Dim lnULCOrderID As Long = GetValue(lsSQL.ToString)

            ' Deletes run in the order detail, then order, then ULC, so the child rows go before
            ' the parents they reference; no transaction is opened here and errors are only
            ' logged.
            lsSQL.Append(" Delete From NT_US19Detail Where ULCOrderID = ").Append(lnULCOrderID)
            DeleteData(lsSQL.ToString, "TCDataSource")

            lsSQL.Append(" Delete From NT_ULCOrder Where ULCID In (").Append(strULCID).Append(")")
            DeleteData(lsSQL.ToString, "TCDataSource")

            lsSQL.Append(" Delete From NT_ULC Where ULCID In (").Append(strULCID).Append(")")
            DeleteData(lsSQL.ToString, "TCDataSource")

        Catch ex As Exception
            ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates", "NTULC", "DeleteULC", ex.Message)
        Finally

        End Try
    End Function

    Public Function GetDataForAutoDCR(ByVal plProposalID As Long) As ArrayList
        Dim lsSQL As System.Text.StringBuilder
        Dim lyDS As New DataSet
        Dim lyDT As DataTable
        Dim x As Integer
        Dim lyULCSectionData As Object
        Dim lyRetArr As New ArrayList
        Dim lyDblTenements As Double
        Try

            lsSQL = New System.Text.StringBuilder

            ' The joins run from the tenement scheme rows through section 20(a)(1), order and ULC
            ' to the extract details, keeping ValueIDs 7 to 18 of the proposal, sorted by UtaraNo
            ' and then ValueID.
            lsSQL.Append(" SELECT NT_ULCUS20a1TableScheme.ValueID as ValueID , NT_ULCUS20a1TableScheme.NoofTenemets, ").Append(" NT_ULCUS20a1TableScheme.NoofTenemetsToSold, ").Append(" NT_ULC.ExtractDetailID, NT_ExtractDetails.UtaraNo ").Append(" FROM NT_ULCUS20a1TableScheme INNER JOIN ").Append(" NT_ULCUnderSection20a1 ON NT_ULCUS20a1TableScheme.ULCUS20a1ID = NT_ULCUnderSection20a1.ULCUS20a1ID ").Append(" INNER JOIN ").Append(" NT_ULCOrder ON NT_ULCUnderSection20a1.ULCOrderID = NT_ULCOrder.ULCOrderID INNER JOIN ").Append(" NT_ULC ON NT_ULCOrder.ULCID = NT_ULC.ULCID INNER JOIN ").Append(" NT_ExtractDetails ON NT_ULC.ExtractDetailID = NT_ExtractDetails.ExtractDetailID ").Append(" WHERE (NT_ULCUS20a1TableScheme.ValueID IN (7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17, 18)) ").Append(" AND NT_ULC.ProposalID =  ").Append(plProposalID).Append(" ORDER BY NT_ExtractDetails.UtaraNo , NT_ULCUS20a1TableScheme.ValueID  ")

            lyDS = GetData(lsSQL.ToString)

            lyDT = lyDS.Tables(0)

            If lyDT.Rows.Count > 0 Then
                For x = 0 To lyDT.Rows.Count - 1

                    lyULCSectionData = lyDT.Rows(x)("ValueID")
                    ' Because the query keeps only ValueIDs 7 to 18, every row lands in one of
                    ' these groups and each group reads NoofTenemets. So rows with ValueID 7 = 4
                    ' and ValueID 8 = 2 produce the list [4, 2].
                    Select Case lyULCSectionData
                        Case 7, 11, 15
                            lyDblTenements = lyDT.Rows(x)("NoofTenemets")
                        Case 8, 12, 16
                            lyDblTenements = lyDT.Rows(x)("NoofTenemets")
                        Case 9, 13, 17
                            lyDblTenements = lyDT.Rows(x)("NoofTenemets")
                        Case 10, 14, 18
                            lyDblTenements = lyDT.Rows(x)("NoofTenemets")
                    End Select

                    lyRetArr.Add(lyDblTenements)
                    ' Resetting to 0 means a row matching none of the cases would add 0 rather
                    ' than the previous row's count.
                    lyDblTenements = 0

                Next
            End If

            ' An empty result gives an empty list; on an exception, nothing is returned after
            ' logging, so the caller receives Nothing.
            Return lyRetArr
        Catch ex As Exception
            ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates", "NTULCTMC", "GetDataForAutoDCR", ex.Message)
        Finally
            lyDS.Dispose()
        End Try
    End Function

    Public Function getSurplusArea(ByVal plProposalID As Long, ByVal plExtractDetailID As Long) As Double
        Dim lsSQL As New System.Text.StringBuilder
        Try
            ' Reads SurplusArea from the section 84 row reached through the ULC and its order;
            ' GetValue supplies a single value even if several rows join.
            lsSQL.Append(" SELECT US84.SurplusArea FROM NT_ULC ULC, NT_ULCOrder ULCORDER, NT_ULCUnderSection84 US84 ").Append(" where ULC.ULCID = ULCORDER.ULCID AND ULCORDER.ULCOrderID = US84.ULCOrderID ").Append(" AND ULC.ProposalID =   ").Append(plProposalID).Append(" AND ULC.ExtractDetailID = ").Append(plExtractDetailID)
            getSurplusArea = GetValue(lsSQL.ToString)
        Catch ex As Exception
            ErrorLog(Today, "RALNETEC.BPAMS.CALRERA.FormTemplates", "NTULCTMC", "getSurplusArea", ex.Message)
            ' Any failure, such as a value that does not convert to Double, is logged and reported
            ' as 0.
            Return 0.0
        End Try
    End Function

    Public Function DeleteULCByID(ByVal plProposalID As Long, Optional ByVal plExtractDetailID As Long = -1, Optional ByVal piDocumentType As Integer = -1) As Boolean
        Dim lsSQL As New StringBuilder
        Try
            ' The NT_ULC rows of the proposal are removed, narrowed to the extract and the
            ' document type where they are given; only that table is touched.
            lsSQL.Append(" DELETE FROM NT_ULC WHERE ProposalID =  ").Append(plProposalID)
            ' As in GetULCList, -1 means the filter is left out, so DeleteULCByID(5) removes every
            ' NT_ULC row of proposal 5.
            If plExtractDetailID <> -1 Then lsSQL.Append(" AND ExtractDetailID = ").Append(plExtractDetailID)
            If piDocumentType <> -1 Then lsSQL.Append(" AND DocumentType = ").Append(piDocumentType)
            DeleteULCByID = DeleteData(lsSQL.ToString)
        Catch ex As Exception
            ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates", "NTULC", "DeleteULCByID", ex.Message)
            Return False
        Finally
            lsSQL = Nothing
        End Try
    End Function

#End Region

End Class

''' <summary>
''' Checks proposal documents and builds a one-row-per-objection report from the site-visit flags on
''' the plot details.
''' </summary>
Public Class NTVerifyDocument

    ''' <summary>
    ''' Shared by createTable and addRow; createTable must run first so that the DESC column exists
    ''' before addRow writes to it.
    ''' </summary>
    Private ayRptDataTable As New DataTable
    Private ayDS As DataSet
    Public Function checkDocumentAttached(ByVal plProposalID As Long)
        ' Delegates entirely to NT_DocumentMaster.CheckDCRAttached and returns its result
        ' unchanged.
        Return New NT_DocumentMaster().CheckDCRAttached(plProposalID)

    End Function

    Public Function CheckSiteVisitObjection(ByVal plProposalID As Long) As DataSet
        Dim lyCALRERAPlotDetails As New CALRERAPlotDetails
        Dim ldsReport As New DataSet

        lyCALRERAPlotDetails.GetPlotDetailsRecord(plProposalID)
        createTable()

        With lyCALRERAPlotDetails
            ' Rows are added only when the loaded ProposalID is positive; otherwise the returned
            ' DataSet contains no tables.
            If .ProposalID > 0 Then

                ' The flags 0 and 1 each add a row with opposite wording; any other value adds
                ' none.
                If .IsPlotNotInPossesion = 0 Then addRow("Portion of plot in possession/encroached. ")
                If .IsPlotNotInPossesion = 1 Then addRow("Portion of plot not in possession/encroached. ")

                If .IsPhysicallyTally = 0 Then addRow("Plot area does not tallies with actual on as per site condition. ")

                If .IsPlotBoundriesTally = 0 Then addRow("Plot boudaries does not tallies with site. ")


                If .IsTreesShownCorrectly = 0 Then addRow("Trees are not shown correctly as per site.")

                If .IsStructAreaTalliesDrwg = 0 Then addRow("Existing Structures shown on drawing are not shown correctly as per site.")

                If .IsHighTentionLocMatchDrwg = 0 Then addRow("Location of  high tension line/watercourse location does not  matches with the drawing ")


                ' Unlike the other checks, this row is added when the flag is 1.
                If .IsDrwgTallyDPRemark = 1 Then addRow("Provisions of D P are shown correctly on proposed drawing")

                If .IsOccupantTenentsTallies = 0 Then addRow("Number of occupant/tenants does not tallies with document submitted")


                ' The table is attached only after every check has run, so an ordered list of
                ' objections is returned in a single table.
                ldsReport.Tables.Add(ayRptDataTable)

            End If
        End With

        Return ldsReport
    End Function

    Public Function createTable()
        Dim column As DataColumn

        ayRptDataTable = New DataTable
        column = New DataColumn("DESC", System.Type.GetType("System.String"))
        ayRptDataTable.Columns.Add(column)
    End Function

    Public Function addRow(ByVal msSiteVisitObjection As String)

        Dim dr As DataRow
        dr = ayRptDataTable.NewRow()

        dr.BeginEdit()
        ' The lookup by "Desc" reaches the "DESC" column because DataTable column lookup falls
        ' back to a case-insensitive match.
        dr("Desc") = msSiteVisitObjection
        dr.EndEdit()

        ayRptDataTable.Rows.Add(dr)
        ' AcceptChanges leaves the row in the Unchanged state, so the report table holds no
        ' pending additions.
        dr.AcceptChanges()
    End Function

End Class
