Imports Xunit

Public Class BuildingTests

    ''' <summary>
    ''' Builds an unsaved row with the name that Names sorts on and the capacity that
    ''' BuildingRow_SaveAndLoad reads back.
    ''' </summary>
    Private Shared Function NewBuilding(ByVal psName As String) As CALRERABuildingDetails
        Dim loBuilding As New CALRERABuildingDetails
        loBuilding.BuildingName = psName
        loBuilding.BuildingUse = "Residential"
        loBuilding.BedsSeatingCapacity = 20
        Return loBuilding
    End Function

    ''' <summary>
    ''' Sorted by name, so the assertions do not depend on the order in which the rows load.
    ''' </summary>
    Private Shared Function Names(ByVal poHead As CALRERABuildingHead) As String()
        Return poHead.objBuildingDetails.Cast(Of CALRERABuildingDetails)().Select(Function(b) b.BuildingName).OrderBy(Function(s) s).ToArray()
    End Function

    <Fact>
    Public Sub BuildingHead_InsertThenUpdateReplacingRows()
        Dim loHead As New CALRERABuildingHead
        loHead.ProposalID = 74001
        loHead.AreaZone = "R-2"
        loHead.NoOfBuldings = 2
        loHead.DistanceFromAerodromes = 12.5
        loHead.objBuildingDetails.Add(NewBuilding("Wing A"))
        loHead.objBuildingDetails.Add(NewBuilding("Wing B"))
        loHead.Save()
        Assert.True(loHead.BuildingHeadID > 0)

        Dim loRead As New CALRERABuildingHead
        ' The header is looked up by its ProposalID, 74001, not by the key that the save gave it.
        loRead.GetBuildingHead(74001)
        Assert.Equal(loHead.BuildingHeadID, loRead.BuildingHeadID)
        Assert.Equal("R-2", loRead.AreaZone)
        Assert.Equal(12.5, loRead.DistanceFromAerodromes)
        Assert.Equal(2, loRead.IsViciAerodromes)
        ' CreatedOn equals Today, so it is stored as a date with no time of day.
        Assert.Equal(Today, loRead.CreatedOn)
        Assert.Equal({"Wing A", "Wing B"}, Names(loRead))

        ' The loaded rows are stored again beside a new one, each once.
        loRead.AreaZone = "C-1"
        loRead.objBuildingDetails.Add(NewBuilding("Tower"))
        loRead.Save()
        Dim loAgain As New CALRERABuildingHead
        loAgain.GetBuildingHead(74001)
        Assert.Equal("C-1", loAgain.AreaZone)
        ' An update sets LastModified to today's date in the same way.
        Assert.Equal(Today, loAgain.LastModified)
        Assert.Equal({"Tower", "Wing A", "Wing B"}, Names(loAgain))

        ' A list without a row drops it.
        loAgain.objBuildingDetails.RemoveAt(0)
        loAgain.Save()
        ' Counting by the first save's BuildingHeadID shows that the rows stay under the same
        ' header: three before the removal, two now.
        Assert.Equal(2, Rows("SELECT * FROM BPTMC_BuildingDetails WHERE BuildingHeadID = " & loHead.BuildingHeadID).Count)

        ' A header left with no rows still loads, so saving it again keeps one header.
        loAgain.objBuildingDetails.Clear()
        loAgain.Save()
        Dim loBare As New CALRERABuildingHead
        loBare.GetBuildingHead(74001)
        Assert.Equal(loHead.BuildingHeadID, loBare.BuildingHeadID)
        Assert.Equal("C-1", loBare.AreaZone)
        Assert.Empty(loBare.objBuildingDetails)
        loBare.Save()
        ' A single header for the proposal means each save of a loaded header updated it rather
        ' than inserting another.
        Assert.Equal(1, Rows("SELECT * FROM BPTMC_BuildingHead WHERE ProposalID = 74001").Count)
    End Sub

    <Fact>
    Public Sub BuildingRow_SaveAndLoad()
        Dim loBuilding As CALRERABuildingDetails = NewBuilding("Annexe")
        loBuilding.BuildingHeadID = 74101
        ' The row is saved on its own, with BuildingHeadID set by hand, and the second Save below
        ' updates it, as the final count of 1 shows.
        loBuilding.Save()
        Assert.True(loBuilding.BuildingID > 0)
        loBuilding.BuildingType = "Load bearing"
        loBuilding.Save()

        Dim loRead As New CALRERABuildingDetails
        ' Read by its BuildingHeadID, 74101.
        loRead.GetBuildingDetails(74101)
        Assert.Equal(loBuilding.BuildingID, loRead.BuildingID)
        Assert.Equal("Annexe", loRead.BuildingName)
        Assert.Equal("Load bearing", loRead.BuildingType)
        Assert.Equal(20, loRead.BedsSeatingCapacity)
        Assert.Equal(1, Rows("SELECT * FROM BPTMC_BuildingDetails WHERE BuildingHeadID = 74101").Count)
    End Sub

    <Fact>
    Public Sub BuildingHead_FailingRowRollsBackTheSave()
        Dim loHead As New CALRERABuildingHead
        loHead.ProposalID = 74201
        loHead.AreaZone = "R-3"
        ' The database refuses a second "Twin wing" under one head, so that row's insert fails.
        Exec("CREATE UNIQUE INDEX IF NOT EXISTS one_twin_wing ON BPTMC_BuildingDetails (BuildingHeadID) WHERE BuildingName = 'Twin wing'")
        loHead.objBuildingDetails.Add(NewBuilding("Twin wing"))
        loHead.objBuildingDetails.Add(NewBuilding("Twin wing"))
        loHead.objBuildingDetails.Add(NewBuilding("Wing C"))
        ' Save must throw, and ErrorLogDuring hands back what was logged while it ran.
        Dim lsLogged As String = ErrorLogDuring(Sub() Assert.ThrowsAny(Of Exception)(AddressOf loHead.Save))

        ' The header's insert is undone along with the failed row, so nothing is stored for 74201.
        Assert.Equal(0, Rows("SELECT * FROM BPTMC_BuildingHead WHERE ProposalID = 74201").Count)
        ' A log line holds date, assembly, class, method and message separated by tabs, and the
        ' message starts with PostgreSQL's SQLSTATE 23505, a unique violation.
        Assert.Contains(vbTab & "CALRERABuildingDetails" & vbTab & "Save" & vbTab & "23505:", lsLogged)
    End Sub

End Class
