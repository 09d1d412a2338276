Imports Xunit

''' <summary>
''' Tests for plot area rows, plot details, site-visit objections, and plot extract heads with their
''' rows.
''' </summary>
Public Class PlotTests

    ''' <summary>
    ''' The returned row is not saved. Callers either save it themselves or add it to a head.
    ''' </summary>
    Private Shared Function NewPlotRow(ByVal psDesc As String) As NT_PlotExtractDetails
        Dim loPlot As New NT_PlotExtractDetails
        loPlot.PlotDesc = psDesc
        loPlot.NoOfExtract = 1
        Return loPlot
    End Function

    <Fact>
    Public Sub AreaDetails_CreateUpdateLoadAndList()
        Dim loExtractPlot As NT_PlotExtractDetails = NewPlotRow("Gat 12")
        ' Saving assigns PlotID, which the area rows below use as their PlotExtractID.
        loExtractPlot.Save()
        Dim laPlotIDs As New List(Of Long)
        For Each ldPAH As Double In {100, 50}
            Dim loArea As New CALRERAAreaDetails
            loArea.ProposalID = 71001
            ' The extract area is twice the PAH area: 200 and 100.
            loArea.a7_12_ExtractArea = ldPAH * 2
            loArea.PAH_Area = ldPAH
            loArea.PlotName = "Plot " & ldPAH
            loArea.PlotExtractID = loExtractPlot.PlotID
            loArea.CreateAreaDetails()
            laPlotIDs.Add(loArea.PlotID)
        Next
        ' The two area rows of proposal 71001 get PlotIDs 1 and 2 in the order they were created.
        Assert.Equal({1L, 2L}, laPlotIDs.ToArray())

        Dim loRead As New CALRERAAreaDetails
        ' Arguments are (proposal, PlotID). PlotID 2 is the second row, with PAH 50 and extract
        ' area 100.
        loRead.GetCALRERAAreaDetailsByID(71001, 2)
        Assert.Equal(100.0, loRead.a7_12_ExtractArea)
        Assert.Equal("Plot 50", loRead.PlotName)
        loRead.ULC_Area = 33
        loRead.a7_12_ExtractArea = 120
        loRead.UpdateCALRERAAreaDetails()
        Dim loAgain As New CALRERAAreaDetails
        loAgain.GetCALRERAAreaDetailsByID(71001, 2)
        Assert.Equal(33.0, loAgain.ULC_Area)
        Assert.Equal(120.0, loAgain.a7_12_ExtractArea)
        loAgain.GetCALRERAAreaDetailsByID(71001, 9)
        ' With no plot 9, the load leaves PlotID at 0.
        Assert.Equal(0, loAgain.PlotID)

        Assert.Equal(2, New CALRERAAreaDetails().GetCALRERAAreaDetails(71001).Tables(0).Rows.Count)
        ' The grouped query sums the rows: PAH 100 + 50 = 150, and extract area 200 + 120 = 320
        ' after the update. PlotName comes from the plot extract's description.
        Dim loGrouped As DataRow = New CALRERAAreaDetails().GetCALRERAAreaDetails(71001, True).Tables(0).Rows.Cast(Of DataRow).Single()
        Assert.Equal(150.0, loGrouped("PAH_Area"))
        Assert.Equal(320.0, loGrouped("7_12_ExtractArea"))
        Assert.Equal("Gat 12", loGrouped("PlotName"))
    End Sub

    ''' <summary>
    ''' Only the flags named in paFlagsSet are set to 1. Every other flag keeps its default.
    ''' </summary>
    Private Shared Function SavePlotDetails(ByVal plProposalID As Long, ByVal ParamArray paFlagsSet() As String) As CALRERAPlotDetails
        Dim loPlot As New CALRERAPlotDetails
        loPlot.ProposalID = plProposalID
        loPlot.AreaZone = "Residential"
        loPlot.North = "Road"
        loPlot.North_Value = "12 m"
        loPlot.NoOfTreesOnSite = 4
        For Each lsFlag As String In paFlagsSet
            ' CallByName sets each property by its name at run time, so a misspelled name fails
            ' only when the test runs.
            CallByName(loPlot, lsFlag, CallType.Let, 1)
        Next
        loPlot.CreatePlotDetails()
        Return loPlot
    End Function

    <Fact>
    Public Sub PlotDetails_RoundTrip()
        SavePlotDetails(72001, "IsPhysicallyTally")
        Dim loRead As New CALRERAPlotDetails
        loRead.GetPlotDetailsRecord(72001)
        Assert.Equal(72001, loRead.ProposalID)
        Assert.Equal("Residential", loRead.AreaZone)
        Assert.Equal("12 m", loRead.North_Value)
        Assert.Equal(4, loRead.NoOfTreesOnSite)
        ' IsPhysicallyTally was the one flag passed in, and it reads back as 1.
        Assert.Equal(1, loRead.IsPhysicallyTally)

        loRead.AreaZone = "Commercial"
        loRead.IsTreesShownCorrectly = 1
        loRead.UpdatePlotDetails()
        Dim loAgain As New CALRERAPlotDetails
        loAgain.GetPlotDetailsRecord(72001)
        Assert.Equal("Commercial", loAgain.AreaZone)
        Assert.Equal(1, loAgain.IsTreesShownCorrectly)

        ' The database refuses a second plot in the zone "Green belt", and the caller is told.
        Exec("CREATE UNIQUE INDEX IF NOT EXISTS one_green_belt ON BPTMC_PlotDetails (AreaZone) WHERE AreaZone = 'Green belt'")
        loAgain.AreaZone = "Green belt"
        ' The first plot moved into "Green belt" is accepted.
        loAgain.UpdatePlotDetails()
        ' Proposal 72004 is created with no flags. Moving it into the same zone then breaks the
        ' index.
        Dim loOther As CALRERAPlotDetails = SavePlotDetails(72004)
        loOther.AreaZone = "Green belt"
        Assert.ThrowsAny(Of Exception)(Function() loOther.UpdatePlotDetails())
    End Sub

    <Fact>
    Public Sub SiteVisitObjection_ListsTheFailedChecks()
        ' Seven flags are set, yet the report below still has three rows.
        SavePlotDetails(72002, "IsPlotNotInPossesion", "IsPhysicallyTally", "IsTreesShownCorrectly", "IsStructAreaTalliesDrwg",
                        "IsHighTentionLocMatchDrwg", "IsDrwgTallyDPRemark", "IsOccupantTenentsTallies")
        Dim loReport As DataSet = New NTVerifyDocument().CheckSiteVisitObjection(72002)
        ' The rows are compared in the order returned, not sorted.
        Assert.Equal({"Portion of plot not in possession/encroached. ",
                      "Plot boudaries does not tallies with site. ",
                      "Provisions of D P are shown correctly on proposed drawing"},
                     loReport.Tables(0).Rows.Cast(Of DataRow).Select(Function(r) CStr(r("DESC"))).ToArray())

        ' With every flag at 0 each "does not tally" check reports, and so does possession.
        SavePlotDetails(72003)
        ' Proposal 72003 has every flag at 0.
        Assert.Equal(7, New NTVerifyDocument().CheckSiteVisitObjection(72003).Tables(0).Rows.Count)
        ' A proposal with no plot record gives a DataSet with no table.
        Assert.Equal(0, New NTVerifyDocument().CheckSiteVisitObjection(72999).Tables.Count)
    End Sub

    <Fact>
    Public Sub PlotExtract_SaveLoadByTypeAndDelete()
        Dim loHead As New NT_PlotExtractHead
        loHead.ProposalID = 73001
        ' The head is saved as a 7/12 extract. Loading it by the PRC type further down finds no
        ' rows.
        loHead.ExtractType = NT_PlotExtractHead.enExtractType.A712Extract
        loHead.NoOfPlot = 2
        loHead.NoOfExtract = 3
        loHead.objPlotExtractDetails.Add(NewPlotRow("S.No. 4/1"))
        loHead.objPlotExtractDetails.Add(NewPlotRow("S.No. 4/2"))
        ' Save writes the head and both of its plot rows, and sets PlotExtactID.
        loHead.Save()
        Assert.True(loHead.PlotExtactID > 0)

        Dim loRead As New NT_PlotExtractHead
        loRead.GetPlotExtract(73001, NT_PlotExtractHead.enExtractType.A712Extract)
        Assert.Equal(loHead.PlotExtactID, loRead.PlotExtactID)
        Assert.Equal(2, loRead.NoOfPlot)
        Assert.Equal(3, loRead.NoOfExtract)
        Dim laPlots As NT_PlotExtractDetails() = loRead.objPlotExtractDetails.Cast(Of NT_PlotExtractDetails)().ToArray()
        Assert.Equal({"S.No. 4/1", "S.No. 4/2"}, laPlots.Select(Function(p) p.PlotDesc).OrderBy(Function(s) s).ToArray())
        ' Each loaded row carries its head's ExtractType.
        Assert.All(laPlots, Sub(p) Assert.Equal(NT_PlotExtractHead.enExtractType.A712Extract, p.ExtractType))

        ' Saved as loaded, with one field changed, the head keeps its plot rows.
        loRead.NoOfExtract = 4
        loRead.Save()
        Dim loAgain As New NT_PlotExtractHead
        loAgain.GetPlotExtract(73001, NT_PlotExtractHead.enExtractType.A712Extract)
        Assert.Equal(4, loAgain.NoOfExtract)
        Assert.Equal({"S.No. 4/1", "S.No. 4/2"}, loAgain.objPlotExtractDetails.Cast(Of NT_PlotExtractDetails)().Select(Function(p) p.PlotDesc).OrderBy(Function(s) s).ToArray())

        Dim loPRC As New NT_PlotExtractHead
        loPRC.GetPlotExtract(73001, NT_PlotExtractHead.enExtractType.PRC)
        Assert.Equal(0, loPRC.objPlotExtractDetails.Count)

        ' The delete takes the ProposalID 73001 and returns True.
        Assert.True(loRead.DeletePlotExtractByID(73001))
        Dim loGone As New NT_PlotExtractHead
        ' BothExtractType finds no rows once the delete has run.
        loGone.GetPlotExtract(73001, NT_PlotExtractHead.enExtractType.BothExtractType)
        Assert.Equal(0, loGone.objPlotExtractDetails.Count)
    End Sub

    <Fact>
    Public Sub PlotExtractRow_SaveUpdateAndLoad()
        Dim loHead As New NT_PlotExtractHead
        loHead.ProposalID = 73101
        loHead.ExtractType = NT_PlotExtractHead.enExtractType.PRC
        ' The head is saved with no rows, so its PlotExtactID can be given to a row saved on its
        ' own.
        loHead.Save()
        Dim loPlot As NT_PlotExtractDetails = NewPlotRow("CTS 88")
        loPlot.PlotExtactID = loHead.PlotExtactID
        loPlot.Save()
        Assert.True(loPlot.PlotID > 0)
        loPlot.NoOfExtract = 4
        ' The second Save of the same object writes NoOfExtract 4 to the row with that PlotID, as
        ' the load below shows.
        loPlot.Save()

        ' The row carries its head's ExtractType.
        Dim loRead As New NT_PlotExtractDetails
        Assert.Equal("", ErrorLogDuring(Sub() loRead.GetPlotExtractDetails(loPlot.PlotID)))
        Assert.Equal(NT_PlotExtractHead.enExtractType.PRC, loRead.ExtractType)
        Assert.Equal(loPlot.PlotID, loRead.PlotID)
        Assert.Equal(loHead.PlotExtactID, loRead.PlotExtactID)
        Assert.Equal("CTS 88", loRead.PlotDesc)
        Assert.Equal(4, loRead.NoOfExtract)
    End Sub

End Class
