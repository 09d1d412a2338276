Imports Xunit

''' <summary>
''' Round-trip tests for the discretion and sanction classes. Each test works under its own
''' ProposalIDs (81001, 81101, 82001) and filters its queries by them.
''' </summary>
Public Class DiscretionSanctionTests

    <Fact>
    Public Sub Discretion_CreateUpdateListStatusAndMaster()
        ' A discretion row is keyed by proposal, designation and rule. Here that key is 81001, 2
        ' and 11.
        Dim loNew As New CALRERADiscretionDetails
        loNew.ProposalID = 81001
        loNew.DesignationID = 2
        loNew.RuleID = 11
        loNew.PersonID = 5
        loNew.CreatedOn = #8/1/2026 10:30:00 AM#
        loNew.DiscretionRemarks = "Setback relaxed"
        ' A successful create returns the ProposalID of the saved row, here 81001. The next test
        ' shows that a failed create returns 0.
        Assert.Equal(81001L, loNew.CreateDiscretionDetails())

        loNew.PersonID = 6
        loNew.DiscretionRemarks = "Setback relaxed by 1 m"
        ' UpdateDiscretionDetails takes (proposal, rule, designation). GetDiscretionDetails on the
        ' next line takes (proposal, designation, rule). Keep the argument orders apart when
        ' changing either call.
        loNew.UpdateDiscretionDetails(81001, 11, 2)
        Dim loRow As DataRow = loNew.GetDiscretionDetails(81001, 2, 11).Tables(0).Rows.Cast(Of DataRow)().Single()
        Assert.Equal(6L, loRow("PersonID"))
        Assert.Equal("Setback relaxed by 1 m", loRow("DiscretionRemarks"))
        ' The update changed PersonID and remarks, but CreatedOn keeps the value from the create.
        Assert.Equal(#8/1/2026 10:30:00 AM#, loRow("CreatedOn"))
        ' A search by the old PersonID 5 finds nothing. So the update replaced the single row
        ' rather than adding a second one.
        Assert.Equal(0, loNew.GetDiscretionDetails(81001, plPersonID:=5).Tables(0).Rows.Count)

        loNew.ApprovalStatus = True
        ' CreateDiscretionStatus writes the object's ApprovalStatus. True is read back as "Y" and
        ' False as "N".
        Assert.Equal(81001L, loNew.CreateDiscretionStatus())
        Assert.Equal("Y", loNew.GetDiscretionStatus(81001, 11))
        loNew.ApprovalStatus = False
        Assert.Equal(81001L, loNew.CreateDiscretionStatus())
        Assert.Equal("N", loNew.GetDiscretionStatus(81001, 11))
        ' Two status saves for proposal 81001 still leave one row, so the second save overwrites
        ' the first.
        Assert.Equal(1, Rows("SELECT * FROM BPTMC_Discr_RuleStatus WHERE ProposalID = 81001").Count)
        ' A stored value of lowercase "y" with spaces around it still reads back as "Y".
        Exec("UPDATE BPTMC_Discr_RuleStatus SET ApprovalStatus = ' y ' WHERE ProposalID = 81001")
        Assert.Equal("Y", loNew.GetDiscretionStatus(81001, 11))
        ' A proposal with no status row reads as "N".
        Assert.Equal("N", loNew.GetDiscretionStatus(81999, 11))

        Exec("INSERT INTO BPTMC_DiscretionMaster (RuleID, RuleDescription, Type) VALUES (8101, 'Setback', 'R'), (8102, 'Height', 'H'), (8103, 'Parking', 'R')")
        Dim loMaster As DataTable = loNew.GetDiscretionMaster(psType:="R").Tables(0)
        ' Only RuleIDs above 8100 are compared, so other master rows in the table do not affect
        ' the result. Type "R" keeps 8101 and 8103 and drops 8102.
        Assert.Equal({8101L, 8103L}, loMaster.Rows.Cast(Of DataRow)().Select(Function(r) CLng(r("RuleID"))).Where(Function(id) id > 8100).ToArray())
        ' Passed positionally, the first argument selects a single rule by its RuleID.
        Assert.Equal("Height", loNew.GetDiscretionMaster(8102).Tables(0).Rows(0)("RuleDescription"))
    End Sub

    <Fact>
    Public Sub Discretion_FailedCreateGivesZero()
        Dim loNew As New CALRERADiscretionDetails
        loNew.ProposalID = 81101
        loNew.RuleID = 12
        ' The database refuses a second decision on this rule, so that insert fails.
        Exec("CREATE UNIQUE INDEX IF NOT EXISTS one_decision_81101 ON BPTMC_DescretionDetails (RuleID) WHERE ProposalID = 81101")
        Assert.Equal(81101L, loNew.CreateDiscretionDetails())
        ' The second create for proposal 81101 and rule 12 breaks the unique index and returns 0.
        Assert.Equal(0, loNew.CreateDiscretionDetails())
        ' Only the first insert's row exists.
        Assert.Equal(1, loNew.GetDiscretionDetails(81101).Tables(0).Rows.Count)
    End Sub

    <Fact>
    Public Sub Sanction_RoundTrip()
        Dim loNew As New CALRERASanctionDetails
        loNew.ProposalID = 82001
        loNew.FSIResidential = 1.2
        loNew.ResiTenaments = 24
        loNew.CCNO = "CC/12"
        loNew.CCDate = #9/1/2026#
        loNew.PlinthArea = 310.5
        loNew.CreateSanctionDetails()

        Dim loRead As New CALRERASanctionDetails
        loRead.GetSanctionDetailsRecord(82001)
        Assert.Equal(1.2, loRead.FSIResidential)
        ' ResiTenaments comes back as a Double, so 24 reads as 24.0.
        Assert.Equal(24.0, loRead.ResiTenaments)
        Assert.Equal("CC/12", loRead.CCNO)
        Assert.Equal(#9/1/2026#, loRead.CCDate)
        ' OCCDate was never set before the create, and it reads back as 1 January 1900.
        Assert.Equal(#1/1/1900#, loRead.OCCDate)
        Assert.Equal(310.5, loRead.PlinthArea)

        loRead.OCCNo = "OC/3"
        loRead.OCCDate = #11/2/2026#
        loRead.FSIResidential = 1.4
        ' The update saves the object as loaded plus the three changed fields.
        loRead.UpdateSanctionDetails()
        Dim loAgain As New CALRERASanctionDetails
        loAgain.GetSanctionDetailsRecord(82001)
        Assert.Equal("OC/3", loAgain.OCCNo)
        Assert.Equal(#11/2/2026#, loAgain.OCCDate)
        Assert.Equal(1.4, loAgain.FSIResidential)

        ' NaN is not a number the database takes; the failed update tells the caller.
        loAgain.FSIResidential = Double.NaN
        Assert.ThrowsAny(Of Exception)(Function() loAgain.UpdateSanctionDetails())
    End Sub

End Class
