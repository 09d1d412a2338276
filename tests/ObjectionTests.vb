Imports Xunit

''' <summary>
''' Tests for raising, generating, storing and listing objections against a proposal's verified
''' documents. The extract, owner, property card, NA order and check-list rows are written straight
''' into the tables.
''' </summary>
Public Class ObjectionTests

    ''' <summary>
    ''' The master links objections 15 to 20 to document 4, objection 21 to document 20, and
    ''' objections 22 to 27 to document 3.
    ''' </summary>
    Private Shared Sub ObjectionMaster()
        ' The guard on objection 15 lets every test call this helper, while the rows are inserted
        ' only once.
        If CLng(Scalar("SELECT count(*) FROM NT_ObjectionMaster WHERE ObjectionID = 15")) > 0 Then Exit Sub
        DocumentMaster()
        Exec("INSERT INTO NT_ObjectionMaster (ObjectionID, ObjectionDesciption, DocumentID) VALUES " &
             "(15, 'Extract date', 4), (17, 'Owner not signed', 4), (18, 'Attorney not signed', 4), (19, 'No possession category', 4), " &
             "(20, 'Extract not checked', 4), (21, 'Plot area differs from NA order', 20), (22, 'Card date', 3), " &
             "(24, 'Card owner not signed', 3), (25, 'Card attorney not signed', 3), (26, 'No sheet number', 3), (27, 'Card not checked', 3)")
    End Sub

    ''' <summary>
    ''' A proposal inwarded on 1 June 2026 with one 7/12 extract of the given date, whose owner Ram
    ''' has the given signature status, and document 4 of the case verified or not.
    ''' </summary>
    Private Shared Function NewProposal(ByVal plExtractDetailID As Long, ByVal pdtUtaraDate As Date, ByVal piOwnerStatus As Integer,
                                        ByVal piVerified As Integer, Optional ByVal piCaseType As Integer = 0) As Long
        ' The master must exist before any check, because the objections raised are looked up in
        ' it.
        ObjectionMaster()
        Dim loProposal As New CALRERAProposalAppendixA
        loProposal.ProposalDate = #6/1/2026#
        loProposal.PlotArea = 500
        loProposal.CreateProposalAnnexureA()
        Dim lsID As String = CStr(loProposal.ProposalID)
        ' Dates go into the SQL as yyyy-MM-dd text. ExtractID 1 links the owner row to this
        ' extract row.
        Exec("INSERT INTO NT_ExtractDetails (ExtractDetailID, ExtractID, ProposalID, UtaraNo, UtaraDate, PossesionCategory, BIChecked) VALUES (" &
             plExtractDetailID & ", 1, " & lsID & ", '12', '" & pdtUtaraDate.ToString("yyyy-MM-dd") & "', 'Owner', 1)",
             "INSERT INTO NT_ExtrctOwnerDetails (ExtractID, ExtractDetailID, OwnerName, OwnerGroupStatus, BIChecked) VALUES (1, " & plExtractDetailID & ", 'Ram', " & piOwnerStatus & ", 1)",
             "INSERT INTO NT_Document_CheckList (ProposalID, DocumentID, AttachedFlag, VerifiedFlag, PageNo, DocumentProcessID) VALUES (" &
             lsID & ", 4, 1, " & piVerified & ", 1, " & piCaseType & ")")
        Return loProposal.ProposalID
    End Function

    ''' <summary>
    ''' The values are sorted, so assertions do not depend on the order the query returns rows.
    ''' </summary>
    Private Shared Function Objections(ByVal poData As DataSet, ByVal psColumn As String) As String()
        Return poData.Tables(0).Rows.Cast(Of DataRow)().Select(Function(r) CStr(r(psColumn))).OrderBy(Function(s) s).ToArray()
    End Function

    <Fact>
    Public Sub Check_RaisesTheObjectionsOfAProposal()
        ' The extract is dated 1 September 2025, nine months before the 1 June 2026 inward date,
        ' so objection 15 is raised. Owner status 3 raises objection 17, while status 1 in the
        ' next test raises nothing.
        Dim llProposal As Long = NewProposal(84001, #9/1/2025#, 3, 1)
        Dim loFound As DataSet = New NT_Objections().CheckProposalforObjections(llProposal, 901)
        Assert.Equal({"Extract date", "Owner not signed"}, Objections(loFound, "ObjectionDesciption"))
        ' The owner objection's remark is "Extract" followed by the extract number 12, a space and
        ' the owner name. The date objection has an empty remark.
        Assert.Equal({"", "Extract12 Ram"}, Objections(loFound, "Remarks"))
        ' Both objections belong to document 4, so any row names the 7/12 extract.
        Assert.Equal("7/12 extract", loFound.Tables(0).Rows(0)("DocumentName"))
        ' A second check gives the objections of its own run only.
        Assert.Equal({"Extract date", "Owner not signed"}, Objections(New NT_Objections().CheckProposalforObjections(llProposal, 901), "ObjectionDesciption"))
    End Sub

    <Fact>
    Public Sub Check_RulesOnDatesVerificationAndBadProposals()
        ' An extract dated within six months before the inward date raises no objection 15.
        Assert.Empty(New NT_Objections().CheckProposalforObjections(NewProposal(84101, #4/1/2026#, 1, 1), 901).Tables(0).Rows)
        ' Nor does a verified property card of that age; one more than six months old raises 22.
        Dim llCarded As Long = NewProposal(84103, #4/1/2026#, 1, 1)
        ' The card is dated 1 April 2026, two months before the inward date. Its document 3 is
        ' saved attached and verified.
        Exec("INSERT INTO NT_PropCardDetails (CardDetailID, CardID, ProposalID, CardNo, CardDate, SheetNo, BIChecked) VALUES (84103, 1, " & llCarded & ", '7', '2026-04-01', '2', 1)",
             "INSERT INTO NT_Document_CheckList (ProposalID, DocumentID, AttachedFlag, VerifiedFlag, DocumentProcessID) VALUES (" & llCarded & ", 3, 1, 1, 0)")
        Assert.Empty(New NT_Objections().CheckProposalforObjections(llCarded, 901).Tables(0).Rows)
        ' 1 November 2025 is seven months before 1 June 2026, so objection 22 is raised.
        Exec("UPDATE NT_PropCardDetails SET CardDate = '2025-11-01' WHERE CardDetailID = 84103")
        Assert.Equal({"Card date"}, Objections(New NT_Objections().CheckProposalforObjections(llCarded, 901), "ObjectionDesciption"))
        ' Nothing is raised against a document that is not verified.
        Assert.Empty(New NT_Objections().CheckProposalforObjections(NewProposal(84102, #4/1/2026#, 3, 0), 901).Tables(0).Rows)

        ' The "unset" start value proves that the calls below assign Nothing or False themselves.
        Dim loResult As Object = "unset"
        ' ProposalID 0 is rejected with one message box, and the check returns Nothing.
        Assert.Equal({"This is an invalid ProposalID number."}, ClosingMessageBoxes(Sub() loResult = New NT_Objections().CheckProposalforObjections(0, 901)).ToArray())
        Assert.Null(loResult)
        ' A positive ID with no proposal gets a different message and also returns Nothing.
        Assert.Equal({"Proposal with this ID number dosen't exist."}, ClosingMessageBoxes(Sub() loResult = New NT_Objections().CheckProposalforObjections(84999999, 901)).ToArray())
        Assert.Null(loResult)
        ' GenerateObjections shows the same invalid-ID message for -5 and returns False.
        Assert.Equal({"This is an invalid ProposalID number."}, ClosingMessageBoxes(Sub() loResult = New NT_Objections().GenerateObjections(-5, 901, NT_Objections.CaseType.NewCase)).ToArray())
        Assert.Equal(False, loResult)
        ' For a proposal that does not exist, GenerateObjections returns False without any message
        ' box.
        Assert.Empty(ClosingMessageBoxes(Sub() loResult = New NT_Objections().GenerateObjections(84999999, 901, NT_Objections.CaseType.NewCase)))
        Assert.Equal(False, loResult)
    End Sub

    <Fact>
    Public Sub Generate_PerCaseTypeInUpdateModeAndListTheLatest()
        ' The check-list row for document 4 is tagged with the NewCase value as its
        ' DocumentProcessID.
        Dim llProposal As Long = NewProposal(84201, #9/1/2025#, 3, 1, NT_Objections.CaseType.NewCase)
        ' The NA order's land area differs from the plot area, and the NA order is verified.
        Exec("INSERT INTO NT_NAOrder (ProposalID, LandArea) VALUES (" & llProposal & ", 480)",
             "INSERT INTO NT_Document_CheckList (ProposalID, DocumentID, AttachedFlag, VerifiedFlag, DocumentProcessID) VALUES (" & llProposal & ", 20, 1, 1, 1)")
        ' The heads query is counted below to show when a run adds a head and when it reuses one.
        Dim lsHeads As String = "SELECT * FROM NT_ObjectionHead WHERE ProposalID = " & llProposal
        Dim loObjections As New NT_Objections

        ' Besides 15 and 17 from the extract, objection 21 is raised because the NA order's 480
        ' differs from the plot area of 500.
        Assert.True(loObjections.GenerateObjections(llProposal, 902, NT_Objections.CaseType.NewCase))
        Assert.Equal({"15", "17", "21"}, Objections(loObjections.GetObjectionList(llProposal), "ObjectionID"))
        ' Passing document 20 narrows the list to that document's objection 21.
        Assert.Equal({"21"}, Objections(loObjections.GetObjectionList(llProposal, 20), "ObjectionID"))
        ' Under another case type none of these documents is listed, so nothing is raised.
        Assert.False(loObjections.GenerateObjections(llProposal, 902, NT_Objections.CaseType.Repairs))
        ' The latest head now lists a single row with ObjHeadIDChk -1. The count of 2 below shows
        ' that this run still added a head, one with no objections.
        Assert.Equal({"-1"}, Objections(loObjections.GetObjectionList(llProposal), "ObjHeadIDChk"))

        ' Update mode reuses the latest head of the creator and replaces its objections.
        Assert.True(loObjections.GenerateObjections(llProposal, 902, NT_Objections.CaseType.NewCase, , True))
        ' There are two heads: the first run's head, and the Repairs run's head, which update mode
        ' has now filled with 15, 17 and 21.
        Assert.Equal(2, Rows(lsHeads).Count)
        Assert.Equal({"15", "17", "21"}, Objections(loObjections.GetObjectionList(llProposal), "ObjectionID"))
        ' Without update mode, each run adds a new head, making three.
        Assert.True(loObjections.GenerateObjections(llProposal, 902, NT_Objections.CaseType.NewCase))
        Assert.Equal(3, Rows(lsHeads).Count)
    End Sub

    <Fact>
    Public Sub HolderName_OfAnAttorneyGroup()
        Exec("INSERT INTO NT_ExtrctAttorGrpDetails (AttorGrpID, OwnerIDs, PAHSigned, BIChecked) VALUES (84901, 'Ram, Shyam', 1, 1)")
        ' The group ID is passed as text, and the stored OwnerIDs text comes back unchanged.
        Assert.Equal("Ram, Shyam", New NT_Objections().getHolderName("84901"))
        ' An ID matching no group returns Nothing.
        Assert.Null(New NT_Objections().getHolderName("none"))
    End Sub

    <Fact>
    Public Sub ObjectionHead_RoundTripWithDetails()
        ' The master must exist because the detail data set joins the master descriptions for
        ' objections 15 and 22.
        ObjectionMaster()
        Dim loHead As New NTObjectionHead
        loHead.ProposalID = 85001
        loHead.ObjectionDate = #10/1/2026#
        loHead.CreatedByID = 903
        For Each liID As Integer In {15, 22}
            Dim loDetail As New NTObjectionDetails
            loDetail.ObjectionID = liID
            loDetail.Remarks = "see " & liID
            loHead.NTObjectionDetails.Add(loDetail)
        Next
        ' Create saves the head with its details and sets ObjHeadID from the new row.
        loHead.Create()
        Assert.True(loHead.ObjHeadID > 0)

        Dim loRead As New NTObjectionHead
        loRead.getNTObjectionHead(loHead.ObjHeadID)
        Assert.Equal(85001, loRead.ProposalID)
        Assert.Equal(#10/1/2026#, loRead.ObjectionDate)
        Assert.Equal({"see 15", "see 22"}, loRead.NTObjectionDetails.Cast(Of NTObjectionDetails)().Select(Function(d) d.Remarks).OrderBy(Function(s) s).ToArray())
        ' ObjDesc comes from the master: 15 is "Extract date" and 22 is "Card date".
        Assert.Equal({"Card date", "Extract date"}, Objections(CType(loRead.getNTObjectionDetailsDataSet(), DataSet), "ObjDesc"))

        loRead.CreatedByID = 904
        loRead.NTObjectionDetails = New ArrayList From {New NTObjectionDetails With {.ObjectionID = 17, .Remarks = "owner"}}
        ' Update saves the head and replaces its details with the new list, so only objection 17
        ' remains.
        loRead.Update()
        Dim loAgain As New NTObjectionHead
        ' A head can also be loaded by its proposal.
        loAgain.getNTObjectionHead(plProposalID:=85001)
        Assert.Equal(904, loAgain.CreatedByID)
        Assert.Equal({17L}, loAgain.NTObjectionDetails.Cast(Of NTObjectionDetails)().Select(Function(d) d.ObjectionID).ToArray())

        ' The database refuses a second "twice" remark under one head, so that detail fails: the
        ' save is undone and the caller is told.
        Exec("CREATE UNIQUE INDEX IF NOT EXISTS one_twice_remark ON NT_ObjectionDetails (ObjHeadID) WHERE Remarks = 'twice'")
        Dim laTwice As New ArrayList From {New NTObjectionDetails With {.ObjectionID = 15, .Remarks = "twice"}, New NTObjectionDetails With {.ObjectionID = 22, .Remarks = "twice"}}
        loAgain.NTObjectionDetails = laTwice
        ' The second "twice" insert breaks the index.
        Assert.ThrowsAny(Of Exception)(Function() loAgain.Update())
        ' After the failed update the earlier "owner" detail is still there, so removing the old
        ' details was undone as well.
        Assert.Equal({"owner"}, Rows("SELECT Remarks FROM NT_ObjectionDetails WHERE ObjHeadID = " & loHead.ObjHeadID).Cast(Of DataRow)().Select(Function(r) CStr(r("Remarks"))).ToArray())
        Dim loTwice As New NTObjectionHead With {.ProposalID = 85002, .NTObjectionDetails = laTwice}
        Assert.ThrowsAny(Of Exception)(Function() loTwice.Create())
        ' A failed create leaves no head behind for proposal 85002.
        Assert.Equal(0, Rows("SELECT * FROM NT_ObjectionHead WHERE ProposalID = 85002").Count)

        Dim loMaster As DataSet = New NTObjectionDetails().GetObjectionMaster(plDocumentID:=3)
        ' The IDs are compared as sorted strings. Document 3 owns objections 22 and 24 to 27.
        Assert.Equal({"22", "24", "25", "26", "27"}, Objections(loMaster, "ObjectionID"))
    End Sub

End Class
