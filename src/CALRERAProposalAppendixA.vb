Imports System.Text
Imports RALNETEC.DataAccess.clsDataAccessFunctions
Imports RALNETEC.DataAccess.clsFunctions
Imports RALNETEC.DataAccess.clsDBFunctions

''' <summary>
''' Holds one appendix A proposal split over two rows. BPPMC_TemplateProposals keeps the first part
''' and BPTMC_Proposal_AnnexureA2 the second, linked by ProposalID.
''' </summary>
Public Class CALRERAProposalAppendixA

    ''' <summary>
    ''' The two database names are read once in New. The status queries use them to build
    ''' database..table names.
    ''' </summary>
    Private msDataBaseName, msTCDataBaseName As String

#Region "A Variables Definations"
    ''' <summary>
    ''' ProposalID stays 0 from construction until CreateProposalAnnexureA stores the key returned
    ''' by AddData, or until the A1 loader copies it from a row. The WHERE clauses of
    ''' updateProposalAnnexureA and the A2 select both use this value, so while it is 0 they reach
    ''' only rows keyed 0.
    ''' </summary>
    Private mlProposalID As Long = 0
    ''' <summary>
    ''' DocID is inserted and rewritten as a bare number. Load flag 2 finds the A1 row by this
    ''' column, and GetSqlQuery links each proposal to its message through PROP.DocID = Msg.MsgId.
    ''' </summary>
    Private mlDocID As Long = 0
    ''' <summary>
    ''' Text fields have no initializer, so they hold Nothing until they are set or loaded. The
    ''' insert and the update pass each of them through GetQuote before appending it.
    ''' </summary>
    Private msTitle As String
    Private msCaseType As String
    ''' <summary>
    ''' ChangeNo is stored in the RevNo column. The insert passes it through GetQuote, while the
    ''' update appends the number as it is.
    ''' </summary>
    Private miChangeNo As Integer = 0
    ''' <summary>
    ''' Saved to and loaded from the TempNo column rather than a column of the same name.
    ''' </summary>
    Private msTemporaryFileNo As String
    ''' <summary>
    ''' Saved to and loaded from the BCPNo column rather than a column of the same name.
    ''' </summary>
    Private msVPNo As String
    Private msProposalType As String
    Private msProposedProject As String
    ''' <summary>
    ''' Date fields start at 1/1/1900 and carry that value into the insert when never set.
    ''' </summary>
    Private mdtProposalDate As Date = #1/1/1900#
    Private msSector As String
    ''' <summary>
    ''' DEID and EEID are appended without quotes in the insert and the update, so a value that was
    ''' never set is stored as 0.
    ''' </summary>
    Private mlDEID As Long = 0
    Private msDEName As String
    Private mlEEID As Long = 0
    Private msEEName As String
    Private msPlotNo As String
    Private msFinalPlotNo As String
    Private msHissaNo As String
    Private msCTSNo As String
    Private msTikaNo As String
    Private msGutNo As String
    Private msApplicantName As String
    Private msApplicantAddress As String
    Private msArchitectType As String
    ''' <summary>
    ''' ArchitectID is appended as a bare number, beside the quoted ArchitectType and
    ''' ArchitectTypeName text.
    ''' </summary>
    Private mlArchitectID As Long = 0
    Private msArchitectTypeName As String
    ''' <summary>
    ''' Double fields start at 0 and are appended unquoted, so an area that was never set is stored
    ''' as 0 rather than left empty.
    ''' </summary>
    Private mdPlotArea As Double = 0
    ''' <summary>
    ''' Every Is flag starts at 2 and keeps that value until it is set or loaded.
    ''' </summary>
    Private miIsTallyCollRecord As Integer = 2
    Private mdPlotActualArea As Double = 0
    Private miIsULCCleareanceObtain As Integer = 2
    ''' <summary>
    ''' SectionRemarks1 and SectionRemarks2 live in BPPMC_TemplateProposals, while SectionRemarks3
    ''' to SectionRemarks5 belong to the A2 table.
    ''' </summary>
    Private msSectionRemarks1 As String
    Private miIsPlansRequiredUnReg As Integer = 2
    Private miIsPlotPartOfCityTraverse As Integer = 2
    Private msStateSanctionNo As String
    ''' <summary>
    ''' Starts at the same 1/1/1900 as ProposalDate. The insert and the update send it through
    ''' GetQuote like the other dates.
    ''' </summary>
    Private mdtSubDivisionLayoutDate As Date = #1/1/1900#
    Private msPlotZone As String
    Private miIsBldgCategorySpecialType As Integer = 2
    Private miIsNocCommThaneObtain As Integer = 2
    Private miIsNocCollectorObtain As Integer = 2
    Private miIsAttachedToProposal As Integer = 2
    Private miIsWorkConnIndustry As Integer = 2
    Private msDescMainAccessoryProc As String
    ''' <summary>
    ''' Integer counts start at 0. The A1 loader converts the stored column to Integer, so a stored
    ''' value beyond Integer range throws there.
    ''' </summary>
    Private miMaxNumberWorkmen As Integer = 0
    Private miTotalHPEmpPerShift As Integer = 0
    Private msProposalIndusClassification As String
    Private msReferenceByLaw As String
    Private miIsProposalForRelocation As Integer = 2
    Private msIndustryName As String
    Private msIndustryAddress As String
    Private miIsPropForEstablishmentNewInd As Integer = 2
    Private miIsPropForExpansionExistInd As Integer = 2
    Private miIsNocFrmDirectorOfIndEnc As Integer = 2
    Private miIsAwayResCommZone As Integer = 2
    Private miIsPropForServOrIndZone As Integer = 2
    Private miIsPlotResForServIndustry As Integer = 2
    Private miIsPlotResForIndutrialZone As Integer = 2
    Private msNatureQuantumOfIndWaste As String
    Private msProposalAverage As String
    Private mdProposalPescribedWidth As Double = 0
    Private mdProposalBldgHeight As Double = 0
    Private msAboveCenterOfStreet As String
    Private mdNoOfExitingTenemnets As Double = 0
    Private mdNoOfTenementsProposed As Double = 0
    Private msSectionRemarks2 As String
    ''' <summary>
    ''' Text like the other fields. Within this class it is only inserted, loaded and rewritten, and
    ''' no step derives it from other data.
    ''' </summary>
    Private msProposalStatus As String
    ''' <summary>
    ''' Starts at 1/1/1900 like the other dates. Every update rewrites the column from whatever this
    ''' field holds at that moment.
    ''' </summary>
    Private mdtApprovalDate As Date = #1/1/1900#
    ''' <summary>
    ''' ActionID has no initializer, so it starts at the Long default of 0. It is inserted and
    ''' loaded, but the update leaves its column alone, and UpdateProposalActionID writes the column
    ''' without touching this field.
    ''' </summary>
    Private mlActionID As Long
    ''' <summary>
    ''' Declared Integer while its property is Long, so every insert, update and load passes the
    ''' value through that wider property.
    ''' </summary>
    Private miIsAbuttingTwoStreet As Integer = 2
    Private mdFstStreetPescribedWidth As Double = 0
    Private mdFstStreetExitingWidth As Double = 0
    Private mdHowManyTrees As Double = 0
    Private mdNoOfTreesAffected As Double = 0
    ''' <summary>
    ''' CaseTrack is saved and loaded with the proposal. The status counts filter the PROP.CaseTrack
    ''' column with their own argument, not with this field.
    ''' </summary>
    Private msCaseTrack As String
    ''' <summary>
    ''' WardID is the last value in the insert and the last column in the update SET list.
    ''' </summary>
    Private mlWardID As Long = 0

    ''' <summary>
    ''' Only the two database names are set here. Every other field keeps its declared default until
    ''' a setter, a loader or CreateProposalAnnexureA changes it.
    ''' </summary>
    Public Sub New()
        ' The names are fixed for the life of the object.
        msDataBaseName = GetDatabaseName("DataSource")
        ' GetSqlQuery and GetStatus prefix Message, Message_Flow, Message_Flow_Target and
        ' OrgPerson__Info with the DataSource name, and BPPMC_TemplateProposals with the
        ' TCDataSource name. This lets one query run over the TCDataSource connection reach tables
        ' in both databases.
        msTCDataBaseName = GetDatabaseName("TCDataSource")
    End Sub

    ''' <summary>
    ''' Plain store for the WardID column. Neither the status queries nor the serial number method
    ''' read it.
    ''' </summary>
    Public Property WardID() As Long
        Get
            Return mlWardID
        End Get
        Set(ByVal Value As Long)
            mlWardID = Value
        End Set
    End Property

    ''' <summary>
    ''' Kept in the CaseTrack column of BPPMC_TemplateProposals and read back by the A1 loader.
    ''' </summary>
    Public Property CaseTrack() As String
        Get
            Return msCaseTrack
        End Get
        Set(ByVal Value As String)
            msCaseTrack = Value
        End Set
    End Property

    ''' <summary>
    ''' This property is Long over an Integer field, so setting a value beyond Integer range raises
    ''' OverflowException.
    ''' </summary>
    Public Property IsAbuttingTwoStreet() As Long
        Get
            ' The Integer field widens to Long on read, so any stored flag comes back unchanged.
            Return miIsAbuttingTwoStreet
        End Get
        Set(ByVal Value As Long)
            miIsAbuttingTwoStreet = Value
        End Set
    End Property

    ''' <summary>
    ''' FstStreetPescribedWidth, FstStreetExitingWidth, HowManyTrees and NoOfTreesAffected are
    ''' Doubles kept in the A1 table and written unquoted. None of them is derived from another
    ''' field in this class.
    ''' </summary>
    Public Property FstStreetPescribedWidth() As Double
        Get
            Return mdFstStreetPescribedWidth
        End Get
        Set(ByVal Value As Double)
            mdFstStreetPescribedWidth = Value
        End Set
    End Property

    Public Property FstStreetExitingWidth() As Double
        Get
            Return mdFstStreetExitingWidth
        End Get
        Set(ByVal Value As Double)
            mdFstStreetExitingWidth = Value
        End Set
    End Property

    ''' <summary>
    ''' Although it is a count, it is held as a Double and stored as one, so the A1 loader accepts
    ''' fractional values from the column.
    ''' </summary>
    Public Property HowManyTrees() As Double
        Get
            Return mdHowManyTrees
        End Get
        Set(ByVal Value As Double)
            mdHowManyTrees = Value
        End Set
    End Property

    Public Property NoOfTreesAffected() As Double
        Get
            Return mdNoOfTreesAffected
        End Get
        Set(ByVal Value As Double)
            mdNoOfTreesAffected = Value
        End Set
    End Property

    ''' <summary>
    ''' ActionID is the column matched by load flag 3. The update never writes it back, so setting
    ''' this property and calling updateProposalAnnexureA leaves the stored ActionID unchanged.
    ''' </summary>
    Public Property ActionID() As Long
        Get
            Return mlActionID
        End Get
        Set(ByVal Value As Long)
            mlActionID = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter is public, so assigning ProposalID before updateProposalAnnexureA chooses which
    ''' pair of rows the update rewrites. CreateProposalAnnexureA overwrites any value set here with
    ''' the key the database returns.
    ''' </summary>
    Public Property ProposalID() As Long
        Get
            Return mlProposalID
        End Get
        Set(ByVal Value As Long)
            mlProposalID = Value
        End Set
    End Property

    ''' <summary>
    ''' DocID is the column matched by load flag 2, and the status queries join on it to Message.
    ''' </summary>
    Public Property DocID() As Long
        Get
            Return mlDocID
        End Get
        Set(ByVal Value As Long)
            mlDocID = Value
        End Set
    End Property

    ''' <summary>
    ''' Title is stored as quoted text in both the insert and the update.
    ''' </summary>
    Public Property Title() As String
        Get
            Return msTitle
        End Get
        Set(ByVal Value As String)
            msTitle = Value
        End Set
    End Property

    Public Property CaseType() As String
        Get
            Return msCaseType
        End Get
        Set(ByVal Value As String)
            msCaseType = Value
        End Set
    End Property

    ''' <summary>
    ''' The A1 loader fills this from RevNo, so callers see that column's value under this name.
    ''' </summary>
    Public Property ChangeNo() As Integer
        Get
            Return miChangeNo
        End Get
        Set(ByVal Value As Integer)
            miChangeNo = Value
        End Set
    End Property

    ''' <summary>
    ''' Filled from the TempNo column and written back to it by the insert and the update.
    ''' </summary>
    Public Property TemporaryFileNo() As String
        Get
            Return msTemporaryFileNo
        End Get
        Set(ByVal Value As String)
            msTemporaryFileNo = Value
        End Set
    End Property

    ''' <summary>
    ''' Filled from the BCPNo column and written back to it by the insert and the update.
    ''' </summary>
    Public Property VPNo() As String
        Get
            Return msVPNo
        End Get
        Set(ByVal Value As String)
            msVPNo = Value
        End Set
    End Property

    Public Property ProposalType() As String
        Get
            Return msProposalType
        End Get
        Set(ByVal Value As String)
            msProposalType = Value
        End Set
    End Property

    Public Property ProposedProject() As String
        Get
            Return msProposedProject
        End Get
        Set(ByVal Value As String)
            msProposedProject = Value
        End Set
    End Property

    ''' <summary>
    ''' Backed by the InwardDate column. It reads 1/1/1900 on an object that was never loaded or
    ''' set.
    ''' </summary>
    Public Property ProposalDate() As Date
        Get
            Return mdtProposalDate
        End Get
        Set(ByVal Value As Date)
            mdtProposalDate = Value
        End Set
    End Property

    Public Property Sector() As String
        Get
            Return msSector
        End Get
        Set(ByVal Value As String)
            msSector = Value
        End Set
    End Property

    ''' <summary>
    ''' Appended unquoted in SQL, so a DEID that was never set reaches the table as 0.
    ''' </summary>
    Public Property DEID() As Long
        Get
            Return mlDEID
        End Get
        Set(ByVal Value As Long)
            mlDEID = Value
        End Set
    End Property

    Public Property DEName() As String
        Get
            Return msDEName
        End Get
        Set(ByVal Value As String)
            msDEName = Value
        End Set
    End Property

    ''' <summary>
    ''' Handled the same way as DEID: unquoted in SQL and 0 when never set.
    ''' </summary>
    Public Property EEID() As Long
        Get
            Return mlEEID
        End Get
        Set(ByVal Value As Long)
            mlEEID = Value
        End Set
    End Property

    Public Property EEName() As String
        Get
            Return msEEName
        End Get
        Set(ByVal Value As String)
            msEEName = Value
        End Set
    End Property

    ''' <summary>
    ''' PlotNo, FinalPlotNo, HissaNo, CTSNo, TikaNo and GutNo each map to a text column of the same
    ''' name, and all are quoted through GetQuote.
    ''' </summary>
    Public Property PlotNo() As String
        Get
            Return msPlotNo
        End Get
        Set(ByVal Value As String)
            msPlotNo = Value
        End Set
    End Property

    Public Property FinalPlotNo() As String
        Get
            Return msFinalPlotNo
        End Get
        Set(ByVal Value As String)
            msFinalPlotNo = Value
        End Set
    End Property

    Public Property HissaNo() As String
        Get
            Return msHissaNo
        End Get
        Set(ByVal Value As String)
            msHissaNo = Value
        End Set
    End Property

    Public Property CTSNo() As String
        Get
            Return msCTSNo
        End Get
        Set(ByVal Value As String)
            msCTSNo = Value
        End Set
    End Property

    Public Property TikaNo() As String
        Get
            Return msTikaNo
        End Get
        Set(ByVal Value As String)
            msTikaNo = Value
        End Set
    End Property

    Public Property GutNo() As String
        Get
            Return msGutNo
        End Get
        Set(ByVal Value As String)
            msGutNo = Value
        End Set
    End Property

    ''' <summary>
    ''' ApplicantName and ApplicantAddress are plain text columns. Nothing in this class checks them
    ''' for content before saving.
    ''' </summary>
    Public Property ApplicantName() As String
        Get
            Return msApplicantName
        End Get
        Set(ByVal Value As String)
            msApplicantName = Value
        End Set
    End Property

    Public Property ApplicantAddress() As String
        Get
            Return msApplicantAddress
        End Get
        Set(ByVal Value As String)
            msApplicantAddress = Value
        End Set
    End Property

    Public Property ArchitectType() As String
        Get
            Return msArchitectType
        End Get
        Set(ByVal Value As String)
            msArchitectType = Value
        End Set
    End Property

    ''' <summary>
    ''' ArchitectID is numeric in SQL, while ArchitectType and ArchitectTypeName beside it are
    ''' quoted text.
    ''' </summary>
    Public Property ArchitectID() As Long
        Get
            Return mlArchitectID
        End Get
        Set(ByVal Value As Long)
            mlArchitectID = Value
        End Set
    End Property

    Public Property ArchitectTypeName() As String
        Get
            Return msArchitectTypeName
        End Get
        Set(ByVal Value As String)
            msArchitectTypeName = Value
        End Set
    End Property

    ''' <summary>
    ''' PlotArea and PlotActualArea are separate Double columns. This class never compares them or
    ''' derives one from the other.
    ''' </summary>
    Public Property PlotArea() As Double
        Get
            Return mdPlotArea
        End Get
        Set(ByVal Value As Double)
            mdPlotArea = Value
        End Set
    End Property

    ''' <summary>
    ''' Each Is flag is written as a bare integer. A loaded row replaces the starting 2 with the
    ''' column's value, whatever that value is.
    ''' </summary>
    Public Property IsTallyCollRecord() As Integer
        Get
            Return miIsTallyCollRecord
        End Get
        Set(ByVal Value As Integer)
            miIsTallyCollRecord = Value
        End Set
    End Property

    Public Property PlotActualArea() As Double
        Get
            Return mdPlotActualArea
        End Get
        Set(ByVal Value As Double)
            mdPlotActualArea = Value
        End Set
    End Property

    Public Property IsULCCleareanceObtain() As Integer
        Get
            Return miIsULCCleareanceObtain
        End Get
        Set(ByVal Value As Integer)
            miIsULCCleareanceObtain = Value
        End Set
    End Property

    ''' <summary>
    ''' SectionRemarks1 is free text, quoted on insert and on update.
    ''' </summary>
    Public Property SectionRemarks1() As String
        Get
            Return msSectionRemarks1
        End Get
        Set(ByVal Value As String)
            msSectionRemarks1 = Value
        End Set
    End Property

    Public Property IsPlansRequiredUnReg() As Integer
        Get
            Return miIsPlansRequiredUnReg
        End Get
        Set(ByVal Value As Integer)
            miIsPlansRequiredUnReg = Value
        End Set
    End Property

    Public Property IsPlotPartOfCityTraverse() As Integer
        Get
            Return miIsPlotPartOfCityTraverse
        End Get
        Set(ByVal Value As Integer)
            miIsPlotPartOfCityTraverse = Value
        End Set
    End Property

    Public Property StateSanctionNo() As String
        Get
            Return msStateSanctionNo
        End Get
        Set(ByVal Value As String)
            msStateSanctionNo = Value
        End Set
    End Property

    ''' <summary>
    ''' Starts at 1/1/1900 and keeps that value on insert unless it is set first.
    ''' </summary>
    Public Property SubDivisionLayoutDate() As Date
        Get
            Return mdtSubDivisionLayoutDate
        End Get
        Set(ByVal Value As Date)
            mdtSubDivisionLayoutDate = Value
        End Set
    End Property

    Public Property PlotZone() As String
        Get
            Return msPlotZone
        End Get
        Set(ByVal Value As String)
            msPlotZone = Value
        End Set
    End Property

    Public Property IsBldgCategorySpecialType() As Integer
        Get
            Return miIsBldgCategorySpecialType
        End Get
        Set(ByVal Value As Integer)
            miIsBldgCategorySpecialType = Value
        End Set
    End Property

    Public Property IsNocCommThaneObtain() As Integer
        Get
            Return miIsNocCommThaneObtain
        End Get
        Set(ByVal Value As Integer)
            miIsNocCommThaneObtain = Value
        End Set
    End Property

    Public Property IsNocCollectorObtain() As Integer
        Get
            Return miIsNocCollectorObtain
        End Get
        Set(ByVal Value As Integer)
            miIsNocCollectorObtain = Value
        End Set
    End Property

    Public Property IsAttachedToProposal() As Integer
        Get
            Return miIsAttachedToProposal
        End Get
        Set(ByVal Value As Integer)
            miIsAttachedToProposal = Value
        End Set
    End Property

    Public Property IsWorkConnIndustry() As Integer
        Get
            Return miIsWorkConnIndustry
        End Get
        Set(ByVal Value As Integer)
            miIsWorkConnIndustry = Value
        End Set
    End Property

    Public Property DescMainAccessoryProc() As String
        Get
            Return msDescMainAccessoryProc
        End Get
        Set(ByVal Value As String)
            msDescMainAccessoryProc = Value
        End Set
    End Property

    ''' <summary>
    ''' Integer property. The A1 loader throws if the column holds a value outside Integer range.
    ''' </summary>
    Public Property MaxNumberWorkmen() As Integer
        Get
            Return miMaxNumberWorkmen
        End Get
        Set(ByVal Value As Integer)
            miMaxNumberWorkmen = Value
        End Set
    End Property

    ''' <summary>
    ''' Integer like MaxNumberWorkmen, with the same range limit when it is loaded.
    ''' </summary>
    Public Property TotalHPEmpPerShift() As Integer
        Get
            Return miTotalHPEmpPerShift
        End Get
        Set(ByVal Value As Integer)
            miTotalHPEmpPerShift = Value
        End Set
    End Property

    Public Property ProposalIndusClassification() As String
        Get
            Return msProposalIndusClassification
        End Get
        Set(ByVal Value As String)
            msProposalIndusClassification = Value
        End Set
    End Property

    Public Property ReferenceByLaw() As String
        Get
            Return msReferenceByLaw
        End Get
        Set(ByVal Value As String)
            msReferenceByLaw = Value
        End Set
    End Property

    Public Property IsProposalForRelocation() As Integer
        Get
            Return miIsProposalForRelocation
        End Get
        Set(ByVal Value As Integer)
            miIsProposalForRelocation = Value
        End Set
    End Property

    Public Property IndustryName() As String
        Get
            Return msIndustryName
        End Get
        Set(ByVal Value As String)
            msIndustryName = Value
        End Set
    End Property

    Public Property IndustryAddress() As String
        Get
            Return msIndustryAddress
        End Get
        Set(ByVal Value As String)
            msIndustryAddress = Value
        End Set
    End Property

    Public Property IsPropForEstablishmentNewInd() As Integer
        Get
            Return miIsPropForEstablishmentNewInd
        End Get
        Set(ByVal Value As Integer)
            miIsPropForEstablishmentNewInd = Value
        End Set
    End Property

    Public Property IsPropForExpansionExistInd() As Integer
        Get
            Return miIsPropForExpansionExistInd
        End Get
        Set(ByVal Value As Integer)
            miIsPropForExpansionExistInd = Value
        End Set
    End Property

    Public Property IsNocFrmDirectorOfIndEnc() As Integer
        Get
            Return miIsNocFrmDirectorOfIndEnc
        End Get
        Set(ByVal Value As Integer)
            miIsNocFrmDirectorOfIndEnc = Value
        End Set
    End Property

    Public Property IsAwayResCommZone() As Integer
        Get
            Return miIsAwayResCommZone
        End Get
        Set(ByVal Value As Integer)
            miIsAwayResCommZone = Value
        End Set
    End Property

    Public Property IsPropForServOrIndZone() As Integer
        Get
            Return miIsPropForServOrIndZone
        End Get
        Set(ByVal Value As Integer)
            miIsPropForServOrIndZone = Value
        End Set
    End Property

    Public Property IsPlotResForServIndustry() As Integer
        Get
            Return miIsPlotResForServIndustry
        End Get
        Set(ByVal Value As Integer)
            miIsPlotResForServIndustry = Value
        End Set
    End Property

    Public Property IsPlotResForIndutrialZone() As Integer
        Get
            Return miIsPlotResForIndutrialZone
        End Get
        Set(ByVal Value As Integer)
            miIsPlotResForIndutrialZone = Value
        End Set
    End Property

    Public Property NatureQuantumOfIndWaste() As String
        Get
            Return msNatureQuantumOfIndWaste
        End Get
        Set(ByVal Value As String)
            msNatureQuantumOfIndWaste = Value
        End Set
    End Property

    Public Property ProposalAverage() As String
        Get
            Return msProposalAverage
        End Get
        Set(ByVal Value As String)
            msProposalAverage = Value
        End Set
    End Property

    Public Property ProposalPescribedWidth() As Double
        Get
            Return mdProposalPescribedWidth
        End Get
        Set(ByVal Value As Double)
            mdProposalPescribedWidth = Value
        End Set
    End Property

    Public Property ProposalBldgHeight() As Double
        Get
            Return mdProposalBldgHeight
        End Get
        Set(ByVal Value As Double)
            mdProposalBldgHeight = Value
        End Set
    End Property

    Public Property AboveCenterOfStreet() As String
        Get
            Return msAboveCenterOfStreet
        End Get
        Set(ByVal Value As String)
            msAboveCenterOfStreet = Value
        End Set
    End Property

    ''' <summary>
    ''' NoOfExitingTenemnets and NoOfTenementsProposed are Doubles in the A1 table. They are stored
    ''' separately from TotalNoOfTenements in the A2 table, and nothing here sums them.
    ''' </summary>
    Public Property NoOfExitingTenemnets() As Double
        Get
            Return mdNoOfExitingTenemnets
        End Get
        Set(ByVal Value As Double)
            mdNoOfExitingTenemnets = Value
        End Set
    End Property

    Public Property NoOfTenementsProposed() As Double
        Get
            Return mdNoOfTenementsProposed
        End Get
        Set(ByVal Value As Double)
            mdNoOfTenementsProposed = Value
        End Set
    End Property

    Public Property SectionRemarks2() As String
        Get
            Return msSectionRemarks2
        End Get
        Set(ByVal Value As String)
            msSectionRemarks2 = Value
        End Set
    End Property

    ''' <summary>
    ''' ProposalStatus is only stored and loaded by this class. The status counts in GetSqlQuery use
    ''' Msg.State, not this column.
    ''' </summary>
    Public Property ProposalStatus() As String
        Get
            Return msProposalStatus
        End Get
        Set(ByVal Value As String)
            msProposalStatus = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads 1/1/1900 until it is set or loaded, and every update writes it back.
    ''' </summary>
    Public Property ApprovalDate() As Date
        Get
            Return mdtApprovalDate
        End Get
        Set(ByVal Value As Date)
            mdtApprovalDate = Value
        End Set
    End Property


    '**************************************************************
    '*******************	Ann A/2 Variables ********************
    '**************************************************************

    Private mdProposalPlintArea As Double = 0
    ''' <summary>
    ''' A2 fields follow the same defaults as the A1 ones: 0 for numbers, 2 for Is flags and Nothing
    ''' for text.
    ''' </summary>
    Private mdProposalFloorArea As Double = 0
    Private miIsDevRightsProposed As Integer = 2
    Private msStateDevRights As String
    Private mdTotalNoOfTenements As Double = 0
    Private msSectionRemarks3 As String
    Private mdDistanceFrmCenterLine As Double = 0
    Private miIsComplyProviAppendixN As Integer = 2
    Private miIsTwoOrMoreWings As Integer = 2
    Private miIsOpenSpaceSeperateForWing As Integer = 2
    Private mdDimentionOfInnerChowk As Double = 0
    Private mdDimentionOfOuterChowk As Double = 0
    Private miIsDependForLightVentilation As Integer = 2
    Private miIsDimentionRequiredForWing As Integer = 2
    Private miIsBldgHeightGreater16Mtr As Integer = 2
    Private miIsProvisionOfLifts As Integer = 2
    Private msTypeOfLift As String
    Private miLiftsPassengerCapacity As Integer = 0
    ''' <summary>
    ''' LiftsPassengerCapacity and NoOfLifts are Integers in the A2 table, each written unquoted.
    ''' </summary>
    Private miNoOfLifts As Integer = 0
    Private msTypeOfDoors As String
    Private msDetailsOfFireLift As String
    Private miIsBldgPruviewRegulation15 As Integer = 2
    Private miIsFireProtectConformAppendixO As Integer = 2
    Private msSectionRemarks4 As String
    Private miIsServePassageToBldg As Integer = 2
    Private mdWidthOfMeansOfAccess As Double = 0
    Private msNoAccessRightOfWay As String
    Private msAttachNecessaryPlansDoc As String
    Private mdProposalClearHeight As Double = 0
    Private miIsPavedDrainedKeptFree As Integer = 2
    Private mdProposalHeights As Double = 0
    Private miIsCalculatedFSI As Integer = 2
    Private mdProposedHeightCompoundWall As Double = 0
    Private miIsAtJunction As Integer = 2
    Private miIsInComplianceReg133 As Integer = 2
    Private miIsPropUnderRegulation75 As Integer = 2
    Private miIsComplyWithRequirement75 As Integer = 2
    Private miIsInAirPortZone As Integer = 2
    Private miIsNocForHeight As Integer = 2
    Private msCommomConvAntenaForTV As String
    Private msDetailsNotComplyDCRulesReason As String
    Private miIsPlinthLvlIsAboveSurrGrndLvl As Integer = 2
    Private miIsAnyFillingReq As Integer = 2
    Private mdLevelOfFillings As Double = 0
    Private msLevelAboveSurrndRoad As String
    Private mdHeightOfPlinthAboveSurrnd As Double = 0
    Private msMaterialForConstructionRoofs As String
    Private msMaterialForConstructionFloors As String
    Private msMaterialForConstructionWalls As String
    Private msMaterialForConstructionColumn As String
    Private msMaterialForConstructionBeams As String
    Private msMaterialForConstructAnyOther As String
    Private miNoOfWaterClosetExisting As Integer = 0
    Private miNoOfBathsExisting As Integer = 0
    Private miNoOfUrinalsExisting As Integer = 0
    Private miNoOfKitchenExisting As Integer = 0
    Private msSourceOfWaterForConst As String
    Private mdDistanceFromSewer As Double = 0
    Private mdLandForStackingMaterial As Double = 0
    Private msSectionRemarks5 As String
    ''' <summary>
    ''' CheckList1, CheckList2, ManualObjection1 and ManualObjection2 are Longs appended unquoted,
    ''' so when never set they are stored as 0.
    ''' </summary>
    Private mlCheckList1 As Long = 0
    Private mlCheckList2 As Long = 0
    ''' <summary>
    ''' DocumentPageNo is text and is quoted through GetQuote like the other strings.
    ''' </summary>
    Private msDocumentPageNo As String
    Private mlManualObjection1 As Long = 0
    Private mlManualObjection2 As Long = 0
#End Region

    ''' <summary>
    ''' Properties from here down, together with their fields, are stored in
    ''' BPTMC_Proposal_AnnexureA2. Those above go to BPPMC_TemplateProposals.
    ''' </summary>
    Public Property ProposalPlintArea() As Double
        Get
            Return mdProposalPlintArea
        End Get
        Set(ByVal Value As Double)
            mdProposalPlintArea = Value
        End Set
    End Property

    Public Property ProposalFloorArea() As Double
        Get
            Return mdProposalFloorArea
        End Get
        Set(ByVal Value As Double)
            mdProposalFloorArea = Value
        End Set
    End Property

    ''' <summary>
    ''' Flag starting at 2, written as a bare integer into the A2 row.
    ''' </summary>
    Public Property IsDevRightsProposed() As Integer
        Get
            Return miIsDevRightsProposed
        End Get
        Set(ByVal Value As Integer)
            miIsDevRightsProposed = Value
        End Set
    End Property

    Public Property StateDevRights() As String
        Get
            Return msStateDevRights
        End Get
        Set(ByVal Value As String)
            msStateDevRights = Value
        End Set
    End Property

    ''' <summary>
    ''' TotalNoOfTenements is a Double in the A2 table. It is kept apart from the two tenement
    ''' counts in the A1 table, and nothing here adds them up.
    ''' </summary>
    Public Property TotalNoOfTenements() As Double
        Get
            Return mdTotalNoOfTenements
        End Get
        Set(ByVal Value As Double)
            mdTotalNoOfTenements = Value
        End Set
    End Property

    Public Property SectionRemarks3() As String
        Get
            Return msSectionRemarks3
        End Get
        Set(ByVal Value As String)
            msSectionRemarks3 = Value
        End Set
    End Property

    Public Property DistanceFrmCenterLine() As Double
        Get
            Return mdDistanceFrmCenterLine
        End Get
        Set(ByVal Value As Double)
            mdDistanceFrmCenterLine = Value
        End Set
    End Property

    Public Property IsComplyProviAppendixN() As Integer
        Get
            Return miIsComplyProviAppendixN
        End Get
        Set(ByVal Value As Integer)
            miIsComplyProviAppendixN = Value
        End Set
    End Property

    Public Property IsTwoOrMoreWings() As Integer
        Get
            Return miIsTwoOrMoreWings
        End Get
        Set(ByVal Value As Integer)
            miIsTwoOrMoreWings = Value
        End Set
    End Property

    Public Property IsOpenSpaceSeperateForWing() As Integer
        Get
            Return miIsOpenSpaceSeperateForWing
        End Get
        Set(ByVal Value As Integer)
            miIsOpenSpaceSeperateForWing = Value
        End Set
    End Property

    Public Property DimentionOfInnerChowk() As Double
        Get
            Return mdDimentionOfInnerChowk
        End Get
        Set(ByVal Value As Double)
            mdDimentionOfInnerChowk = Value
        End Set
    End Property

    Public Property DimentionOfOuterChowk() As Double
        Get
            Return mdDimentionOfOuterChowk
        End Get
        Set(ByVal Value As Double)
            mdDimentionOfOuterChowk = Value
        End Set
    End Property

    Public Property IsDependForLightVentilation() As Integer
        Get
            Return miIsDependForLightVentilation
        End Get
        Set(ByVal Value As Integer)
            miIsDependForLightVentilation = Value
        End Set
    End Property

    Public Property IsDimentionRequiredForWing() As Integer
        Get
            Return miIsDimentionRequiredForWing
        End Get
        Set(ByVal Value As Integer)
            miIsDimentionRequiredForWing = Value
        End Set
    End Property

    Public Property IsBldgHeightGreater16Mtr() As Integer
        Get
            Return miIsBldgHeightGreater16Mtr
        End Get
        Set(ByVal Value As Integer)
            miIsBldgHeightGreater16Mtr = Value
        End Set
    End Property

    Public Property IsProvisionOfLifts() As Integer
        Get
            Return miIsProvisionOfLifts
        End Get
        Set(ByVal Value As Integer)
            miIsProvisionOfLifts = Value
        End Set
    End Property

    Public Property TypeOfLift() As String
        Get
            Return msTypeOfLift
        End Get
        Set(ByVal Value As String)
            msTypeOfLift = Value
        End Set
    End Property

    ''' <summary>
    ''' Integer in the A2 table. The A2 loader throws if the stored value does not fit Integer.
    ''' </summary>
    Public Property LiftsPassengerCapacity() As Integer
        Get
            Return miLiftsPassengerCapacity
        End Get
        Set(ByVal Value As Integer)
            miLiftsPassengerCapacity = Value
        End Set
    End Property

    Public Property NoOfLifts() As Integer
        Get
            Return miNoOfLifts
        End Get
        Set(ByVal Value As Integer)
            miNoOfLifts = Value
        End Set
    End Property

    Public Property TypeOfDoors() As String
        Get
            Return msTypeOfDoors
        End Get
        Set(ByVal Value As String)
            msTypeOfDoors = Value
        End Set
    End Property

    Public Property DetailsOfFireLift() As String
        Get
            Return msDetailsOfFireLift
        End Get
        Set(ByVal Value As String)
            msDetailsOfFireLift = Value
        End Set
    End Property

    Public Property IsBldgPruviewRegulation15() As Integer
        Get
            Return miIsBldgPruviewRegulation15
        End Get
        Set(ByVal Value As Integer)
            miIsBldgPruviewRegulation15 = Value
        End Set
    End Property

    Public Property IsFireProtectConformAppendixO() As Integer
        Get
            Return miIsFireProtectConformAppendixO
        End Get
        Set(ByVal Value As Integer)
            miIsFireProtectConformAppendixO = Value
        End Set
    End Property

    Public Property SectionRemarks4() As String
        Get
            Return msSectionRemarks4
        End Get
        Set(ByVal Value As String)
            msSectionRemarks4 = Value
        End Set
    End Property

    Public Property IsServePassageToBldg() As Integer
        Get
            Return miIsServePassageToBldg
        End Get
        Set(ByVal Value As Integer)
            miIsServePassageToBldg = Value
        End Set
    End Property

    Public Property WidthOfMeansOfAccess() As Double
        Get
            Return mdWidthOfMeansOfAccess
        End Get
        Set(ByVal Value As Double)
            mdWidthOfMeansOfAccess = Value
        End Set
    End Property

    Public Property NoAccessRightOfWay() As String
        Get
            Return msNoAccessRightOfWay
        End Get
        Set(ByVal Value As String)
            msNoAccessRightOfWay = Value
        End Set
    End Property

    Public Property AttachNecessaryPlansDoc() As String
        Get
            Return msAttachNecessaryPlansDoc
        End Get
        Set(ByVal Value As String)
            msAttachNecessaryPlansDoc = Value
        End Set
    End Property

    Public Property ProposalClearHeight() As Double
        Get
            Return mdProposalClearHeight
        End Get
        Set(ByVal Value As Double)
            mdProposalClearHeight = Value
        End Set
    End Property

    Public Property IsPavedDrainedKeptFree() As Integer
        Get
            Return miIsPavedDrainedKeptFree
        End Get
        Set(ByVal Value As Integer)
            miIsPavedDrainedKeptFree = Value
        End Set
    End Property

    Public Property ProposalHeights() As Double
        Get
            Return mdProposalHeights
        End Get
        Set(ByVal Value As Double)
            mdProposalHeights = Value
        End Set
    End Property

    Public Property IsCalculatedFSI() As Integer
        Get
            Return miIsCalculatedFSI
        End Get
        Set(ByVal Value As Integer)
            miIsCalculatedFSI = Value
        End Set
    End Property

    Public Property ProposedHeightCompoundWall() As Double
        Get
            Return mdProposedHeightCompoundWall
        End Get
        Set(ByVal Value As Double)
            mdProposedHeightCompoundWall = Value
        End Set
    End Property

    Public Property IsAtJunction() As Integer
        Get
            Return miIsAtJunction
        End Get
        Set(ByVal Value As Integer)
            miIsAtJunction = Value
        End Set
    End Property

    Public Property IsInComplianceReg133() As Integer
        Get
            Return miIsInComplianceReg133
        End Get
        Set(ByVal Value As Integer)
            miIsInComplianceReg133 = Value
        End Set
    End Property

    Public Property IsPropUnderRegulation75() As Integer
        Get
            Return miIsPropUnderRegulation75
        End Get
        Set(ByVal Value As Integer)
            miIsPropUnderRegulation75 = Value
        End Set
    End Property

    Public Property IsComplyWithRequirement75() As Integer
        Get
            Return miIsComplyWithRequirement75
        End Get
        Set(ByVal Value As Integer)
            miIsComplyWithRequirement75 = Value
        End Set
    End Property

    Public Property IsInAirPortZone() As Integer
        Get
            Return miIsInAirPortZone
        End Get
        Set(ByVal Value As Integer)
            miIsInAirPortZone = Value
        End Set
    End Property

    Public Property IsNocForHeight() As Integer
        Get
            Return miIsNocForHeight
        End Get
        Set(ByVal Value As Integer)
            miIsNocForHeight = Value
        End Set
    End Property

    Public Property CommomConvAntenaForTV() As String
        Get
            Return msCommomConvAntenaForTV
        End Get
        Set(ByVal Value As String)
            msCommomConvAntenaForTV = Value
        End Set
    End Property

    Public Property DetailsNotComplyDCRulesReason() As String
        Get
            Return msDetailsNotComplyDCRulesReason
        End Get
        Set(ByVal Value As String)
            msDetailsNotComplyDCRulesReason = Value
        End Set
    End Property

    Public Property IsPlinthLvlIsAboveSurrGrndLvl() As Integer
        Get
            Return miIsPlinthLvlIsAboveSurrGrndLvl
        End Get
        Set(ByVal Value As Integer)
            miIsPlinthLvlIsAboveSurrGrndLvl = Value
        End Set
    End Property

    Public Property IsAnyFillingReq() As Integer
        Get
            Return miIsAnyFillingReq
        End Get
        Set(ByVal Value As Integer)
            miIsAnyFillingReq = Value
        End Set
    End Property

    Public Property LevelOfFillings() As Double
        Get
            Return mdLevelOfFillings
        End Get
        Set(ByVal Value As Double)
            mdLevelOfFillings = Value
        End Set
    End Property

    Public Property LevelAboveSurrndRoad() As String
        Get
            Return msLevelAboveSurrndRoad
        End Get
        Set(ByVal Value As String)
            msLevelAboveSurrndRoad = Value
        End Set
    End Property

    Public Property HeightOfPlinthAboveSurrnd() As Double
        Get
            Return mdHeightOfPlinthAboveSurrnd
        End Get
        Set(ByVal Value As Double)
            mdHeightOfPlinthAboveSurrnd = Value
        End Set
    End Property

    Public Property MaterialForConstructionRoofs() As String
        Get
            Return msMaterialForConstructionRoofs
        End Get
        Set(ByVal Value As String)
            msMaterialForConstructionRoofs = Value
        End Set
    End Property

    Public Property MaterialForConstructionFloors() As String
        Get
            Return msMaterialForConstructionFloors
        End Get
        Set(ByVal Value As String)
            msMaterialForConstructionFloors = Value
        End Set
    End Property

    Public Property MaterialForConstructionWalls() As String
        Get
            Return msMaterialForConstructionWalls
        End Get
        Set(ByVal Value As String)
            msMaterialForConstructionWalls = Value
        End Set
    End Property

    Public Property MaterialForConstructionColumn() As String
        Get
            Return msMaterialForConstructionColumn
        End Get
        Set(ByVal Value As String)
            msMaterialForConstructionColumn = Value
        End Set
    End Property

    Public Property MaterialForConstructionBeams() As String
        Get
            Return msMaterialForConstructionBeams
        End Get
        Set(ByVal Value As String)
            msMaterialForConstructionBeams = Value
        End Set
    End Property

    Public Property MaterialForConstructAnyOther() As String
        Get
            Return msMaterialForConstructAnyOther
        End Get
        Set(ByVal Value As String)
            msMaterialForConstructAnyOther = Value
        End Set
    End Property

    ''' <summary>
    ''' NoOfWaterClosetExisting, NoOfBathsExisting, NoOfUrinalsExisting and NoOfKitchenExisting are
    ''' Integer counts, written bare and 0 until set.
    ''' </summary>
    Public Property NoOfWaterClosetExisting() As Integer
        Get
            Return miNoOfWaterClosetExisting
        End Get
        Set(ByVal Value As Integer)
            miNoOfWaterClosetExisting = Value
        End Set
    End Property

    Public Property NoOfBathsExisting() As Integer
        Get
            Return miNoOfBathsExisting
        End Get
        Set(ByVal Value As Integer)
            miNoOfBathsExisting = Value
        End Set
    End Property

    Public Property NoOfUrinalsExisting() As Integer
        Get
            Return miNoOfUrinalsExisting
        End Get
        Set(ByVal Value As Integer)
            miNoOfUrinalsExisting = Value
        End Set
    End Property

    Public Property NoOfKitchenExisting() As Integer
        Get
            Return miNoOfKitchenExisting
        End Get
        Set(ByVal Value As Integer)
            miNoOfKitchenExisting = Value
        End Set
    End Property

    Public Property SourceOfWaterForConst() As String
        Get
            Return msSourceOfWaterForConst
        End Get
        Set(ByVal Value As String)
            msSourceOfWaterForConst = Value
        End Set
    End Property

    Public Property DistanceFromSewer() As Double
        Get
            Return mdDistanceFromSewer
        End Get
        Set(ByVal Value As Double)
            mdDistanceFromSewer = Value
        End Set
    End Property

    Public Property LandForStackingMaterial() As Double
        Get
            Return mdLandForStackingMaterial
        End Get
        Set(ByVal Value As Double)
            mdLandForStackingMaterial = Value
        End Set
    End Property

    Public Property SectionRemarks5() As String
        Get
            Return msSectionRemarks5
        End Get
        Set(ByVal Value As String)
            msSectionRemarks5 = Value
        End Set
    End Property

    ''' <summary>
    ''' Long stored unquoted in the A2 row.
    ''' </summary>
    Public Property CheckList1() As Long
        Get
            Return mlCheckList1
        End Get
        Set(ByVal Value As Long)
            mlCheckList1 = Value
        End Set
    End Property

    Public Property CheckList2() As Long
        Get
            Return mlCheckList2
        End Get
        Set(ByVal Value As Long)
            mlCheckList2 = Value
        End Set
    End Property

    ''' <summary>
    ''' Text stored through GetQuote in the A2 row.
    ''' </summary>
    Public Property DocumentPageNo() As String
        Get
            Return msDocumentPageNo
        End Get
        Set(ByVal Value As String)
            msDocumentPageNo = Value
        End Set
    End Property

    ''' <summary>
    ''' ManualObjection1 and ManualObjection2 are Longs stored unquoted, 0 until set or loaded.
    ''' </summary>
    Public Property ManualObjection1() As Long
        Get
            Return mlManualObjection1
        End Get
        Set(ByVal Value As Long)
            mlManualObjection1 = Value
        End Set
    End Property

    Public Property ManualObjection2() As Long
        Get
            Return mlManualObjection2
        End Get
        Set(ByVal Value As Long)
            mlManualObjection2 = Value
        End Set
    End Property

    '''**************************************************************************
    '''Procedure     : CreateProposalAnnexureA
    ''' <summary>
    ''' CreateProposalAnnexureA
    ''' </summary>
    '''**************************************************************************
    Public Function CreateProposalAnnexureA()

        ' Inserts one row into BPPMC_TemplateProposals and one into BPTMC_Proposal_AnnexureA2.
        ' DocID goes in as given, while ProposalID comes back from the database.
        Dim lsSql As New System.Text.StringBuilder
        ' llNewTran starts False. If BeginTrans itself throws, the Catch still calls RollBackTrans
        ' and passes it that False.
        Dim llNewTran As Boolean

        ' The function name is never assigned, so the function returns Nothing. A caller reads the
        ' new key from ProposalID afterwards.
        Try

            ' Values follow the column list position by position, so a new field must go in at the
            ' same place in both lists. Text and dates go through GetQuote; numbers and flags are
            ' appended as they are.
            lsSql.Append(" Insert Into BPPMC_TemplateProposals ") _
                        .Append(" ( DocID, Title, ") _
                        .Append(" CaseType, RevNo, TempNo, ") _
                        .Append(" BCPNo, ProposalType, ProposedProject, ") _
                        .Append(" InwardDate, Sector, DEID, DEName, EEID, ") _
                        .Append(" EEName, PlotNo, FinalPlotNo, HissaNo, CTSNo,  ") _
                        .Append(" TikaNo, GutNo, ApplicantName, ApplicantAddress, ") _
                        .Append(" ArchitectType, ArchitectID, ArchitectTypeName, ") _
                        .Append(" PlotArea, IsTallyCollRecord, PlotActualArea, ") _
                        .Append(" IsULCCleareanceObtain, SectionRemarks1, IsPlansRequiredUnReg, ") _
                        .Append(" IsPlotPartOfCityTraverse, StateSanctionNo, SubDivisionLayoutDate, ") _
                        .Append(" PlotZone, IsBldgCategorySpecialType, IsNocCommThaneObtain, ") _
                        .Append(" IsNocCollectorObtain, IsAttachedToProposal, IsWorkConnIndustry, ") _
                        .Append(" DescMainAccessoryProc, MaxNumberWorkmen, TotalHPEmpPerShift, ") _
                        .Append(" ProposalIndusClassification, ReferenceByLaw, ") _
                        .Append(" IsProposalForRelocation, IndustryName, IndustryAddress, ") _
                        .Append(" IsPropForEstablishmentNewInd, IsPropForExpansionExistInd, ") _
                        .Append(" IsNocFrmDirectorOfIndEnc, IsAwayResCommZone, IsPropForServOrIndZone, ") _
                        .Append(" IsPlotResForServIndustry, IsPlotResForIndutrialZone, NatureQuantumOfIndWaste, ") _
                        .Append(" ProposalAverage, ProposalPescribedWidth, ProposalBldgHeight, ") _
                        .Append(" AboveCenterOfStreet, NoOfExitingTenemnets, NoOfTenementsProposed, ") _
                        .Append(" SectionRemarks2, ProposalStatus, ApprovalDate,ActionID,IsAbuttingTwoStreet,FstStreetPescribedWidth,FstStreetExitingWidth,HowManyTrees,NoOfTreesAffected,CaseTrack,WardID) ") _
                        .Append(" Values (").Append(Me.DocID).Append(",").Append(GetQuote(Me.Title)) _
                        .Append(",").Append(GetQuote(Me.CaseType)). _
                        Append(",").Append(GetQuote(Me.ChangeNo)).Append(",").Append(GetQuote(Me.TemporaryFileNo)). _
                        Append(",").Append(GetQuote(Me.VPNo)).Append(",").Append(GetQuote(Me.ProposalType)). _
                        Append(",").Append(GetQuote(Me.ProposedProject)).Append(",").Append(GetQuote(Me.ProposalDate)). _
                        Append(",").Append(GetQuote(Me.Sector)).Append(",").Append(Me.DEID).Append(",").Append(GetQuote(Me.DEName)). _
                        Append(",").Append(Me.EEID).Append(",").Append(GetQuote(Me.EEName)).Append(",").Append(GetQuote(Me.PlotNo)). _
                        Append(",").Append(GetQuote(Me.FinalPlotNo)).Append(",").Append(GetQuote(Me.HissaNo)). _
                        Append(",").Append(GetQuote(Me.CTSNo)).Append(",").Append(GetQuote(Me.TikaNo)). _
                        Append(",").Append(GetQuote(Me.GutNo)).Append(",").Append(GetQuote(Me.ApplicantName)). _
                        Append(",").Append(GetQuote(Me.ApplicantAddress)).Append(",").Append(GetQuote(Me.ArchitectType)). _
                        Append(",").Append(Me.ArchitectID).Append(",").Append(GetQuote(Me.ArchitectTypeName)). _
                        Append(",").Append(Me.PlotArea).Append(",").Append(Me.IsTallyCollRecord). _
                        Append(",").Append(Me.PlotActualArea).Append(",").Append(Me.IsULCCleareanceObtain). _
                        Append(",").Append(GetQuote(Me.SectionRemarks1)).Append(",").Append(Me.IsPlansRequiredUnReg). _
                        Append(",").Append(Me.IsPlotPartOfCityTraverse).Append(",").Append(GetQuote(Me.StateSanctionNo)). _
                        Append(",").Append(GetQuote(Me.SubDivisionLayoutDate)).Append(",").Append(GetQuote(Me.PlotZone)). _
                        Append(",").Append(Me.IsBldgCategorySpecialType).Append(",").Append(Me.IsNocCommThaneObtain). _
                        Append(",").Append(Me.IsNocCollectorObtain).Append(",").Append(Me.IsAttachedToProposal). _
                        Append(",").Append(Me.IsWorkConnIndustry).Append(",").Append(GetQuote(Me.DescMainAccessoryProc)). _
                        Append(",").Append(Me.MaxNumberWorkmen).Append(",").Append(Me.TotalHPEmpPerShift). _
                        Append(",").Append(GetQuote(Me.ProposalIndusClassification)).Append(",").Append(GetQuote(Me.ReferenceByLaw)). _
                        Append(",").Append(Me.IsProposalForRelocation).Append(",").Append(GetQuote(Me.IndustryName)). _
                        Append(",").Append(GetQuote(Me.IndustryAddress)).Append(",").Append(Me.IsPropForEstablishmentNewInd). _
                        Append(",").Append(Me.IsPropForExpansionExistInd).Append(",").Append(Me.IsNocFrmDirectorOfIndEnc). _
                        Append(",").Append(Me.IsAwayResCommZone).Append(",").Append(Me.IsPropForServOrIndZone). _
                        Append(",").Append(Me.IsPlotResForServIndustry).Append(",").Append(Me.IsPlotResForIndutrialZone). _
                        Append(",").Append(GetQuote(Me.NatureQuantumOfIndWaste)).Append(",").Append(GetQuote(Me.ProposalAverage)). _
                        Append(",").Append(Me.ProposalPescribedWidth).Append(",").Append(Me.ProposalBldgHeight). _
                        Append(",").Append(GetQuote(Me.AboveCenterOfStreet)).Append(",").Append(Me.NoOfExitingTenemnets). _
                        Append(",").Append(Me.NoOfTenementsProposed).Append(",").Append(GetQuote(Me.SectionRemarks2)). _
                        Append(",").Append(GetQuote(Me.ProposalStatus)).Append(",") _
                        .Append(GetQuote(Me.ApprovalDate)).Append(",").Append(Me.ActionID).Append(",").Append(Me.IsAbuttingTwoStreet).Append(",").Append(Me.FstStreetPescribedWidth).Append(",").Append(Me.FstStreetExitingWidth).Append(",").Append(Me.HowManyTrees).Append(",").Append(Me.NoOfTreesAffected).Append(",").Append(GetQuote(Me.CaseTrack)).Append("," & Me.WardID & ")")

            ' The flag from BeginTrans is handed back to CommitTrans or RollBackTrans, so each of
            ' those calls must get this same flag.
            llNewTran = BeginTrans("TCDataSource")
            ' AddData returns the new ProposalID. The A2 insert below uses that ID as its key, so
            ' the two inserts must stay in this order.
            Me.ProposalID = AddData(lsSql.ToString, "BPPMC_TemplateProposals", "TCDataSource")


            ' A fresh builder for the second statement, because the first SQL string has already
            ' been executed.
            lsSql = New System.Text.StringBuilder
            ' The A2 column list here, the A2 select in getCALRERAProposalAppendixA, the A2 loader
            ' and the update SET list all name the same columns. A new A2 field therefore has to
            ' be added in all four places.
            lsSql.Append(" Insert Into BPTMC_Proposal_AnnexureA2  (ProposalID, ProposalPlintArea,") _
                            .Append(" ProposalFloorArea, IsDevRightsProposed, StateDevRights,") _
                            .Append(" TotalNoOfTenements, SectionRemarks3, DistanceFrmCenterLine,") _
                                .Append(" IsComplyProviAppendixN, IsTwoOrMoreWings,") _
                            .Append(" IsOpenSpaceSeperateForWing, DimentionOfInnerChowk, ") _
                            .Append("DimentionOfOuterChowk, IsDependForLightVentilation, IsDimentionRequiredForWing, ") _
                            .Append("IsBldgHeightGreater16Mtr, IsProvisionOfLifts, TypeOfLift, ") _
                            .Append("LiftsPassengerCapacity, NoOfLifts, TypeOfDoors, ") _
                            .Append("DetailsOfFireLift, IsBldgPruviewRegulation15, IsFireProtectConformAppendixO,") _
                                .Append(" SectionRemarks4, IsServePassageToBldg, WidthOfMeansOfAccess,") _
                                .Append(" NoAccessRightOfWay, AttachNecessaryPlansDoc, ProposalClearHeight,") _
                                .Append(" IsPavedDrainedKeptFree, ProposalHeights, IsCalculatedFSI, ProposedHeightCompoundWall,") _
                                .Append(" IsAtJunction, IsInComplianceReg133, IsPropUnderRegulation75, IsComplyWithRequirement75,") _
                                .Append(" IsInAirPortZone, IsNocForHeight, CommomConvAntenaForTV, ") _
                                .Append("DetailsNotComplyDCRulesReason, IsPlinthLvlIsAboveSurrGrndLvl, IsAnyFillingReq,") _
                                .Append(" LevelOfFillings, LevelAboveSurrndRoad, HeightOfPlinthAboveSurrnd, ") _
                                .Append("MaterialForConstructionRoofs, MaterialForConstructionFloors, MaterialForConstructionWalls,") _
                                .Append(" MaterialForConstructionColumn, MaterialForConstructionBeams, ") _
                                .Append("MaterialForConstructAnyOther, NoOfWaterClosetExisting, ") _
                                .Append("NoOfBathsExisting, NoOfUrinalsExisting, NoOfKitchenExisting,") _
                                .Append(" SourceOfWaterForConst, DistanceFromSewer, LandForStackingMaterial,") _
                                .Append(" SectionRemarks5, CheckList1, CheckList2,") _
                                .Append(" DocumentPageNo, ManualObjection1, ManualObjection2)") _
                            .Append(" Values (").Append(Me.ProposalID).Append(",").Append(Me.ProposalPlintArea) _
                            .Append(",").Append(Me.ProposalFloorArea).Append(",").Append(Me.IsDevRightsProposed).Append(",").Append(GetQuote(Me.StateDevRights)). _
                            Append(",").Append(Me.TotalNoOfTenements).Append(",").Append(GetQuote(Me.SectionRemarks3)).Append(",").Append(Me.DistanceFrmCenterLine) _
                            .Append(",").Append(Me.IsComplyProviAppendixN).Append(",").Append(Me.IsTwoOrMoreWings). _
                            Append(",").Append(Me.IsOpenSpaceSeperateForWing).Append(",").Append(Me.DimentionOfInnerChowk). _
                            Append(",").Append(Me.DimentionOfOuterChowk).Append(",").Append(Me.IsDependForLightVentilation).Append(",").Append(Me.IsDimentionRequiredForWing). _
                            Append(",").Append(Me.IsBldgHeightGreater16Mtr).Append(",").Append(Me.IsProvisionOfLifts). _
                            Append(",").Append(GetQuote(Me.TypeOfLift)).Append(",").Append(Me.LiftsPassengerCapacity).Append(",").Append(Me.NoOfLifts). _
                            Append(",").Append(GetQuote(Me.TypeOfDoors)).Append(",").Append(GetQuote(Me.DetailsOfFireLift)).Append(",").Append(Me.IsBldgPruviewRegulation15). _
                            Append(",").Append(Me.IsFireProtectConformAppendixO).Append(",").Append(GetQuote(Me.SectionRemarks4)). _
                            Append(",").Append(Me.IsServePassageToBldg).Append(",").Append(Me.WidthOfMeansOfAccess).Append(",").Append(GetQuote(Me.NoAccessRightOfWay)). _
                            Append(",").Append(GetQuote(Me.AttachNecessaryPlansDoc)).Append(",").Append(Me.ProposalClearHeight).Append(",").Append(Me.IsPavedDrainedKeptFree). _
                            Append(",").Append(Me.ProposalHeights).Append(",").Append(Me.IsCalculatedFSI).Append(",").Append(Me.ProposedHeightCompoundWall). _
                            Append(",").Append(Me.IsAtJunction).Append(",").Append(Me.IsInComplianceReg133).Append(",").Append(Me.IsPropUnderRegulation75). _
                            Append(",").Append(Me.IsComplyWithRequirement75).Append(",").Append(Me.IsInAirPortZone).Append(",").Append(Me.IsNocForHeight). _
                            Append(",").Append(GetQuote(Me.CommomConvAntenaForTV)).Append(",").Append(GetQuote(Me.DetailsNotComplyDCRulesReason)).Append(",").Append(Me.IsPlinthLvlIsAboveSurrGrndLvl). _
                            Append(",").Append(Me.IsAnyFillingReq).Append(",").Append(Me.LevelOfFillings).Append(",").Append(GetQuote(Me.LevelAboveSurrndRoad)). _
                            Append(",").Append(Me.HeightOfPlinthAboveSurrnd).Append(",").Append(GetQuote(Me.MaterialForConstructionRoofs)).Append(",").Append(GetQuote(Me.MaterialForConstructionFloors)). _
                            Append(",").Append(GetQuote(Me.MaterialForConstructionWalls)).Append(",").Append(GetQuote(Me.MaterialForConstructionColumn)). _
                            Append(",").Append(GetQuote(Me.MaterialForConstructionBeams)).Append(",").Append(GetQuote(Me.MaterialForConstructAnyOther)).Append(",").Append(Me.NoOfWaterClosetExisting). _
                            Append(",").Append(Me.NoOfBathsExisting).Append(",").Append(Me.NoOfUrinalsExisting).Append(",").Append(Me.NoOfKitchenExisting). _
                            Append(",").Append(GetQuote(Me.SourceOfWaterForConst)).Append(",").Append(Me.DistanceFromSewer).Append(",").Append(Me.LandForStackingMaterial). _
                            Append(",").Append(GetQuote(Me.SectionRemarks5)).Append(",").Append(Me.CheckList1).Append(",").Append(Me.CheckList2). _
                            Append(",").Append(GetQuote(Me.DocumentPageNo)).Append(",").Append(Me.ManualObjection1).Append(",").Append(Me.ManualObjection2).Append(")")

            ' The return value is not kept, because the A2 row is found by ProposalID.
            AddData(lsSql.ToString, "BPTMC_Proposal_AnnexureA2", "TCDataSource")
            ' Reached only when both AddData calls returned without throwing. CommitTrans receives
            ' the same flag that BeginTrans gave.
            CommitTrans(llNewTran, "TCDataSource")

        Catch ex As Exception
            ' Both inserts are rolled back and the error is logged and rethrown. ProposalID keeps
            ' whatever the first insert returned even when a later step fails.
            RollBackTrans(llNewTran, "TCDataSource")
            ' Only ex.Message is logged, so the stack trace survives only in the exception that is
            ' rethrown below.
            ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates", "CALRERAProposalAppendixA", "CreateProposalAnnexureA", ex.Message)
            ' Throw with no operand rethrows the caught exception and keeps its original stack
            ' trace.
            Throw
        Finally
            ' Runs on success and on failure alike, and only drops this method's reference to the
            ' builder.
            lsSql = Nothing
        End Try

    End Function
    '''**************************************************************************
    '''Procedure     : getCALRERAProposalAppendixA
    ''' <summary>
    ''' getCALRERAProposalAppendixA
    ''' </summary>
    ''' <param name="plFlag"></param>
    ''' <param name="pvFlagValue"></param>
    '''**************************************************************************
    Public Function getCALRERAProposalAppendixA(ByVal plFlag As Integer, ByVal ParamArray pvFlagValue() As Object)
        ' Loads both tables into this object, with plFlag and pvFlagValue choosing the A1 row.
        ' Errors are logged and rethrown.
        Dim lsSql As New System.Text.StringBuilder
        ' ldsTemplate is reassigned by each GetData call. The first DataSet is no longer needed
        ' once its row has been loaded.
        Dim ldsTemplate As New DataSet
        ' The function name is never assigned, so it returns Nothing. The loaded data is read
        ' through the properties.
        Try

            ' For example, getCALRERAProposalAppendixA(2, 345) ends this select with "Where DocID
            ' = 345". Each column named here is read by name in Ini_LORRETORProposal_A1, and
            ' indexing a DataRow by a name its table lacks throws.
            lsSql.Append(" select ") _
                .Append("  ProposalID, DocID, Title, ") _
                        .Append(" CaseType, RevNo, TempNo, ") _
                        .Append(" BCPNo, ProposalType, ProposedProject, ") _
                        .Append(" InwardDate, Sector, DEID, DEName, EEID, ") _
                        .Append(" EEName, PlotNo, FinalPlotNo, HissaNo, CTSNo,  ") _
                        .Append(" TikaNo, GutNo, ApplicantName, ApplicantAddress, ") _
                        .Append(" ArchitectType, ArchitectID, ArchitectTypeName, ") _
                        .Append(" PlotArea, IsTallyCollRecord, PlotActualArea, ") _
                        .Append(" IsULCCleareanceObtain, SectionRemarks1, IsPlansRequiredUnReg, ") _
                        .Append(" IsPlotPartOfCityTraverse, StateSanctionNo, SubDivisionLayoutDate, ") _
                        .Append(" PlotZone, IsBldgCategorySpecialType, IsNocCommThaneObtain, ") _
                        .Append(" IsNocCollectorObtain, IsAttachedToProposal, IsWorkConnIndustry, ") _
                        .Append(" DescMainAccessoryProc, MaxNumberWorkmen, TotalHPEmpPerShift, ") _
                        .Append(" ProposalIndusClassification, ReferenceByLaw, ") _
                        .Append(" IsProposalForRelocation, IndustryName, IndustryAddress, ") _
                        .Append(" IsPropForEstablishmentNewInd, IsPropForExpansionExistInd, ") _
                        .Append(" IsNocFrmDirectorOfIndEnc, IsAwayResCommZone, IsPropForServOrIndZone, ") _
                        .Append(" IsPlotResForServIndustry, IsPlotResForIndutrialZone, NatureQuantumOfIndWaste, ") _
                        .Append(" ProposalAverage, ProposalPescribedWidth, ProposalBldgHeight, ") _
                        .Append(" AboveCenterOfStreet, NoOfExitingTenemnets, NoOfTenementsProposed, ") _
                        .Append(" SectionRemarks2, ProposalStatus, ApprovalDate,ActionID, IsAbuttingTwoStreet,FstStreetPescribedWidth,FstStreetExitingWidth,HowManyTrees,NoOfTreesAffected, CaseTrack , WardID  ") _
                        .Append(" From  BPPMC_TemplateProposals ") _
                        .Append(" Where  ").Append(Me.GetProposalSQLCondition(plFlag, pvFlagValue))
            ' Tables(0) of the result holds the rows of this select, and the check below looks
            ' only at its first row.
            ldsTemplate = GetData(lsSql.ToString, , , "TCDataSource")

            ' Sets Me.ProposalID from the found row, and the A2 query below filters on it, so this
            ' load must run first. If no row matches, the object keeps its earlier values,
            ' ProposalID 0 on a new one. If several rows match, only the first one is loaded.
            If ldsTemplate.Tables(0).Rows.Count <> 0 Then Call Me.Ini_LORRETORProposal_A1(ldsTemplate.Tables(0).Rows(0))

            ' Fresh builder for the A2 select.
            lsSql = New System.Text.StringBuilder
            ' The same rule as the A1 list applies: every column read by Ini_LORRETORProposal_A2
            ' must appear here.
            lsSql.Append(" select  ProposalID, ProposalPlintArea,") _
                            .Append(" ProposalFloorArea, IsDevRightsProposed, StateDevRights,") _
                            .Append(" TotalNoOfTenements, SectionRemarks3, DistanceFrmCenterLine,") _
                            .Append(" IsComplyProviAppendixN, IsTwoOrMoreWings,") _
                            .Append(" IsOpenSpaceSeperateForWing, DimentionOfInnerChowk, ") _
                            .Append("DimentionOfOuterChowk, IsDependForLightVentilation, IsDimentionRequiredForWing, ") _
                            .Append("IsBldgHeightGreater16Mtr, IsProvisionOfLifts, TypeOfLift, ") _
                            .Append("LiftsPassengerCapacity, NoOfLifts, TypeOfDoors, ") _
                            .Append("DetailsOfFireLift, IsBldgPruviewRegulation15, IsFireProtectConformAppendixO,") _
                            .Append(" SectionRemarks4, IsServePassageToBldg, WidthOfMeansOfAccess,") _
                            .Append(" NoAccessRightOfWay, AttachNecessaryPlansDoc, ProposalClearHeight,") _
                            .Append(" IsPavedDrainedKeptFree, ProposalHeights, IsCalculatedFSI, ProposedHeightCompoundWall,") _
                            .Append(" IsAtJunction, IsInComplianceReg133, IsPropUnderRegulation75, IsComplyWithRequirement75,") _
                            .Append(" IsInAirPortZone, IsNocForHeight, CommomConvAntenaForTV, ") _
                            .Append("DetailsNotComplyDCRulesReason, IsPlinthLvlIsAboveSurrGrndLvl, IsAnyFillingReq,") _
                            .Append(" LevelOfFillings, LevelAboveSurrndRoad, HeightOfPlinthAboveSurrnd, ") _
                            .Append("MaterialForConstructionRoofs, MaterialForConstructionFloors, MaterialForConstructionWalls,") _
                            .Append(" MaterialForConstructionColumn, MaterialForConstructionBeams, ") _
                            .Append("MaterialForConstructAnyOther, NoOfWaterClosetExisting, ") _
                            .Append("NoOfBathsExisting, NoOfUrinalsExisting, NoOfKitchenExisting,") _
                            .Append(" SourceOfWaterForConst, DistanceFromSewer, LandForStackingMaterial,") _
                            .Append(" SectionRemarks5, CheckList1, CheckList2,") _
                            .Append(" DocumentPageNo, ManualObjection1, ManualObjection2") _
                     .Append(" From BPTMC_Proposal_AnnexureA2  ") _
                     .Append(" Where ProposalID = ").Append(Me.ProposalID)

            ' If the A1 select found nothing, this select filters on the ProposalID the object
            ' already held.
            ldsTemplate = GetData(lsSql.ToString, , , "TCDataSource")
            ' If A1 loaded but no A2 row exists, the object holds this proposal's A1 fields
            ' beside A2 fields left over from before.
            If ldsTemplate.Tables(0).Rows.Count <> 0 Then Call Me.Ini_LORRETORProposal_A2(ldsTemplate.Tables(0).Rows(0))
        Catch ex As Exception
            ' The error is logged and rethrown. This method opens no transaction, so there is
            ' nothing to roll back.
            ErrorLog(Today, "CALRERAFormTemplates", "CALRERAProposalAppendixA ", "getCALRERAProposalAppendixA", ex.Message)
            Throw
        Finally
            lsSql = Nothing
            ' Runs in both outcomes and only drops the local references to the DataSet and
            ' builder.
            ldsTemplate = Nothing
        End Try
    End Function

#Region "Populate proposal A1 data"

    ''' <summary>
    ''' Friend, so only code in this assembly can call it, with any DataRow whose table has all
    ''' these column names. Each assignment converts the row's Object value at run time to the type
    ''' of the property.
    ''' </summary>
    Friend Sub Ini_LORRETORProposal_A1(ByVal pyDataRow As DataRow)
        ' Each value is assigned straight from the row. A DBNull in a text, date or number column
        ' cannot convert and throws, which leaves every field after it unloaded.
        Me.ProposalID = pyDataRow("ProposalID")
        ' DocID is copied straight from the row, so after a flag 1 or flag 3 load it holds the
        ' DocID stored for that proposal.
        Me.DocID = pyDataRow("DocID")
        Me.Title = pyDataRow("Title")
        Me.CaseType = pyDataRow("CaseType")
        ' The columns RevNo, TempNo, BCPNo and InwardDate load into ChangeNo, TemporaryFileNo,
        ' VPNo and ProposalDate.
        Me.ChangeNo = pyDataRow("RevNo")
        Me.TemporaryFileNo = pyDataRow("TempNo")
        Me.VPNo = pyDataRow("BCPNo")
        Me.ProposalType = pyDataRow("ProposalType")
        Me.ProposedProject = pyDataRow("ProposedProject")
        ' ProposalDate takes its value from the InwardDate column.
        Me.ProposalDate = pyDataRow("InwardDate")
        Me.Sector = pyDataRow("Sector")
        Me.DEID = pyDataRow("DEID")
        Me.DEName = pyDataRow("DEName")
        Me.EEID = pyDataRow("EEID")
        Me.EEName = pyDataRow("EEName")
        Me.PlotNo = pyDataRow("PlotNo")
        Me.FinalPlotNo = pyDataRow("FinalPlotNo")
        Me.HissaNo = pyDataRow("HissaNo")
        Me.CTSNo = pyDataRow("CTSNo")
        Me.TikaNo = pyDataRow("TikaNo")
        Me.GutNo = pyDataRow("GutNo")
        Me.ApplicantName = pyDataRow("ApplicantName")
        Me.ApplicantAddress = pyDataRow("ApplicantAddress")
        Me.ArchitectType = pyDataRow("ArchitectType")
        Me.ArchitectID = pyDataRow("ArchitectID")
        Me.ArchitectTypeName = pyDataRow("ArchitectTypeName")
        Me.PlotArea = pyDataRow("PlotArea")
        Me.IsTallyCollRecord = pyDataRow("IsTallyCollRecord")
        Me.PlotActualArea = pyDataRow("PlotActualArea")
        Me.IsULCCleareanceObtain = pyDataRow("IsULCCleareanceObtain")
        Me.SectionRemarks1 = pyDataRow("SectionRemarks1")
        Me.IsPlansRequiredUnReg = pyDataRow("IsPlansRequiredUnReg")
        Me.IsPlotPartOfCityTraverse = pyDataRow("IsPlotPartOfCityTraverse")
        Me.StateSanctionNo = pyDataRow("StateSanctionNo")
        Me.SubDivisionLayoutDate = pyDataRow("SubDivisionLayoutDate")
        Me.PlotZone = pyDataRow("PlotZone")
        Me.IsBldgCategorySpecialType = pyDataRow("IsBldgCategorySpecialType")
        Me.IsNocCommThaneObtain = pyDataRow("IsNocCommThaneObtain")
        Me.IsNocCollectorObtain = pyDataRow("IsNocCollectorObtain")
        Me.IsAttachedToProposal = pyDataRow("IsAttachedToProposal")
        Me.IsWorkConnIndustry = pyDataRow("IsWorkConnIndustry")
        Me.DescMainAccessoryProc = pyDataRow("DescMainAccessoryProc")
        ' MaxNumberWorkmen and TotalHPEmpPerShift are Integer properties, so a stored value beyond
        ' Integer range throws on conversion.
        Me.MaxNumberWorkmen = pyDataRow("MaxNumberWorkmen")
        Me.TotalHPEmpPerShift = pyDataRow("TotalHPEmpPerShift")
        Me.ProposalIndusClassification = pyDataRow("ProposalIndusClassification")
        Me.ReferenceByLaw = pyDataRow("ReferenceByLaw")
        Me.IsProposalForRelocation = pyDataRow("IsProposalForRelocation")
        Me.IndustryName = pyDataRow("IndustryName")
        Me.IndustryAddress = pyDataRow("IndustryAddress")
        Me.IsPropForEstablishmentNewInd = pyDataRow("IsPropForEstablishmentNewInd")
        Me.IsPropForExpansionExistInd = pyDataRow("IsPropForExpansionExistInd")
        Me.IsNocFrmDirectorOfIndEnc = pyDataRow("IsNocFrmDirectorOfIndEnc")
        Me.IsAwayResCommZone = pyDataRow("IsAwayResCommZone")
        Me.IsPropForServOrIndZone = pyDataRow("IsPropForServOrIndZone")
        Me.IsPlotResForServIndustry = pyDataRow("IsPlotResForServIndustry")
        Me.IsPlotResForIndutrialZone = pyDataRow("IsPlotResForIndutrialZone")
        Me.NatureQuantumOfIndWaste = pyDataRow("NatureQuantumOfIndWaste")
        Me.ProposalAverage = pyDataRow("ProposalAverage")
        Me.ProposalPescribedWidth = pyDataRow("ProposalPescribedWidth")
        Me.ProposalBldgHeight = pyDataRow("ProposalBldgHeight")
        Me.AboveCenterOfStreet = pyDataRow("AboveCenterOfStreet")
        Me.NoOfExitingTenemnets = pyDataRow("NoOfExitingTenemnets")
        Me.NoOfTenementsProposed = pyDataRow("NoOfTenementsProposed")
        Me.SectionRemarks2 = pyDataRow("SectionRemarks2")
        Me.ProposalStatus = pyDataRow("ProposalStatus")
        Me.ApprovalDate = pyDataRow("ApprovalDate")
        ' CaseTrack, WardID and ActionID are assigned in a different order from the select list.
        ' Lookup is by name, so only the order of fields left unloaded after a throw is affected.
        Me.CaseTrack = pyDataRow("CaseTrack")
        Me.WardID = pyDataRow("WardID")
        ' ActionID is loaded here even though the update never writes it, so the property holds
        ' the column as it stood at load time.
        Me.ActionID = pyDataRow("ActionID")
        ' The value passes through the Long property into an Integer field, so it must fit Integer
        ' range.
        Me.IsAbuttingTwoStreet = pyDataRow("IsAbuttingTwoStreet")
        Me.FstStreetPescribedWidth = pyDataRow("FstStreetPescribedWidth")
        Me.FstStreetExitingWidth = pyDataRow("FstStreetExitingWidth")
        Me.HowManyTrees = pyDataRow("HowManyTrees")
        Me.NoOfTreesAffected = pyDataRow("NoOfTreesAffected")
    End Sub

#End Region

#Region "Populate proposal A2 data"

    ''' <summary>
    ''' Friend like the A1 loader, and it expects the column names of the A2 select.
    ''' </summary>
    Friend Sub Ini_LORRETORProposal_A2(ByVal pyDataRow As DataRow)
        ' Same direct conversions as the A1 loader. ProposalID is assigned again, with the value
        ' the A1 row already gave.
        Me.ProposalID = pyDataRow("ProposalID")
        Me.ProposalPlintArea = pyDataRow("ProposalPlintArea")
        Me.ProposalFloorArea = pyDataRow("ProposalFloorArea")
        Me.IsDevRightsProposed = pyDataRow("IsDevRightsProposed")
        Me.StateDevRights = pyDataRow("StateDevRights")
        Me.TotalNoOfTenements = pyDataRow("TotalNoOfTenements")
        Me.SectionRemarks3 = pyDataRow("SectionRemarks3")
        Me.DistanceFrmCenterLine = pyDataRow("DistanceFrmCenterLine")
        Me.IsComplyProviAppendixN = pyDataRow("IsComplyProviAppendixN")
        Me.IsTwoOrMoreWings = pyDataRow("IsTwoOrMoreWings")
        Me.IsOpenSpaceSeperateForWing = pyDataRow("IsOpenSpaceSeperateForWing")
        Me.DimentionOfInnerChowk = pyDataRow("DimentionOfInnerChowk")
        Me.DimentionOfOuterChowk = pyDataRow("DimentionOfOuterChowk")
        Me.IsDependForLightVentilation = pyDataRow("IsDependForLightVentilation")
        Me.IsDimentionRequiredForWing = pyDataRow("IsDimentionRequiredForWing")
        Me.IsBldgHeightGreater16Mtr = pyDataRow("IsBldgHeightGreater16Mtr")
        Me.IsProvisionOfLifts = pyDataRow("IsProvisionOfLifts")
        Me.TypeOfLift = pyDataRow("TypeOfLift")
        Me.LiftsPassengerCapacity = pyDataRow("LiftsPassengerCapacity")
        Me.NoOfLifts = pyDataRow("NoOfLifts")
        Me.TypeOfDoors = pyDataRow("TypeOfDoors")
        Me.DetailsOfFireLift = pyDataRow("DetailsOfFireLift")
        Me.IsBldgPruviewRegulation15 = pyDataRow("IsBldgPruviewRegulation15")
        Me.IsFireProtectConformAppendixO = pyDataRow("IsFireProtectConformAppendixO")
        Me.SectionRemarks4 = pyDataRow("SectionRemarks4")
        Me.IsServePassageToBldg = pyDataRow("IsServePassageToBldg")
        Me.WidthOfMeansOfAccess = pyDataRow("WidthOfMeansOfAccess")
        Me.NoAccessRightOfWay = pyDataRow("NoAccessRightOfWay")
        Me.AttachNecessaryPlansDoc = pyDataRow("AttachNecessaryPlansDoc")
        Me.ProposalClearHeight = pyDataRow("ProposalClearHeight")
        Me.IsPavedDrainedKeptFree = pyDataRow("IsPavedDrainedKeptFree")
        Me.ProposalHeights = pyDataRow("ProposalHeights")
        Me.IsCalculatedFSI = pyDataRow("IsCalculatedFSI")
        Me.ProposedHeightCompoundWall = pyDataRow("ProposedHeightCompoundWall")
        Me.IsAtJunction = pyDataRow("IsAtJunction")
        Me.IsInComplianceReg133 = pyDataRow("IsInComplianceReg133")
        Me.IsPropUnderRegulation75 = pyDataRow("IsPropUnderRegulation75")
        Me.IsComplyWithRequirement75 = pyDataRow("IsComplyWithRequirement75")
        Me.IsInAirPortZone = pyDataRow("IsInAirPortZone")
        Me.IsNocForHeight = pyDataRow("IsNocForHeight")
        Me.CommomConvAntenaForTV = pyDataRow("CommomConvAntenaForTV")
        Me.DetailsNotComplyDCRulesReason = pyDataRow("DetailsNotComplyDCRulesReason")
        Me.IsPlinthLvlIsAboveSurrGrndLvl = pyDataRow("IsPlinthLvlIsAboveSurrGrndLvl")
        Me.IsAnyFillingReq = pyDataRow("IsAnyFillingReq")
        Me.LevelOfFillings = pyDataRow("LevelOfFillings")
        Me.LevelAboveSurrndRoad = pyDataRow("LevelAboveSurrndRoad")
        Me.HeightOfPlinthAboveSurrnd = pyDataRow("HeightOfPlinthAboveSurrnd")
        Me.MaterialForConstructionRoofs = pyDataRow("MaterialForConstructionRoofs")
        Me.MaterialForConstructionFloors = pyDataRow("MaterialForConstructionFloors")
        Me.MaterialForConstructionWalls = pyDataRow("MaterialForConstructionWalls")
        Me.MaterialForConstructionColumn = pyDataRow("MaterialForConstructionColumn")
        Me.MaterialForConstructionBeams = pyDataRow("MaterialForConstructionBeams")
        Me.MaterialForConstructAnyOther = pyDataRow("MaterialForConstructAnyOther")
        Me.NoOfWaterClosetExisting = pyDataRow("NoOfWaterClosetExisting")
        Me.NoOfBathsExisting = pyDataRow("NoOfBathsExisting")
        Me.NoOfUrinalsExisting = pyDataRow("NoOfUrinalsExisting")
        Me.NoOfKitchenExisting = pyDataRow("NoOfKitchenExisting")
        Me.SourceOfWaterForConst = pyDataRow("SourceOfWaterForConst")
        Me.DistanceFromSewer = pyDataRow("DistanceFromSewer")
        Me.LandForStackingMaterial = pyDataRow("LandForStackingMaterial")
        Me.SectionRemarks5 = pyDataRow("SectionRemarks5")
        Me.CheckList1 = pyDataRow("CheckList1")
        Me.CheckList2 = pyDataRow("CheckList2")
        Me.DocumentPageNo = pyDataRow("DocumentPageNo")
        Me.ManualObjection1 = pyDataRow("ManualObjection1")
        Me.ManualObjection2 = pyDataRow("ManualObjection2")
    End Sub

#End Region

#Region "Get all proposal data depends on proposalID,DocID,ActionID"

    '''**************************************************************************
    '''Procedure     : GetProposalSQLCondition
    ''' <summary>
    ''' GetProposalSQLCondition
    ''' </summary>
    ''' <param name="plFlag"></param>
    ''' <param name="pvFlagValue"></param>
    '''**************************************************************************
    Private Function GetProposalSQLCondition(ByVal plFlag As Integer, ByVal pvFlagValue As Object) As String
        ' Flag 1 matches ProposalID, 2 matches DocID and 3 matches ActionID. Any other flag
        ' returns Nothing, which leaves the WHERE clause empty so the select fails.
        Select Case plFlag
            ' With flag 1 and pvFlagValue holding 12, this gives "ProposalID = 12". pvFlagValue
            ' arrives as the whole ParamArray typed as Object, so pvFlagValue(0) is indexed at run
            ' time. A call with no value after the flag passes an empty array and throws here.
            Case 1 '1 For proposal id
                ' Only pvFlagValue(0) is read. CLng lets only a whole number into the SQL text,
                ' and a non-numeric value throws here.
                GetProposalSQLCondition = "ProposalID = " & CLng(pvFlagValue(0))
            Case 2 '2 For DocID
                ' Uses the same conversion for DocID, so a value of 345 gives "DocID = 345".
                GetProposalSQLCondition = "DocID = " & CLng(pvFlagValue(0))
            Case 3 '3 For ActionID
                ' Same conversion for ActionID. A value such as 7.6 is rounded by CLng to 8 before
                ' it goes into the text.
                GetProposalSQLCondition = "ActionID = " & CLng(pvFlagValue(0))
        End Select
    End Function

#End Region

#Region "update data in Proposal_AnnexureA table in datasouce And datasource_tc database"


    ''' <summary>
    ''' Rewrites every column of both rows for this ProposalID from the current fields. A field
    ''' never loaded or set is written as its default, e.g. 2 for the Is flags.
    ''' </summary>
    Public Function updateProposalAnnexureA()
        ' This builder is replaced for the A2 statement after the first update has run.
        Dim lsSql As New System.Text.StringBuilder
        ' Starts False, which is the value RollBackTrans receives if BeginTrans throws.
        Dim llNewTrans As Boolean

        ' The function name is never assigned, so callers get Nothing back. Errors reach them as
        ' rethrown exceptions.
        Try

            ' Property and column names differ: ChangeNo is RevNo, TemporaryFileNo is TempNo, VPNo
            ' is BCPNo and ProposalDate is InwardDate. DocID is rewritten too.
            lsSql.Append("UPDATE BPPMC_TemplateProposals SET ") _
                       .Append("DocID = ").Append(Me.DocID).Append(",") _
                       .Append("Title = ").Append(GetQuote(Me.Title)).Append(",") _
                       .Append("CaseType = ").Append(GetQuote(Me.CaseType)).Append(",") _
                       .Append("RevNo = ").Append(Me.ChangeNo).Append(",") _
                       .Append("TempNo = ").Append(GetQuote(Me.TemporaryFileNo)).Append(",") _
                       .Append("BCPNo = ").Append(GetQuote(Me.VPNo)).Append(",") _
                       .Append("ProposalType = ").Append(GetQuote(Me.ProposalType)).Append(",") _
                       .Append("ProposedProject = ").Append(GetQuote(Me.ProposedProject)).Append(",") _
                       .Append("InwardDate = ").Append(GetQuote(Me.ProposalDate)).Append(",") _
                       .Append("Sector = ").Append(GetQuote(Me.Sector)).Append(",") _
                       .Append("DEID = ").Append(Me.DEID).Append(",") _
                       .Append("DEName = ").Append(GetQuote(Me.DEName)).Append(",") _
                       .Append("EEID = ").Append(Me.EEID).Append(",") _
                       .Append("EEName = ").Append(GetQuote(Me.EEName)).Append(",") _
                       .Append("PlotNo = ").Append(GetQuote(Me.PlotNo)).Append(",") _
                       .Append("FinalPlotNo = ").Append(GetQuote(Me.FinalPlotNo)).Append(",") _
                       .Append("HissaNo = ").Append(GetQuote(Me.HissaNo)).Append(",") _
                       .Append("CTSNo = ").Append(GetQuote(Me.CTSNo)).Append(",") _
                       .Append("TikaNo = ").Append(GetQuote(Me.TikaNo)).Append(",") _
                       .Append("GutNo = ").Append(GetQuote(Me.GutNo)).Append(",") _
                       .Append("ApplicantName = ").Append(GetQuote(Me.ApplicantName)).Append(",") _
                       .Append("ApplicantAddress = ").Append(GetQuote(Me.ApplicantAddress)).Append(",") _
                       .Append("ArchitectType = ").Append(GetQuote(Me.ArchitectType)).Append(",") _
                       .Append("ArchitectID = ").Append(Me.ArchitectID).Append(",") _
                       .Append("ArchitectTypeName = ").Append(GetQuote(Me.ArchitectTypeName)).Append(",") _
                       .Append("PlotArea = ").Append(Me.PlotArea).Append(",") _
                       .Append("IsTallyCollRecord = ").Append(Me.IsTallyCollRecord).Append(",") _
                       .Append("PlotActualArea = ").Append(Me.PlotActualArea).Append(",") _
                       .Append("IsULCCleareanceObtain = ").Append(Me.IsULCCleareanceObtain).Append(",") _
                       .Append("SectionRemarks1 = ").Append(GetQuote(Me.SectionRemarks1)).Append(",") _
                       .Append("IsPlansRequiredUnReg = ").Append(Me.IsPlansRequiredUnReg).Append(",") _
                       .Append("IsPlotPartOfCityTraverse = ").Append(Me.IsPlotPartOfCityTraverse).Append(",") _
                       .Append("StateSanctionNo = ").Append(GetQuote(Me.StateSanctionNo)).Append(",") _
                       .Append("SubDivisionLayoutDate = ").Append(GetQuote(Me.SubDivisionLayoutDate)).Append(",") _
                       .Append("PlotZone = ").Append(GetQuote(Me.PlotZone)).Append(",") _
                       .Append("IsBldgCategorySpecialType = ").Append(Me.IsBldgCategorySpecialType).Append(",") _
                       .Append("IsNocCommThaneObtain = ").Append(Me.IsNocCommThaneObtain).Append(",") _
                       .Append("IsNocCollectorObtain = ").Append(Me.IsNocCollectorObtain).Append(",") _
                       .Append("IsAttachedToProposal = ").Append(Me.IsAttachedToProposal).Append(",") _
                       .Append("IsWorkConnIndustry = ").Append(Me.IsWorkConnIndustry).Append(",") _
                       .Append("DescMainAccessoryProc = ").Append(GetQuote(Me.DescMainAccessoryProc)).Append(",") _
                       .Append("MaxNumberWorkmen = ").Append(Me.MaxNumberWorkmen).Append(",") _
                       .Append("TotalHPEmpPerShift = ").Append(Me.TotalHPEmpPerShift).Append(",") _
                       .Append("ProposalIndusClassification = ").Append(GetQuote(Me.ProposalIndusClassification)).Append(",") _
                       .Append("ReferenceByLaw = ").Append(GetQuote(Me.ReferenceByLaw)).Append(",") _
                       .Append("IsProposalForRelocation = ").Append(Me.IsProposalForRelocation).Append(",") _
                       .Append("IndustryName = ").Append(GetQuote(Me.IndustryName)).Append(",") _
                       .Append("IndustryAddress = ").Append(GetQuote(Me.IndustryAddress)).Append(",") _
                       .Append("IsPropForEstablishmentNewInd = ").Append(Me.IsPropForEstablishmentNewInd).Append(",") _
                       .Append("IsPropForExpansionExistInd = ").Append(Me.IsPropForExpansionExistInd).Append(",") _
                       .Append("IsNocFrmDirectorOfIndEnc = ").Append(Me.IsNocFrmDirectorOfIndEnc).Append(",") _
                       .Append("IsAwayResCommZone = ").Append(Me.IsAwayResCommZone).Append(",") _
                       .Append("IsPropForServOrIndZone = ").Append(Me.IsPropForServOrIndZone).Append(",") _
                       .Append("IsPlotResForServIndustry = ").Append(Me.IsPlotResForServIndustry).Append(",") _
                       .Append("IsPlotResForIndutrialZone = ").Append(Me.IsPlotResForIndutrialZone).Append(",") _
                       .Append("NatureQuantumOfIndWaste = ").Append(GetQuote(Me.NatureQuantumOfIndWaste)).Append(",") _
                       .Append("ProposalAverage = ").Append(GetQuote(Me.ProposalAverage)).Append(",") _
                       .Append("ProposalPescribedWidth = ").Append(Me.ProposalPescribedWidth).Append(",") _
                       .Append("ProposalBldgHeight = ").Append(Me.ProposalBldgHeight).Append(",") _
                       .Append("AboveCenterOfStreet = ").Append(GetQuote(Me.AboveCenterOfStreet)).Append(",") _
                       .Append("NoOfExitingTenemnets = ").Append(Me.NoOfExitingTenemnets).Append(",") _
                       .Append("NoOfTenementsProposed = ").Append(Me.NoOfTenementsProposed).Append(",") _
                       .Append("SectionRemarks2 = ").Append(GetQuote(Me.SectionRemarks2)).Append(",") _
                       .Append("ProposalStatus = ").Append(GetQuote(Me.ProposalStatus)).Append(",") _
                       .Append("ApprovalDate = ").Append(GetQuote(Me.ApprovalDate)).Append(",") _
                       .Append(" IsAbuttingTwoStreet = ").Append(Me.IsAbuttingTwoStreet).Append(",") _
                       .Append(" FstStreetPescribedWidth = ").Append(Me.FstStreetPescribedWidth).Append(",") _
                       .Append(" FstStreetExitingWidth = ").Append(Me.FstStreetExitingWidth).Append(",") _
                       .Append(" HowManyTrees = ").Append(Me.HowManyTrees).Append(",") _
                       .Append(" NoOfTreesAffected = ").Append(Me.NoOfTreesAffected).Append(",") _
                       .Append(" CaseTrack = ").Append(GetQuote(Me.CaseTrack)).Append(",") _
                       .Append(" WardID = ").Append(Me.WardID)
            ' Uses the backing field mlProposalID, which holds the same value as ProposalID.
            ' ActionID is not in this SET list; it changes only through UpdateProposalActionID.
            lsSql.Append(" WHERE ProposalID  = ").Append(mlProposalID)
            ' Both updates run between BeginTrans and CommitTrans. An error in either one goes to
            ' RollBackTrans with the same flag, then is logged and rethrown.
            llNewTrans = BeginTrans("TCDataSource")
            ' Runs the A1 UPDATE inside the transaction. If no row has this ProposalID, nothing
            ' changes, and this method does not check the row count.
            UpdateData(lsSql.ToString, "TCDataSource")
            ' Fresh builder for the A2 statement.
            lsSql = New System.Text.StringBuilder
            ' ProposalID itself is not in this SET list, so it remains the key that ties the A2
            ' row to its A1 row.
            lsSql.Append("UPDATE BPTMC_Proposal_AnnexureA2 SET ") _
                       .Append("ProposalPlintArea =  ").Append(Me.ProposalPlintArea).Append(",") _
                       .Append("ProposalFloorArea =  ").Append(Me.ProposalFloorArea).Append(",") _
                       .Append("IsDevRightsProposed =  ").Append(Me.IsDevRightsProposed).Append(",") _
                       .Append("StateDevRights =  ").Append(GetQuote(Me.StateDevRights)).Append(",") _
                       .Append("TotalNoOfTenements =  ").Append(Me.TotalNoOfTenements).Append(",") _
                       .Append("SectionRemarks3 =  ").Append(GetQuote(Me.SectionRemarks3)).Append(",") _
                       .Append("DistanceFrmCenterLine =  ").Append(Me.DistanceFrmCenterLine).Append(",") _
                       .Append("IsComplyProviAppendixN =  ").Append(Me.IsComplyProviAppendixN).Append(",") _
                       .Append("IsTwoOrMoreWings =  ").Append(Me.IsTwoOrMoreWings).Append(",") _
                       .Append("IsOpenSpaceSeperateForWing =  ").Append(Me.IsOpenSpaceSeperateForWing).Append(",") _
                       .Append("DimentionOfInnerChowk =  ").Append(Me.DimentionOfInnerChowk).Append(",") _
                       .Append("DimentionOfOuterChowk =  ").Append(Me.DimentionOfOuterChowk).Append(",") _
                       .Append("IsDependForLightVentilation =  ").Append(Me.IsDependForLightVentilation).Append(",") _
                       .Append("IsDimentionRequiredForWing =  ").Append(Me.IsDimentionRequiredForWing).Append(",") _
                       .Append("IsBldgHeightGreater16Mtr =  ").Append(Me.IsBldgHeightGreater16Mtr).Append(",") _
                       .Append("IsProvisionOfLifts =  ").Append(Me.IsProvisionOfLifts).Append(",") _
                       .Append("TypeOfLift =  ").Append(GetQuote(Me.TypeOfLift)).Append(",") _
                       .Append("LiftsPassengerCapacity =  ").Append(Me.LiftsPassengerCapacity).Append(",") _
                       .Append("NoOfLifts =  ").Append(Me.NoOfLifts).Append(",") _
                       .Append("TypeOfDoors =  ").Append(GetQuote(Me.TypeOfDoors)).Append(",") _
                       .Append("DetailsOfFireLift =  ").Append(GetQuote(Me.DetailsOfFireLift)).Append(",") _
                       .Append("IsBldgPruviewRegulation15 =  ").Append(Me.IsBldgPruviewRegulation15).Append(",") _
                       .Append("IsFireProtectConformAppendixO =  ").Append(Me.IsFireProtectConformAppendixO).Append(",") _
                       .Append("SectionRemarks4 =  ").Append(GetQuote(Me.SectionRemarks4)).Append(",") _
                       .Append("IsServePassageToBldg =  ").Append(Me.IsServePassageToBldg).Append(",") _
                       .Append("WidthOfMeansOfAccess =  ").Append(Me.WidthOfMeansOfAccess).Append(",") _
                       .Append("NoAccessRightOfWay =  ").Append(GetQuote(Me.NoAccessRightOfWay)).Append(",") _
                       .Append("AttachNecessaryPlansDoc =  ").Append(GetQuote(Me.AttachNecessaryPlansDoc)).Append(",") _
                       .Append("ProposalClearHeight =  ").Append(Me.ProposalClearHeight).Append(",") _
                       .Append("IsPavedDrainedKeptFree =  ").Append(Me.IsPavedDrainedKeptFree).Append(",") _
                       .Append("ProposalHeights =  ").Append(Me.ProposalHeights).Append(",") _
                       .Append("IsCalculatedFSI =  ").Append(Me.IsCalculatedFSI).Append(",") _
                       .Append("ProposedHeightCompoundWall =  ").Append(Me.ProposedHeightCompoundWall).Append(",") _
                       .Append("IsAtJunction =  ").Append(Me.IsAtJunction).Append(",") _
                       .Append("IsInComplianceReg133 =  ").Append(Me.IsInComplianceReg133).Append(",") _
                       .Append("IsPropUnderRegulation75 =  ").Append(Me.IsPropUnderRegulation75).Append(",") _
                       .Append("IsComplyWithRequirement75 =  ").Append(Me.IsComplyWithRequirement75).Append(",") _
                       .Append("IsInAirPortZone =  ").Append(Me.IsInAirPortZone).Append(",") _
                       .Append("IsNocForHeight =  ").Append(Me.IsNocForHeight).Append(",") _
                       .Append("CommomConvAntenaForTV =  ").Append(GetQuote(Me.CommomConvAntenaForTV)).Append(",") _
                       .Append("DetailsNotComplyDCRulesReason =  ").Append(GetQuote(Me.DetailsNotComplyDCRulesReason)).Append(",") _
                       .Append("IsPlinthLvlIsAboveSurrGrndLvl =  ").Append(Me.IsPlinthLvlIsAboveSurrGrndLvl).Append(",") _
                       .Append("IsAnyFillingReq =  ").Append(Me.IsAnyFillingReq).Append(",") _
                       .Append("LevelOfFillings =  ").Append(Me.LevelOfFillings).Append(",") _
                       .Append("LevelAboveSurrndRoad =  ").Append(GetQuote(Me.LevelAboveSurrndRoad)).Append(",") _
                       .Append("HeightOfPlinthAboveSurrnd =  ").Append(Me.HeightOfPlinthAboveSurrnd).Append(",") _
                       .Append("MaterialForConstructionRoofs =  ").Append(GetQuote(Me.MaterialForConstructionRoofs)).Append(",") _
                       .Append("MaterialForConstructionFloors =  ").Append(GetQuote(Me.MaterialForConstructionFloors)).Append(",") _
                       .Append("MaterialForConstructionWalls =  ").Append(GetQuote(Me.MaterialForConstructionWalls)).Append(",") _
                       .Append("MaterialForConstructionColumn =  ").Append(GetQuote(Me.MaterialForConstructionColumn)).Append(",") _
                       .Append("MaterialForConstructionBeams =  ").Append(GetQuote(Me.MaterialForConstructionBeams)).Append(",") _
                       .Append("MaterialForConstructAnyOther =  ").Append(GetQuote(Me.MaterialForConstructAnyOther)).Append(",") _
                       .Append("NoOfWaterClosetExisting =  ").Append(Me.NoOfWaterClosetExisting).Append(",") _
                       .Append("NoOfBathsExisting =  ").Append(Me.NoOfBathsExisting).Append(",") _
                       .Append("NoOfUrinalsExisting =  ").Append(Me.NoOfUrinalsExisting).Append(",") _
                       .Append("NoOfKitchenExisting =  ").Append(Me.NoOfKitchenExisting).Append(",") _
                       .Append("SourceOfWaterForConst =  ").Append(GetQuote(Me.SourceOfWaterForConst)).Append(",") _
                       .Append("DistanceFromSewer =  ").Append(Me.DistanceFromSewer).Append(",") _
                       .Append("LandForStackingMaterial =  ").Append(Me.LandForStackingMaterial).Append(",") _
                       .Append("SectionRemarks5 =  ").Append(GetQuote(Me.SectionRemarks5)).Append(",") _
                       .Append("CheckList1 =  ").Append(Me.CheckList1).Append(",") _
                       .Append("CheckList2 =  ").Append(Me.CheckList2).Append(",") _
                       .Append("DocumentPageNo =  ").Append(GetQuote(Me.DocumentPageNo)).Append(",") _
                       .Append("ManualObjection1 =  ").Append(Me.ManualObjection1).Append(",") _
                       .Append("ManualObjection2 =  ").Append(Me.ManualObjection2)


            ' Uses the same backing field as the first WHERE, so both statements target the same
            ' proposal.
            lsSql.Append(" WHERE ProposalID  = ").Append(mlProposalID)
            UpdateData(lsSql.ToString, "TCDataSource")
            ' Commits only after both UpdateData calls have returned.
            CommitTrans(llNewTrans, "TCDataSource")

        Catch ex As Exception
            ' Passes the same flag BeginTrans gave, so the two updates are undone together.
            RollBackTrans(llNewTrans, "TCDataSource")
            ' Only the message text is logged before the rethrow.
            ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates", "CALRERAProposalAppendixA", "updateProposalAnnexureA", ex.Message)
            Throw
        Finally

        End Try

    End Function

#End Region

    '''**************************************************************************
    '''Procedure     : getDocumentSerialNo
    ''' <summary>
    ''' Get the serial no
    ''' </summary>
    ''' <param name="pyType"></param>
    '''**************************************************************************
    Public Function getDocumentSerialNo(ByVal pyType As Long, Optional ByVal pyLocId As Long = 0, Optional ByVal psPrefix As String = "") As String
        ' Returns the next document number as an optional prefix and slash, then the number, a
        ' slash and the two-digit year. On an error inside the Try it logs and returns Nothing.
        Dim lsSql As String
        ' Set either to 1 for a new Type and LocId pair or to the stored CurrentIncount plus 1.
        ' This value is then written back to Proposal_Config.
        Dim llCounter As Long
        Dim ldtDocumentNo As DataTable
        Dim lsDocumentNo As String
        ' pyType and pyLocId are Longs concatenated into the text, so only digits and a minus sign
        ' enter the SQL.
        lsSql = "SELECT CurrentIncount,Prefix FROM Proposal_Config " & _
              "WHERE Type = " & pyType
        ' LocId is always part of the filter, so a call that omits pyLocId reads and advances the
        ' row for LocId 0.
        lsSql = lsSql & " AND LocId = " & pyLocId
        ' This lookup runs before the Try, so a failure here reaches the caller instead of being
        ' logged.
        ldtDocumentNo = GetData(lsSql, , , "TCDataSource").Tables(0)
        ' The Try covers the insert or update of the counter, the location lookup and the
        ' formatting, but not the first select.
        Try
            ' Counters are kept per Type and LocId pair. The first request for a pair creates its
            ' row at 1, and each later one adds 1 to the stored value.
            If ldtDocumentNo.Rows.Count = 0 Then
                ' For example, with pyLocId 0, no stored row and psPrefix "ABC", the row is stored
                ' with counter 1 and the result is "ABC0001/" plus the year. No slash is added
                ' after a prefix when pyLocId is 0.
                llCounter = 1
                lsDocumentNo = psPrefix
                ' The caller's prefix goes into the new row. Later calls for this pair read it
                ' back from Item(1) whatever psPrefix they pass.
                lsSql = " INSERT INTO Proposal_Config(Prefix,CurrentIncount,LocId,Type) VALUES(" & GetQuote(psPrefix) & ", " & llCounter & "," & pyLocId & "," & pyType & ")"
                AddData(lsSql, "Proposal_Config", "TCDataSource")
            Else
                ' Item(0) is CurrentIncount and Item(1) is Prefix, by the column order of the
                ' select above.
                llCounter = ldtDocumentNo.Rows(0).Item(0) + 1
                ' Item(0) comes back as Object and is converted at run time when 1 is added. A
                ' DBNull in either CurrentIncount or Prefix throws before the UPDATE runs, so the
                ' counter is not advanced in that case.
                lsDocumentNo = ldtDocumentNo.Rows(0).Item(1)
                lsSql = "UPDATE Proposal_Config SET CurrentIncount = " & llCounter _
                      & " WHERE LocId = " & pyLocId _
                      & " AND Type = " & pyType
                ' The counter is written before the location lookup below. If that lookup fails,
                ' the counter stays advanced while the method returns Nothing.
                UpdateData(lsSql, "TCDataSource")
            End If
            ' A location short name replaces the Prefix read from Proposal_Config, so the stored
            ' prefix shows only when pyLocId is 0. On the first call for a type and location the
            ' caller's prefix, which the new row stores, is in front.
            If pyLocId <> 0 Then
                ' pyLocId is a Long, so it enters this text only as a number.
                lsSql = " select LocationShortName from Record$location where locationid = " & pyLocId
                ' GetValue reads over the DataSource connection, not TCDataSource. The short name
                ' replaces the prefix entirely.
                lsDocumentNo = GetValue(lsSql, "DataSource")
                ' The separating slash is added only in this branch.
                lsDocumentNo = lsDocumentNo & "/"
            End If

            ' Counters up to four digits are padded by adding 10000 and keeping the right four
            ' characters. For example, 7 becomes 10007, then "0007", giving "ABC/0007/" plus the
            ' two-digit year. From 10000 on the number is written in full, e.g. "ABC/12345/" plus
            ' the year.
            If Len(CStr(llCounter)) <= 4 Then
                ' The padding changes only this local copy. The stored CurrentIncount was already
                ' written above without it.
                llCounter = 10000 + llCounter
                ' The year part comes from the clock at call time. The counter itself is not tied
                ' to a year in this method.
                getDocumentSerialNo = lsDocumentNo & Right(llCounter, 4) & "/" & Right(Year(Now), 2)
            Else
                ' Counters of five or more digits are written as they are, so the numbering does
                ' not wrap after 9999.
                getDocumentSerialNo = lsDocumentNo & llCounter & "/" & Right(Year(Now), 2)
            End If
        Catch ex As Exception
            ' There is no Throw, so after any failure inside the Try the caller gets Nothing back.
            ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates", "LORRETORProposal", "GetNextId", ex.Message)
        Finally
            ' Runs in both outcomes and only drops the local reference to the table.
            ldtDocumentNo = Nothing
        End Try
    End Function

    '''**************************************************************************
    '''Procedure     : GetStatus
    ''' <summary>
    ''' Gets status 
    ''' </summary>
    '''**************************************************************************
    Public Function GetStatus(ByVal piPersonID As Long) As DataSet
        ' The builder holds one SELECT whose four columns are each a scalar subquery from
        ' GetSqlQuery.
        Dim lsSql As New System.Text.StringBuilder
        ' The subqueries are built inside this Try, so a failure in them surfaces here, where it
        ' is logged and Nothing is returned.
        Try
            ' GetSqlQuery's conditions refer to OrgPerson, which is defined only in this outer
            ' FROM. Those subqueries therefore run only inside this select, and each result column
            ' is one count.
            lsSql.Append(" SELECT " & vbTab & "( ").Append(Me.GetSqlQuery(1, "")).Append(") as InProcess ")
            ' Calls 2 to 4 produce the OutWard, Approved and AllApproved columns, in that order
            ' after InProcess in the single result row.
            lsSql.Append(" , ( ").Append(Me.GetSqlQuery(2, "")).Append(") as OutWard ")
            lsSql.Append(" , ( ").Append(Me.GetSqlQuery(3, "")).Append(") as Approved ")
            ' The AllApproved subquery has no condition on OrgPerson, so it gives the same count
            ' for every person found in OrgPerson__Info.
            lsSql.Append(" , ( ").Append(Me.GetSqlQuery(4, "")).Append(") as AllApproved ")
            ' The result has one row when piPersonID matches an OrgPerson__Info row, and no rows
            ' otherwise.
            lsSql.Append(" From ").Append(msDataBaseName & "..OrgPerson__Info  as OrgPerson ") _
                .Append(" WHERE ").Append(" OrgPerson.ID = ").Append(piPersonID)
            ' On failure the error is logged and Nothing is returned.
            GetStatus = GetData(lsSql.ToString, , , "TCDataSource")
        Catch ex As Exception
            ' Only the message is logged. The function result stays unassigned, so the caller
            ' receives Nothing.
            ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates", "Reports", "GetStatus", ex.Message)
        Finally
            ' Drops the builder reference in both outcomes.
            lsSql = Nothing
        End Try
    End Function

    '''**************************************************************************
    '''Procedure     : GetSqlQuery
    ''' <summary>
    ''' Gets query according to proocessoutwardapproved param
    ''' </summary>
    ''' <param name="aiProcessOutwardApproved"></param>
    ''' <param name="psCaseTrack"></param>
    '''**************************************************************************
    Private Function GetSqlQuery(ByVal aiProcessOutwardApproved As Byte, ByVal psCaseTrack As String) As String
        ' On an error this function logs and returns Nothing. GetStatus then appends nothing
        ' between its parentheses, so its own GetData fails and GetStatus logs that failure.
        Dim lsSql As New System.Text.StringBuilder
        ' The base conditions restrict Msg to class 6, subclass 1, type 3 and subtype 0. The
        ' branches below add filters for the chosen count.
        Try
            ' The count runs over joined rows, so with the left joins a message with several flow
            ' or target rows adds once per row. Names are built as database..table from the names
            ' read in New. A flag other than 1 to 4 adds no filter beyond these base conditions.
            lsSql.Append("SELECT ") _
                 .Append(" count(Msg.MsgId) ") _
                 .Append(" FROM  ") _
                .Append(msTCDataBaseName & "..BPPMC_TemplateProposals PROP, ") _
                .Append(msDataBaseName & "..Message Msg  INNER JOIN " & msDataBaseName & "..Message$Document MsgDocument ON Msg.MsgId = MsgDocument.DocId  ") _
                 .Append(" LEFT OUTER JOIN  " & msDataBaseName & "..Message_Flow MF ON Msg.MsgID = MF.MsgID ") _
                 .Append(" LEFT OUTER JOIN  " & msDataBaseName & "..OrgPerson__Info OrgP ON Msg.MsgSrcId = OrgP.Id  AND OrgP.ClsID = 5 ") _
                 .Append(" LEFT OUTER JOIN  " & msDataBaseName & "..Message_Flow_Target MT ON Msg.MsgID = MT.MsgID  ") _
                 .Append(" AND MF.FlowId = MT.FlowId  ") _
         .Append(" WHERE ") _
            .Append(" PROP.DocID = msg.msgID ") _
            .Append(" AND MsgClsId = 6  ") _
            .Append(" AND MsgSubClsId = 1   ") _
            .Append(" AND Msg.MsgTypId = 3 ") _
            .Append(" AND Msg.MsgSubTypId = 0  ")

            ' InProcess counts messages in state 1 or 2 whose active target is the person and
            ' whose CaseTrack matches.
            If aiProcessOutwardApproved = 1 Then
                ' Quotes in psCaseTrack are doubled so the value stays inside the string literal.
                lsSql.Append(" AND Msg.State IN (1,2)  ") _
                   .Append(" AND MT.ResponderActive IN ('1', '2') ") _
                   .Append(" AND PROP.CaseTrack = '").Append(Replace(psCaseTrack, "'", "''")).Append("' ") _
                   .Append(" AND MT.TargetId = OrgPerson.ID ")
            End If

            ' OutWard counts messages not in state 3 that the person sent on, with a matching
            ' CaseTrack.
            If aiProcessOutwardApproved = 2 Then
                ' State NOT IN (3) admits every state except 3, so it also counts states other
                ' than the 1 and 2 matched by InProcess.
                lsSql.Append(" AND Msg.State NOT IN (3)  ") _
                   .Append(" AND MF.MsgFlowSrcId = OrgPerson.ID  ") _
                     .Append(" AND PROP.CaseTrack = '").Append(Replace(psCaseTrack, "'", "''")).Append("' ")
            End If

            ' Approved counts state 3 messages the person sent on, with no CaseTrack filter.
            If aiProcessOutwardApproved = 3 Then
                ' Approved and OutWard both require MF.MsgFlowSrcId to be the person. They differ
                ' in State 3 against any other state, and only OutWard filters on CaseTrack.
                lsSql.Append(" AND Msg.State IN (3)  ") _
                    .Append(" AND MF.MsgFlowSrcId = OrgPerson.ID  ")
            End If

            ' AllApproved counts state 3 messages with an active responder, not limited to the
            ' person.
            If aiProcessOutwardApproved = 4 Then
                ' Neither person nor CaseTrack limits this count. Only the state and
                ' ResponderActive values filter it, on top of the base conditions.
                lsSql.Append("  AND Msg.State IN (3)   ") _
                     .Append(" AND MT.ResponderActive IN ('1', '2')   ")
            End If
            ' The returned text is a complete SELECT, and GetStatus places it inside parentheses
            ' as one column.
            GetSqlQuery = lsSql.ToString
        Catch ex As Exception
            ' Only the message is logged. The function then returns Nothing, as described above.
            ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates", "Reports", "GetSqlQueryForStatus", ex.Message)
        Finally
            ' Drops the builder reference in both outcomes.
            lsSql = Nothing
        End Try
    End Function

    '''**************************************************************************
    '''Procedure     : UpdateProposalActionID
    ''' <summary>
    ''' Updates proposal action id
    ''' </summary>
    ''' <param name="pyProposalID"></param>
    ''' <param name="pyActionID"></param>
    '''**************************************************************************
    Public Function UpdateProposalActionID(ByVal pyProposalID As Long, ByVal pyActionID As Long) As Boolean
        ' Builds a single UPDATE that sets only ActionID, leaving every other column and the A2
        ' row untouched.
        Dim lsSql As String
        ' UpdateProposalActionID(12, 7) runs "Update BPPMC_TemplateProposals set ActionID = 7
        ' where ProposalID = 12". Both values are Longs, so only numbers enter the SQL, and
        ' Me.ActionID is left as it was.
        lsSql = " Update BPPMC_TemplateProposals set ActionID = " & pyActionID & " where ProposalID = " & pyProposalID
        ' There is no Try here, so errors reach the caller. The update runs outside the
        ' transactions begun in this class, and the result is whatever UpdateData returns.
        UpdateProposalActionID = UpdateData(lsSql, "TCDataSource")
    End Function

End Class
