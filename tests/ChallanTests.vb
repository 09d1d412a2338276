Imports System.Windows.Forms
Imports Xunit

Public Class ChallanTests

    ''' <summary>
    ''' Reads one column of the first table as Long in row order, so comparing arrays checks the
    ''' order as well.
    ''' </summary>
    Private Shared Function IDs(ByVal poData As DataSet, Optional ByVal psColumn As String = "ID") As Long()
        Return poData.Tables(0).Rows.Cast(Of DataRow)().Select(Function(r) CLng(r(psColumn))).ToArray()
    End Function

    ''' <summary>
    ''' Area 10 is what BudgetLine_CreateListAndUpdate expects to read back.
    ''' </summary>
    Private Shared Function NewLine(ByVal plBudgetID As Long, ByVal pdAmount As Double) As CALRERABudgetChallanDetails
        Dim loLine As New CALRERABudgetChallanDetails
        loLine.BudgetID = plBudgetID
        loLine.Amount = pdAmount
        loLine.Area = 10
        Return loLine
    End Function

    ''' <summary>
    ''' The total is the sum of the line amounts, and CreateCALRERAChallan stores the challan
    ''' together with its BUDGETDETAILS lines, which Challan_CreateFindAndUpdateWithLines reads
    ''' back.
    ''' </summary>
    Private Shared Function NewChallan(ByVal plProposalID As Long, ByVal psNo As String, ByVal pdtDate As Date, ParamArray paLines() As CALRERABudgetChallanDetails) As CALRERAChallan
        Dim loChallan As New CALRERAChallan
        loChallan.ProposalID = plProposalID
        loChallan.ChallanNo = psNo
        loChallan.Challandate = pdtDate
        loChallan.ChallanType = "Normal"
        loChallan.TotalChallanAmount = paLines.Sum(Function(l) l.Amount)
        loChallan.PaymentMode = "Cash"
        loChallan.BankName = "State Bank"
        loChallan.BUDGETDETAILS.AddRange(paLines)
        loChallan.CreateCALRERAChallan()
        Return loChallan
    End Function

    <Fact>
    Public Sub BudgetMaster_FiltersIDListsAndSort()
        ' Head 2002 is a child of 2001 through ParentID, 2003 alone has type DEP, and challan
        ' 75001 has one line of 500 under 2001.
        Exec("INSERT INTO BPTMC_BudgetMaster (ID, BudgetHead, BudgetCode, Type, Description, ParentID, SortID) VALUES " &
             "(2001, '0040', 40, 'FEE', 'Scrutiny', 0, 3), (2002, '0041', 41, 'FEE', 'Scrutiny part', 2001, 1), (2003, '0042', 42, 'DEP', 'Deposit', 0, 2)",
             "INSERT INTO BPTMC_ChallanBudgetDetails (ChallanID, BudgetID, Amount, Area) VALUES (75001, 2001, 500, 20)")
        Dim loBudget As New CALRERABudgetChallanDetails
        ' The ID list is rebuilt from the numbers it holds; rows come in SortID order.
        Dim loHeads As DataSet = loBudget.GetBudgetMaster("2003, 02001")
        ' SortID puts 2003 (2) before 2001 (3), and the leading zero of 02001 still matches 2001.
        Assert.Equal({2003L, 2001L}, IDs(loHeads))
        ' ChildCount of 2001 is 1, for 2002, whose ParentID is 2001.
        Assert.Equal(1L, loHeads.Tables(0).Rows(1)("ChildCount"))
        ' Type FEE drops 2003, and descending SortID puts 2001 (3) before 2002 (1).
        Assert.Equal({2001L, 2002L}, IDs(loBudget.GetBudgetMaster("2001,2002,2003", psType:="FEE", Orderby:=SortOrder.Descending)))
        ' Only 2002 has ParentID 2001.
        Assert.Equal({2002L}, IDs(loBudget.GetBudgetMaster("2001,2002,2003", plParentID:=2001)))
        ' The sort text may hold a table prefix and a bracketed name.
        Assert.Equal({2003L}, IDs(loBudget.GetBudgetMaster("2001,2002,2003", psDescription:="Deposit", SortOrder:="A.BudgetCode DESC, [ID]")))
        ' A bad ID list or sort text never reaches the query.
        Assert.Null(loBudget.GetBudgetMaster("1;drop"))
        ' Both texts carry a semicolon, and each call returns Nothing instead of a DataSet.
        Assert.Null(loBudget.GetBudgetMaster("2001", SortOrder:="SortID;"))

        ' Every listed head shows in SortID order: 2003 has no line on challan 75001 and gives 0,
        ' and 2001 gives its 500.
        Dim laAmounts As Double() = loBudget.GetBudgetMasterChallan("2001,2003", plChallanID:=75001).Tables(0).Rows.Cast(Of DataRow)().Select(Function(r) CDbl(r("Amount"))).ToArray()
        Assert.Equal({0.0, 500.0}, laAmounts)
    End Sub

    <Fact>
    Public Sub Challan_CreateFindAndUpdateWithLines()
        ' Lines of 1000 and 500 make the total of 1500 that is read back below.
        Dim loNew As CALRERAChallan = NewChallan(75101, "CH/1", #4/10/2026#, NewLine(1001, 1000), NewLine(1002, 500))
        Assert.True(loNew.ChallanId > 0)

        Dim loRead As New CALRERAChallan
        ' Loading by ProposalID 75101 fills this object's fields and its lines.
        loRead.GetChallanRecord(75101)
        Assert.Equal(loNew.ChallanId, loRead.ChallanId)
        Assert.Equal("CH/1", loRead.ChallanNo)
        Assert.Equal(#4/10/2026#, loRead.Challandate)
        Assert.Equal(1500.0, loRead.TotalChallanAmount)
        ' Sorted, because the load order of the lines is not asserted.
        Assert.Equal({1000.0, 500.0}, loRead.BUDGETDETAILS.Cast(Of CALRERABudgetChallanDetails)().Select(Function(l) l.Amount).OrderByDescending(Function(a) a).ToArray())

        loRead.TotalChallanAmount = 1600
        loRead.ChallanStatus = CALRERAChallan.ChallanStatusEnum.Paid
        ' The new total and the Paid status are saved together.
        loRead.updateCALRERAChallan()
        ' A paid challan loads as paid, and stays so when another field is saved.
        Dim loAgain As New CALRERAChallan
        loAgain.GetChallanRecord(75101)
        Assert.Equal(CALRERAChallan.ChallanStatusEnum.Paid, loAgain.ChallanStatus)
        loAgain.BranchName = "Camp"
        ' Only BranchName changes here, and the filtered read below still finds the challan as
        ' Paid with the 1600 total.
        loAgain.updateCALRERAChallan()
        ' Every filter is given at once: proposal, challan key, a comma list of types, challan
        ' number and payment status.
        Dim loPaid As DataSet = New CALRERAChallan().GetChallanRecord(75101, loNew.ChallanId, "Normal,Penalty", "CH/1", miPaymentDue:=CALRERAChallan.ChallanStatusEnum.Paid)
        Assert.Equal(1600.0, loPaid.Tables(0).Rows(0)("TotalChallanAmount"))
        Assert.Equal("Camp", loPaid.Tables(0).Rows(0)("BranchName"))
        ' No challan matches: the set comes back empty.
        Assert.Empty(New CALRERAChallan().GetChallanRecord(75101, miPaymentDue:=CALRERAChallan.ChallanStatusEnum.UnPaid).Tables(0).Rows)
    End Sub

    <Fact>
    Public Sub BudgetLine_CreateListAndUpdate()
        Dim loLine As CALRERABudgetChallanDetails = NewLine(1003, 250)
        loLine.ChallanID = 75201
        loLine.CreateBudgetDetails()
        loLine.Amount = 300
        loLine.updateCALRERABudgetChallan()

        Dim laLines As ArrayList = New CALRERABudgetChallanDetails().getBudgetDetails(75201)
        Dim loRead As CALRERABudgetChallanDetails = laLines.Cast(Of CALRERABudgetChallanDetails)().Single()
        Assert.Equal(1003, loRead.BudgetID)
        Assert.Equal(300.0, loRead.Amount)
        Assert.Equal(10.0, loRead.Area)
    End Sub

    <Fact>
    Public Sub ChallanRecord_SortsBothWaysAndFiltersADateRange()
        Dim loFirst As CALRERAChallan = NewChallan(75301, "CH/31", #5/10/2031#, NewLine(1001, 100))
        Dim loSecond As CALRERAChallan = NewChallan(75301, "CH/32", #6/10/2031#, NewLine(1001, 200))

        Dim loDescending As New CALRERAChallan
        ' Descending on the default column gives the June challan first, and the object itself
        ' takes the fields of that first row, CH/32.
        Assert.Equal({loSecond.ChallanId, loFirst.ChallanId}, IDs(loDescending.GetChallanRecord(75301, SortBy:=SortOrder.Descending), "ChallanId"))
        Assert.Equal("CH/32", loDescending.ChallanNo)
        Assert.Equal({loFirst.ChallanId, loSecond.ChallanId}, IDs(New CALRERAChallan().GetChallanRecord(75301, SortBy:=SortOrder.Ascending), "ChallanId"))
        ' Sorting on the total, 200 before 100, gives the same order.
        Assert.Equal({loSecond.ChallanId, loFirst.ChallanId}, IDs(New CALRERAChallan().GetChallanRecord(75301, psSortOnColumn:="TotalChallanAmount", SortBy:=SortOrder.Descending), "ChallanId"))

        ' A new object, with no proposal of its own, filters on the date range alone.
        Assert.Equal({loFirst.ChallanId}, IDs(New CALRERAChallan().GetChallanRecord(-1, pdtFromDate:=#5/1/2031#, pdtToDate:=#5/31/2031#), "ChallanId"))
    End Sub

    <Fact>
    Public Sub Challan_FailingSavesRollBackAndThrow()
        ' NaN is not a number the database takes, so the second line's insert fails.
        Dim loChallan As New CALRERAChallan With {.ProposalID = 75401, .ChallanNo = "CH/41"}
        loChallan.BUDGETDETAILS.AddRange({NewLine(1001, 100), NewLine(1002, Double.NaN)})
        ' The checks below find neither the challan nor any line under the key it was given, so
        ' nothing of the failed save stays.
        Assert.ThrowsAny(Of Exception)(Function() loChallan.CreateCALRERAChallan())
        Assert.Equal(0, Rows("SELECT * FROM BPTMC_TemplateChallan WHERE ProposalID = 75401").Count)
        Assert.Equal(0, Rows("SELECT * FROM BPTMC_ChallanBudgetDetails WHERE ChallanID = " & loChallan.ChallanId).Count)

        Dim loSaved As CALRERAChallan = NewChallan(75402, "CH/42", #4/1/2026#, NewLine(1001, 100))
        loSaved.TotalChallanAmount = Double.NaN
        Assert.ThrowsAny(Of Exception)(Function() loSaved.updateCALRERAChallan())
        ' The failed update leaves the stored total at the 100 that NewChallan saved.
        Assert.Equal(100.0, Scalar("SELECT TotalChallanAmount FROM BPTMC_TemplateChallan WHERE ProposalID = 75402"))
    End Sub

    <Fact>
    Public Sub ReconcilChallan_CreateUpdateLoadAndList()
        Dim laSrNos As New List(Of Long)
        For Each ldAmount As Double In {700, 900}
            Dim loNew As New CALRERAReconcilChallan
            ' The ChallanIds come to 75500 + 700 = 76200 and 75500 + 900 = 76400, which the loads
            ' and lists below use.
            loNew.ChallanId = 75500 + CLng(ldAmount)
            loNew.ProposalID = 75501
            loNew.ChallanNo = "RC/" & ldAmount
            loNew.ChallanAmount = ldAmount
            loNew.ChallanDate = #7/1/2026#
            ' Create returns the SrNo that the database gave the row, and the later row gets the
            ' larger one.
            laSrNos.Add(loNew.Create())
        Next
        Assert.True(laSrNos(1) > laSrNos(0))

        Dim loRead As New CALRERAReconcilChallan
        ' Loaded by ChallanId, 76200 is the 700 row, so its SrNo is the first one returned.
        loRead.getReconcilationChallanByID(76200)
        Assert.Equal(laSrNos(0), loRead.SrNo)
        Assert.Equal("RC/700", loRead.ChallanNo)
        loRead.ReceiptNo = "R-17"
        loRead.ChallanAmount = 1000
        loRead.ReconcileDate = #7/5/2026#
        ' Update stores the receipt number, amount and reconcile date, which are read back below.
        loRead.Update()
        Dim loAgain As New CALRERAReconcilChallan
        loAgain.getReconcilationChallanByID(76200)
        Assert.Equal("R-17", loAgain.ReceiptNo)
        Assert.Equal(#7/5/2026#, loAgain.ReconcileDate)

        ' RC/900 sorts after RC/700, so descending by ChallanNo puts 76400 first. With no column
        ' and no order given, the rows come as 76200, 76400.
        Assert.Equal({76400L, 76200L}, IDs(loAgain.GetReconciliationChallan(75501, "ChallanNo", SortOrderEnum.DESCENDING), "ChallanId"))
        Assert.Equal({76200L, 76400L}, IDs(loAgain.GetReconciliationChallan(75501), "ChallanId"))
        ' An unknown sort column makes the call throw rather than return Nothing.
        Assert.ThrowsAny(Of Exception)(Function() loAgain.GetReconciliationChallan(75501, "NoSuchColumn"))
    End Sub

    <Fact>
    Public Sub ReconcilChallan_FailedCreateLeavesLaterSavesCommitted()
        ' NaN is not a number the database takes, so this insert fails.
        Dim loBad As New CALRERAReconcilChallan With {.ChallanId = 75601, .ProposalID = 75601, .ChallanAmount = Double.NaN}
        ' The data source's single shared connection carries any open transaction into later
        ' statements, so a failed Create that left one open would keep loGood's row from other
        ' connections.
        Assert.ThrowsAny(Of Exception)(Function() loBad.Create())
        Dim loGood As New CALRERAReconcilChallan With {.ChallanId = 75602, .ProposalID = 75601, .ChallanAmount = 10}
        loGood.Create()

        ' Read on a connection of its own, which sees only what was committed.
        Using loOther As New Npgsql.NpgsqlConnection(System.Configuration.ConfigurationManager.ConnectionStrings("TCDataSource").ConnectionString)
            loOther.Open()
            Dim loCount As New Npgsql.NpgsqlCommand("SELECT count(*) FROM BPTMC_ReconcilChallan WHERE ProposalID = 75601", loOther)
            ' count(*) comes back as a PostgreSQL bigint, so the expected value is the Long 1L,
            ' which is loGood's row alone.
            Assert.Equal(1L, loCount.ExecuteScalar())
        End Using
    End Sub

End Class
