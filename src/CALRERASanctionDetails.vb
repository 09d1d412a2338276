Imports RALNETEC.DataAccess
''' <summary>
''' Holds one BPTMC_SanctionDetails row keyed by ProposalID. The object is filled either through the
''' property setters or by GetSanctionDetailsRecord. It is then written back with
''' CreateSanctionDetails or UpdateSanctionDetails.
''' </summary>
Public Class CALRERASanctionDetails


    Private mlProposalID As Long
    Private mdFSIResidential As Double
    Private mdFSINonResidential As Double
    Private mdResiTenaments As Double
    Private mdResiProffOffices As Double
    Private mdNonResiShops As Double
    Private mdNonResiOffices As Double
    Private mdNonResiUnits As Double
    ''' <summary>
    ''' Stored as given. Nothing in this class computes it from the separate residential and
    ''' non-residential counts.
    ''' </summary>
    Private mdTotalResi_NonResi As Double
    Private msCCNO As String
    ''' <summary>
    ''' The CC, PC and OCC dates default to 1/1/1900, so unset dates still reach GetQuote as a real
    ''' date value.
    ''' </summary>
    Private mdtCCDate As Date = #1/1/1900#
    Private msPCNO As String
    Private mdtPCDate As Date = #1/1/1900#
    Private msOCCNo As String
    Private mdtOCCDate As Date = #1/1/1900#
    Private mdPlinthArea As Double

    Public Property PlinthArea() As Double
        Get
            Return mdPlinthArea
        End Get
        Set(ByVal Value As Double)
            mdPlinthArea = Value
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
    Public Property FSIResidential() As Double
        Get
            Return mdFSIResidential
        End Get
        Set(ByVal Value As Double)
            mdFSIResidential = Value
        End Set
    End Property
    Public Property FSINonResidential() As Double
        Get
            Return mdFSINonResidential
        End Get
        Set(ByVal Value As Double)
            mdFSINonResidential = Value
        End Set
    End Property
    Public Property ResiTenaments() As Double
        Get
            Return mdResiTenaments
        End Get
        Set(ByVal Value As Double)
            mdResiTenaments = Value
        End Set
    End Property
    Public Property ResiProffOffices() As Double
        Get
            Return mdResiProffOffices
        End Get
        Set(ByVal Value As Double)
            mdResiProffOffices = Value
        End Set
    End Property
    Public Property NonResiShops() As Double
        Get
            Return mdNonResiShops
        End Get
        Set(ByVal Value As Double)
            mdNonResiShops = Value
        End Set
    End Property
    Public Property NonResiOffices() As Double
        Get
            Return mdNonResiOffices
        End Get
        Set(ByVal Value As Double)
            mdNonResiOffices = Value
        End Set
    End Property
    Public Property NonResiUnits() As Double
        Get
            Return mdNonResiUnits
        End Get
        Set(ByVal Value As Double)
            mdNonResiUnits = Value
        End Set
    End Property
    Public Property TotalResi_NonResi() As Double
        Get
            Return mdTotalResi_NonResi
        End Get
        Set(ByVal Value As Double)
            mdTotalResi_NonResi = Value
        End Set
    End Property
    Public Property CCNO() As String
        Get
            Return msCCNO
        End Get
        Set(ByVal Value As String)
            msCCNO = Value
        End Set
    End Property
    Public Property CCDate() As Date
        Get
            Return mdtCCDate
        End Get
        Set(ByVal Value As Date)
            mdtCCDate = Value
        End Set
    End Property
    Public Property PCNO() As String
        Get
            Return msPCNO
        End Get
        Set(ByVal Value As String)
            msPCNO = Value
        End Set
    End Property
    Public Property PCDate() As Date
        Get
            Return mdtPCDate
        End Get
        Set(ByVal Value As Date)
            mdtPCDate = Value
        End Set
    End Property
    Public Property OCCNo() As String
        Get
            Return msOCCNo
        End Get
        Set(ByVal Value As String)
            msOCCNo = Value
        End Set
    End Property
    Public Property OCCDate() As Date
        Get
            Return mdtOCCDate
        End Get
        Set(ByVal Value As Date)
            mdtOCCDate = Value
        End Set
    End Property

#Region "Create sanction Details"
    ''' <summary>
    ''' Inserts one row inside a transaction on TCDataSource. Unlike the other methods here, it
    ''' swallows the error after rolling back and logging. It signals failure only by returning -1,
    ''' so callers must check the result rather than catch.
    ''' </summary>
    Public Function CreateSanctionDetails()

        Dim blnIsTransPending As Boolean
        Dim sSQL As String

        Try
            ' The same data source name is passed to BeginTrans, CommitTrans and RollBackTrans so
            ' that all three act on one connection's transaction.
            blnIsTransPending = clsDataAccessFunctions.BeginTrans("TCDataSource")

            ' Sixteen columns, ending with PlinthArea. The VALUES list built below must keep this
            ' order.
            sSQL = "INSERT INTO BPTMC_SanctionDetails( ProposalID,FSIResidential,FSINonResidential,ResiTenaments,ResiProffOffices, " & vbCrLf & _
            " NonResiShops,NonResiOffices,NonResiUnits,TotalResi_NonResi, " & vbCrLf & _
            " CCNO,CCDate,PCNO,PCDate,OCCNo,OCCDate,PlinthArea "
            sSQL = sSQL & ")" & vbCrLf & "VALUES("
            sSQL = sSQL & mlProposalID & ", "
            ' The numeric fields are concatenated as bare numbers. CCNO, PCNO, OCCNo and their
            ' dates go through GetQuote. PlinthArea closes the list with no trailing comma.
            sSQL = sSQL & mdFSIResidential & "," & mdFSINonResidential & _
            "," & vbCrLf & mdResiTenaments & "," & mdResiProffOffices & "," & vbCrLf & mdNonResiShops & "," & mdNonResiOffices & "," & vbCrLf & mdNonResiUnits _
            & "," & mdTotalResi_NonResi & "," & vbCrLf & clsFunctions.GetQuote(CCNO) & "," & clsFunctions.GetQuote(CCDate) & "," & vbCrLf & clsFunctions.GetQuote(PCNO) & "," & clsFunctions.GetQuote(PCDate) & "," & vbCrLf & clsFunctions.GetQuote(OCCNo) & "," & clsFunctions.GetQuote(OCCDate) & "," & mdPlinthArea
            sSQL = sSQL & ")" & vbCrLf
            clsDataAccessFunctions.AddData(sSQL, "BPTMC_SanctionDetails", "TCDataSource")
            clsDataAccessFunctions.CommitTrans(blnIsTransPending, "TCDataSource")
            ' Returns the ProposalID the caller set on the object. It is not a value read back
            ' from the database.
            Return mlProposalID
        Catch ex As Exception
            clsDataAccessFunctions.RollBackTrans(blnIsTransPending, "TCDataSource")
            clsFunctions.ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates.CALRERA", "CALRERASanctionDetails", "CreateSanctionDetails", ex.Message)
            Return -1
        Finally

        End Try

    End Function
#End Region

#Region "Get For Loding SanctionDetails Records based on lngProposalID"
    ''' <summary>
    ''' Loads the first row for the proposal into the properties. The function never assigns a
    ''' return value, so it returns Nothing and is used only for this side effect.
    ''' </summary>
    Public Function GetSanctionDetailsRecord(ByVal plProposalID As Long)

        Dim strSQL As String
        Dim objDS As New DataSet

        Try
            strSQL = "SELECT   ProposalID,FSIResidential,FSINonResidential,ResiTenaments,ResiProffOffices,  " & vbCrLf & _
            " NonResiShops,NonResiOffices,NonResiUnits,TotalResi_NonResi,CCNO,CCDate,PCNO,PCDate,OCCNo,OCCDate,PlinthArea "
            strSQL = strSQL & " FROM BPTMC_SanctionDetails WHERE ProposalID = " & plProposalID

            objDS = clsDataAccessFunctions.GetData(strSQL, , , "TCDataSource")

            ' With no stored row the object is left as it was, ProposalID 0 on a new one.
            If objDS.Tables(0).Rows.Count <> 0 Then Call Ini_CALRERASanctionDetails(objDS.Tables(0).Rows(0))
        Catch ex As Exception
            clsFunctions.ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates.CALRERA", "CALRERASanctionDetails", "GetSanctionDetailsRecord", ex.Message)
            ' A bare Throw rethrows the caught exception with its original stack trace once it has
            ' been logged.
            Throw
        Finally

        End Try

    End Function


    ''' <summary>
    ''' Copies all sixteen selected columns through the setters. Any DBNull among them makes its
    ''' conversion throw, which aborts the copy partway through.
    ''' </summary>
    Friend Sub Ini_CALRERASanctionDetails(ByVal pyDataRow As DataRow)

        Me.ProposalID = CLng(pyDataRow.Item("ProposalID"))
        Me.FSIResidential = CDbl(pyDataRow.Item("FSIResidential"))
        Me.FSINonResidential = CDbl(pyDataRow.Item("FSINonResidential"))
        Me.ResiTenaments = CDbl(pyDataRow.Item("ResiTenaments"))
        Me.ResiProffOffices = CDbl(pyDataRow.Item("ResiProffOffices"))
        Me.NonResiShops = CDbl(pyDataRow.Item("NonResiShops"))
        Me.NonResiOffices = CDbl(pyDataRow.Item("NonResiOffices"))
        Me.NonResiUnits = CDbl(pyDataRow.Item("NonResiUnits"))
        Me.TotalResi_NonResi = CDbl(pyDataRow.Item("TotalResi_NonResi"))
        Me.CCNO = CStr(pyDataRow.Item("CCNO"))
        Me.CCDate = CDate(pyDataRow.Item("CCDate"))
        Me.PCNO = CStr(pyDataRow.Item("PCNO"))
        Me.PCDate = CDate(pyDataRow.Item("PCDate"))
        Me.OCCNo = CStr(pyDataRow.Item("OCCNo"))
        Me.OCCDate = CDate(pyDataRow.Item("OCCDate"))
        Me.PlinthArea = CDbl(pyDataRow.Item("PlinthArea"))
    End Sub
#End Region

#Region "Update sanction details"
    ''' <summary>
    ''' Overwrites every column except ProposalID, which serves only as the row key. ProposalID must
    ''' therefore be set, typically by GetSanctionDetailsRecord, before calling. The work runs in a
    ''' transaction that is rolled back, logged and rethrown on error.
    ''' </summary>
    Public Function UpdateSanctionDetails()

        Dim blnIsTransPending As Boolean
        Dim strSQL As String
        Try
            blnIsTransPending = clsDataAccessFunctions.BeginTrans("TCDataSource")
            strSQL = "UPDATE BPTMC_SanctionDetails SET "
            strSQL = strSQL & " FSIResidential =  " & mdFSIResidential & "," & vbCrLf & _
            " FSINonResidential =  " & mdFSINonResidential & "," & vbCrLf & _
            " ResiTenaments =  " & mdResiTenaments & "," & vbCrLf & _
            " ResiProffOffices =  " & mdResiProffOffices & "," & vbCrLf & _
            " NonResiShops =  " & mdNonResiShops & "," & vbCrLf & _
            " NonResiOffices =  " & mdNonResiOffices & "," & vbCrLf & _
            " NonResiUnits =  " & mdNonResiUnits & "," & vbCrLf & _
            " TotalResi_NonResi =  " & mdTotalResi_NonResi & "," & vbCrLf & _
            " CCNO  =  " & clsFunctions.GetQuote(CCNO) & "," & vbCrLf & _
            " CCDate =  " & clsFunctions.GetQuote(CCDate) & "," & vbCrLf & _
            " PCNO  =  " & clsFunctions.GetQuote(PCNO) & "," & vbCrLf & _
            " PCDate  =  " & clsFunctions.GetQuote(PCDate) & "," & vbCrLf & _
            " OCCNo =  " & clsFunctions.GetQuote(OCCNo) & "," & vbCrLf & _
            " OCCDate  =  " & clsFunctions.GetQuote(OCCDate) & "," & vbCrLf & _
            " PlinthArea = " & mdPlinthArea

            ' ProposalID is the only filter, so every row stored under that proposal receives the
            ' same values.
            strSQL = strSQL & " WHERE ProposalID = " & mlProposalID

            clsDataAccessFunctions.UpdateData(strSQL, "TCDataSource")
            clsDataAccessFunctions.CommitTrans(blnIsTransPending, "TCDataSource")
        Catch ex As Exception
            clsDataAccessFunctions.RollBackTrans(blnIsTransPending, "TCDataSource")
            clsFunctions.ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates.CALRERA", "CALRERASanctionDetails", "UpdateSanctionDetails", ex.Message)
            Throw
        Finally
        End Try
    End Function
#End Region

End Class
