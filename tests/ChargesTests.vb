Imports Xunit

Public Class ChargesTests

    ''' <summary>
    ''' Stores the rule rows of one charge type: condition, area, rate, fixed amount, minimum and
    ''' maximum each.
    ''' </summary>
    Private Shared Sub Rules(ByVal plType As Long, ByVal ParamArray paRows()() As Object)
        Exec("DELETE FROM BPTMC_ChargesCalculation WHERE ChargesType = " & plType)
        For Each laRow As Object() In paRows
            Exec(String.Format("INSERT INTO BPTMC_ChargesCalculation (ChargesType, Condition, Area, Rate, DefaultAmt, MINimum, MAXimum) VALUES ({0}, {1}, {2}, {3}, {4}, {5}, {6})",
                               plType, RALNETEC.DataAccess.clsFunctions.GetQuote(laRow(0), True), RALNETEC.DataAccess.clsFunctions.GetQuote(laRow(1)), laRow(2), laRow(3),
                               RALNETEC.DataAccess.clsFunctions.GetQuote(laRow(4)), RALNETEC.DataAccess.clsFunctions.GetQuote(laRow(5))))
        Next
    End Sub

    Private Shared Function Charge(ByVal plType As Long, ParamArray paPairs() As Object) As Double
        Return New CALRERAChargesCalculation().CalculateCharges(plType, "", paPairs)
    End Function

    <Fact>
    Public Sub OneCharge_FromTheProposalFigures()
        Rules(3001, {":PT: = 2", ":PA:", 5, 100, "0", "0"}, {":PT: = 1", ":PA: + :BA:", 3, 0, "0", "0"})
        Dim lsDescription As String = ""
        Assert.Equal(3 * (200 + 50.0), New CALRERAChargesCalculation().getCalculateCharges(3001, lsDescription, 1, 200, 50))
        Assert.Contains("CONDITION : 1 = 1 = TRUE", lsDescription)
        Assert.Equal(5 * 200 + 100.0, Charge(3001, "PT", 2, "PA", 200, "BA", 50))
    End Sub

    <Fact>
    Public Sub FeeTable_FromTheRuleRowsOfEveryHead()
        Exec("DELETE FROM BPTMC_BudgetMaster",
             "INSERT INTO BPTMC_BudgetMaster (ID, Description, SortID) VALUES (1001, 'Scrutiny fee', 1), (1003, 'Security deposit', 2), " &
             "(1007, 'Development charges', 3), (1009, 'Cess', 4), (1010, 'Nil head', 5)")
        Rules(1001, {":GPA: > 100", ":GPA:", 2, 0, "0", "0"})
        Rules(1003)
        Rules(1007, {"1 = 1", "10", 3, 0, "0", "0"})
        Rules(1111, {"1 = 1", "5", 4, 0, "0", "0"})
        Rules(1009, {Nothing, ":FSIR:", 100, 0, "0", "0"})
        Rules(1010, {"1 = 1", "0", 0, 0, "0", "0"})
        Dim loCharges As New CALRERAChargesCalculation
        loCharges.GrossPlotArea = 200
        loCharges.ProposedFSIResidentail = 1.5

        Dim loTable As DataTable = Nothing
        ClosingMessageBoxes(Sub() loTable = loCharges.CalculateLORRETORCharges().Tables(0))
        ' 1003 has no rule rows: its -1 shows as 0. 1111 is folded into 1007 (30 + 20). 1010
        ' comes to 0 and is left out, as heads past 1008 show only with an amount.
        Assert.Equal({"1001", "1003", "1007", "1009"}, loTable.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("ID"))).ToArray())
        Assert.Equal({400D, 0D, 50D, 150D}, loTable.Rows.Cast(Of DataRow)().Select(Function(r) CDec(r("Amount"))).ToArray())
        ' Each row shows its own head, and no figures where no rule row gave them.
        Dim laHeads As String() = {"Scrutiny fee", "Security deposit", "Development charges", "Cess"}
        For i As Integer = 0 To 3
            Assert.StartsWith(laHeads(i), CStr(loTable.Rows(i)("Description")))
        Next
        ' The blank-condition row of 1009 hands back its working too.
        Assert.Contains("RESULT = 150", CStr(loTable.Rows(3)("Description")))
        Assert.Equal({200D, 2D}, {CDec(loTable.Rows(0)("Area")), CDec(loTable.Rows(0)("Rate"))})
        Assert.Equal({0D, 0D}, {CDec(loTable.Rows(1)("Area")), CDec(loTable.Rows(1)("Rate"))})
        ' 1007 keeps the figures of its own rule, not those of the folded 1111.
        Assert.Equal({10D, 3D}, {CDec(loTable.Rows(2)("Area")), CDec(loTable.Rows(2)("Rate"))})
        Assert.Equal({1.5D, 100D}, {CDec(loTable.Rows(3)("Area")), CDec(loTable.Rows(3)("Rate"))})
    End Sub

    <Fact>
    Public Sub Rules_FirstTrueConditionDecidesAndBlankConditionApplies()
        Rules(3101, {":A: > 10", "1", 100, 0, "0", "0"}, {":A: > 5", "1", 200, 0, "0", "0"}, {":A: > 0", "1", 300, 0, "0", "0"})
        Assert.Equal(200.0, Charge(3101, "A", 7))
        Assert.Equal(100.0, Charge(3101, "A", 11))
        ' No row is true: rows exist, so the amount is 0, not -1.
        Assert.Equal(0.0, Charge(3101, "A", -1))

        ' A blank condition is still evaluated, which shows the evaluator's syntax message.
        Rules(3102, {":A: > 100", "1", 1, 0, "0", "0"}, {Nothing, "2", 10, 0, "0", "0"}, {"1 = 1", "1", 99, 0, "0", "0"})
        Dim ldAmount As Double
        Dim laBoxes As List(Of String) = ClosingMessageBoxes(Sub() ldAmount = Charge(3102, "A", 5))
        Assert.Equal(20.0, ldAmount)
        Assert.Equal({"syntax error, token = ''"}, laBoxes.ToArray())
    End Sub

    <Fact>
    Public Sub Rules_MinimumAndMaximumClampTheAmount()
        ' 250 x 10 + 500 = 3000 before the bounds; a bound of 0 is no bound.
        Rules(3201, {"1 = 1", "250", 10, 500, "0", "0"})
        Assert.Equal(3000.0, Charge(3201, "A", 1))
        Rules(3202, {"1 = 1", "250", 10, 500, ":A: * 1000", "0"})
        Assert.Equal(5000.0, Charge(3202, "A", 5))
        ' The maximum is applied after the minimum, so it wins.
        Rules(3203, {"1 = 1", "250", 10, 500, "5000", ":A: - 1000"})
        Assert.Equal(4000.0, Charge(3203, "A", 5000))
    End Sub

    <Fact>
    Public Sub Rules_TokensAndBadArguments()
        ' :FSI: is not found inside :FSIR:, whatever order the pairs come in.
        Rules(3301, {":FSIR: > :FSI:", ":FSIR: * 10 + :FSI:", 1, 0, "0", "0"})
        Assert.Equal(32.0, Charge(3301, "FSI", 2, "FSIR", 3))
        Assert.Equal(32.0, Charge(3301, "FSIR", 3, "FSI", 2))
        ' An odd-length name/value list, and a charge with no rule rows, give -1.
        Assert.Equal(-1.0, Charge(3301, "FSI", 2, "FSIR"))
        Assert.Equal(-1.0, Charge(3399, "FSI", 2))
    End Sub

    <Fact>
    Public Sub Rules_ExpressionPrecedenceAndFunctions()
        Dim laCases As New Dictionary(Of String, Double) From {
            {"2 + 3 * 4", 14}, {"-2 ^ 2", -4}, {"2 ^ 3 ^ 2", 64}, {"7.6 \ 2", 4}, {"7 mod 4 + 1", 4},
            {"(3 > 2) + (2 > 3)", -1}, {"(1 = 1) and (2 <> 2)", 0}, {"not (1 >= 2)", -1},
            {"ceiling(2.1)", 3}, {"ceiling(4)", 4}, {"ceiling(-2.5)", -2}, {"abs(-6) + int(2.7) + sqr(9)", 11}}
        Dim liType As Long = 3400
        For Each loCase As KeyValuePair(Of String, Double) In laCases
            liType += 1
            Rules(liType, {"1 = 1", loCase.Key, 1, 0, "0", "0"})
            Assert.True(loCase.Value = Charge(liType, "A", 1), loCase.Key)
        Next

        Rules(3499, {"1 = 1", "foo(2) + 1", 1, 0, "0", "0"})
        Dim laBoxes As List(Of String) = ClosingMessageBoxes(Sub() Charge(3499, "A", 1))
        Assert.Equal({"undefined function 'foo'"}, laBoxes.ToArray())
    End Sub

End Class
