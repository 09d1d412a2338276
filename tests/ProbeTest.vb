Imports Xunit
Public Class ProbeTest
    <Fact>
    Public Sub Probe()
        Dim p As New CALRERAProposalAppendixA
        p.Title = "T"
        p.CreateProposalAnnexureA()
        Assert.True(p.ProposalID > 0)
        Dim q As New CALRERAProposalAppendixA
        q.getCALRERAProposalAppendixA(1, p.ProposalID)
        Assert.Equal("T", q.Title)
    End Sub
End Class
