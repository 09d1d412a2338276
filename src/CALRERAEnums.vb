' Document checklists and plot extracts are kept for a proposal by building SQL text and passing
' it to clsDataAccessFunctions on the connection names given. NT_DocumentMaster joins the process,
' master and checklist tables to list a proposal's documents, and saves each checklist row by
' counting first and then updating or inserting. NT_PlotExtractHead owns a list of
' NT_PlotExtractDetails objects: GetPlotExtract fills the head and the list from one joined query,
' and Save writes the head before rewriting every detail and committing. Errors are written with
' clsFunctions.ErrorLog; the plot Save methods also rethrow, while the other methods log and
' return the type's default.
Imports System.Windows.Forms
Imports RALNETEC.DataAccess

Public Class NT_DocumentMaster

    Private ayDataRow As DataRow
    ''' <summary>
    ''' The numbers match NTDP.DocumentType; All (4) tells GetDocumentCheckList to add no type
    ''' condition.
    ''' </summary>
    Public Enum DocumentType
        MandatoryDocuments = 1
        ConditionalMandatoryDocuments = 2
        OptionalDocuements = 3
        All = 4
    End Enum
    ''' <summary>
    ''' The member's number becomes NTDP.DocumentProcessID in the query, so ALL filters on process 1
    ''' rather than dropping the condition.
    ''' </summary>
    Public Enum CaseType
        ALL = 1
    End Enum
#Region "Document Master Related Documents"
    ''' <summary>
    ''' All (0) adds no group condition; any other member is compared with NTDM.DocumentGroupID and
    ''' forces ordering by SortID.
    ''' </summary>
    Public Enum DocumentGroup
        All = 0
        OwnershipDocuments = 1
    End Enum

    ''' <summary>
    ''' The -1 defaults for plProposalID and plDocumentID mean "no filter". On an exception the
    ''' error is logged and the function returns Nothing.
    ''' </summary>
    Public Function GetDocumentCheckList(ByVal pyCaseType As CaseType, Optional ByVal pyDocumentType As DocumentType = DocumentType.All, _
                                         Optional ByVal plProposalID As Int64 = -1, Optional ByVal pbChild As Boolean = False, _
                                         Optional ByVal pyParentID As Int64 = 0, _
                                         Optional ByVal pyDocumentGroup As DocumentGroup = DocumentGroup.All, _
                                         Optional ByVal plDocumentID As Int64 = -1, _
                                         Optional ByVal SortOrder As String = " DocumentGroupID, SortID ", _
                                         Optional ByVal Orderby As System.Windows.Forms.SortOrder = System.Windows.Forms.SortOrder.Ascending, _
                                         Optional ByVal pbCheckForAttached As Boolean = False, Optional ByVal pbAttached As Boolean = True) As DataSet
        Dim lsSQL As Text.StringBuilder = New Text.StringBuilder
        Try
            lsSQL.Append(" Select ")
            lsSQL.Append(" NTDM.DocumentID, isnull(NTDC.ProposalID,0) as ProposalID, NTDM.DocumentName, ")
            lsSQL.Append(" NTDP.DocumentType,")
            ' The isnull defaults make a document with no checklist row for the proposal come back
            ' with zero flags and page instead of nulls.
            lsSQL.Append(" isnull(NTDC.AttachedFlag,0) as AttachedFlag, isnull(NTDC.VerifiedFlag,0) as VerifiedFlag, isnull(NTDC.PageNo,0) as PageNo, ")
            ' ChildCount is the number of master rows whose ParentID is this document, which tells
            ' the caller whether a second call with pbChild is worth making.
            lsSQL.Append(" (SELECT COUNT(DocumentID) FROM NT_Document_Master WHERE ParentID = NTDM.DocumentID) AS ChildCount ")
            lsSQL.Append(" , NTDM.DocDescription FROM ")
            lsSQL.Append(" NT_Document_Process NTDP INNER JOIN ")
            lsSQL.Append(" NT_Document_Master NTDM ON NTDP.DocumentID = NTDM.DocumentID LEFT OUTER JOIN ")
            lsSQL.Append(" NT_Document_CheckList NTDC ON NTDP.DocumentID = NTDC.DocumentID AND NTDP.DocumentProcessID = NTDC.DocumentProcessID ")
            ' The proposal test goes into the ON clause of the outer join and not into WHERE, so
            ' every document of the process is still listed. For example, proposal 25 appends "AND
            ' NTDC.ProposalID =25", and documents without a row for 25 show zero flags.
            If Not plProposalID = -1 Then
                lsSQL.Append("").Append(" AND NTDC.ProposalID =").Append(plProposalID)
            End If
            ' Every later condition starts with AND, so WHERE must be appended before any of them.
            lsSQL.Append("").Append(" WHERE ")
            lsSQL.Append(" NTDP.DocumentProcessID = ").Append(CInt(pyCaseType))

            ' With pbChild only the children of pyParentID are returned. Without it only top-level
            ' documents are returned, meaning those whose ParentID is null or -1.
            If pbChild Then
                lsSQL.Append(" AND isnull(NTDM.ParentID,-1) <> -1 ")
                lsSQL.Append(" AND NTDM.ParentID = ").Append(pyParentID)

            Else
                lsSQL.Append(" AND isnull(NTDM.ParentID,-1) = -1 ")
            End If

            If pyDocumentType <> DocumentType.All Then
                lsSQL.Append("").Append(" AND NTDP.DocumentType = ").Append(CInt(pyDocumentType))
            End If
            If plDocumentID <> -1 Then
                lsSQL.Append("").Append(" AND NTDP.DocumentID = ").Append(plDocumentID)
            End If
            ' This test is in WHERE, after the join. Asking for AttachedFlag = 0 therefore leaves
            ' out documents that have no checklist row at all, because a null flag is not equal to
            ' 0.
            If pbCheckForAttached Then
                If pbAttached Then
                    lsSQL.Append("").Append(" AND NTDC.AttachedFlag = 1 ")
                Else
                    lsSQL.Append("").Append(" AND NTDC.AttachedFlag = 0 ")
                End If
            End If
            ' A specific group overrides SortOrder and Orderby. Otherwise SortOrder is inserted as
            ' given; the defaults produce " order by  DocumentGroupID, SortID   ASC ".
            If pyDocumentGroup <> DocumentGroup.All Then
                lsSQL.Append(" AND  NTDM.DocumentGroupID = ").Append(CInt(pyDocumentGroup))
                lsSQL.Append(" order by SortID")
            Else
                lsSQL.Append(" order by ").Append(SortOrder).Append(" ")
                Select Case Orderby
                    Case System.Windows.Forms.SortOrder.Ascending
                        lsSQL.Append(" ASC ")
                    Case System.Windows.Forms.SortOrder.Descending
                        lsSQL.Append(" DESC ")
                    ' None appends no direction, so the database's ascending default applies.
                    Case System.Windows.Forms.SortOrder.None
                End Select
            End If

            Return clsDataAccessFunctions.GetData(lsSQL.ToString(), , , "TCDataSource")     'Source of the connection
        Catch ex As Exception
            clsFunctions.ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates", "NT_DocumentMaster", "GetDocumentCheckList", ex.Message)
        Finally
            lsSQL = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Rows are matched on ProposalID and DocumentID only, so saving an existing pair overwrites
    ''' its DocumentProcessID. Failures are logged and not rethrown, so the caller gets no sign of
    ''' them.
    ''' </summary>
    Public Function SaveDocmentCheckList(ByVal plProposalID As Int64, ByVal plDocumentID As Int64, _
                                         ByVal piAttachedFlag As Byte, ByVal piVerifiedFlag As Byte, _
                                         ByVal piPageNo As Integer, ByVal plDocumentProcessID As Int64)
        Dim llTrans As Boolean
        Dim lsSQL As Text.StringBuilder = New Text.StringBuilder
        Try
            lsSQL.Append(" Select count(ProposalID) from NT_Document_CheckList where ")
            lsSQL.Append(" ProposalID = ").Append(plProposalID).Append(" AND ")
            lsSQL.Append(" DocumentID = ").Append(plDocumentID)

            ' The count of matching rows decides between the update and insert branches below.
            Dim liCount As Integer = clsDataAccessFunctions.GetValue(lsSQL.ToString(), "TCDataSource")
            ' A fresh builder keeps the count query out of the write statement.
            lsSQL = New Text.StringBuilder

            If liCount > 0 Then
                lsSQL.Append(" Update NT_Document_CheckList set ")
                lsSQL.Append(" AttachedFlag = ").Append(piAttachedFlag).Append(",")
                lsSQL.Append(" VerifiedFlag = ").Append(piVerifiedFlag).Append(",")
                lsSQL.Append(" PageNo = ").Append(piPageNo).Append(",")
                lsSQL.Append(" DocumentProcessID = ").Append(plDocumentProcessID)
                lsSQL.Append(" where ProposalID = ").Append(plProposalID).Append(" AND ")
                lsSQL.Append(" DocumentID = ").Append(plDocumentID)
                ' llTrans holds what BeginTrans returned and is passed to the commit, or to the
                ' rollback in the Catch. If the failure happens before this line, the rollback
                ' gets False.
                llTrans = clsDataAccessFunctions.BeginTrans("DataSource")
                clsDataAccessFunctions.UpdateData(lsSQL.ToString(), "TCDataSource")    'Source of the connection 
                clsDataAccessFunctions.CommitTrans(llTrans, "DataSource")
            Else
                ' The values must follow the column list, so DocumentProcessID is written before
                ' PageNo, even though the parameters come in the other order.
                lsSQL.Append(" Insert Into NT_Document_CheckList (ProposalID, DocumentID, AttachedFlag, VerifiedFlag, DocumentProcessID,PageNo) values(") _
                .Append(plProposalID).Append(",").Append(plDocumentID).Append(",").Append(piAttachedFlag).Append(",").Append(piVerifiedFlag).Append(",").Append(plDocumentProcessID & "," & piPageNo).Append(")")
                llTrans = clsDataAccessFunctions.BeginTrans("DataSource")
                clsDataAccessFunctions.AddData(lsSQL.ToString(), "NT_Document_CheckList", "TCDataSource")    'Source of the connection 
                clsDataAccessFunctions.CommitTrans(llTrans, "DataSource")
            End If

        Catch ex As Exception
            clsDataAccessFunctions.RollBackTrans(llTrans, "DataSource")
            clsFunctions.ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates", "NT_DocumentMaster", "SaveDocmentCheckList", ex.Message)

        Finally
            lsSQL = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Each row goes through SaveDocmentCheckList on its own, with its own count and write. An
    ''' exception while reading or converting a row's items ends the loop, so later rows are not
    ''' saved and the error is only logged.
    ''' </summary>
    Private Function Save(ByVal ayDataTable As DataTable)
        Dim lsSQL As Text.StringBuilder = New Text.StringBuilder
        Try
            Dim i As Integer
            Try
                For i = 0 To ayDataTable.Rows.Count - 1
                    SaveDocmentCheckList(ayDataTable.Rows(i).Item("ProposalID"), ayDataTable.Rows(i).Item("DocumentID"), ayDataTable.Rows(i).Item("AttachedFlag") _
                    , ayDataTable.Rows(i).Item("VerifiedFlag"), ayDataTable.Rows(i).Item("PageNo"), ayDataTable.Rows(i).Item("DocumentProcessID"))
                Next
            Catch ex As Exception
                clsFunctions.ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates", "NT_DocumentMaster", "Save", ex.Message)
            End Try
        Finally
            lsSQL = Nothing
        End Try
    End Function

    ''' <summary>
    ''' The returned rows are the proposal's documents marked attached but not verified, and
    ''' miDocumentCount gets their number; 0 means every attached document is verified. On an
    ''' exception the count is left unchanged and Nothing is returned.
    ''' </summary>
    Public Function CheckAllAttachedDocIsVerified(ByVal plProposalID As Long, ByRef miDocumentCount As Integer) As DataTable
        Dim lsSQL As Text.StringBuilder = New Text.StringBuilder
        Dim dtDocument As DataTable
        Try
            lsSQL.Append(" select * from NT_Document_CheckList where AttachedFlag = 1 AND VerifiedFlag = 0 AND ProposalID = ").Append(plProposalID)
            dtDocument = clsDataAccessFunctions.GetData(lsSQL.ToString(), "NT_Document_CheckList", Nothing, "DataSource").Tables(0)

            If Not IsNothing(dtDocument) Then
                miDocumentCount = dtDocument.Rows.Count
            Else
                miDocumentCount = 0
            End If

            Return dtDocument
        Catch ex As Exception
            clsFunctions.ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates", "NT_DocumentMaster", "CheckAllAttachedDocIsVerified", ex.Message)
        Finally
            lsSQL = Nothing
            ' Setting the local to Nothing here does not affect the caller, because the Return
            ' value was already taken.
            dtDocument = Nothing
        End Try
    End Function
    ''' <summary>
    ''' This is True when the message has at least one row in Message_Flow_Attachments. On an
    ''' exception the function returns False, the Boolean default.
    ''' </summary>
    Public Function CheckDCRAttached(Optional ByVal plProposalID As Int64 = 0, Optional ByVal plDocumentID As Int64 = 0) As Boolean
        Dim lsSQL As Text.StringBuilder = New Text.StringBuilder
        Dim lsSQLProposal As Text.StringBuilder = New Text.StringBuilder

        Dim dtDCRAttachemntList As DataTable
        Try
            ' Given a proposal, its DocID from BPPMC_TemplateProposals replaces plDocumentID and
            ' is used as the MsgID. With both arguments left at 0, the query looks for MsgID 0.
            If Not plProposalID = 0 Then
                lsSQLProposal.Append(" Select DocID from BPPMC_TemplateProposals where ProposalID = ").Append(plProposalID)
                plDocumentID = clsDataAccessFunctions.GetValue(lsSQLProposal.ToString(), "TCDataSource")
            End If
            lsSQL.Append(" SELECT  M.MsgID, MFA.MsgID ")
            lsSQL.Append(" FROM	Message M, Message_Flow_Attachments MFA ")
            lsSQL.Append(" WHERE M.MsgID = MFA.MsgID ")
            lsSQL.Append(" AND M.MsgID = ").Append(plDocumentID)
            dtDCRAttachemntList = clsDataAccessFunctions.GetData(lsSQL.ToString(), "", Nothing, "DataSource").Tables(0)
            If Not IsNothing(dtDCRAttachemntList) Then
                If dtDCRAttachemntList.Rows.Count > 0 Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Catch ex As Exception
            clsFunctions.ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates", "NT_DocumentMaster", "CheckDCRAttached", ex.Message)
        Finally
            lsSQL = Nothing
            lsSQLProposal = Nothing
        End Try
    End Function

    ''' <summary>
    ''' ParentID is passed as a SqlParameter and not concatenated. The result is every master row
    ''' under that parent, or Nothing on an exception.
    ''' </summary>
    Public Function getChildDocument(ByVal pyParentID As Int64) As DataTable
        Dim lsSQL As Text.StringBuilder = New Text.StringBuilder
        Try
            lsSQL.Append(" Select * from NT_Document_Master where ParentID = @ParentID ")
            Return clsDataAccessFunctions.GetData(lsSQL.ToString(), "", {New SqlClient.SqlParameter("@ParentID", pyParentID)}, "TCDataSource").Tables(0)
        Catch ex As Exception
            clsFunctions.ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates", "NT_DocumentMaster", "getChildDocument", ex.Message)

        Finally
            lsSQL = Nothing
        End Try
    End Function


#End Region

End Class
''' <summary>
''' Holds one plot row of an extract head. A PlotID of 0 or less marks a row that has not been
''' stored yet.
''' </summary>
Public Class NT_PlotExtractDetails
    Private mlPlotID As Int64
    Private mlPlotExtactID As Int64
    Private msPlotDesc As String
    Private miNoOfExtract As Int32
    Private miExtractType As Int32

    Public Property PlotID() As Int64
        Get
            Return mlPlotID
        End Get
        Set(ByVal Value As Int64)
            mlPlotID = Value
        End Set
    End Property
    Public Property PlotExtactID() As Int64
        Get
            Return mlPlotExtactID
        End Get
        Set(ByVal Value As Int64)
            mlPlotExtactID = Value
        End Set
    End Property
    Public Property PlotDesc() As String
        Get
            Return msPlotDesc
        End Get
        Set(ByVal Value As String)
            msPlotDesc = Value
        End Set
    End Property
    Public Property NoOfExtract() As Int32
        Get
            Return miNoOfExtract
        End Get
        Set(ByVal Value As Int32)
            miNoOfExtract = Value
        End Set
    End Property
    ''' <summary>
    ''' There is no setter, so the value only arrives through FillData, read from the head's
    ''' ExtractType column in the joined query.
    ''' </summary>
    Public ReadOnly Property ExtractType() As NT_PlotExtractHead.enExtractType

        Get
            Return miExtractType
        End Get
    End Property

    ''' <summary>
    ''' A new row's ID comes from AddData's return value and is stored in PlotID, so a second call
    ''' updates that row. Exceptions are rethrown so that NT_PlotExtractHead.Save can roll back as
    ''' well.
    ''' </summary>
    Public Sub Save()
        Dim llTrans As Boolean
        Dim lsQuery As String
        Try
            llTrans = clsDataAccessFunctions.BeginTrans("TCDataSource")
            If PlotID <= 0 Then
                ' Only PlotExtactID, PlotDesc and NoOfExtract are stored; ExtractType belongs to
                ' the head row.
                lsQuery = "INSERT INTO NT_PlotExtractDetails (PlotExtactID,PlotDesc,NoOfExtract) VALUES  (" & _
                            PlotExtactID & "," & _
                            clsFunctions.GetQuote(PlotDesc) & "," & _
                            NoOfExtract & ")"
                PlotID = clsDataAccessFunctions.AddData(lsQuery, "NT_PlotExtractDetails", "TCDataSource")
            Else
                lsQuery = "UPDATE NT_PlotExtractDetails SET PlotExtactID=" & PlotExtactID & ",PlotDesc=" & clsFunctions.GetQuote(PlotDesc) & _
                            ",NoOfExtract=" & NoOfExtract & " WHERE PlotID=" & PlotID
                clsDataAccessFunctions.UpdateData(lsQuery, "TCDataSource")
            End If
            clsDataAccessFunctions.CommitTrans(llTrans, "TCDataSource")
        Catch Ex As Exception
            clsDataAccessFunctions.RollBackTrans(llTrans, "TCDataSource")
            clsFunctions.ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates.CALRERA", "NT_PlotExtractDetails", "Save", Ex.Message)
            Throw
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' If no row has that PlotID, the properties keep their current values.
    ''' </summary>
    Public Sub GetPlotExtractDetails(ByVal piPlotID As Int64)
        Dim lsQuery As String
        Dim ayPlotExtractDetails As DataTable
        Try
            lsQuery = " SELECT PlotID,NT_PlotExtractDetails.PlotExtactID,PlotDesc,NT_PlotExtractDetails.NoOfExtract,PEHead.ExtractType " & _
                      " FROM NT_PlotExtractDetails " & _
                      " Left Outer join NT_PlotExtractHead PEHead on PEHead.PlotExtactID = NT_PlotExtractDetails.PlotExtactID " & _
                      " WHERE PlotID = " & piPlotID
            ayPlotExtractDetails = clsDataAccessFunctions.GetData(lsQuery, , , "TCDataSource").Tables(0)
            If ayPlotExtractDetails.Rows.Count <> 0 Then
                FillData(ayPlotExtractDetails.Rows(0))
            End If
        Catch Ex As Exception
            clsFunctions.ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates.CALRERA", "NT_PlotExtractDetails", "GetPlotExtractDetails", Ex.Message)
        Finally
            ayPlotExtractDetails = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' The row must have columns PlotID, PlotExtactID, PlotDesc, NoOfExtract and ExtractType. A
    ''' DBNull in any of them, such as ExtractType when no head row joined, makes the assignment
    ''' throw.
    ''' </summary>
    Friend Sub FillData(ByVal dtPlotExtractDetails As DataRow)
        Try
            PlotID = dtPlotExtractDetails.Item("PlotID")
            PlotExtactID = dtPlotExtractDetails.Item("PlotExtactID")
            PlotDesc = dtPlotExtractDetails.Item("PlotDesc")
            NoOfExtract = dtPlotExtractDetails.Item("NoOfExtract")
            miExtractType = dtPlotExtractDetails.Item("ExtractType")
        Catch ex As Exception
            Err.Raise(Err.Number, Err.Source, Err.Description)
            clsFunctions.ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates.CALRERA", "NT_PlotExtractDetails", "FillData", ex.Message)
        Finally

        End Try
    End Sub

End Class
''' <summary>
''' Holds one extract request for a proposal together with the plot rows under it. A PlotExtactID of
''' 0 or less marks a head that has not been stored yet.
''' </summary>
Public Class NT_PlotExtractHead
    Private mlPlotExtactID As Int64
    Private mlProposalID As Int64
    Private miExtractType As Int32
    Private miNoOfPlot As Int32
    Private miNoOfExtract As Int32
    Private mAlPlotExtractDetails As ArrayList = New ArrayList

    ''' <summary>
    ''' The members take the implicit values 0, 1 and 2. BothExtractType (0) makes GetPlotExtract
    ''' skip the type filter.
    ''' </summary>
    Public Enum enExtractType
        BothExtractType
        A712Extract     'A-712 & City Survey map extract
        PRC      'PRC ( property register card extract)
    End Enum

    ''' <summary>
    ''' SaveDetails reads each entry as NT_PlotExtractDetails, so only objects of that type belong
    ''' in this list.
    ''' </summary>
    Public Property objPlotExtractDetails() As ArrayList
        Get
            Return mAlPlotExtractDetails
        End Get
        Set(ByVal Value As ArrayList)
            mAlPlotExtractDetails = Value
        End Set
    End Property
    Public Property PlotExtactID() As Int64
        Get
            Return mlPlotExtactID
        End Get
        Set(ByVal Value As Int64)
            mlPlotExtactID = Value
        End Set
    End Property
    Public Property ProposalID() As Int64
        Get
            Return mlProposalID
        End Get
        Set(ByVal Value As Int64)
            mlProposalID = Value
        End Set
    End Property
    Public Property ExtractType() As enExtractType

        Get
            Return miExtractType
        End Get
        Set(ByVal pValue As enExtractType)
            miExtractType = pValue
        End Set
    End Property

    Public Property NoOfPlot() As Int32
        Get
            Return miNoOfPlot
        End Get
        Set(ByVal Value As Int32)
            miNoOfPlot = Value
        End Set
    End Property

    Public Property NoOfExtract() As Int32
        Get
            Return miNoOfExtract
        End Get
        Set(ByVal Value As Int32)
            miNoOfExtract = Value
        End Set
    End Property
    ''' <summary>
    ''' The head is written first so that, for a new head, AddData supplies the PlotExtactID that
    ''' SaveDetails gives each plot. If any detail's Save throws, this Catch rolls back, logs and
    ''' rethrows.
    ''' </summary>
    Public Sub Save()
        Dim llTrans As Boolean
        Dim lsQuery As String
        Try
            llTrans = clsDataAccessFunctions.BeginTrans("TCDataSource")
            If PlotExtactID <= 0 Then
                lsQuery = "INSERT INTO NT_PlotExtractHead (ProposalID,ExtractType,NoOfPlot,NoOfExtract) VALUES  (" & _
                            ProposalID & "," & _
                            ExtractType & "," & _
                            NoOfPlot & "," & _
                            NoOfExtract & ")"
                PlotExtactID = clsDataAccessFunctions.AddData(lsQuery, "NT_PlotExtractHead", "TCDataSource")
            Else
                lsQuery = "UPDATE NT_PlotExtractHead SET ProposalID =" & ProposalID & ",ExtractType =" & ExtractType & ",NoOfPlot =" & NoOfPlot & _
                            ",NoOfExtract =" & NoOfExtract & " WHERE PlotExtactID =" & PlotExtactID
                clsDataAccessFunctions.UpdateData(lsQuery, "TCDataSource")
            End If
            SaveDetails()
            clsDataAccessFunctions.CommitTrans(llTrans, "TCDataSource")
        Catch Ex As Exception
            clsDataAccessFunctions.RollBackTrans(llTrans, "TCDataSource")
            clsFunctions.ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates.CALRERA", "NT_PlotExtractHead", "Save", Ex.Message)
            Throw
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' The query starts from the details table, so a head with no plot rows is not found and the
    ''' head's properties stay unchanged. The list is not cleared first, so a second call appends
    ''' the rows again.
    ''' </summary>
    Public Sub GetPlotExtract(ByVal piProposalID As Int64, ByVal piExtractType As enExtractType)
        Dim lsQuery As String
        Dim ayPlotExtract As DataTable
        Dim ayRow As DataRow
        Dim objPlotExtractDetails As NT_PlotExtractDetails
        Try
            ' Both tables have a NoOfExtract column. The alias gives the head's count to the
            ' head's FillData, while each detail's FillData reads NoOfExtract.
            lsQuery = " SELECT NT_PlotExtractDetails.*, PEHead.*,PEHead.NoOfExtract as NoOfExtractPEHead " & _
                      " FROM NT_PlotExtractDetails " & _
                      " Left Outer join NT_PlotExtractHead PEHead on PEHead.PlotExtactID = NT_PlotExtractDetails.PlotExtactID " & _
                       " WHERE ProposalID = " & piProposalID

            If Not piExtractType = enExtractType.BothExtractType Then
                lsQuery = lsQuery & " AND ExtractType = " & piExtractType
            End If
            ayPlotExtract = clsDataAccessFunctions.GetData(lsQuery, , , "TCDataSource").Tables(0)
            If ayPlotExtract.Rows.Count <> 0 Then
                ' Every row repeats the head's columns, so the first row is enough to fill the
                ' head.
                FillData(ayPlotExtract.Rows(0))
            End If

            For Each ayRow In ayPlotExtract.Rows
                objPlotExtractDetails = New NT_PlotExtractDetails
                objPlotExtractDetails.FillData(ayRow)
                mAlPlotExtractDetails.Add(objPlotExtractDetails)
                objPlotExtractDetails = Nothing
            Next
        Catch Ex As Exception
            clsFunctions.ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates.CALRERA", "NT_PlotExtractHead", "GetPlotExtract", Ex.Message)
        Finally
            ayPlotExtract = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Expects the columns of the GetPlotExtract query, including the NoOfExtractPEHead alias, and
    ''' throws on a DBNull just as the detail's FillData does.
    ''' </summary>
    Friend Sub FillData(ByVal dtPlotExtract As DataRow)
        Try
            PlotExtactID = dtPlotExtract.Item("PlotExtactID")
            ProposalID = dtPlotExtract.Item("ProposalID")
            ExtractType = dtPlotExtract.Item("ExtractType")
            NoOfPlot = dtPlotExtract.Item("NoOfPlot")
            NoOfExtract = dtPlotExtract.Item("NoOfExtractPEHead")
        Catch ex As Exception
            Err.Raise(Err.Number, Err.Source, Err.Description)
            clsFunctions.ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates.CALRERA", "NT_PlotExtractHead", "FillData", ex.Message)
        Finally

        End Try
    End Sub
    Private Sub SaveDetails()
        Dim lsQuery As String
        Dim objPlotExtractDetails As NT_PlotExtractDetails
        ' The head's detail rows are deleted first. Every entry in the list, loaded or new, is
        ' then inserted again under this head's ID, so the list must hold the complete set of
        ' plots.
        lsQuery = "DELETE FROM NT_PlotExtractDetails WHERE PlotExtactID = " & PlotExtactID
        clsDataAccessFunctions.DeleteData(lsQuery, "TCDataSource")
        For Each objPlotExtractDetails In mAlPlotExtractDetails
            objPlotExtractDetails.PlotExtactID = PlotExtactID
            ' Resetting PlotID sends each detail's Save down its insert branch, so the re-inserted
            ' rows get new PlotIDs from AddData.
            objPlotExtractDetails.PlotID = 0
            objPlotExtractDetails.Save()
        Next
    End Sub
    ''' <summary>
    ''' Every head row whose ProposalID matches is deleted. The function returns DeleteData's
    ''' result, or False after a logged exception.
    ''' </summary>
    Public Function DeletePlotExtractByID(ByVal plProposalID As Int64, Optional ByVal plPlotExtractID As Int64 = -1) As Boolean
        Dim lsSQL As Text.StringBuilder = New Text.StringBuilder
        Try
            lsSQL.Append(" DELETE FROM NT_PlotExtractHead WHERE Proposalid = ").Append(plProposalID)
            Return clsDataAccessFunctions.DeleteData(lsSQL.ToString(), "TCDataSource")
        Catch ex As Exception
            clsFunctions.ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates", "NT_PlotExtractHead", "DeletePRCByID", ex.Message)
        Finally

        End Try
    End Function

End Class
