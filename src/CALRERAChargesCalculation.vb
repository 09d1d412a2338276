' Computes fee amounts for building-proposal charge heads from rule rows stored in the database.
' Callers store the proposal figures through the write-only properties and then call
' CalculateLORRETORCharges. It walks every budget head and asks getCalculateChargesCALRERA for
' each one, which passes those figures to CalculateCharges as name/value token pairs.
' CalculateCharges loads the rule rows for one charge type, puts the values in place of the tokens
' in each row's expressions, evaluates them, and hands the first row that applies to calcFinal.
' calcFinal prices it as area times rate plus a default amount, held within a minimum and a
' maximum. The figures and a readable trace come back through the shared Area, Rate and
' strDescription members, so calls on one instance must run one at a time.
Imports RALNETEC.DataAccess

Public Class CALRERAChargesCalculation
    ''' <summary>
    ''' Rule rows for the charge type that CalculateCharges queried most recently; each query
    ''' replaces them.
    ''' </summary>
    Private ayRst As DataTable
    Private ayRstTmp As DataTable
    ''' <summary>
    ''' Trace text shared by CalculateCharges and calcFinal. CalculateCharges restarts it from the
    ''' head description on every successful query, each evaluated row appends its condition, and
    ''' calcFinal appends the arithmetic.
    ''' </summary>
    Private strDescription As String
    ''' <summary>
    ''' Proposal type that CalculateLORRETORCharges passes for every head; it is set through
    ''' ProposalType.
    ''' </summary>
    Private miPtype As enProposalType
    Private mdGrossPlotArea As Double
    Private mdNETPLOTAREA As Double
    Private mdRoadWindingArea As Double
    Private mdBuildingHeight As Double
    Private mdTDRArea As Double
    Private mdDEMOLITIONArea As Double
    Private mdTEMPORARYCONST As Double
    Private mdPROPOSEDFSI As Double
    Private mdSUBSTRUCTURE_NO As Double
    Private mdSPEC_USE_PREMIUM As Double
    Private mdSTAIRCASE As Double
    Private mdPODIUM As Double

    ''' <summary>
    ''' Area and rate of the row calcFinal priced last. They keep their old values when no rule row
    ''' applies, which is why CalculateLORRETORCharges sets them to zero before each head.
    ''' </summary>
    Private mdAreaCal As Double = 0
    Private mdRateCal As Double = 0
    Private mdBuildUpAreaBalcony As Double
    Private mdBuildUpAreaItoR As Double
    Private mdIndustrialUnitNo As Double

    Private mdBalConyResidential As Double
    Private mdBalConycommercial As Double
    Private mdBalConyIndustrial As Double
    Private mdBalConySpecial As Double

    Private mdProposedFSIResidentail As Double
    Private mdProposedFSICommercial As Double
    Private mdProposedFSIIndustrail As Double
    Private mdProposedFSIEducational As Double
    Private mdProposedFSIAssembly As Double
    Private mdProposedFSIGovernment As Double
    Private mdProposedFSIBusiness As Double
    Private mdProposedFSIUtility As Double
    Private mdProposedFSIStorage As Double
    Private mdProposedFSIInstitute As Double

    Public Enum enTDRZone
        A = 1
        B = 2
        C = 3
        D1 = 4
        D2 = 5
        D3 = 6
        D4 = 7

    End Enum

    Public Enum enChallanType
        NormalChallan = 1
        RadaRodaChallan = 2
    End Enum

    Public Enum enProposalType
        Residential = 1
        Commercial = 2
        Resi_Comm = 3
        Industrial = 4
        Educational = 5
        Assembly_ = 6
        Institutional = 7
        Mercantile = 8
        Govt_semi_public_pvt_Business = 9
        Utility_services = 10
        Storage = 11
        AccommodationReservation = 12
        Registered_co_op_hsg_Society = 13
    End Enum

    ''' <summary>
    ''' Entry point for callers that pass figures directly instead of through properties. Each
    ''' argument becomes the value of a short token (PT, PA, BA and so on), always in pairs, so
    ''' CalculateCharges accepts the list. Boolean flags go into expressions as the text True or
    ''' False, so rules must compare against that text.
    ''' </summary>
    Public Function getCalculateCharges(ByVal miChargesType As Long, ByRef msDescription As String, ByVal miProposalType As Integer, Optional ByVal mdPlotArea As Double = 0, Optional ByVal mdBuildUpArea As Double = 0, Optional ByVal miMonth As Integer = 0, Optional ByVal mbRulerArea As Boolean = False, Optional ByVal mbOtherArea As Boolean = False, Optional ByVal mbIsIncreaseInCarpet As Boolean = False, Optional ByVal mdProposalUnit As Double = 0, Optional ByVal mdBuildingHeight As Double = 0, Optional ByVal mdRoadWindingArea As Double = 0) As Double
        Return CalculateCharges(miChargesType, msDescription _
       , "PT", miProposalType _
        , "PA", mdPlotArea _
        , "BA", mdBuildUpArea _
        , "M", miMonth _
        , "RA", mbRulerArea _
        , "OA", mbOtherArea _
        , "IC", mbIsIncreaseInCarpet _
        , "PU", mdProposalUnit _
        , "BH", mdBuildingHeight _
        , "RW", mdRoadWindingArea _
         )

    End Function

    ''' <summary>
    ''' Each write-only property below only stores its value; nothing is computed until a
    ''' calculation method reads the field.
    ''' </summary>
    Public WriteOnly Property ProposalType() As enProposalType
        Set(ByVal value As enProposalType)
            miPtype = value
        End Set
    End Property

    Public WriteOnly Property GrossPlotArea() As Double
        Set(ByVal value As Double)
            mdGrossPlotArea = value
        End Set
    End Property

    Public WriteOnly Property NETPLOTAREA() As Double
        Set(ByVal value As Double)
            mdNETPLOTAREA = value
        End Set
    End Property

    Public WriteOnly Property RoadWindingArea() As Double
        Set(ByVal value As Double)
            mdRoadWindingArea = value
        End Set
    End Property

    Public WriteOnly Property BuildingHeight() As Double
        Set(ByVal value As Double)
            mdBuildingHeight = value
        End Set
    End Property

    Public WriteOnly Property TDRArea() As Double
        Set(ByVal value As Double)
            mdTDRArea = value
        End Set
    End Property


    Public WriteOnly Property DEMOLITIONArea() As Double
        Set(ByVal value As Double)
            mdDEMOLITIONArea = value
        End Set
    End Property


    Public WriteOnly Property TEMPORARYCONST() As Double
        Set(ByVal value As Double)
            mdTEMPORARYCONST = value
        End Set
    End Property

    Public WriteOnly Property SUBSTRUCTURE_NO() As Double
        Set(ByVal value As Double)
            mdSUBSTRUCTURE_NO = value
        End Set
    End Property

    Public WriteOnly Property SPEC_USE_PREMIUM() As Double
        Set(ByVal value As Double)
            mdSPEC_USE_PREMIUM = value
        End Set
    End Property

    Public WriteOnly Property STAIRCASE() As Double
        Set(ByVal value As Double)
            mdSTAIRCASE = value
        End Set
    End Property

    Public WriteOnly Property PODIUM() As Double
        Set(ByVal value As Double)
            mdPODIUM = value
        End Set
    End Property

    ''' <summary>
    ''' Readable and writable so that CalculateLORRETORCharges can reset it and read it back;
    ''' calcFinal writes the area it priced.
    ''' </summary>
    Public Property Area() As Double
        Get
            Return mdAreaCal
        End Get
        Set(ByVal Value As Double)
            mdAreaCal = Value
        End Set
    End Property

    Public Property Rate() As Double
        Get
            Return mdRateCal
        End Get
        Set(ByVal Value As Double)
            mdRateCal = Value
        End Set
    End Property

    Public WriteOnly Property ITOR() As Double
        Set(ByVal value As Double)
            mdBuildUpAreaItoR = value
        End Set
    End Property

    Public WriteOnly Property INDUNIT_NO() As Double
        Set(ByVal value As Double)
            mdIndustrialUnitNo = value
        End Set
    End Property
   

    Public WriteOnly Property BalConyResidential() As Double
        Set(ByVal value As Double)
            mdBalConyResidential = value
        End Set
    End Property


    Public WriteOnly Property BalConycommercial() As Double
        Set(ByVal value As Double)
            mdBalConycommercial = value
        End Set
    End Property


    Public WriteOnly Property BalConyIndustrial() As Double
        Set(ByVal value As Double)
            mdBalConyIndustrial = value
        End Set
    End Property


    Public WriteOnly Property BalConySpecial() As Double
        Set(ByVal value As Double)
            mdBalConySpecial = value
        End Set
    End Property


    Public WriteOnly Property ProposedFSIResidentail() As Double
        Set(ByVal value As Double)
            mdProposedFSIResidentail = value
        End Set
    End Property


    Public WriteOnly Property ProposedFSICommercial() As Double
        Set(ByVal value As Double)
            mdProposedFSICommercial = value
        End Set
    End Property


    Public WriteOnly Property ProposedFSIIndustrail() As Double
        Set(ByVal value As Double)
            mdProposedFSIIndustrail = value
        End Set
    End Property


    Public WriteOnly Property ProposedFSIEducational() As Double
        Set(ByVal value As Double)
            mdProposedFSIEducational = value
        End Set
    End Property


    Public WriteOnly Property ProposedFSIAssembly() As Double
        Set(ByVal value As Double)
            mdProposedFSIAssembly = value
        End Set
    End Property


    Public WriteOnly Property ProposedFSIGovernment() As Double
        Set(ByVal value As Double)
            mdProposedFSIGovernment = value
        End Set
    End Property


    Public WriteOnly Property ProposedFSIBusiness() As Double
        Set(ByVal value As Double)
            mdProposedFSIBusiness = value
        End Set
    End Property


    Public WriteOnly Property ProposedFSIUtility() As Double
        Set(ByVal value As Double)
            mdProposedFSIUtility = value
        End Set
    End Property


    Public WriteOnly Property ProposedFSIStorage() As Double
        Set(ByVal value As Double)
            mdProposedFSIStorage = value
        End Set
    End Property


    Public WriteOnly Property ProposedFSIInstitute() As Double
        Set(ByVal value As Double)
            mdProposedFSIInstitute = value
        End Set
    End Property

    ''' <summary>
    ''' Returns one DataSet with a table of ID, Description, Area, Rate and Amount, one row per fee
    ''' head. Any exception is logged and rethrown.
    ''' </summary>
    Public Function CalculateLORRETORCharges() As DataSet
        Dim strDesc As String
        Dim strTempDesc As String
        Dim oBudgetMaster As CALRERABudgetChallanDetails
        Dim oDataSet As DataSet
        Dim odtResult As DataTable
        Dim odtCheck As DataTable

        oBudgetMaster = New CALRERABudgetChallanDetails
        oDataSet = New DataSet
        odtResult = New DataTable

        Dim mdAmt As Double
        Dim mdTempAmt As Double
        Dim mdArea As Double
        Dim mdRate As Double
        Dim i As Integer, iRowCount As Integer

        Try
            ' Loads the budget heads sorted ascending by SortID, so the result rows keep that
            ' order.
            odtCheck = oBudgetMaster.GetBudgetMaster("ALL", "ALL", -1, "ALL", "ALL", -1, " SortID ", System.Windows.Forms.SortOrder.Ascending).Tables(0)
            iRowCount = odtCheck.Rows.Count
            ' With no heads the DataSet still gets a table, but one with no columns and no rows.
            If iRowCount > 0 Then
                With odtResult
                    .Columns.Add(New DataColumn("ID", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("Description", Type.GetType("System.String")))
                    .Columns.Add(New DataColumn("Area", Type.GetType("System.Decimal")))
                    .Columns.Add(New DataColumn("Rate", Type.GetType("System.Decimal")))
                    .Columns.Add(New DataColumn("Amount", Type.GetType("System.Decimal")))
                End With
                Dim ay As DataRow
                For i = 0 To iRowCount - 1
                    ay = odtCheck.Rows(i)
                    ' Each head starts from its own budget description and no figures. A rule
                    ' row that applies hands back its description and sets Area and Rate.
                    strDesc = ay("Description")
                    Me.Area = 0
                    Me.Rate = 0
                    mdAmt = getCalculateChargesCALRERA(CLng(ay("ID")), strDesc, miPtype)
                    ' The row keeps these figures of its own head; the call for 1111 below sets
                    ' Area and Rate again.
                    mdArea = Me.Area
                    mdRate = Me.Rate
                    ' Head 1007 also absorbs charge type 1111. A positive 1111 amount is added to
                    ' a positive 1007 amount, or replaces a 1007 amount of 0 or -1. Example: 1007
                    ' gives -1 because it has no rules and 1111 gives 2500, so the row shows 2500.
                    ' Area, Rate and Description still come from 1007, because strTempDesc
                    ' receives the 1111 trace.
                    If ay("ID") = 1007 Then
                        mdTempAmt = getCalculateChargesCALRERA(1111, strTempDesc, miPtype)
                        If mdTempAmt > 0 Then
                            If mdAmt > 0 Then
                                mdAmt += mdTempAmt
                            Else
                                mdAmt = mdTempAmt
                            End If
                        End If

                    End If


                    ' Heads 1001 to 1008 always get a row, with a -1 failure shown as 0. Any other
                    ' head appears only when its amount is positive.
                    If mdAmt > 0 Or (ay("ID") >= 1001 And ay("ID") <= 1008) Then
                        If mdAmt < 0 Then
                            mdAmt = 0
                        End If
                        Dim row As DataRow
                        row = odtResult.NewRow

                        row.BeginEdit()

                        row("ID") = ay("ID")
                        row("Description") = strDesc
                        row("Area") = mdArea
                        row("Rate") = mdRate
                        row("Amount") = mdAmt

                        row.EndEdit()

                        odtResult.Rows.Add(row)

                        ' Marks the added row Unchanged, so the returned table carries no pending
                        ' additions.
                        row.AcceptChanges()

                    End If

                    ay = Nothing
                Next i
            End If
            oDataSet.Tables.Add(odtResult)
            Return oDataSet
        Catch ex As Exception
            ' Logs under this class's name and rethrows the same exception; the Finally block only
            ' drops the reference.
            clsFunctions.ErrorLog(Today(), "RALNETEC.BPAMS.FormTemplates.CALRERA", "CALRERAChargesCalculation", "CalculateLORRETORCharges", ex.Message)
            Throw
        Finally
            oBudgetMaster = Nothing

        End Try


    End Function


    ''' <summary>
    ''' Feeds the property-backed fields as tokens. The properties must be set before
    ''' CalculateLORRETORCharges runs, and fields never set are substituted as 0.
    ''' </summary>
    Public Function getCalculateChargesCALRERA(ByVal mlBudgetID As Long, ByRef msDescription As String, ByVal miProposalType As enProposalType) As Double

        ' These token names differ from those in getCalculateCharges (GPA here, PA there). A rule
        ' written for one entry point finds no match from the other and keeps its raw :NAME: text.
        Return CalculateCharges(mlBudgetID, msDescription _
                              , "BU", miProposalType _
                              , "GPA", mdGrossPlotArea _
                              , "BAB", mdBuildUpAreaBalcony _
                              , "BAIR", mdBuildUpAreaItoR _
                              , "INO", mdIndustrialUnitNo _
                              , "FSI", mdPROPOSEDFSI _
                              , "DA", mdDEMOLITIONArea _
                              , "TC", mdTEMPORARYCONST _
                              , "SNO", mdSUBSTRUCTURE_NO _
                              , "BH", mdBuildingHeight _
                              , "BR", mdBalConyResidential _
                              , "BC", mdBalConycommercial _
                              , "BI", mdBalConyIndustrial _
                              , "BS", mdBalConySpecial _
                              , "FSIR", mdProposedFSIResidentail _
                              , "FSIC", mdProposedFSICommercial _
                              , "FSII", mdProposedFSIIndustrail _
                              , "FSIE", mdProposedFSIEducational _
                              , "FSIA", mdProposedFSIAssembly _
                              , "FSIG", mdProposedFSIGovernment _
                              , "FSIB", mdProposedFSIBusiness _
                              , "FSIU", mdProposedFSIUtility _
                              , "FSIS", mdProposedFSIStorage _
                              , "FSIIN", mdProposedFSIInstitute _
                               )

    End Function

    ''' <summary>
    ''' Returns the priced amount of the first rule row that applies. It returns -1 when the pairs
    ''' are unbalanced, when no rule row exists or when an exception is caught. It returns 0 when
    ''' rows exist but none applies, and in that case strDesc, Area and Rate are left untouched.
    ''' </summary>
    Public Function CalculateCharges(ByVal miChargesType As Long, ByRef strDesc As String, ByVal ParamArray pvFlagValue() As Object) As Double
        Dim ssqlString As String
        Dim iLastIndex As Integer
        Dim i As Integer
        Dim j As Integer
        Dim strArea As String
        Dim strMin As String
        Dim strMax As String
        Dim strTempCon As String
        Dim strTempAreaCalc As String
        Dim Min As Double
        Dim Max As Double
        Dim mdDefalutAmt As Double
        Dim mdRateAmt As Double
        Dim strUpperCondition As String

        Dim mdCondition As Double
        Dim mdArea As Double


        Try
            iLastIndex = UBound(pvFlagValue)

            ' pvFlagValue holds name/value pairs, so its upper bound must be odd. Five elements
            ' give an upper bound of 4, which is rejected. An empty array gives -1, and -1 Mod 2
            ' is -1, so it passes and no token is replaced.
            If iLastIndex Mod 2 = 0 Then
                CalculateCharges = -1
                Exit Function
            End If


            ssqlString = "Select ChargesType, isnull(Condition,'') aS Condition  , Area, Rate, DefaultAmt, MINimum , MAXimum from BPTMC_ChargesCalculation where ChargesType = " & miChargesType

            ' Joins each rule row to its budget head to get the description. The LEFT JOIN keeps
            ' rule rows that have no matching head.
            ssqlString = " SELECT BPTMC_ChargesCalculation.ChargesType, ISNULL(BPTMC_ChargesCalculation.Condition, '') AS Condition, BPTMC_ChargesCalculation.Area, " & _
                         " BPTMC_ChargesCalculation.Rate, BPTMC_ChargesCalculation.DefaultAmt, BPTMC_ChargesCalculation.MINimum, " & _
                         " BPTMC_ChargesCalculation.MAXimum,  " & _
                         " BPTMC_BudgetMaster.Description " & _
                         " FROM         BPTMC_ChargesCalculation LEFT OUTER JOIN " & _
                         " BPTMC_BudgetMaster ON BPTMC_ChargesCalculation.ChargesType = BPTMC_BudgetMaster.ID " & _
                         " where BPTMC_ChargesCalculation.ChargesType = " & miChargesType


            ayRst = clsDataAccessFunctions.GetData(ssqlString, "", Nothing, "TCDataSource").Tables(0)

            If ayRst.Rows.Count <= 0 Then
                CalculateCharges = -1
                Exit Function
            Else
                ' Only the first row's description heads the trace; every later row appends below
                ' it.
                strDescription = ayRst.Rows(0)("Description") & vbCrLf
                For j = 0 To (ayRst.Rows.Count - 1)
                    Dim ay As DataRow
                    ay = ayRst.Rows(j)
                    strUpperCondition = ay("Condition")
                    strArea = ay("Area")

                    strMin = ay("MINimum")
                    strMax = ay("MAXimum")
                    strTempCon = strUpperCondition
                    strTempAreaCalc = strArea

                    ' Each token is wrapped in colons before it is replaced, so :FSI: does not
                    ' touch :FSIR: or :FSIIN:. Example: with the pair GPA and 1200, the condition
                    ' ":GPA: > 1000" becomes "1200 > 1000". A token that has no pair stays in the
                    ' text as written.
                    For i = 0 To iLastIndex Step 2
                        strTempCon = Replace(strTempCon, ":" & pvFlagValue(i) & ":", pvFlagValue(i + 1))
                        strTempAreaCalc = Replace(strTempAreaCalc, ":" & pvFlagValue(i) & ":", pvFlagValue(i + 1))
                        strMin = Replace(strMin, ":" & pvFlagValue(i) & ":", pvFlagValue(i + 1))
                        strMax = Replace(strMax, ":" & pvFlagValue(i) & ":", pvFlagValue(i + 1))
                    Next

                    ' A blank area expression is priced as 0, so such a row yields only its
                    ' default amount, subject to the minimum and maximum.
                    If Len(Trim(strTempAreaCalc)) = 0 Then
                        strTempAreaCalc = "0"
                    End If
                    e_eval(strTempCon, mdCondition)


                    ' The condition counts as true only when its result equals -1, the Visual
                    ' Basic value of True; any other number is logged as false.
                    If mdCondition = -1 Then
                        strDescription = strDescription & vbCrLf & "CONDITION : " & strTempCon & " = TRUE"
                    Else
                        strDescription = strDescription & vbCrLf & "CONDITION : " & strTempCon & " = FALSE"
                    End If

                    e_eval(strTempAreaCalc, mdArea)
                    e_eval(strMax, Max)
                    e_eval(strMin, Min)
                    mdRateAmt = 0
                    mdDefalutAmt = 0
                    ' Rate and DefaultAmt are read only when they are non-blank; otherwise they
                    ' stay 0 for this row.
                    If Len(Trim(ay("Rate"))) > 0 Then
                        mdRateAmt = ay("Rate")
                    End If
                    If Len(Trim(ay("DefaultAmt"))) > 0 Then
                        mdDefalutAmt = ay("DefaultAmt")
                    End If

                    ' Rows are tried in the order they come back. A row with a blank condition
                    ' always applies, so any row after it is never reached. A false condition
                    ' moves on to the next row, and the first row that applies ends the function.
                    If Len(Trim(strUpperCondition)) > 0 Then
                        If mdCondition = -1 Then
                            strDescription = strDescription & vbCrLf & "Plot Area = " & mdArea & " [" & strTempAreaCalc & "]"
                            strDescription = strDescription & vbCrLf & "Rate = " & mdRateAmt
                            strDescription = strDescription & vbCrLf & "Default Amount = " & mdDefalutAmt
                            strDescription = strDescription & vbCrLf & "Minimum = " & Min
                            strDescription = strDescription & vbCrLf & "Maximum = " & Max

                            CalculateCharges = calcFinal(mdArea, mdRateAmt, mdDefalutAmt, Min, Max)
                            strDesc = strDescription
                            Exit Function
                        End If

                    Else
                        CalculateCharges = calcFinal(mdArea, mdRateAmt, mdDefalutAmt, Min, Max)
                        strDesc = strDescription
                        Exit Function
                    End If
                    ay = Nothing
                Next

            End If

        Catch ex As Exception
            ' Any exception raised in this method is logged and reported as -1 rather than
            ' rethrown, unlike in CalculateLORRETORCharges.
            clsFunctions.ErrorLog(Today(), "LORRETORFormTemplates", "LORRETORChargesCalculation ", "CalculateCharges", ex.Message)
            CalculateCharges = -1

        End Try

    End Function

    ''' <summary>
    ''' Example: area 100, rate 5 and default 50 give 550. A minimum of 1000 lifts it to 1000, and a
    ''' maximum of 800 then lowers it to 800, because the maximum check runs second. A minimum or
    ''' maximum of zero switches that bound off.
    ''' </summary>
    Private Function calcFinal(ByVal mdArea As Double, ByVal mdRate As Double, ByVal mdDefalutAmt As Double, ByVal mdMinAmt As Double, ByVal mdMaxAmt As Double) As Double
        Dim bMaxSet As Boolean
        Dim bMinSet As Boolean
        Dim lAmt As Object

        strDescription = strDescription & vbCrLf & "AMOUNT = (AREA * RATE) + DEFAULTAMOUNT "

        lAmt = mdArea * mdRate + mdDefalutAmt
        strDescription = strDescription & vbCrLf & "AMOUNT = (" & mdArea & "*" & mdRate & ") +" & mdDefalutAmt
        strDescription = strDescription & vbCrLf & "AMOUNT = " & lAmt

        If lAmt < mdMinAmt And mdMinAmt <> 0 Then
            lAmt = mdMinAmt
            bMinSet = True
        End If
        ' The line after each check is written whether or not the bound applied; the printed True
        ' or False tells which.
        strDescription = strDescription & vbCrLf & "CHECK (AMOUNT < MINIMUMAMOUNT OR MINIMUMAMOUNT <> 0 ) = " & bMinSet
        strDescription = strDescription & vbCrLf & " AMOUNT = MINIMUMAMOUNT "


        If lAmt > mdMaxAmt And mdMaxAmt <> 0 Then
            lAmt = mdMaxAmt
            bMaxSet = True

        End If

        strDescription = strDescription & vbCrLf & "CHECK (AMOUNT > MAXIMUMAMOUNT  OR MAXIMUMAMOUNT <> 0 ) = " & bMaxSet
        strDescription = strDescription & vbCrLf & " AMOUNT = MAXIMUMAMOUNT "


        strDescription = strDescription & vbCrLf & "RESULT = AMOUNT"
        strDescription = strDescription & vbCrLf & "RESULT = " & lAmt
        ' Publishes the figures used, which CalculateLORRETORCharges copies into the result row.
        Area = mdArea
        Rate = mdRate
        Return lAmt

    End Function
End Class
