Imports RALNETEC.BPAMS.CALRERA.FORMTEMPLATES
Imports RALNETEC.DataAccess

' Uses the library as the host program does: saves a proposal appendix A and reads it back, then
' prints the fee table worked out from the rule rows that it stores first.
Module Program

    Sub Main()
        Dim loProposal As New CALRERAProposalAppendixA
        loProposal.Title = "Residential building on plot 12"
        loProposal.ApplicantName = "A. Patil"
        loProposal.PlotArea = 650
        loProposal.ProposalDate = #3/1/2026#
        ' Saving the proposal leaves its key in ProposalID, and the read below uses that key to
        ' load a fresh object from the stored row.
        loProposal.CreateProposalAnnexureA()

        Dim loSaved As New CALRERAProposalAppendixA
        loSaved.getCALRERAProposalAppendixA(1, loProposal.ProposalID)
        ' The date prints as yyyy-MM-dd, so the literal 3/1/2026, which is 1 March, shows as
        ' 2026-03-01.
        Console.WriteLine("Proposal {0}: {1}, applicant {2}, plot area {3}, inward {4:yyyy-MM-dd}", loSaved.ProposalID, loSaved.Title, loSaved.ApplicantName, loSaved.PlotArea, loSaved.ProposalDate)

        clsDataAccessFunctions.UpdateData("INSERT INTO BPTMC_BudgetMaster (ID, BudgetHead, Description, SortID) VALUES " &
            "(1001, '0030', 'Scrutiny fee', 1), (1002, '0031', 'Development charges', 2), (1009, '0039', 'Labour welfare cess', 3)", "TCDataSource")
        ' With the plot area of 650, head 1001 takes its second row and gives 650 × 3 = 1950,
        ' above its minimum of 1000. Head 1002 comes to 650 × 1.5 × 40 + 500 = 39500, under its
        ' maximum of 100000. Head 1009 has rate 0.
        clsDataAccessFunctions.UpdateData("INSERT INTO BPTMC_ChargesCalculation (ChargesType, Condition, Area, Rate, DefaultAmt, MINimum, MAXimum) VALUES " &
            "(1001, ':GPA: <= 500', ':GPA:', 2, 0, '1000', '0'), (1001, ':GPA: > 500', ':GPA:', 3, 0, '1000', '0'), " &
            "(1002, ':GPA: > 0', ':GPA: * :FSIR:', 40, 500, '0', '100000'), (1009, '1 = 1', ':GPA:', 0, 0, '0', '0')", "TCDataSource")

        Dim loCharges As New CALRERAChargesCalculation
        loCharges.GrossPlotArea = loSaved.PlotArea
        loCharges.ProposedFSIResidentail = 1.5
        Console.WriteLine("{0,-6} {1,-22} {2,10} {3,6} {4,10}", "ID", "Head", "Area", "Rate", "Amount")
        For Each loRow As DataRow In loCharges.CalculateLORRETORCharges().Tables(0).Rows
            ' Only the text before the first carriage return of Description is printed, which is
            ' the head's name, and not the working that follows it.
            Console.WriteLine("{0,-6} {1,-22} {2,10} {3,6} {4,10}", loRow("ID"), CStr(loRow("Description")).Split(CChar(vbCr))(0), loRow("Area"), loRow("Rate"), loRow("Amount"))
        Next
    End Sub

End Module
