Imports LORRETORFormsTemplates
Imports System.Data
''' <summary>
''' Holds one row of BPTMC_PlotDetails keyed by ProposalID, with one field per column.
''' CreatePlotDetails inserts the row, UpdatePlotDetails rewrites it, and GetPlotDetailsRecord reads
''' it back into this same object through Ini_CALRERAPlotDetails. All three name the same
''' "TCDataSource" connection. Any column added here has to be added to the INSERT column list, its
''' VALUES list, the UPDATE SET list, the SELECT list and Ini_CALRERAPlotDetails.
''' </summary>
Public Class CALRERAPlotDetails

    ''' <summary>
    ''' ProposalID is the value inserted as the row key and the value matched in the WHERE clause of
    ''' the update. It stays 0 until a caller sets it or a load replaces it.
    ''' </summary>
    Private mlProposalID As Long = 0    'Long PRIMARY KEY,
    ''' <summary>
    ''' The string fields start as Nothing. Every one goes through GetQuote(…, False) before it is
    ''' placed in the SQL text, so what an unset value becomes in the database is decided by
    ''' GetQuote. The trailing comments give column sizes, and the class does not check lengths
    ''' against them.
    ''' </summary>
    Private msAreaZone As String    'Text(255)	,
    Private msGenerating_TDR_Zone As String    'Text(255)	,
    Private msReceiving_TDR_Zone As String    'Text(255)	,
    ''' <summary>
    ''' SEID is concatenated into the SQL as a bare number, so a new object writes 0.
    ''' </summary>
    Private mlSEID As Long = 0    'Long,
    Private msSE_Name As String    'Text(255)	,
    Private msLocationType As String  'text(50)
    ''' <summary>
    ''' Each side (North, South, West, East) has a pair of columns, a name and a _Value, and all
    ''' eight are written as quoted strings.
    ''' </summary>
    Private msNorth As String    'Text(255)	,
    Private msNorth_Value As String    'Text(255)	,
    Private msSouth As String    'Text(255)	,
    Private msSouth_Value As String    'Text(255)	,
    Private msWest As String    'Text(255)	,
    Private msWest_Value As String    'Text(255)	,
    Private msEast As String    'Text(255)	,
    Private msEast_Value As String    'Text(255)	,
    ''' <summary>
    ''' The Is* flags are Integers written unquoted into the SQL. Nothing here limits them to 0 or
    ''' 1, and a fresh object inserts 0 for each.
    ''' </summary>
    Private miIsPlotNotInPossesion As Integer = 0    'Integer,
    Private miIsPhysicallyTally As Integer = 0    'Integer	,
    Private miIsPlotBoundriesTally As Integer = 0 'Integer	,
    ''' <summary>
    ''' The counts accept any Integer. No check ties NoOfTreesAffected to NoOfTreesOnSite.
    ''' </summary>
    Private miNoOfTreesOnSite As Integer = 0    'Integer		,
    Private miNoOfTreesAffected As Integer = 0    'Integer,
    Private miNoOfExistingStructures As Integer = 0    'Integer,
    Private miIsStructAreaTalliesDrwg As Integer = 0    'Integer,
    ''' <summary>
    ''' StructuresDemolished is a string column among Integer ones, so it is quoted with GetQuote
    ''' while its neighbours are not.
    ''' </summary>
    Private msStructuresDemolished As String    'Text(255)	,
    Private miIsHighTentionLocMatchDrwg As Integer = 0 'Integer,
    Private miIsDrwgTallyDPRemark As Integer = 0    'Integer,
    Private miIsOccupantTenentsTallies As Integer = 0 'Integer,
    Private miIsTreesShownCorrectly As Integer = 0 'Integer,

#Region " Public Properties  "

    ''' <summary>
    ''' The properties pass values straight to and from their fields without validation, and
    ''' Ini_CALRERAPlotDetails assigns through them.
    ''' </summary>
    Public Property ProposalID() As Long
        Get
            Return mlProposalID
        End Get
        Set(ByVal Value As Long)
            mlProposalID = Value
        End Set
    End Property

    Public Property AreaZone() As String
        Get
            Return msAreaZone
        End Get
        Set(ByVal Value As String)
            msAreaZone = Value
        End Set
    End Property

    Public Property Generating_TDR_Zone() As String
        Get
            Return msGenerating_TDR_Zone
        End Get
        Set(ByVal Value As String)
            msGenerating_TDR_Zone = Value
        End Set
    End Property
    Public Property Receiving_TDR_Zone() As String
        Get
            Return msReceiving_TDR_Zone
        End Get
        Set(ByVal Value As String)
            msReceiving_TDR_Zone = Value
        End Set
    End Property

    Public Property SEID() As Long
        Get
            Return mlSEID
        End Get
        Set(ByVal Value As Long)
            mlSEID = Value
        End Set
    End Property

    Public Property SE_Name() As String
        Get
            Return msSE_Name
        End Get
        Set(ByVal Value As String)
            msSE_Name = Value
        End Set
    End Property

    Public Property LocationType() As String
        Get
            Return msLocationType
        End Get
        Set(ByVal Value As String)
            msLocationType = Value
        End Set
    End Property

    Public Property North() As String
        Get
            Return msNorth
        End Get
        Set(ByVal Value As String)
            msNorth = Value
        End Set
    End Property
    Public Property North_Value() As String
        Get
            Return msNorth_Value
        End Get
        Set(ByVal Value As String)
            msNorth_Value = Value
        End Set
    End Property

    Public Property South() As String
        Get
            Return msSouth
        End Get
        Set(ByVal Value As String)
            msSouth = Value
        End Set
    End Property
    Public Property South_Value() As String
        Get
            Return msSouth_Value
        End Get
        Set(ByVal Value As String)
            msSouth_Value = Value
        End Set
    End Property

    Public Property West() As String
        Get
            Return msWest
        End Get
        Set(ByVal Value As String)
            msWest = Value
        End Set
    End Property
    Public Property West_Value() As String
        Get
            Return msWest_Value
        End Get
        Set(ByVal Value As String)
            msWest_Value = Value
        End Set
    End Property

    Public Property East() As String
        Get
            Return msEast
        End Get
        Set(ByVal Value As String)
            msEast = Value
        End Set
    End Property
    Public Property East_Value() As String
        Get
            Return msEast_Value
        End Get
        Set(ByVal Value As String)
            msEast_Value = Value
        End Set
    End Property

    Public Property IsPlotNotInPossesion() As Integer
        Get
            Return miIsPlotNotInPossesion
        End Get
        Set(ByVal Value As Integer)
            miIsPlotNotInPossesion = Value
        End Set
    End Property

    Public Property IsPhysicallyTally() As Integer
        Get
            Return miIsPhysicallyTally
        End Get
        Set(ByVal Value As Integer)
            miIsPhysicallyTally = Value
        End Set
    End Property
    Public Property IsPlotBoundriesTally() As Integer
        Get
            Return miIsPlotBoundriesTally
        End Get
        Set(ByVal Value As Integer)
            miIsPlotBoundriesTally = Value
        End Set
    End Property

    Public Property NoOfTreesOnSite() As Integer
        Get
            Return miNoOfTreesOnSite
        End Get
        Set(ByVal Value As Integer)
            miNoOfTreesOnSite = Value
        End Set
    End Property
    Public Property NoOfTreesAffected() As Integer
        Get
            Return miNoOfTreesAffected
        End Get
        Set(ByVal Value As Integer)
            miNoOfTreesAffected = Value
        End Set
    End Property
    Public Property NoOfExistingStructures() As Integer
        Get
            Return miNoOfExistingStructures
        End Get
        Set(ByVal Value As Integer)
            miNoOfExistingStructures = Value
        End Set
    End Property
    Public Property IsStructAreaTalliesDrwg() As Integer
        Get
            Return miIsStructAreaTalliesDrwg
        End Get
        Set(ByVal Value As Integer)
            miIsStructAreaTalliesDrwg = Value
        End Set
    End Property
    Public Property StructuresDemolished() As String
        Get
            Return msStructuresDemolished
        End Get
        Set(ByVal Value As String)
            msStructuresDemolished = Value
        End Set
    End Property
    Public Property IsHighTentionLocMatchDrwg() As Integer
        Get
            Return miIsHighTentionLocMatchDrwg
        End Get
        Set(ByVal Value As Integer)
            miIsHighTentionLocMatchDrwg = Value
        End Set
    End Property
    Public Property IsDrwgTallyDPRemark() As Integer
        Get
            Return miIsDrwgTallyDPRemark
        End Get
        Set(ByVal Value As Integer)
            miIsDrwgTallyDPRemark = Value
        End Set
    End Property
    Public Property IsOccupantTenentsTallies() As Integer
        Get
            Return miIsOccupantTenentsTallies
        End Get
        Set(ByVal Value As Integer)
            miIsOccupantTenentsTallies = Value
        End Set
    End Property
    Public Property IsTreesShownCorrectly() As Integer
        Get
            Return miIsTreesShownCorrectly
        End Get
        Set(ByVal Value As Integer)
            miIsTreesShownCorrectly = Value
        End Set
    End Property


#End Region
#Region "   Public Functions    "


    ''' <summary>
    ''' Opens a transaction, builds one UPDATE that sets every column except ProposalID, runs it,
    ''' and commits. On any exception it rolls back, logs and rethrows. It has no return type and no
    ''' Return, so callers get Nothing. It only rewrites a row that already exists for ProposalID.
    ''' If no row matches, the UPDATE changes nothing, and how UpdateData treats that is up to
    ''' UpdateData.
    ''' </summary>
    Public Function UpdatePlotDetails()


        Dim lbPlotDetail As Boolean
        Dim lsSQL As String

        Try
            ' The Boolean returned by BeginTrans is handed back to CommitTrans or RollBackTrans.
            ' This ties both ends to the same transaction state on "TCDataSource".
            lbPlotDetail = DataAccess.clsDataAccessFunctions.BeginTrans("TCDataSource")

            ' Each assignment ends with a comma except the last, which is followed directly by
            ' WHERE. A column appended at the end needs a comma added after the current last one.
            lsSQL = "UPDATE BPTMC_PlotDetails SET "
            lsSQL &= " AreaZone =  " & DataAccess.clsFunctions.GetQuote(msAreaZone, False) & "," & vbCrLf
            lsSQL &= " Generating_TDR_Zone =  " & DataAccess.clsFunctions.GetQuote(msGenerating_TDR_Zone, False) & "," & vbCrLf
            lsSQL &= " Receiving_TDR_Zone =  " & DataAccess.clsFunctions.GetQuote(msReceiving_TDR_Zone, False) & "," & vbCrLf
            lsSQL &= " SEID =  " & mlSEID & "," & vbCrLf
            lsSQL &= " SE_Name =  " & DataAccess.clsFunctions.GetQuote(msSE_Name, False) & "," & vbCrLf
            lsSQL &= " LocationType = " & DataAccess.clsFunctions.GetQuote(msLocationType, False) & "," & vbCrLf
            lsSQL &= " North =  " & DataAccess.clsFunctions.GetQuote(msNorth, False) & "," & vbCrLf
            lsSQL &= " North_Value =  " & DataAccess.clsFunctions.GetQuote(msNorth_Value, False) & "," & vbCrLf
            lsSQL &= " South =  " & DataAccess.clsFunctions.GetQuote(msSouth, False) & "," & vbCrLf
            lsSQL &= " South_Value =  " & DataAccess.clsFunctions.GetQuote(msSouth_Value, False) & "," & vbCrLf
            lsSQL &= " West =  " & DataAccess.clsFunctions.GetQuote(msWest, False) & "," & vbCrLf
            lsSQL &= " West_Value =  " & DataAccess.clsFunctions.GetQuote(msWest_Value, False) & "," & vbCrLf
            lsSQL &= " East =  " & DataAccess.clsFunctions.GetQuote(msEast, False) & "," & vbCrLf
            lsSQL &= " East_Value =  " & DataAccess.clsFunctions.GetQuote(msEast_Value, False) & "," & vbCrLf
            lsSQL &= " IsPlotNotInPossesion =  " & miIsPlotNotInPossesion & "," & vbCrLf
            lsSQL &= " IsPhysicallyTally =  " & miIsPhysicallyTally & "," & vbCrLf
            lsSQL &= " IsPlotBoundriesTally =  " & miIsPlotBoundriesTally & "," & vbCrLf
            lsSQL &= " NoOfTreesOnSite =  " & miNoOfTreesOnSite & "," & vbCrLf
            lsSQL &= " NoOfTreesAffected =  " & miNoOfTreesAffected & "," & vbCrLf
            lsSQL &= " NoOfExistingStructures =  " & miNoOfExistingStructures & "," & vbCrLf
            lsSQL &= " IsStructAreaTalliesDrwg =  " & miIsStructAreaTalliesDrwg & "," & vbCrLf
            lsSQL &= " StructuresDemolished =  " & DataAccess.clsFunctions.GetQuote(msStructuresDemolished, False) & "," & vbCrLf
            ' No line break is added here. The leading space of the next piece still separates the
            ' two assignments, so the SQL stays valid.
            lsSQL &= " IsHighTentionLocMatchDrwg =  " & miIsHighTentionLocMatchDrwg & ","
            lsSQL &= " IsDrwgTallyDPRemark =  " & miIsDrwgTallyDPRemark & "," & vbCrLf
            lsSQL &= " IsTreesShownCorrectly = " & miIsTreesShownCorrectly & "," & vbCrLf
            lsSQL &= " IsOccupantTenentsTallies =  " & miIsOccupantTenentsTallies
            ' Reads the ProposalID property, which returns mlProposalID. This is the same key that
            ' CreatePlotDetails inserts.
            lsSQL &= " WHERE ProposalID = " & ProposalID

            DataAccess.clsDataAccessFunctions.UpdateData(lsSQL, "TCDataSource")
            DataAccess.clsDataAccessFunctions.CommitTrans(lbPlotDetail, "TCDataSource")
        Catch ex As Exception
            DataAccess.clsDataAccessFunctions.RollBackTrans(lbPlotDetail, "TCDataSource")
            DataAccess.clsFunctions.ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates.CALRERA", "CALRERAPlotDetails", "UpdatePlotDetails", ex.Message)
            Throw
        Finally
        End Try

    End Function

    ''' <summary>
    ''' Inserts a new row from the current fields inside a transaction. The key is not generated:
    ''' ProposalID must be set before the call, because it is inserted as given. Unlike the update
    ''' and the load, this method does not rethrow. For example, with ProposalID 1234 a successful
    ''' insert returns 1234, while any exception, including the database refusing the row, is
    ''' logged, rolled back and turned into -1.
    ''' </summary>
    Public Function CreatePlotDetails()


        Dim lbPlotDetail As Boolean
        Dim lsSQL As String

        Try
            lbPlotDetail = DataAccess.clsDataAccessFunctions.BeginTrans("TCDataSource")
            ' The column list and the VALUES list below are matched purely by position. Here
            ' LocationType sits after East_Value, so its value is the one after msEast_Value.
            ' Moving a column in one list without moving its value in the other writes data into
            ' the wrong columns.
            lsSQL = "INSERT INTO BPTMC_PlotDetails( ProposalID , AreaZone, Generating_TDR_Zone, Receiving_TDR_Zone, " & vbCrLf
            lsSQL &= " SEID, SE_Name, North, North_Value, South, South_Value, " & vbCrLf
            lsSQL &= " West, West_Value, East, East_Value , LocationType, " & vbCrLf
            lsSQL &= " IsPlotNotInPossesion, IsPhysicallyTally, IsPlotBoundriesTally, " & vbCrLf
            lsSQL &= " NoOfTreesOnSite, NoOfTreesAffected, NoOfExistingStructures, " & vbCrLf
            lsSQL &= " IsStructAreaTalliesDrwg, StructuresDemolished, IsHighTentionLocMatchDrwg, " & vbCrLf
            lsSQL &= " IsDrwgTallyDPRemark, IsOccupantTenentsTallies ,  IsTreesShownCorrectly"
            lsSQL &= ")" & vbCrLf & "VALUES("
            ' ProposalID is the first value, matching the first column.
            lsSQL &= mlProposalID & ", "
            lsSQL &= DataAccess.clsFunctions.GetQuote(msAreaZone, False) & "," & DataAccess.clsFunctions.GetQuote(msGenerating_TDR_Zone, False) & "," & vbCrLf
            lsSQL &= DataAccess.clsFunctions.GetQuote(msReceiving_TDR_Zone, False) & "," & mlSEID & "," & vbCrLf
            lsSQL &= DataAccess.clsFunctions.GetQuote(msSE_Name, False) & "," & DataAccess.clsFunctions.GetQuote(msNorth, False) & "," & vbCrLf
            lsSQL &= DataAccess.clsFunctions.GetQuote(msNorth_Value, False) & "," & DataAccess.clsFunctions.GetQuote(msSouth, False) & "," & vbCrLf
            lsSQL &= DataAccess.clsFunctions.GetQuote(msSouth_Value, False) & "," & DataAccess.clsFunctions.GetQuote(msWest, False) & "," & vbCrLf
            lsSQL &= DataAccess.clsFunctions.GetQuote(msWest_Value, False) & "," & DataAccess.clsFunctions.GetQuote(msEast, False) & "," & vbCrLf
            lsSQL &= DataAccess.clsFunctions.GetQuote(msEast_Value, False) & "," & DataAccess.clsFunctions.GetQuote(msLocationType, False) & "," & vbCrLf
            ' From here on the Integer fields go in unquoted, in the same order as the column
            ' list. StructuresDemolished is the one quoted value among them.
            lsSQL &= miIsPlotNotInPossesion & "," & miIsPhysicallyTally & "," & vbCrLf
            lsSQL &= miIsPlotBoundriesTally & "," & miNoOfTreesOnSite & "," & vbCrLf
            lsSQL &= miNoOfTreesAffected & "," & miNoOfExistingStructures & "," & vbCrLf
            lsSQL &= miIsStructAreaTalliesDrwg & "," & DataAccess.clsFunctions.GetQuote(msStructuresDemolished, False) & "," & vbCrLf
            lsSQL &= miIsHighTentionLocMatchDrwg & "," & miIsDrwgTallyDPRemark & "," & vbCrLf
            ' The last two values follow the list's ending order, IsOccupantTenentsTallies and
            ' then IsTreesShownCorrectly. This is the reverse of the order the UPDATE uses, which
            ' sets columns by name and so is not affected.
            lsSQL &= miIsOccupantTenentsTallies & "," & miIsTreesShownCorrectly
            lsSQL &= ")" & vbCrLf

            DataAccess.clsDataAccessFunctions.AddData(lsSQL, "CALRERA_PlotDetails", "TCDataSource")
            ' Commit runs only after AddData returns without throwing. A failure inside AddData
            ' therefore goes to the rollback below and never reaches the commit.
            DataAccess.clsDataAccessFunctions.CommitTrans(lbPlotDetail, "TCDataSource")

            ' Returning the key the caller supplied lets the caller tell success from the -1
            ' failure value.
            Return mlProposalID
        Catch ex As Exception
            DataAccess.clsDataAccessFunctions.RollBackTrans(lbPlotDetail, "TCDataSource")
            DataAccess.clsFunctions.ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates.CALRERA", "CALRERAPlotDetails", "CreatePlotDetails", ex.Message)
            ' The exception is not rethrown, so callers must test for -1. Otherwise a failed
            ' insert goes unnoticed, and a later UpdatePlotDetails would find no row to change.
            Return -1
        Finally
        End Try

    End Function

    ''' <summary>
    ''' Loads the row for plProposalID into this object. It uses the argument, not the current
    ''' ProposalID, and on a hit overwrites every field, including ProposalID. It opens no
    ''' transaction, returns Nothing, and rethrows after logging.
    ''' </summary>
    Public Function GetPlotDetailsRecord(ByVal plProposalID As Long)
        Dim lsSQL As String
        Dim ldsPlotDetails As New DataSet
        Try

            ' The selected column names must be exactly those read by Ini_CALRERAPlotDetails,
            ' which looks each one up by name.
            lsSQL = "SELECT   ProposalID , AreaZone, Generating_TDR_Zone, Receiving_TDR_Zone, " & vbCrLf
            lsSQL &= " SEID, SE_Name, LocationType, North, North_Value, South, South_Value, " & vbCrLf
            lsSQL &= " West, West_Value, East, East_Value , " & vbCrLf
            lsSQL &= " IsPlotNotInPossesion, IsPhysicallyTally, IsPlotBoundriesTally, " & vbCrLf
            lsSQL &= " NoOfTreesOnSite, NoOfTreesAffected, NoOfExistingStructures, " & vbCrLf
            lsSQL &= " IsStructAreaTalliesDrwg, StructuresDemolished, IsHighTentionLocMatchDrwg, " & vbCrLf
            lsSQL &= " IsDrwgTallyDPRemark, IsOccupantTenentsTallies , IsTreesShownCorrectly  "

            ' plProposalID is concatenated as a bare number, the same way the update writes its
            ' key.
            lsSQL &= " FROM BPTMC_PlotDetails WHERE ProposalID = " & plProposalID

            ' Only the first table of the returned DataSet is examined, and only its first row is
            ' used.
            ldsPlotDetails = DataAccess.clsDataAccessFunctions.GetData(lsSQL, "", Nothing, "TCDataSource")

            ' With no stored row the object is left as it was, ProposalID 0 on a new one.
            If ldsPlotDetails.Tables(0).Rows.Count <> 0 Then Ini_CALRERAPlotDetails(ldsPlotDetails.Tables(0).Rows(0))

        Catch ex As Exception
            DataAccess.clsFunctions.ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates.CALRERA", "CALRERAPlotDetails", "GetPlotDetailsRecord", ex.Message)
            Throw
        Finally
        End Try
    End Function

#End Region

#Region "Private function"

    ''' <summary>
    ''' Copies each column of the given row into this object through the properties, relying on
    ''' Visual Basic's implicit conversion from Object. The row must hold every named column, or the
    ''' lookup throws. Each of those columns must also be non-null, because converting DBNull to
    ''' String, Long or Integer throws and leaves the object partly filled. Because it is Friend,
    ''' other code in the same assembly can fill an object from a row it already holds, without
    ''' calling GetPlotDetailsRecord.
    ''' </summary>
    Friend Sub Ini_CALRERAPlotDetails(ByVal pyDataRow As DataRow)


        ' ProposalID is assigned first, so after a partial failure the object already carries the
        ' loaded key.
        ProposalID = pyDataRow("ProposalID")
        AreaZone = pyDataRow("AreaZone")
        Generating_TDR_Zone = pyDataRow("Generating_TDR_Zone")
        Receiving_TDR_Zone = pyDataRow("Receiving_TDR_Zone")
        SEID = pyDataRow("SEID")
        SE_Name = pyDataRow("SE_Name")
        LocationType = pyDataRow("LocationType")

        North = pyDataRow("North")
        North_Value = pyDataRow("North_Value")
        South = pyDataRow("South")
        South_Value = pyDataRow("South_Value")
        West = pyDataRow("West")
        West_Value = pyDataRow("West_Value")
        East = pyDataRow("East")
        East_Value = pyDataRow("East_Value")

        ' These three flags come back as the Integers written by the insert and update. Nothing
        ' maps them to Booleans.
        IsPlotNotInPossesion = pyDataRow("IsPlotNotInPossesion")
        IsPhysicallyTally = pyDataRow("IsPhysicallyTally")
        IsPlotBoundriesTally = pyDataRow("IsPlotBoundriesTally")

        NoOfTreesOnSite = pyDataRow("NoOfTreesOnSite")
        NoOfTreesAffected = pyDataRow("NoOfTreesAffected")
        NoOfExistingStructures = pyDataRow("NoOfExistingStructures")

        IsStructAreaTalliesDrwg = pyDataRow("IsStructAreaTalliesDrwg")
        StructuresDemolished = pyDataRow("StructuresDemolished")
        IsHighTentionLocMatchDrwg = pyDataRow("IsHighTentionLocMatchDrwg")
        IsDrwgTallyDPRemark = pyDataRow("IsDrwgTallyDPRemark")

        IsOccupantTenentsTallies = pyDataRow("IsOccupantTenentsTallies")
        IsTreesShownCorrectly = pyDataRow("IsTreesShownCorrectly")

    End Sub

#End Region

End Class
