Imports Xunit

''' <summary>
''' Tests of the ULC record and its order, section 84, section 19 and section 20(a)(1) rows, run
''' against the TCDataSource database. Each test uses its own proposal or order IDs (86001 and up,
''' 87001, 88001), so rows left by one test are not read by another.
''' </summary>
Public Class UlcTests

    ''' <summary>
    ''' Builds a ULC with status ULCORDER, type Extract712, group 1 and owner "Ram" around one order
    ''' and saves it with Create. The order and its child rows are saved through that call, and the
    ''' returned object then carries the ULCID that Create assigned.
    ''' </summary>
    Private Shared Function NewUlc(ByVal plProposalID As Long, ByVal plExtractDetailID As Long, ByVal poOrder As NTULCORDERTMC) As NTULCTMC
        Dim loUlc As New NTULCTMC
        loUlc.ProposalID = plProposalID
        loUlc.ExtractDetailID = plExtractDetailID
        loUlc.DocumentStatus = NTULCTMC.ULCDocStatus.ULCORDER
        loUlc.DocumentType = NTULCTMC.enDocumentType.Extract712
        loUlc.GroupNo = 1
        loUlc.OwnerName = "Ram"
        loUlc.ULCORDER.Add(poOrder)
        loUlc.Create()
        Return loUlc
    End Function

    ''' <summary>
    ''' The order is not saved here; it is only saved when a ULC that holds it is created.
    ''' </summary>
    Private Shared Function NewOrder(ByVal piSection As NTULCORDERTMC.ULCUnderSection, ByVal psOrderNo As String) As NTULCORDERTMC
        Dim loOrder As New NTULCORDERTMC
        loOrder.UnderSection = piSection
        loOrder.OrderNo = psOrderNo
        loOrder.Remarks = "order"
        Return loOrder
    End Function

    ''' <summary>
    ''' One head with one detail row for Wakad. The detail areas are strings, while the head's
    ''' SurplusArea is a Double that getSurplusArea later returns.
    ''' </summary>
    Private Shared Function Section84(ByVal psCaseNo As String, ByVal pdSurplus As Double) As ULCUS84HeadCALRERA
        Dim loHead As New ULCUS84HeadCALRERA
        loHead.CaseNo = psCaseNo
        loHead.ResultDate = #3/15/2026#
        loHead.SurplusArea = pdSurplus
        loHead.ULCUS84Details.Add(New ULCUS84DetailsCALRERA With {.Village = "Wakad", .SNoHNo = "12/1", .SurplusArea = "20", .GreenBelt = "45", .RoadWideng = "10", .ResrvArea = "60"})
        Return loHead
    End Function

    ''' <summary>
    ''' Reads into a new object, so the assertions see what the database holds and not the object
    ''' that was saved. When no record matches, ProposalID stays 0 (see the section 19 test).
    ''' </summary>
    Private Shared Function Loaded(ByVal plProposalID As Long, ByVal plExtractDetailID As Long) As NTULCTMC
        Dim loUlc As New NTULCTMC
        loUlc.GetULCByID(plProposalID, plExtractDetailID, 1)
        Return loUlc
    End Function

    ''' <summary>
    ''' Every test puts exactly one order in a ULC, so the first entry is that order.
    ''' </summary>
    Private Shared Function OrderOf(ByVal poUlc As NTULCTMC) As NTULCORDERTMC
        Return CType(poUlc.ULCORDER(0), NTULCORDERTMC)
    End Function

    <Fact>
    Public Sub Ulc_Section84Order_CreateLoadUpdateDelete()
        Dim loOrder As NTULCORDERTMC = NewOrder(NTULCORDERTMC.ULCUnderSection.US84Order, "ULC/84/1")
        loOrder.ULCUS84.Add(Section84("C-1", 120.5))
        Dim loNew As NTULCTMC = NewUlc(86001, 86101, loOrder)
        Assert.True(loNew.ULCID > 0)

        Dim loRead As NTULCTMC = Loaded(86001, 86101)
        Assert.Equal(loNew.ULCID, loRead.ULCID)
        Assert.Equal("Ram", loRead.OwnerName)
        Assert.Equal(NTULCTMC.enDocumentType.Extract712, loRead.DocumentType)
        Assert.Equal("ULC/84/1", OrderOf(loRead).OrderNo)
        Dim loHead As ULCUS84HeadCALRERA = CType(OrderOf(loRead).ULCUS84(0), ULCUS84HeadCALRERA)
        Assert.Equal("C-1", loHead.CaseNo)
        Assert.Equal(#3/15/2026#, loHead.ResultDate)
        Assert.Equal({"Wakad"}, loHead.ULCUS84Details.Cast(Of ULCUS84DetailsCALRERA)().Select(Function(d) d.Village).ToArray())

        ' One detail row saved with its own Update.
        Dim loDetail As ULCUS84DetailsCALRERA = CType(loHead.ULCUS84Details(0), ULCUS84DetailsCALRERA)
        ' Only this detail row is changed. Its Update is checked by reading the details again by
        ' the head's ULCUS84ID.
        loDetail.GreenBelt = "48"
        loDetail.RoadWideng = "12"
        loDetail.ResrvArea = "65"
        loDetail.Update()
        Dim loDetailAgain As ULCUS84DetailsCALRERA = CType(New ULCUS84DetailsCALRERA().getUS84Details(loHead.ULCUS84ID)(0), ULCUS84DetailsCALRERA)
        Assert.Equal({"48", "12", "65", "Wakad"}, {loDetailAgain.GreenBelt, loDetailAgain.RoadWideng, loDetailAgain.ResrvArea, loDetailAgain.Village})

        ' Create on an object that was loaded is expected to replace the stored record. The owner,
        ' order number, case number and the two new detail rows all come back, and only one order
        ' row exists for the ULCID.
        loRead.OwnerName = "Ram K"
        OrderOf(loRead).OrderNo = "ULC/84/2"
        loHead.CaseNo = "C-2"
        ' A new ArrayList replaces the single Wakad detail, so the reload must show 2 rows and not
        ' 3.
        loHead.ULCUS84Details = New ArrayList From {New ULCUS84DetailsCALRERA With {.Village = "Hinjewadi"}, New ULCUS84DetailsCALRERA With {.Village = "Marunji"}}
        loRead.Create()
        Dim loAgain As NTULCTMC = Loaded(86001, 86101)
        Assert.Equal(NTULCTMC.enDocumentType.Extract712, loAgain.DocumentType)
        Assert.Equal("ULC/84/2", OrderOf(loAgain).OrderNo)
        Dim loHeadAgain As ULCUS84HeadCALRERA = CType(OrderOf(loAgain).ULCUS84(0), ULCUS84HeadCALRERA)
        Assert.Equal("C-2", loHeadAgain.CaseNo)
        Assert.Equal(2, loHeadAgain.ULCUS84Details.Count)
        ' GetULCList takes only the proposal ID, and its first table's first row is this record.
        Assert.Equal("Ram K", loAgain.GetULCList(86001).Tables(0).Rows(0)("OwnerName"))
        Assert.Equal(1, OrderOf(loAgain).getULCORDERList(loAgain.ULCID).Tables(0).Rows.Count)

        loAgain.Delete()
        Assert.Equal(0, loAgain.GetULCList(86001).Tables(0).Rows.Count)
        ' The IDs come from objects read before Delete, which still hold them after the rows are
        ' gone.
        Assert.Equal(0, Rows("SELECT * FROM NT_ULCOrder WHERE ULCID = " & loNew.ULCID).Count)
        Assert.Equal(0, Rows("SELECT * FROM NT_ULCUnderSection84 WHERE ULCUS84ID = " & loHeadAgain.ULCUS84ID).Count)
    End Sub

    <Fact>
    Public Sub Ulc_Section19Order_CreateLoadUpdateDelete()
        ' Areas keep their fraction where the decimal separator is a comma.
        Dim loCulture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        ' de-DE writes 33.5 as "33,5". The asserts below check that the area still reads back as
        ' 33.5 and 40.25 with that separator.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Section19Order()
        Finally
            ' Restored in Finally so that later tests on this thread do not run under the German
            ' culture when an assert fails.
            Threading.Thread.CurrentThread.CurrentCulture = loCulture
        End Try
    End Sub

    Private Shared Sub Section19Order()
        Dim loOrder As NTULCORDERTMC = NewOrder(NTULCORDERTMC.ULCUnderSection.US22, "ULC/22/1")
        loOrder.ULCUS19.Add(New ULCUS19DetailCALRERA With {.Exemptions = 2, .Area = 33.5})
        NewUlc(86002, 86102, loOrder)

        Dim loRead As NTULCTMC = Loaded(86002, 86102)
        Dim loDetail As ULCUS19DetailCALRERA = CType(OrderOf(loRead).ULCUS19(0), ULCUS19DetailCALRERA)
        ' Create gives the section 19 detail the ID of the order it was saved under.
        Assert.Equal(OrderOf(loRead).ULCOrderID, loDetail.ULCOrderID)
        Assert.Equal(2, loDetail.Exemptions)
        Assert.Equal(33.5, loDetail.Area)

        loDetail.Area = 40.25
        ' Only the area changes. UpDate on the loaded ULC is expected to carry it into
        ' NT_US19Detail.
        loRead.UpDate()
        Dim loAgain As NTULCTMC = Loaded(86002, 86102)
        Assert.Equal(40.25, CType(OrderOf(loAgain).ULCUS19(0), ULCUS19DetailCALRERA).Area)

        loAgain.Delete()
        Assert.Equal(0, Rows("SELECT * FROM NT_US19Detail WHERE ULCOrderID = " & loDetail.ULCOrderID).Count)
        ' Delete leaves nothing to load, so ProposalID stays at its default of 0.
        Assert.Equal(0, Loaded(86002, 86102).ProposalID)

        ' An order row the database refuses undoes the whole record, and the caller is told.
        Dim loBadOrder As NTULCORDERTMC = NewOrder(NTULCORDERTMC.ULCUnderSection.US22, "ULC/22/9")
        ' NaN is not a value the database takes, so the detail insert fails after the ULC and
        ' order inserts.
        loBadOrder.ULCUS19.Add(New ULCUS19DetailCALRERA With {.Area = Double.NaN})
        Assert.ThrowsAny(Of Exception)(Function() NewUlc(86009, 86109, loBadOrder))
        ' No NT_ULC row for 86009 remains, which means the earlier inserts of that Create were
        ' undone, not just the failed one.
        Assert.Equal(0, Rows("SELECT * FROM NT_ULC WHERE ProposalID = 86009").Count)
    End Sub

    <Fact>
    Public Sub Ulc_DeleteULCAndDeleteULCByID()
        Dim loOrder As NTULCORDERTMC = NewOrder(NTULCORDERTMC.ULCUnderSection.US22, "ULC/22/2")
        loOrder.ULCUS19.Add(New ULCUS19DetailCALRERA With {.Exemptions = 1, .Area = 10})
        Dim loUlc As NTULCTMC = NewUlc(86003, 86103, loOrder)
        ' A second record under the same proposal but another extract. The delete below must leave
        ' it alone.
        NewUlc(86003, 86104, NewOrder(NTULCORDERTMC.ULCUnderSection.US20a1, "ULC/20/1"))

        ' DeleteULC removes the record picked by proposal, extract and group, with its order and
        ' section 19 detail, in one batch.
        Dim loPick As New NTULCTMC With {.ProposalID = 86003, .ExtractDetailID = 86103, .GroupNo = 1}
        ' No ULCID is set; DeleteULC finds the record from ProposalID, ExtractDetailID and
        ' GroupNo.
        loPick.DeleteULC()
        Assert.Equal({86104L}, loPick.GetULCList(86003).Tables(0).Rows.Cast(Of DataRow)().Select(Function(r) CLng(r("ExtractDetailID"))).ToArray())
        Assert.Equal(0, Rows("SELECT * FROM NT_ULCOrder WHERE ULCID = " & loUlc.ULCID).Count)
        Assert.Equal(0, Rows("SELECT * FROM NT_US19Detail WHERE ULCOrderID = " & loOrder.ULCOrderID).Count)

        ' DeleteULCByID narrows to the extract and the document type where they are given.
        NewUlc(86003, 86105, NewOrder(NTULCORDERTMC.ULCUnderSection.US20a1, "ULC/20/2"))
        Assert.True(loPick.DeleteULCByID(86003, 86105))
        ' Every record made by NewUlc is Extract712, so narrowing by PRC leaves 86104 in place,
        ' and the call still returns True.
        Assert.True(loPick.DeleteULCByID(86003, piDocumentType:=NTULCTMC.enDocumentType.PRC))
        Assert.Equal({86104L}, loPick.GetULCList(86003).Tables(0).Rows.Cast(Of DataRow)().Select(Function(r) CLng(r("ExtractDetailID"))).ToArray())
        ' With only the proposal given, every remaining record under 86003 is removed.
        Assert.True(loPick.DeleteULCByID(86003))
        Assert.Equal(0, loPick.GetULCList(86003).Tables(0).Rows.Count)
    End Sub

    ''' <summary>
    ''' The index allows at most one "Twin" village per ULCUS84ID. IF NOT EXISTS lets the test run
    ''' again on a database that already has it.
    ''' </summary>
    <Fact>
    Public Sub Section84Head_RefusedRowUndoesTheSave()
        ' The database refuses a second "Twin" village under one head, so that row's insert fails.
        Exec("CREATE UNIQUE INDEX IF NOT EXISTS one_twin_village ON NT_ULCUnderSec84Details (ULCUS84ID) WHERE Village = 'Twin'")
        ' Wakad plus two Twins: the second Twin insert is refused, and the head row must not
        ' remain for order 86701.
        Dim loTwins As ULCUS84HeadCALRERA = Section84("C-7", 10)
        ' The head is saved directly with an order ID that no NT_ULC record holds; these checks
        ' only involve the head and detail tables.
        loTwins.ULCOrderID = 86701
        loTwins.ULCUS84Details.Add(New ULCUS84DetailsCALRERA With {.Village = "Twin"})
        loTwins.ULCUS84Details.Add(New ULCUS84DetailsCALRERA With {.Village = "Twin"})
        Assert.ThrowsAny(Of Exception)(Function() loTwins.Create())
        Assert.Equal(0, Rows("SELECT * FROM NT_ULCUnderSection84 WHERE ULCOrderID = 86701").Count)

        Dim loHead As ULCUS84HeadCALRERA = Section84("C-8", 10)
        loHead.ULCOrderID = 86702
        loHead.Create()
        Dim loRead As New ULCUS84HeadCALRERA
        loRead.getUS84Head(86702)
        ' The loaded head takes the same list that holds two Twins, so its Update is refused
        ' partway through.
        loRead.ULCUS84Details = loTwins.ULCUS84Details
        Assert.ThrowsAny(Of Exception)(Function() loRead.Update())
        Dim loAgain As New ULCUS84HeadCALRERA
        loAgain.getUS84Head(86702)
        ' Only the Wakad detail saved by the earlier Create is left, so the failed Update did not
        ' keep its removal of the old details.
        Assert.Equal({"Wakad"}, loAgain.ULCUS84Details.Cast(Of ULCUS84DetailsCALRERA)().Select(Function(d) d.Village).ToArray())
    End Sub

    <Fact>
    Public Sub Section20a1_CreateLoadAndUpdateReplacingRows()
        ' Scheme master rows: two of type T and one of type S, used for the descriptions and the
        ' type filter below.
        Exec("INSERT INTO NT_US20TableScheme_Master (ID, Description, Type) VALUES (87007, 'One room', 'T'), (87008, 'Two rooms', 'T'), (87009, 'Shops', 'S')")
        Dim loNew As New ULCUS20a1
        loNew.ULCOrderID = 87001
        loNew.TypeOfScheme = 2
        loNew.InwardNo = "IN/5"
        loNew.ApplicationDate = #5/5/2026#
        loNew.NetArea = 900.25
        loNew.ULCUS20aTableScheme.Add(New ULCUS20a1TableScheme With {.ValueID = 87007, .NoofTenemets = 10})
        loNew.ULCUS20aTableScheme.Add(New ULCUS20a1TableScheme With {.ValueID = 87008, .NoofTenemets = 12, .NoofTenemetsToSold = 4})
        loNew.Create()
        Assert.True(loNew.ULCUS20a1ID > 0)

        Dim loRead As New ULCUS20a1
        loRead.getUS20a1Head(87001)
        Assert.Equal(loNew.ULCUS20a1ID, loRead.ULCUS20a1ID)
        Assert.Equal("IN/5", loRead.InwardNo)
        Assert.Equal(#5/5/2026#, loRead.ApplicationDate)
        Assert.Equal(900.25, loRead.NetArea)
        ' The test expects IsUS84AmgSubmitted to read back as 2, the same number given as
        ' TypeOfScheme.
        Assert.Equal(2, loRead.IsUS84AmgSubmitted)
        ' The rows come back in no order the test relies on, so both sides are sorted before
        ' comparing.
        Assert.Equal({10.0, 12.0}, loRead.ULCUS20aTableScheme.Cast(Of ULCUS20a1TableScheme)().Select(Function(s) s.NoofTenemets).OrderBy(Function(n) n).ToArray())
        Assert.Equal({"One room", "Two rooms"}, loRead.getULCUS20aTableSchemeDataSet().Tables(0).Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("TSDesc"))).OrderBy(Function(s) s).ToArray())

        loRead.BuildUpAreaSold = 75.5
        ' A new list replaces both scheme rows. After Update only ValueID 87009 must remain, not
        ' three rows.
        loRead.ULCUS20aTableScheme = New ArrayList From {New ULCUS20a1TableScheme With {.ValueID = 87009, .NoofTenemets = 3}}
        loRead.Update()
        Dim loAgain As New ULCUS20a1
        ' The second argument picks the head by its own ID as well as by the order.
        loAgain.getUS20a1Head(87001, loNew.ULCUS20a1ID)
        Assert.Equal(75.5, loAgain.BuildUpAreaSold)
        Assert.Equal({87009L}, loAgain.ULCUS20aTableScheme.Cast(Of ULCUS20a1TableScheme)().Select(Function(s) s.ValueID).ToArray())

        ' NaN is not a number the database takes: a refused scheme row undoes the whole save,
        ' and the caller is told.
        loAgain.ULCUS20aTableScheme = New ArrayList From {New ULCUS20a1TableScheme With {.ValueID = 87008, .NoofTenemets = Double.NaN}}
        Assert.ThrowsAny(Of Exception)(Function() loAgain.Update())
        ' The refused Update left the single 87009 row that the previous Update stored.
        Assert.Equal({87009L}, Rows("SELECT ValueID FROM NT_ULCUS20a1TableScheme WHERE ULCUS20a1ID = " & loNew.ULCUS20a1ID).Cast(Of DataRow)().Select(Function(r) CLng(r("ValueID"))).ToArray())
        Dim loBad As New ULCUS20a1 With {.ULCOrderID = 87002}
        loBad.ULCUS20aTableScheme.Add(New ULCUS20a1TableScheme With {.ValueID = 87007, .NoofTenemets = Double.NaN})
        ' The head insert comes before the refused scheme row, so no head row for order 87002 may
        ' remain.
        Assert.ThrowsAny(Of Exception)(Function() loBad.Create())
        Assert.Equal(0, Rows("SELECT * FROM NT_ULCUnderSection20a1 WHERE ULCOrderID = 87002").Count)

        ' psType "S" keeps only the Shops row out of the three master rows inserted above.
        Assert.Equal({"Shops"}, New ULCUS20a1TableScheme().GetTableSchemMaster(psType:="S").Tables(0).Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("TSDESC"))).ToArray())
    End Sub

    <Fact>
    Public Sub AutoDCRTenementsAndSurplusArea_OfAProposal()
        ' UtaraNo '7' belongs to 88101 and '9' to 88102, which fixes the order of the result.
        Exec("INSERT INTO NT_ExtractDetails (ExtractDetailID, ExtractID, ProposalID, UtaraNo) VALUES (88101, 1, 88001, '7'), (88102, 1, 88001, '9')")
        Dim laTenements As New List(Of Double)
        ' The extracts are created in reverse, so any ordering in the result has to come from
        ' UtaraNo and not from insert order.
        For Each llExtract As Long In {88102, 88101}
            Dim loUlc As NTULCTMC = NewUlc(88001, llExtract, NewOrder(NTULCORDERTMC.ULCUnderSection.US20a1, "ULC/20/" & llExtract))
            Dim loApplication As New ULCUS20a1
            loApplication.ULCOrderID = OrderOf(loUlc).ULCOrderID
            ' Value 20 is outside 7 to 18 and is not returned.
            For Each liValue As Integer In {9, 20, 8}
                ' Tenements = extract - 88000 + value. For 88101 this gives 109 (value 8) and 110
                ' (value 9); for 88102 it gives 110 and 111. Value 20 gives 121 and 122, which are
                ' excluded.
                loApplication.ULCUS20aTableScheme.Add(New ULCUS20a1TableScheme With {.ValueID = liValue, .NoofTenemets = llExtract - 88000 + liValue})
            Next
            loApplication.Create()
        Next
        ' Ordered by the extract's UtaraNo, then by ValueID.
        Assert.Equal({109.0, 110.0, 110.0, 111.0}, New NTULCTMC().GetDataForAutoDCR(88001).Cast(Of Double)().ToArray())
        ' A proposal with no ULC records gives an empty result and not an error.
        Assert.Empty(New NTULCTMC().GetDataForAutoDCR(88999))

        Dim loOrder As NTULCORDERTMC = NewOrder(NTULCORDERTMC.ULCUnderSection.US84Order, "ULC/84/9")
        loOrder.ULCUS84.Add(Section84("C-9", 250.75))
        NewUlc(88002, 88201, loOrder)
        ' getSurplusArea is expected to return the SurplusArea of the section 84 head saved under
        ' this proposal and extract.
        Assert.Equal(250.75, New NTULCTMC().getSurplusArea(88002, 88201))
    End Sub

End Class
