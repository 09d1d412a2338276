' Holds one plot's area figures for a proposal and moves them to and from BPTMC_AreaDetails, where
' a row is keyed by ProposalID together with PlotID. CreateAreaDetails gives the new plot the next
' PlotID within its proposal and inserts it. GetCALRERAAreaDetailsByID loads one row into the
' fields through Ini_CALRERAAreaDetails, and UpdateCALRERAAreaDetails writes those fields back.
' GetCALRERAAreaDetails returns every plot of a proposal, or sums per plot extract, without
' touching the fields. Writes run in a transaction on "TCDataSource"; errors are caught here, so
' callers see -1 or Nothing instead of an exception.
Imports RALNETEC.DataAccess.clsDataAccessFunctions
Imports RALNETEC.DataAccess.clsFunctions
Imports System.Data.SqlClient
#Region "CALRERA CLASS SECTION"

Public Class CALRERAAreaDetails

#Region "Class Variables"
    ''' <summary>
    ''' ProposalID and PlotID together identify one row, and PlotID is numbered separately within
    ''' each proposal.
    ''' </summary>
    Private mlProposalID As Long = 0
    Private mlPlotID As Long = 0
    Private md7_12_ExtractArea As Double = 0
    Private mdPopertyCardArea As Double = 0
    Private mdB_FormArea As Double = 0
    Private mdULC_Area As Double = 0
    Private mdConveyance_Deed_Area As Double = 0
    Private mdPAH_Area As Double = 0
    Private mdTILR_Measuring_Map As Double = 0
    Private mdMutation_Area As Double = 0
    ''' <summary>
    ''' There is no initializer, so this stays Nothing until PlotName is set or a row is loaded, and
    ''' it goes to GetQuote in that state.
    ''' </summary>
    Private msPlotName As String
    ''' <summary>
    ''' This is the plot extract the row belongs to; the grouped query joins it to
    ''' NT_PlotExtractDetails.PlotID and sums areas per value.
    ''' </summary>
    Private mlPlotExtractID As Long = 0
#End Region

#Region "Public Properties"
    Public Property PlotExtractID() As Long
        Get
            Return Me.mlPlotExtractID
        End Get
        Set(ByVal Value As Long)
            Me.mlPlotExtractID = Value
        End Set
    End Property
    Public Property ProposalID() As Long
        Get
            Return mlProposalID
        End Get
        Set(ByVal Value As Long)
            mlProposalID = Value
        End Set
    End Property

    Public Property PlotID() As Long
        Get
            Return mlPlotID
        End Get
        Set(ByVal Value As Long)
            mlPlotID = Value
        End Set
    End Property

    ''' <summary>
    ''' The column behind this is [7_12_ExtractArea], which must stay bracketed in every query
    ''' because its name starts with a digit.
    ''' </summary>
    Public Property a7_12_ExtractArea() As Double
        Get
            Return md7_12_ExtractArea
        End Get
        Set(ByVal Value As Double)
            md7_12_ExtractArea = Value
        End Set
    End Property

    Public Property PopertyCardArea() As Double
        Get
            Return mdPopertyCardArea
        End Get
        Set(ByVal Value As Double)
            mdPopertyCardArea = Value
        End Set
    End Property

    Public Property B_FormArea() As Double
        Get
            Return mdB_FormArea
        End Get
        Set(ByVal Value As Double)
            mdB_FormArea = Value
        End Set
    End Property

    Public Property ULC_Area() As Double
        Get
            Return mdULC_Area
        End Get
        Set(ByVal Value As Double)
            mdULC_Area = Value
        End Set
    End Property

    Public Property Conveyance_Deed_Area() As Double
        Get
            Return mdConveyance_Deed_Area
        End Get
        Set(ByVal Value As Double)
            mdConveyance_Deed_Area = Value
        End Set
    End Property

    Public Property PAH_Area() As Double
        Get
            Return mdPAH_Area
        End Get
        Set(ByVal Value As Double)
            mdPAH_Area = Value
        End Set
    End Property

    Public Property TILR_Measuring_Map() As Double
        Get
            Return mdTILR_Measuring_Map
        End Get
        Set(ByVal Value As Double)
            mdTILR_Measuring_Map = Value
        End Set
    End Property

    Public Property Mutation_Area() As Double
        Get
            Return mdMutation_Area
        End Get
        Set(ByVal Value As Double)
            mdMutation_Area = Value
        End Set
    End Property

    Public Property PlotName() As String
        Get
            Return Me.msPlotName
        End Get
        Set(ByVal Value As String)
            Me.msPlotName = Value
        End Set
    End Property
#End Region

#Region "Class Methods"

    ''' <summary>
    ''' There is no As clause, so the result is an Object: ProposalID on success and -1 on any
    ''' failure. As a side effect mlPlotID is left holding the new plot number, which callers read
    ''' through PlotID.
    ''' </summary>
    Public Function CreateAreaDetails()
        Dim blnTrans As Boolean
        Dim lsSql As String

        Try
            ' The same blnTrans value is handed to commit and rollback, so reading the current
            ' maximum and inserting the row happen in one transaction.
            blnTrans = BeginTrans("TCDataSource")

            lsSql = "Select isnull(MAX(PlotID),0) from BPTMC_AreaDetails where ProposalID = " & mlProposalID

            ' Example: proposal 42 already has PlotIDs 1 and 3, so MAX is 3 and the new plot gets
            ' 4. With no rows, isnull turns the empty MAX into 0, so the first plot gets 1.
            mlPlotID = GetValue(lsSql, "TCDataSource") + 1

            ' The column list and the VALUES list below are matched by position, so both must be
            ' changed together.
            lsSql = "INSERT INTO BPTMC_AreaDetails(ProposalID , [7_12_ExtractArea], PopertyCardArea, B_FormArea, ULC_Area, " & vbNewLine & _
                                 " Conveyance_Deed_Area, PAH_Area, TILR_Measuring_Map, Mutation_Area, PlotID , PlotName,PlotExtractID "
            lsSql = lsSql & ")" & vbNewLine & _
                "VALUES(" & mlProposalID & ", " & md7_12_ExtractArea & "," & mdPopertyCardArea & "," & vbNewLine & mdB_FormArea & "," & mdULC_Area & "," & _
                mdConveyance_Deed_Area & "," & vbNewLine & mdPAH_Area & "," & mdTILR_Measuring_Map & "," & mdMutation_Area & "," & mlPlotID & "," & GetQuote(Me.msPlotName, False) & "," & PlotExtractID

            lsSql = lsSql & ")" & vbNewLine
            AddData(lsSql, "BPTMC_AreaDetails", "TCDataSource")


            CommitTrans(blnTrans, "TCDataSource")

            ' The new PlotID is not returned here; it is only available afterwards through the
            ' PlotID property.
            Return mlProposalID
        Catch ex As Exception
            ' Nothing is logged on this path, so -1 is the only sign of failure the caller gets.
            Call RollBackTrans(blnTrans, "TCDataSource")
            Return -1
        Finally

        End Try

    End Function

    ''' <summary>
    ''' Writes every area field and the plot name back to the row that matches both ProposalID
    ''' and PlotID. Both keys must be set first, for example by GetCALRERAAreaDetailsByID.
    ''' Errors are rolled back and logged, but not rethrown.
    ''' </summary>
    Public Function UpdateCALRERAAreaDetails()
        Dim lsSql As String
        Dim blnTrans As Boolean

        Try
            blnTrans = BeginTrans("TCDataSource")

            lsSql = "UPDATE BPTMC_AreaDetails SET "

            lsSql = lsSql & " [7_12_ExtractArea]=  " & a7_12_ExtractArea & "," & vbNewLine & _
                 " PopertyCardArea=  " & PopertyCardArea & "," & vbNewLine & _
                 " B_FormArea=  " & B_FormArea & "," & vbNewLine & _
                 " ULC_Area=  " & ULC_Area & "," & vbNewLine & _
                 " Conveyance_Deed_Area =  " & Conveyance_Deed_Area & "," & vbNewLine & _
                 " PAH_Area =  " & PAH_Area & "," & vbNewLine & _
                 " TILR_Measuring_Map =  " & TILR_Measuring_Map & "," & vbNewLine & _
                 " Mutation_Area =  " & Mutation_Area & "," & vbNewLine & _
                 " PlotName =  " & GetQuote(PlotName, False) & "," & vbNewLine & _
                 " PlotExtractID = " & Me.PlotExtractID

            ' Only the row matching both keys changes. If PlotID was reset to 0 by a failed
            ' lookup, the WHERE clause matches PlotID 0 instead.
            lsSql = lsSql & " WHERE ProposalID = " & Me.ProposalID & " AND PLOTID = " & Me.PlotID
            UpdateData(lsSql, "TCDataSource")
            CommitTrans(blnTrans, "TCDataSource")

        Catch ex As Exception
            RollBackTrans(blnTrans, "TCDataSource")
            ' The log entry names the method "UpdateAreaDetails", so search the log under that
            ' name.
            ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates.CALRERA", "CALRERAAreaDetails", "UpdateAreaDetails", ex.Message)
        Finally

        End Try

    End Function

    ''' <summary>
    ''' Returns the raw DataSet and also copies its first row into this object's fields. If no row
    ''' matches, only PlotID is set to 0 and every other field keeps its earlier value. After a
    ''' logged exception the result is Nothing.
    ''' </summary>
    Public Function GetCALRERAAreaDetailsByID(ByVal plProposalID As Long, ByVal plPlotID As Integer) As DataSet
        Dim lsSql As String
        Dim ayDataset As DataSet = New DataSet()

        Try
            lsSql = " SELECT  " & _
                    " ProposalID, PlotID,[7_12_ExtractArea], PopertyCardArea, B_FormArea, " & vbNewLine & _
                    " ULC_Area,Conveyance_Deed_Area,PAH_Area,TILR_Measuring_Map,Mutation_Area,PlotName,PlotExtractID "
            lsSql = lsSql & " FROM BPTMC_AreaDetails WHERE ProposalID = " & plProposalID & " AND PlotID = " & plPlotID

            ayDataset = GetData(lsSql, "", Nothing, "TCDataSource")
            ' This reads Tables(0), so it needs GetData to return at least one table even when no
            ' rows match.
            If ayDataset.Tables(0).Rows.Count > 0 Then
                Call Ini_CALRERAAreaDetails(ayDataset.Tables(0).Rows(0))
            Else
                Me.PlotID = 0

            End If
            Return ayDataset
        Catch ex As Exception
            ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates.CALRERA", "CALRERAAreaDetails", "GetCALRERAAreaDetailsByID", ex.Message)
        Finally
        End Try

    End Function
    ''' <summary>
    ''' Both query shapes expose ProposalID, the eight area columns, PlotName and PlotExtractID by
    ''' the same names, so a consumer binding by those names works with either. In the grouped shape
    ''' PlotName comes from NT_PlotExtractDetails.PlotDesc.
    ''' </summary>
    Public Function GetCALRERAAreaDetails(ByVal plProposalID As Long, Optional ByVal mbIsGroupByPlot As Boolean = False) As DataSet
        Dim lsSql As String
        Try
            If mbIsGroupByPlot = False Then
                lsSql = "SELECT  " & _
                       " ProposalID, PlotID,[7_12_ExtractArea], PopertyCardArea, B_FormArea, " & vbNewLine & _
                       " ULC_Area,Conveyance_Deed_Area,PAH_Area,TILR_Measuring_Map,Mutation_Area,PlotName ,PlotExtractID "
                lsSql = lsSql & " FROM BPTMC_AreaDetails WHERE ProposalID = " & plProposalID
            Else
                ' The grouped rows have no PlotID column, so they cannot be passed to
                ' Ini_CALRERAAreaDetails.
                lsSql = " SELECT ProposalID, sum([7_12_ExtractArea]) as [7_12_ExtractArea], sum(PopertyCardArea) as PopertyCardArea, " & _
                   " sum(B_FormArea) as B_FormArea, sum(ULC_Area) as ULC_Area ,sum(Conveyance_Deed_Area) as Conveyance_Deed_Area, " & _
                   "   sum(PAH_Area) as PAH_Area, sum(TILR_Measuring_Map) as TILR_Measuring_Map , " & _
                   "  sum(Mutation_Area) as Mutation_Area , PlotExtractID , " & _
                   "  NT_PlotExtractDetails.PlotDesc as PlotName  " & _
                   " FROM BPTMC_AreaDetails " & _
                   "   inner join NT_PlotExtractDetails on NT_PlotExtractDetails.PlotID = BPTMC_AreaDetails.PlotExtractID  " & _
                   " WHERE ProposalID = " & plProposalID & " group by PlotExtractID, PRoposalID, NT_PlotExtractDetails.PlotDesc  "

            End If
            ' Example of the grouped shape: two plots with PlotExtractID 7 and extract areas 1.5
            ' and 2.0 become one row with [7_12_ExtractArea] 3.5. Rows without a matching extract
            ' drop out because of the inner join.
            Return GetData(lsSql, "", Nothing, "TCDataSource")


        Catch ex As Exception
            ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates.CALRERA", "CALRERAAreaDetails", "GetCALRERAAreaDetails", ex.Message)
        Finally
        End Try

    End Function

    ''' <summary>
    ''' Fills this object's fields from a row that has the columns of the ungrouped SELECT. A DBNull
    ''' in any column makes its conversion throw, and nothing here catches that.
    ''' </summary>
    Friend Sub Ini_CALRERAAreaDetails(ByVal pyDataRow As DataRow)
        Me.ProposalID = pyDataRow("ProposalID")
        Me.PlotID = pyDataRow("PlotID")
        ' This reads by position, not by name, so it relies on the SELECT listing ProposalID,
        ' PlotID and then [7_12_ExtractArea] in that order.
        Me.a7_12_ExtractArea = pyDataRow(2)
        Me.PopertyCardArea = pyDataRow("PopertyCardArea")
        Me.B_FormArea = pyDataRow("B_FormArea")
        Me.ULC_Area = pyDataRow("ULC_Area")
        Me.Conveyance_Deed_Area = pyDataRow("Conveyance_Deed_Area")
        Me.PAH_Area = pyDataRow("PAH_Area")
        Me.TILR_Measuring_Map = pyDataRow("TILR_Measuring_Map")
        Me.Mutation_Area = pyDataRow("Mutation_Area")
        Me.PlotName = pyDataRow("PlotName")
        Me.PlotExtractID = pyDataRow("PlotExtractID")
    End Sub

#End Region

End Class

#End Region
