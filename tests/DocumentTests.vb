Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Tests for the document check list, child documents and the DCR attachment check. They depend on
''' master documents 3, 4 and 20, and on 41 and 42, the children of 4.
''' </summary>
Public Class DocumentTests

    ''' <summary>
    ''' The IDs keep the order the query returned, because several assertions test that order.
    ''' </summary>
    Private Shared Function IDs(ByVal poData As DataSet) As Long()
        Return poData.Tables(0).Rows.Cast(Of DataRow)().Select(Function(r) CLng(r("DocumentID"))).ToArray()
    End Function

    <Fact>
    Public Sub CheckList_FiltersAndSaves()
        DocumentMaster()
        Dim loDocs As New NT_DocumentMaster
        Dim liAll As NT_DocumentMaster.CaseType = NT_DocumentMaster.CaseType.ALL
        ' With no options the check list comes back ascending: 3, 4, 20.
        Assert.Equal({3L, 4L, 20L}, IDs(loDocs.GetDocumentCheckList(liAll)))
        ' The direction applies to the last sort column only: groups stay ascending.
        Assert.Equal({4L, 3L, 20L}, IDs(loDocs.GetDocumentCheckList(liAll, Orderby:=SortOrder.Descending)))
        Assert.Equal({41L}, IDs(loDocs.GetDocumentCheckList(liAll, pbChild:=True, pyParentID:=4)))
        ' Filtering to mandatory documents leaves only document 4.
        Assert.Equal({4L}, IDs(loDocs.GetDocumentCheckList(liAll, NT_DocumentMaster.DocumentType.MandatoryDocuments)))
        Assert.Equal({3L, 4L}, IDs(loDocs.GetDocumentCheckList(liAll, pyDocumentGroup:=NT_DocumentMaster.DocumentGroup.OwnershipDocuments, Orderby:=SortOrder.Descending)))

        ' The fourth argument is the verified flag (0 here, 1 on the later save) and the fifth is
        ' the PageNo (3 here, read back below).
        loDocs.SaveDocmentCheckList(83001, 4, 1, 0, 3, 1)
        loDocs.SaveDocmentCheckList(83001, 3, 0, 0, 0, 1)
        ' Only document 4 was saved as attached, so the attached filter returns a single row
        ' carrying the proposal and page.
        Dim loAttached As DataRow = loDocs.GetDocumentCheckList(liAll, plProposalID:=83001, pbCheckForAttached:=True).Tables(0).Rows.Cast(Of DataRow)().Single()
        Assert.Equal(4L, loAttached("DocumentID"))
        Assert.Equal(83001L, loAttached("ProposalID"))
        Assert.Equal(3, loAttached("PageNo"))
        ' With pbAttached False, the same filter returns the saved but unattached document 3.
        Assert.Equal({3L}, IDs(loDocs.GetDocumentCheckList(liAll, plProposalID:=83001, pbCheckForAttached:=True, pbAttached:=False)))
        ' Without the attached filter every document of the case comes back, saved or not.
        Assert.Equal({0L, 83001L, 83001L}, loDocs.GetDocumentCheckList(liAll, plProposalID:=83001).Tables(0).Rows.Cast(Of DataRow)().Select(Function(r) CLng(r("ProposalID"))).OrderBy(Function(id) id).ToArray())

        Dim liUnverified As Integer
        ' Document 4 is attached but saved unverified, so one row comes back and the count is set
        ' to 1.
        Assert.Equal(1, loDocs.CheckAllAttachedDocIsVerified(83001, liUnverified).Rows.Count)
        Assert.Equal(1, liUnverified)
        loDocs.SaveDocmentCheckList(83001, 4, 1, 1, 5, 1)
        ' Saving document 4 again for the same proposal updates its row rather than adding one.
        Assert.Equal(1, Rows("SELECT * FROM NT_Document_CheckList WHERE ProposalID = 83001 AND DocumentID = 4").Count)
        loDocs.CheckAllAttachedDocIsVerified(83001, liUnverified)
        Assert.Equal(0, liUnverified)
    End Sub

    <Fact>
    Public Sub ChildDocuments_OfAParent()
        DocumentMaster()
        Dim loChildren As DataTable = New NT_DocumentMaster().getChildDocument(4)
        Assert.Equal({41L, 42L}, loChildren.Rows.Cast(Of DataRow)().Select(Function(r) CLng(r("DocumentID"))).OrderBy(Function(id) id).ToArray())
        ' A child document such as 41 has no children of its own.
        Assert.Equal(0, New NT_DocumentMaster().getChildDocument(41).Rows.Count)
    End Sub

    <Fact>
    Public Sub DCRAttached_FollowsTheProposalsMessage()
        Dim laProposals As New List(Of Long)
        For Each liDoc As Integer In {83101, 83102}
            Dim loProposal As New CALRERAProposalAppendixA
            loProposal.DocID = liDoc
            ' Creating the appendix assigns the ProposalID, which is collected for the checks
            ' below.
            loProposal.CreateProposalAnnexureA()
            laProposals.Add(loProposal.ProposalID)
        Next
        ' Each proposal's DocID is used as a message ID. Only message 83101 has an attached file.
        Exec("INSERT INTO Message (MsgID) VALUES (83101), (83102)",
             "INSERT INTO Message_Flow_Attachments (MsgID, FileName) VALUES (83101, 'plan.dwg')")

        Assert.True(New NT_DocumentMaster().CheckDCRAttached(laProposals(0)))
        ' The check can also be made by document ID instead of by ProposalID.
        Assert.True(New NT_DocumentMaster().CheckDCRAttached(plDocumentID:=83101))
        Assert.True(New NTVerifyDocument().checkDocumentAttached(laProposals(0)))
        ' The second proposal's message 83102 has no attachment, so its check is False.
        Assert.False(New NTVerifyDocument().checkDocumentAttached(laProposals(1)))
    End Sub

End Class
