Imports Xunit

''' <summary>
''' Tests for appendix A and B saves and lookups, document serial numbers, and per-person message
''' counts.
''' </summary>
Public Class ProposalAppendixTests

    <Fact>
    Public Sub AppendixA_RoundTripByProposalDocAndActionID()
        Dim loNew As New CALRERAProposalAppendixA
        loNew.DocID = 61001
        ' The apostrophe makes the round trip cover text that contains a quote character.
        loNew.Title = "Shop's block"
        loNew.ChangeNo = 2
        loNew.VPNo = "BCP/7"
        loNew.ProposalDate = #2/3/2026#
        loNew.PlotArea = 512.5
        loNew.IsTallyCollRecord = 1
        loNew.ActionID = 62001
        loNew.NoOfLifts = 2
        loNew.SectionRemarks5 = "ready"
        loNew.IsAbuttingTwoStreet = 1
        loNew.FstStreetPescribedWidth = 4.5
        loNew.FstStreetExitingWidth = 5.5
        ' HowManyTrees keeps the fraction 6.5 when read back.
        loNew.HowManyTrees = 6.5
        loNew.NoOfTreesAffected = 5
        loNew.CreateProposalAnnexureA()
        Assert.True(loNew.ProposalID > 0)

        Dim loRead As New CALRERAProposalAppendixA
        ' The first argument chooses the lookup key: 1 looks up by ProposalID, 2 by DocID and 3 by
        ' ActionID.
        loRead.getCALRERAProposalAppendixA(1, loNew.ProposalID)
        Assert.Equal(61001, loRead.DocID)
        Assert.Equal("Shop's block", loRead.Title)
        Assert.Equal(2, loRead.ChangeNo)
        Assert.Equal("BCP/7", loRead.VPNo)
        Assert.Equal(#2/3/2026#, loRead.ProposalDate)
        Assert.Equal(512.5, loRead.PlotArea)
        Assert.Equal(1, loRead.IsTallyCollRecord)
        ' IsULCCleareanceObtain was never set, and it reads back as 2.
        Assert.Equal(2, loRead.IsULCCleareanceObtain)
        Assert.Equal(2, loRead.NoOfLifts)
        Assert.Equal("ready", loRead.SectionRemarks5)
        ' The values are compared as Doubles, so NoOfTreesAffected 5 is 5.0. The check is repeated
        ' after the update below.
        Assert.Equal({1.0, 4.5, 5.5, 6.5, 5.0}, {loRead.IsAbuttingTwoStreet, loRead.FstStreetPescribedWidth, loRead.FstStreetExitingWidth, loRead.HowManyTrees, loRead.NoOfTreesAffected})

        loRead.Title = "Shop block"
        loRead.NoOfLifts = 3
        loRead.updateProposalAnnexureA()
        Dim loByDoc As New CALRERAProposalAppendixA
        loByDoc.getCALRERAProposalAppendixA(2, 61001)
        Assert.Equal(loNew.ProposalID, loByDoc.ProposalID)
        Assert.Equal("Shop block", loByDoc.Title)
        Assert.Equal(3, loByDoc.NoOfLifts)
        Assert.Equal({1.0, 4.5, 5.5, 6.5, 5.0}, {loByDoc.IsAbuttingTwoStreet, loByDoc.FstStreetPescribedWidth, loByDoc.FstStreetExitingWidth, loByDoc.HowManyTrees, loByDoc.NoOfTreesAffected})

        ' NaN is not a number the database takes, so the A2 half of each save fails: the A1
        ' half is undone with it and the caller is told.
        loByDoc.Title = "Lost title"
        loByDoc.ProposalPlintArea = Double.NaN
        Assert.ThrowsAny(Of Exception)(Function() loByDoc.updateProposalAnnexureA())
        ' The title stays "Shop block", not "Lost title", because the A1 change was undone.
        Assert.Equal("Shop block", Scalar("SELECT Title FROM BPPMC_TemplateProposals WHERE ProposalID = " & loNew.ProposalID))
        Dim loBad As New CALRERAProposalAppendixA With {.DocID = 61002, .ProposalPlintArea = Double.NaN}
        Assert.ThrowsAny(Of Exception)(Function() loBad.CreateProposalAnnexureA())
        ' The failed create leaves no row for DocID 61002.
        Assert.Equal(0, Rows("SELECT * FROM BPPMC_TemplateProposals WHERE DocID = 61002").Count)

        ' A successful change of the ActionID returns True.
        Assert.True(loByDoc.UpdateProposalActionID(loNew.ProposalID, 62002))
        Dim loByAction As New CALRERAProposalAppendixA
        loByAction.getCALRERAProposalAppendixA(3, 62002)
        Assert.Equal(loNew.ProposalID, loByAction.ProposalID)
        Assert.Equal(62002, loByAction.ActionID)
    End Sub

    <Fact>
    Public Sub DocumentSerialNo_CountsPerTypeAndLocation()
        ' The year part is the last two digits of the current year, for example "26" for 2026.
        Dim lsYear As String = Right(CStr(Year(Now)), 2)
        ' The location's short name PNE leads every number issued for location 63001.
        Exec("INSERT INTO Record$location (LocationID, LocationShortName) VALUES (63001, 'PNE')")
        Dim loProposal As New CALRERAProposalAppendixA
        ' The counter for type 631 at 63001 starts at 1, padded to four digits. The next call gets
        ' 0002.
        Assert.Equal("PNE/0001/" & lsYear, loProposal.getDocumentSerialNo(631, 63001, "BP"))
        Assert.Equal("PNE/0002/" & lsYear, loProposal.getDocumentSerialNo(631, 63001, "BP"))
        ' Another type at the same location has a counter of its own.
        Assert.Equal("PNE/0001/" & lsYear, loProposal.getDocumentSerialNo(632, 63001))
        ' Without a location the caller's prefix leads the first number, and the stored one the
        ' numbers after it.
        Assert.Equal("BP/0001/" & lsYear, loProposal.getDocumentSerialNo(633, 0, "BP/"))
        ' The XX/ prefix passed here is not used. The BP/ stored with the first number leads
        ' instead.
        Assert.Equal("BP/0002/" & lsYear, loProposal.getDocumentSerialNo(633, 0, "XX/"))
        ' Past four digits the number is written in full.
        Exec("UPDATE Proposal_Config SET CurrentIncount = 12344 WHERE Type = 631 AND LocId = 63001")
        ' The stored counter 12344 gives 12345 as the next number, written with all five digits.
        Assert.Equal("PNE/12345/" & lsYear, loProposal.getDocumentSerialNo(631, 63001))
    End Sub

    <Fact>
    Public Sub Status_CountsMessagesOfAPerson()
        ' Persons 64001 to 64003 all share ClsID 5.
        Exec("INSERT INTO OrgPerson__Info (ID, ClsID) VALUES (64001, 5), (64002, 5), (64003, 5)")
        For Each liDoc As Integer In {64101, 64102, 64103, 64104}
            Dim loProposal As New CALRERAProposalAppendixA
            loProposal.DocID = liDoc
            loProposal.CreateProposalAnnexureA()
            Exec("INSERT INTO Message$Document (DocId) VALUES (" & liDoc & ")")
        Next
        ' 64101 waits on 64001; 64102 was sent on by 64001; 64103 is approved after 64001 sent it
        ' on; 64104 is of another message class and never counts.
        Exec("INSERT INTO Message (MsgID, MsgClsId, MsgSubClsId, MsgTypId, MsgSubTypId, MsgSrcId, State) VALUES " &
             "(64101, 6, 1, 3, 0, 64002, 1), (64102, 6, 1, 3, 0, 64002, 2), (64103, 6, 1, 3, 0, 64002, 3), (64104, 7, 1, 3, 0, 64002, 1)",
             "INSERT INTO Message_Flow (MsgID, FlowId, MsgFlowSrcId) VALUES (64101, 1, 64002), (64102, 1, 64001), (64103, 1, 64001), (64104, 1, 64001)",
             "INSERT INTO Message_Flow_Target (MsgID, FlowId, TargetId, ResponderActive) VALUES " &
             "(64101, 1, 64001, '1'), (64102, 1, 64003, '0'), (64103, 1, 64003, '2'), (64104, 1, 64001, '1')")

        Dim loRow As DataRow = New CALRERAProposalAppendixA().GetStatus(64001).Tables(0).Rows(0)
        Assert.Equal(1L, loRow("InProcess"))
        Assert.Equal(1L, loRow("OutWard"))
        Assert.Equal(1L, loRow("Approved"))
        Assert.Equal(1L, loRow("AllApproved"))
        ' Being a target of 64102 and 64103 is not enough for 64003 to have them counted as in
        ' process or approved.
        Dim loOther As DataRow = New CALRERAProposalAppendixA().GetStatus(64003).Tables(0).Rows(0)
        Assert.Equal(0L, loOther("InProcess"))
        Assert.Equal(0L, loOther("Approved"))
        ' A person with no messages gets no row at all, rather than a row of zeros.
        Assert.Equal(0, New CALRERAProposalAppendixA().GetStatus(64999).Tables(0).Rows.Count)
    End Sub

    <Fact>
    Public Sub AppendixB_RoundTrip()
        Dim loNew As New CALRERAProposalAppendixB
        loNew.ProposalID = 65001
        loNew.PermissibleFSIZone = "R-1"
        loNew.NetArea = 400.5
        loNew.TotalNoOfTenements = 12
        loNew.IsPlotNarrow = 1
        loNew.CreateProposalAnnexureB()

        Dim loRead As New CALRERAProposalAppendixB
        ' Mode 1 looks the appendix up by ProposalID.
        loRead.getCALRERAProposalAppendixB(1, 65001)
        Assert.Equal(65001, loRead.ProposalID)
        Assert.Equal("R-1", loRead.PermissibleFSIZone)
        Assert.Equal(400.5, loRead.NetArea)
        Assert.Equal(12, loRead.TotalNoOfTenements)
        Assert.Equal(1, loRead.IsPlotNarrow)
        ' IsReduceOpenSpace was never set, and it reads back as 2.
        Assert.Equal(2, loRead.IsReduceOpenSpace)

        loRead.NetArea = 410
        loRead.WhyNot = "road widening"
        loRead.updateProposalAnnexureB()
        Dim loAgain As New CALRERAProposalAppendixB
        loAgain.getCALRERAProposalAppendixB(1, 65001)
        Assert.Equal(410.0, loAgain.NetArea)
        Assert.Equal("road widening", loAgain.WhyNot)

        ' A failed save tells the caller: a second appendix B of the proposal, a NaN area.
        Assert.ThrowsAny(Of Exception)(Function() New CALRERAProposalAppendixB With {.ProposalID = 65001}.CreateProposalAnnexureB())
        loAgain.NetArea = Double.NaN
        Assert.ThrowsAny(Of Exception)(Function() loAgain.updateProposalAnnexureB())
    End Sub

End Class
