Imports System.Text

Imports RALNETEC.DataAccess

''' <summary>
''' Holds one row of the BPTMC_Proposal_AnnexureB table in memory, with one private field per
''' column, and moves that row to and from the database using SQL text built by hand. To add a row,
''' set the properties and call CreateProposalAnnexureB. To change a row, load it with
''' getCALRERAProposalAppendixB, change the properties, then call updateProposalAnnexureB, which
''' finds the row by ProposalID. The column names in the insert, the select, the update and
''' Ini_LORRETORProposal_B must stay in step with the fields declared here.
''' </summary>
Public Class CALRERAProposalAppendixB


#Region "Member Variables"

    ''' <summary>
    ''' Key of the row. Nothing on an Int64 gives 0, so a new object carries ProposalID 0 until a
    ''' caller sets it or a load replaces it. updateProposalAnnexureB reads this field directly for
    ''' its WHERE clause, not through the property.
    ''' </summary>
    Private mlProposalID As Int64 = Nothing
    ''' <summary>
    ''' Stored as a plain Integer behind a property typed as ProposalSource. It has no initializer,
    ''' so it starts at 0, which is neither AutoDCR (1) nor Manual (2); a new object reports a
    ''' source matching no named value until one is assigned or loaded.
    ''' </summary>
    Private miAnnexureBSource As Integer
    ''' <summary>
    ''' First of the Integer flag fields that start at 2 instead of 0. Every field here whose name
    ''' begins with miIs uses this same starting value, so an untouched flag is inserted as 2. A
    ''' load from the table overwrites it with whatever was stored.
    ''' </summary>
    Private miIsAffectRoadReservation As Integer = 2
    Private miIsAnyDeductOfRoadLine As Integer = 2
    ''' <summary>
    ''' Doubles with no initializer, like this one, start at 0.0, the same value as the fields
    ''' further down that spell out "= 0". The two styles give identical starting state.
    ''' </summary>
    Private mdTotalAreaRoadDeduction As Double
    Private mdNetArea As Double
    ''' <summary>
    ''' Text field, starting as Nothing like the other ms fields. All seven text fields go through
    ''' clsFunctions.GetQuote before being placed in the insert and update statements, while numeric
    ''' fields are appended straight into the SQL text.
    ''' </summary>
    Private msPermissibleFSIZone As String
    Private miNoOfTenamentsPerAcre As Integer
    Private miIsUseOfEveryRoomMarked As Integer = 2
    Private miIsInAccordanceRegulation As Integer = 2
    Private mdAverage As Double
    Private mdExistingWidthStreet As Double
    Private mdHeightOfBuilding As Double
    Private mdAboveAverageGrndLevel As Double
    Private miIsComplyWith83Regulation As Integer = 2
    Private miIsAnyStructureOnPlot As Integer = 2
    Private miIsCorrectlyMarkedOnSitePlan As Integer = 2
    Private miIsDemolishMarkedYellow As Integer = 2
    Private mdPlinthAreaOfStructureRet As Double
    Private mdPlinthTotFloorArea As Double
    Private mdAnnexBPlinthArea As Double
    Private mdAnnexBFloorArea As Double
    Private mdOverAllFloorArea As Double
    Private miIsConsumeFullFloor As Integer = 2
    Private msWhyNot As String
    Private miIsBldgSetbacksonUpFloors As Integer = 2
    ''' <summary>
    ''' From here on several counts and measures carry an explicit "= 0". This matches the default
    ''' they would get anyway, so removing or adding the initializer changes nothing.
    ''' </summary>
    Private miTotalNoOfTenements As Integer = 0
    Private mdWidthOfFrontOpenSpace As Double = 0
    Private miIsAbutsTwoMoreStreets As Integer = 2
    Private miIsComplyWithRegul74 As Integer = 2
    Private msApplicableProvInAppendixN As String
    Private mdWidthOfSideOpenSpace As Double = 0
    Private mdWidthOfRearOpenSpace As Double = 0
    Private mdDistanceBetweenBldg As Double = 0
    Private miIsComplyWithRegul75 As Integer = 2
    Private miIsPlotNarrow As Integer = 2
    Private msRequirmentForParking As String
    Private mdParkingSpaceProposed As Double = 0
    Private miLockUpGaragesProposed As Integer = 0
    Private miIsLoadingUnloadinUnRegulat86 As Integer = 2
    Private msRequirement As String
    Private miProposedSpaceForLoadUnLoading As Integer = 0
    Private msSectionRemark4 As String
    Private mdMaxWidthOfBalcony As Double = 0
    Private miIsReduceOpenSpace As Integer = 2
    Private mdTotalArea As Double = 0
    Private mdMaxWidthOtherProjection As Double = 0
    Private miIsCanopiesProposed As Integer = 2
    Private miIsComplyWithRegula80 As Integer = 2
    Private miIsAmenityUnRegula54 As Integer = 2
    Private miIsAnyAccessoryBldgProposed As Integer = 2
    Private msPurposeAccessoryBldg As String
    Private miIsAwayFrom75Or15 As Integer = 2
    Private miIsNaturalWaterCoursePass As Integer = 2
    Private miIsSetbackProvideRegula43 As Integer = 2
    Private miNoOfWaterClosetProposed As Integer = 0
    Private miNoOfBathsClosetProposed As Integer = 0
    Private miNoOfUrinalsClosetProposed As Integer = 0
    Private miNoOfKitchenClosetProposed As Integer = 0


#End Region

#Region "Enumerators"
    ''' <summary>
    ''' Only two named values, AutoDCR as 1 and Manual as 2. The AnnexureBSource property accepts
    ''' any Integer converted to this type, so values outside these two can still be held.
    ''' </summary>
    Public Enum ProposalSource
        AutoDCR = 1
        Manual = 2
    End Enum
#End Region

#Region "Properties"

    ''' <summary>
    ''' The value set here is what CreateProposalAnnexureB inserts into the ProposalID column and
    ''' what updateProposalAnnexureB matches in its WHERE clause. No accessor checks it against 0 or
    ''' negative numbers, and the class never generates a key itself.
    ''' </summary>
    Public Property ProposalID() As Int64
        Get
            Return mlProposalID
        End Get
        Set(ByVal Value As Int64)
            mlProposalID = Value
        End Set
    End Property

    ''' <summary>
    ''' Converts in both directions between the enum and the Integer field behind it. Neither
    ''' accessor checks the range, so a stored 0 or 3 passes through unchanged.
    ''' </summary>
    Public Property AnnexureBSource() As ProposalSource
        Get
            Return miAnnexureBSource
        End Get
        Set(ByVal Value As ProposalSource)
            miAnnexureBSource = Value
        End Set
    End Property

    ''' <summary>
    ''' Like every Is... property, this passes any Integer straight to its field. Nothing in the
    ''' class limits the value to the starting 2 or to any fixed set.
    ''' </summary>
    Public Property IsAffectRoadReservation() As Integer
        Get
            Return miIsAffectRoadReservation
        End Get
        Set(ByVal Value As Integer)
            miIsAffectRoadReservation = Value
        End Set
    End Property

    Public Property IsAnyDeductOfRoadLine() As Integer
        Get
            Return miIsAnyDeductOfRoadLine
        End Get
        Set(ByVal Value As Integer)
            miIsAnyDeductOfRoadLine = Value
        End Set
    End Property

    ''' <summary>
    ''' No code in this class ties this value to NetArea, TotalArea or any other area. Each area or
    ''' width property is stored and written on its own, and none is computed from another.
    ''' </summary>
    Public Property TotalAreaRoadDeduction() As Double
        Get
            Return mdTotalAreaRoadDeduction
        End Get
        Set(ByVal Value As Double)
            mdTotalAreaRoadDeduction = Value
        End Set
    End Property

    Public Property NetArea() As Double
        Get
            Return mdNetArea
        End Get
        Set(ByVal Value As Double)
            mdNetArea = Value
        End Set
    End Property

    ''' <summary>
    ''' Text property that may hold Nothing. Whatever it holds is handed to clsFunctions.GetQuote
    ''' when the insert or update statement is built.
    ''' </summary>
    Public Property PermissibleFSIZone() As String
        Get
            Return msPermissibleFSIZone
        End Get
        Set(ByVal Value As String)
            msPermissibleFSIZone = Value
        End Set
    End Property

    ''' <summary>
    ''' Integer property. A caller assigning a fractional number under Option Strict Off gets it
    ''' rounded, for example 2.6 becomes 3, before it reaches the field.
    ''' </summary>
    Public Property NoOfTenamentsPerAcre() As Integer
        Get
            Return miNoOfTenamentsPerAcre
        End Get
        Set(ByVal Value As Integer)
            miNoOfTenamentsPerAcre = Value
        End Set
    End Property

    Public Property IsUseOfEveryRoomMarked() As Integer
        Get
            Return miIsUseOfEveryRoomMarked
        End Get
        Set(ByVal Value As Integer)
            miIsUseOfEveryRoomMarked = Value
        End Set
    End Property

    Public Property IsInAccordanceRegulation() As Integer
        Get
            Return miIsInAccordanceRegulation
        End Get
        Set(ByVal Value As Integer)
            miIsInAccordanceRegulation = Value
        End Set
    End Property

    ''' <summary>
    ''' Plain stored value. No average is calculated anywhere in this class; the property only keeps
    ''' what the caller or the loaded row supplies.
    ''' </summary>
    Public Property Average() As Double
        Get
            Return mdAverage
        End Get
        Set(ByVal Value As Double)
            mdAverage = Value
        End Set
    End Property

    Public Property ExistingWidthStreet() As Double
        Get
            Return mdExistingWidthStreet
        End Get
        Set(ByVal Value As Double)
            mdExistingWidthStreet = Value
        End Set
    End Property

    Public Property HeightOfBuilding() As Double
        Get
            Return mdHeightOfBuilding
        End Get
        Set(ByVal Value As Double)
            mdHeightOfBuilding = Value
        End Set
    End Property

    Public Property AboveAverageGrndLevel() As Double
        Get
            Return mdAboveAverageGrndLevel
        End Get
        Set(ByVal Value As Double)
            mdAboveAverageGrndLevel = Value
        End Set
    End Property

    Public Property IsComplyWith83Regulation() As Integer
        Get
            Return miIsComplyWith83Regulation
        End Get
        Set(ByVal Value As Integer)
            miIsComplyWith83Regulation = Value
        End Set
    End Property

    Public Property IsAnyStructureOnPlot() As Integer
        Get
            Return miIsAnyStructureOnPlot
        End Get
        Set(ByVal Value As Integer)
            miIsAnyStructureOnPlot = Value
        End Set
    End Property

    Public Property IsCorrectlyMarkedOnSitePlan() As Integer
        Get
            Return miIsCorrectlyMarkedOnSitePlan
        End Get
        Set(ByVal Value As Integer)
            miIsCorrectlyMarkedOnSitePlan = Value
        End Set
    End Property

    Public Property IsDemolishMarkedYellow() As Integer
        Get
            Return miIsDemolishMarkedYellow
        End Get
        Set(ByVal Value As Integer)
            miIsDemolishMarkedYellow = Value
        End Set
    End Property

    Public Property PlinthAreaOfStructureRet() As Double
        Get
            Return mdPlinthAreaOfStructureRet
        End Get
        Set(ByVal Value As Double)
            mdPlinthAreaOfStructureRet = Value
        End Set
    End Property

    Public Property PlinthTotFloorArea() As Double
        Get
            Return mdPlinthTotFloorArea
        End Get
        Set(ByVal Value As Double)
            mdPlinthTotFloorArea = Value
        End Set
    End Property

    Public Property AnnexBPlinthArea() As Double
        Get
            Return mdAnnexBPlinthArea
        End Get
        Set(ByVal Value As Double)
            mdAnnexBPlinthArea = Value
        End Set
    End Property

    Public Property AnnexBFloorArea() As Double
        Get
            Return mdAnnexBFloorArea
        End Get
        Set(ByVal Value As Double)
            mdAnnexBFloorArea = Value
        End Set
    End Property

    Public Property OverAllFloorArea() As Double
        Get
            Return mdOverAllFloorArea
        End Get
        Set(ByVal Value As Double)
            mdOverAllFloorArea = Value
        End Set
    End Property

    Public Property IsConsumeFullFloor() As Integer
        Get
            Return miIsConsumeFullFloor
        End Get
        Set(ByVal Value As Integer)
            miIsConsumeFullFloor = Value
        End Set
    End Property

    ''' <summary>
    ''' Free text written to the WhyNot column through GetQuote. Its content is not tied in code to
    ''' IsConsumeFullFloor or any other flag.
    ''' </summary>
    Public Property WhyNot() As String
        Get
            Return msWhyNot
        End Get
        Set(ByVal Value As String)
            msWhyNot = Value
        End Set
    End Property

    Public Property IsBldgSetbacksonUpFloors() As Integer
        Get
            Return miIsBldgSetbacksonUpFloors
        End Get
        Set(ByVal Value As Integer)
            miIsBldgSetbacksonUpFloors = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored independently of NoOfTenamentsPerAcre and NetArea. The class never checks this count
    ''' against the other two.
    ''' </summary>
    Public Property TotalNoOfTenements() As Integer
        Get
            Return miTotalNoOfTenements
        End Get
        Set(ByVal Value As Integer)
            miTotalNoOfTenements = Value
        End Set
    End Property

    Public Property WidthOfFrontOpenSpace() As Double
        Get
            Return mdWidthOfFrontOpenSpace
        End Get
        Set(ByVal Value As Double)
            mdWidthOfFrontOpenSpace = Value
        End Set
    End Property

    Public Property IsAbutsTwoMoreStreets() As Integer
        Get
            Return miIsAbutsTwoMoreStreets
        End Get
        Set(ByVal Value As Integer)
            miIsAbutsTwoMoreStreets = Value
        End Set
    End Property

    Public Property IsComplyWithRegul74() As Integer
        Get
            Return miIsComplyWithRegul74
        End Get
        Set(ByVal Value As Integer)
            miIsComplyWithRegul74 = Value
        End Set
    End Property

    Public Property ApplicableProvInAppendixN() As String
        Get
            Return msApplicableProvInAppendixN
        End Get
        Set(ByVal Value As String)
            msApplicableProvInAppendixN = Value
        End Set
    End Property

    Public Property WidthOfSideOpenSpace() As Double
        Get
            Return mdWidthOfSideOpenSpace
        End Get
        Set(ByVal Value As Double)
            mdWidthOfSideOpenSpace = Value
        End Set
    End Property

    Public Property WidthOfRearOpenSpace() As Double
        Get
            Return mdWidthOfRearOpenSpace
        End Get
        Set(ByVal Value As Double)
            mdWidthOfRearOpenSpace = Value
        End Set
    End Property

    Public Property DistanceBetweenBldg() As Double
        Get
            Return mdDistanceBetweenBldg
        End Get
        Set(ByVal Value As Double)
            mdDistanceBetweenBldg = Value
        End Set
    End Property

    Public Property IsComplyWithRegul75() As Integer
        Get
            Return miIsComplyWithRegul75
        End Get
        Set(ByVal Value As Integer)
            miIsComplyWithRegul75 = Value
        End Set
    End Property

    Public Property IsPlotNarrow() As Integer
        Get
            Return miIsPlotNarrow
        End Get
        Set(ByVal Value As Integer)
            miIsPlotNarrow = Value
        End Set
    End Property

    Public Property RequirmentForParking() As String
        Get
            Return msRequirmentForParking
        End Get
        Set(ByVal Value As String)
            msRequirmentForParking = Value
        End Set
    End Property

    ''' <summary>
    ''' Double, while the neighbouring LockUpGaragesProposed and ProposedSpaceForLoadUnLoading are
    ''' Integer. Only this one can keep a fractional value.
    ''' </summary>
    Public Property ParkingSpaceProposed() As Double
        Get
            Return mdParkingSpaceProposed
        End Get
        Set(ByVal Value As Double)
            mdParkingSpaceProposed = Value
        End Set
    End Property

    Public Property LockUpGaragesProposed() As Integer
        Get
            Return miLockUpGaragesProposed
        End Get
        Set(ByVal Value As Integer)
            miLockUpGaragesProposed = Value
        End Set
    End Property

    Public Property IsLoadingUnloadinUnRegulat86() As Integer
        Get
            Return miIsLoadingUnloadinUnRegulat86
        End Get
        Set(ByVal Value As Integer)
            miIsLoadingUnloadinUnRegulat86 = Value
        End Set
    End Property

    Public Property Requirement() As String
        Get
            Return msRequirement
        End Get
        Set(ByVal Value As String)
            msRequirement = Value
        End Set
    End Property

    ''' <summary>
    ''' Integer, so only whole numbers are held. A fractional value loaded from the row or set by a
    ''' caller is converted to the nearest whole number on assignment.
    ''' </summary>
    Public Property ProposedSpaceForLoadUnLoading() As Integer
        Get
            Return miProposedSpaceForLoadUnLoading
        End Get
        Set(ByVal Value As Integer)
            miProposedSpaceForLoadUnLoading = Value
        End Set
    End Property

    Public Property SectionRemark4() As String
        Get
            Return msSectionRemark4
        End Get
        Set(ByVal Value As String)
            msSectionRemark4 = Value
        End Set
    End Property

    Public Property MaxWidthOfBalcony() As Double
        Get
            Return mdMaxWidthOfBalcony
        End Get
        Set(ByVal Value As Double)
            mdMaxWidthOfBalcony = Value
        End Set
    End Property

    Public Property IsReduceOpenSpace() As Integer
        Get
            Return miIsReduceOpenSpace
        End Get
        Set(ByVal Value As Integer)
            miIsReduceOpenSpace = Value
        End Set
    End Property

    ''' <summary>
    ''' Separate from NetArea and TotalAreaRoadDeduction. No arithmetic between them happens here.
    ''' </summary>
    Public Property TotalArea() As Double
        Get
            Return mdTotalArea
        End Get
        Set(ByVal Value As Double)
            mdTotalArea = Value
        End Set
    End Property

    Public Property MaxWidthOtherProjection() As Double
        Get
            Return mdMaxWidthOtherProjection
        End Get
        Set(ByVal Value As Double)
            mdMaxWidthOtherProjection = Value
        End Set
    End Property

    Public Property IsCanopiesProposed() As Integer
        Get
            Return miIsCanopiesProposed
        End Get
        Set(ByVal Value As Integer)
            miIsCanopiesProposed = Value
        End Set
    End Property

    Public Property IsComplyWithRegula80() As Integer
        Get
            Return miIsComplyWithRegula80
        End Get
        Set(ByVal Value As Integer)
            miIsComplyWithRegula80 = Value
        End Set
    End Property

    Public Property IsAmenityUnRegula54() As Integer
        Get
            Return miIsAmenityUnRegula54
        End Get
        Set(ByVal Value As Integer)
            miIsAmenityUnRegula54 = Value
        End Set
    End Property

    Public Property IsAnyAccessoryBldgProposed() As Integer
        Get
            Return miIsAnyAccessoryBldgProposed
        End Get
        Set(ByVal Value As Integer)
            miIsAnyAccessoryBldgProposed = Value
        End Set
    End Property

    Public Property PurposeAccessoryBldg() As String
        Get
            Return msPurposeAccessoryBldg
        End Get
        Set(ByVal Value As String)
            msPurposeAccessoryBldg = Value
        End Set
    End Property

    Public Property IsAwayFrom75Or15() As Integer
        Get
            Return miIsAwayFrom75Or15
        End Get
        Set(ByVal Value As Integer)
            miIsAwayFrom75Or15 = Value
        End Set
    End Property

    Public Property IsNaturalWaterCoursePass() As Integer
        Get
            Return miIsNaturalWaterCoursePass
        End Get
        Set(ByVal Value As Integer)
            miIsNaturalWaterCoursePass = Value
        End Set
    End Property

    Public Property IsSetbackProvideRegula43() As Integer
        Get
            Return miIsSetbackProvideRegula43
        End Get
        Set(ByVal Value As Integer)
            miIsSetbackProvideRegula43 = Value
        End Set
    End Property

    ''' <summary>
    ''' The four count properties from here on start at 0 and are written as plain numbers. A load
    ''' overwrites them only when the row's column converts to Integer.
    ''' </summary>
    Public Property NoOfWaterClosetProposed() As Integer
        Get
            Return miNoOfWaterClosetProposed
        End Get
        Set(ByVal Value As Integer)
            miNoOfWaterClosetProposed = Value
        End Set
    End Property

    Public Property NoOfBathsClosetProposed() As Integer
        Get
            Return miNoOfBathsClosetProposed
        End Get
        Set(ByVal Value As Integer)
            miNoOfBathsClosetProposed = Value
        End Set
    End Property

    Public Property NoOfUrinalsClosetProposed() As Integer
        Get
            Return miNoOfUrinalsClosetProposed
        End Get
        Set(ByVal Value As Integer)
            miNoOfUrinalsClosetProposed = Value
        End Set
    End Property

    Public Property NoOfKitchenClosetProposed() As Integer
        Get
            Return miNoOfKitchenClosetProposed
        End Get
        Set(ByVal Value As Integer)
            miNoOfKitchenClosetProposed = Value
        End Set
    End Property


#End Region

#Region "Methods"

#Region "Method To Create Proposal - Annexre B"
    ''' <summary>
    ''' Inserts one new row built from every property of this object. With no As clause and no
    ''' Return, the function hands back Nothing, so success is signalled only by the absence of an
    ''' exception. ProposalID must be set before the call, because it is inserted like any other
    ''' column.
    ''' </summary>
    Public Function CreateProposalAnnexureB()

        Dim sSql As StringBuilder
        ' Receives whatever BeginTrans returns and hands it back to CommitTrans or RollBackTrans.
        ' It is still False if the Try fails before BeginTrans is reached, for example while the
        ' SQL text is being built.
        Dim blnTrans As Boolean

        sSql = New StringBuilder

        Try
            ' The column list and the Values list are built separately. A column added, removed or
            ' moved in one must be mirrored at the same position in the other, or values land in
            ' the wrong columns or the two counts stop matching.
            sSql.Append(" Insert Into BPTMC_Proposal_AnnexureB ")
            sSql.Append(" (ProposalID,AnnexureBSource")
            sSql.Append(",")
            sSql.Append("  IsAffectRoadReservation,IsAnyDeductOfRoadLine")
            sSql.Append(",")
            sSql.Append("TotalAreaRoadDeduction,NetArea")
            sSql.Append(",")
            sSql.Append("PermissibleFSIZone,NoOfTenamentsPerAcre")
            sSql.Append(",")
            sSql.Append("IsUseOfEveryRoomMarked,IsInAccordanceRegulation")
            sSql.Append(",")
            sSql.Append("Average,ExistingWidthStreet")
            sSql.Append(",")
            sSql.Append("HeightOfBuilding,AboveAverageGrndLevel")
            sSql.Append(",")
            sSql.Append("IsComplyWith83Regulation,IsAnyStructureOnPlot")
            sSql.Append(",")
            sSql.Append("IsCorrectlyMarkedOnSitePlan,IsDemolishMarkedYellow")
            sSql.Append(",")
            sSql.Append("PlinthAreaOfStructureRet,PlinthTotFloorArea")
            sSql.Append(",")
            sSql.Append("AnnexBPlinthArea,AnnexBFloorArea")
            sSql.Append(",")
            sSql.Append("OverAllFloorArea,IsConsumeFullFloor")
            sSql.Append(",")
            sSql.Append("WhyNot,IsBldgSetbacksonUpFloors")
            sSql.Append(",")
            sSql.Append("TotalNoOfTenements,WidthOfFrontOpenSpace")
            sSql.Append(",")
            sSql.Append("IsAbutsTwoMoreStreets,IsComplyWithRegul74")
            sSql.Append(",")
            sSql.Append("ApplicableProvInAppendixN,WidthOfSideOpenSpace")
            sSql.Append(",")
            sSql.Append("WidthOfRearOpenSpace,DistanceBetweenBldg")
            sSql.Append(",")
            sSql.Append("IsComplyWithRegul75,IsPlotNarrow")
            sSql.Append(",")
            sSql.Append("RequirmentForParking,ParkingSpaceProposed")
            sSql.Append(",")
            sSql.Append("LockUpGaragesProposed,IsLoadingUnloadinUnRegulat86")
            sSql.Append(",")
            sSql.Append("Requirement,ProposedSpaceForLoadUnLoading")
            sSql.Append(",")
            sSql.Append("SectionRemark4,MaxWidthOfBalcony")
            sSql.Append(",")
            sSql.Append("IsReduceOpenSpace,TotalArea")
            sSql.Append(",")
            sSql.Append("MaxWidthOtherProjection,IsCanopiesProposed")
            sSql.Append(",")
            sSql.Append("IsComplyWithRegula80,IsAmenityUnRegula54")
            sSql.Append(",")
            sSql.Append("IsAnyAccessoryBldgProposed,PurposeAccessoryBldg")
            sSql.Append(",")
            sSql.Append("IsAwayFrom75Or15,IsNaturalWaterCoursePass")
            sSql.Append(",")
            sSql.Append("IsSetbackProvideRegula43,NoOfWaterClosetProposed")
            sSql.Append(",")
            sSql.Append("NoOfBathsClosetProposed,NoOfUrinalsClosetProposed")
            sSql.Append(",")
            sSql.Append("NoOfKitchenClosetProposed)")
            ' Values follow the column order exactly. Numbers go in as the text
            ' StringBuilder.Append produces for them: a TotalNoOfTenements of 12 becomes 12, and a
            ' flag left untouched becomes 2. Only the seven text properties are wrapped by
            ' GetQuote.
            sSql.Append(" Values (")
            ' Appended as an Int64 with no quoting. With the starting value, a row keyed 0 is
            ' inserted.
            sSql.Append(ProposalID)
            sSql.Append(",")
            sSql.Append(AnnexureBSource)
            sSql.Append(",")
            sSql.Append(IsAffectRoadReservation)
            sSql.Append(",")
            sSql.Append(IsAnyDeductOfRoadLine)
            sSql.Append(",")
            sSql.Append(TotalAreaRoadDeduction)
            sSql.Append(",")
            sSql.Append(NetArea)
            sSql.Append(",")
            ' Same GetQuote call with False as every other text column here and in the update.
            ' Keep the call form the same if a text column is added, so both statements treat text
            ' alike.
            sSql.Append(clsFunctions.GetQuote(PermissibleFSIZone, False))
            sSql.Append(",")
            sSql.Append(NoOfTenamentsPerAcre)
            sSql.Append(",")
            sSql.Append(IsUseOfEveryRoomMarked)
            sSql.Append(",")
            sSql.Append(IsInAccordanceRegulation)
            sSql.Append(",")
            sSql.Append(Average)
            sSql.Append(",")
            sSql.Append(ExistingWidthStreet)
            sSql.Append(",")
            sSql.Append(HeightOfBuilding)
            sSql.Append(",")
            sSql.Append(AboveAverageGrndLevel)
            sSql.Append(",")
            sSql.Append(IsComplyWith83Regulation)
            sSql.Append(",")
            sSql.Append(IsAnyStructureOnPlot)
            sSql.Append(",")
            sSql.Append(IsCorrectlyMarkedOnSitePlan)
            sSql.Append(",")
            sSql.Append(IsDemolishMarkedYellow)
            sSql.Append(",")
            sSql.Append(PlinthAreaOfStructureRet)
            sSql.Append(",")
            sSql.Append(PlinthTotFloorArea)
            sSql.Append(",")
            sSql.Append(AnnexBPlinthArea)
            sSql.Append(",")
            sSql.Append(AnnexBFloorArea)
            sSql.Append(",")
            sSql.Append(OverAllFloorArea)
            sSql.Append(",")
            sSql.Append(IsConsumeFullFloor)
            sSql.Append(",")
            sSql.Append(clsFunctions.GetQuote(WhyNot, False))
            sSql.Append(",")
            sSql.Append(IsBldgSetbacksonUpFloors)
            sSql.Append(",")
            sSql.Append(TotalNoOfTenements)
            sSql.Append(",")
            sSql.Append(WidthOfFrontOpenSpace)
            sSql.Append(",")
            sSql.Append(IsAbutsTwoMoreStreets)
            sSql.Append(",")
            sSql.Append(IsComplyWithRegul74)
            sSql.Append(",")
            sSql.Append(clsFunctions.GetQuote(ApplicableProvInAppendixN, False))
            sSql.Append(",")
            sSql.Append(WidthOfSideOpenSpace)
            sSql.Append(",")
            sSql.Append(WidthOfRearOpenSpace)
            sSql.Append(",")
            sSql.Append(DistanceBetweenBldg)
            sSql.Append(",")
            sSql.Append(IsComplyWithRegul75)
            sSql.Append(",")
            sSql.Append(IsPlotNarrow)
            sSql.Append(",")
            sSql.Append(clsFunctions.GetQuote(RequirmentForParking, False))
            sSql.Append(",")
            sSql.Append(ParkingSpaceProposed)
            sSql.Append(",")
            sSql.Append(LockUpGaragesProposed)
            sSql.Append(",")
            sSql.Append(IsLoadingUnloadinUnRegulat86)
            sSql.Append(",")
            sSql.Append(clsFunctions.GetQuote(Requirement, False))
            sSql.Append(",")
            sSql.Append(ProposedSpaceForLoadUnLoading)
            sSql.Append(",")
            sSql.Append(clsFunctions.GetQuote(SectionRemark4, False))
            sSql.Append(",")
            sSql.Append(MaxWidthOfBalcony)
            sSql.Append(",")
            sSql.Append(IsReduceOpenSpace)
            sSql.Append(",")
            sSql.Append(TotalArea)
            sSql.Append(",")
            sSql.Append(MaxWidthOtherProjection)
            sSql.Append(",")
            sSql.Append(IsCanopiesProposed)
            sSql.Append(",")
            sSql.Append(IsComplyWithRegula80)
            sSql.Append(",")
            sSql.Append(IsAmenityUnRegula54)
            sSql.Append(",")
            sSql.Append(IsAnyAccessoryBldgProposed)
            sSql.Append(",")
            sSql.Append(clsFunctions.GetQuote(PurposeAccessoryBldg, False))
            sSql.Append(",")
            sSql.Append(IsAwayFrom75Or15)
            sSql.Append(",")
            sSql.Append(IsNaturalWaterCoursePass)
            sSql.Append(",")
            sSql.Append(IsSetbackProvideRegula43)
            sSql.Append(",")
            sSql.Append(NoOfWaterClosetProposed)
            sSql.Append(",")
            sSql.Append(NoOfBathsClosetProposed)
            sSql.Append(",")
            sSql.Append(NoOfUrinalsClosetProposed)
            sSql.Append(",")
            sSql.Append(NoOfKitchenClosetProposed)
            sSql.Append(")")

            ' The transaction is opened only after the whole statement is built, so a failure
            ' while building never opens one. BeginTrans, AddData and CommitTrans must run in this
            ' order for the insert to be committed; AddData also receives the table name beside
            ' the SQL text.
            blnTrans = clsDataAccessFunctions.BeginTrans("DataSource")
            clsDataAccessFunctions.AddData(sSql.ToString, "BPTMC_Proposal_AnnexureB", "TCDataSource")
            clsDataAccessFunctions.CommitTrans(blnTrans, "DataSource")

        Catch oException As Exception
            ' Any exception from building, adding or committing lands here. The flag from
            ' BeginTrans, or False if it never ran, goes to RollBackTrans before anything is
            ' logged.
            clsDataAccessFunctions.RollBackTrans(blnTrans, "DataSource")
            ' Records today's date, a module label, the class and method names, and the exception
            ' message. Create and update use the same label, so their entries can be found
            ' together.
            clsFunctions.ErrorLog(Today, _
                        "RALNETEC.BPAMS.FormTemplates", _
                        "CALRERAProposalAppendixB", _
                        "CreateProposalAnnexureB", _
                        oException.Message)
            ' Rethrows the caught exception after logging, so the caller still sees every failure;
            ' nothing is swallowed here.
            Throw oException
        Finally
            ' Runs on both success and failure, dropping the builder reference before the method
            ' returns.
            sSql = Nothing
        End Try
    End Function
#End Region

#Region "Method To Get - Annexure B"
    ''' <summary>
    ''' Reads the stored row for a key and copies it into this object's own properties instead of
    ''' returning it. Like the other public methods, it has no As clause and no Return, so it hands
    ''' back Nothing. plFlag and the ParamArray go to GetProposalSQLCondition:
    ''' getCALRERAProposalAppendixB(1, 42) loads the row with ProposalID 42.
    ''' </summary>
    Public Function getCALRERAProposalAppendixB(ByVal plFlag As Integer, ByVal ParamArray pvFlagValue() As Object)

        Dim sSql As StringBuilder
        ' The DataSet created here is replaced by whatever GetData returns before anything reads
        ' it.
        Dim dsData As New DataSet

        sSql = New StringBuilder

        Try

            ' The select list must name every column that Ini_LORRETORProposal_B reads by name. A
            ' column dropped from here makes the DataRow lookup for it throw when the row is
            ' copied.
            sSql.Append(" Select ")
            sSql.Append("ProposalID,AnnexureBSource")
            sSql.Append(",")
            sSql.Append("IsAffectRoadReservation,IsAnyDeductOfRoadLine")
            sSql.Append(",")
            sSql.Append("TotalAreaRoadDeduction,NetArea")
            sSql.Append(",")
            sSql.Append("PermissibleFSIZone,NoOfTenamentsPerAcre")
            sSql.Append(",")
            sSql.Append("IsUseOfEveryRoomMarked,IsInAccordanceRegulation")
            sSql.Append(",")
            sSql.Append("Average,ExistingWidthStreet")
            sSql.Append(",")
            sSql.Append("HeightOfBuilding,AboveAverageGrndLevel")
            sSql.Append(",")
            sSql.Append("IsComplyWith83Regulation,IsAnyStructureOnPlot")
            sSql.Append(",")
            sSql.Append("IsCorrectlyMarkedOnSitePlan,IsDemolishMarkedYellow")
            sSql.Append(",")
            sSql.Append("PlinthAreaOfStructureRet,PlinthTotFloorArea")
            sSql.Append(",")
            sSql.Append("AnnexBPlinthArea,AnnexBFloorArea")
            sSql.Append(",")
            sSql.Append("OverAllFloorArea,IsConsumeFullFloor")
            sSql.Append(",")
            sSql.Append("WhyNot,IsBldgSetbacksonUpFloors")
            sSql.Append(",")
            sSql.Append("TotalNoOfTenements,WidthOfFrontOpenSpace")
            sSql.Append(",")
            sSql.Append("IsAbutsTwoMoreStreets,IsComplyWithRegul74")
            sSql.Append(",")
            sSql.Append("ApplicableProvInAppendixN,WidthOfSideOpenSpace")
            sSql.Append(",")
            sSql.Append("WidthOfRearOpenSpace,DistanceBetweenBldg")
            sSql.Append(",")
            sSql.Append("IsComplyWithRegul75,IsPlotNarrow")
            sSql.Append(",")
            sSql.Append("RequirmentForParking,ParkingSpaceProposed")
            sSql.Append(",")
            sSql.Append("LockUpGaragesProposed,IsLoadingUnloadinUnRegulat86")
            sSql.Append(",")
            sSql.Append("Requirement,ProposedSpaceForLoadUnLoading")
            sSql.Append(",")
            sSql.Append("SectionRemark4,MaxWidthOfBalcony")
            sSql.Append(",")
            sSql.Append("IsReduceOpenSpace,TotalArea")
            sSql.Append(",")
            sSql.Append("MaxWidthOtherProjection,IsCanopiesProposed")
            sSql.Append(",")
            sSql.Append("IsComplyWithRegula80,IsAmenityUnRegula54")
            sSql.Append(",")
            sSql.Append("IsAnyAccessoryBldgProposed,PurposeAccessoryBldg")
            sSql.Append(",")
            sSql.Append("IsAwayFrom75Or15,IsNaturalWaterCoursePass")
            sSql.Append(",")
            sSql.Append("IsSetbackProvideRegula43,NoOfWaterClosetProposed")
            sSql.Append(",")
            sSql.Append("NoOfBathsClosetProposed,NoOfUrinalsClosetProposed")
            sSql.Append(",")
            sSql.Append("NoOfKitchenClosetProposed")
            sSql.Append(" From  BPTMC_Proposal_AnnexureB ")

            ' Create condition.
            sSql.Append(" Where  ")
            ' The condition text comes entirely from GetProposalSQLCondition. The whole ParamArray
            ' is passed on as a single array object, not as separate values.
            sSql.Append(GetProposalSQLCondition(plFlag, pvFlagValue))

            'Get the data
            dsData = clsDataAccessFunctions.GetData(sSql.ToString, "", Nothing, "TCDataSource")

            ' With no stored row the object is left as it was, ProposalID 0 on a new one.
            If dsData.Tables(0).Rows.Count <> 0 Then Ini_LORRETORProposal_B(dsData.Tables(0).Rows(0))

        Catch oException As Exception
            ' Logs under the module label "CALRERAFormTemplates", not the
            ' "RALNETEC.BPAMS.FormTemplates" that create and update use. Searching the error log
            ' for this class therefore needs both labels.
            clsFunctions.ErrorLog(Today, _
                    "CALRERAFormTemplates", _
                    "CALRERAProposalAppendixB ", _
                    "getCALRERAProposalAppendixB", _
                    oException.Message)
            ' Rethrows after logging. Properties are copied one by one, so a failure partway
            ' through the copy leaves the earlier properties already overwritten with values from
            ' the row.
            Throw oException
        Finally
            ' Both references are dropped on every path, after any exception has already been
            ' logged.
            sSql = Nothing
            dsData = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Builds the text that follows WHERE in the select. Flags 1, 2 and 3 all yield the same
    ''' ProposalID test on the first value: flag 3 with values (57) gives "ProposalID = 57". Any
    ''' other flag reaches End Function without a Return, so the String result is Nothing.
    ''' </summary>
    Private Function GetProposalSQLCondition(ByVal plFlag As Integer, ByVal pvFlagValue As Object) As String
        Select Case plFlag
            Case 1, 2, 3
                ' pvFlagValue is typed Object, so the (0) index is resolved at run time, and an
                ' empty ParamArray makes it throw. CLng turns 57, "57" or 57.0 into 57, and throws
                ' if the value cannot be converted to a number.
                Return "ProposalID = " & CLng(pvFlagValue(0))
        End Select

    End Function

    ''' <summary>
    ''' Copies one DataRow into the properties by column name, through the property setters, so each
    ''' column value is converted at run time to the property's type. A DBNull in a numeric column
    ''' makes the conversion throw, while properties assigned before that column keep their new
    ''' values. Being Friend, it can be called by other code in the same assembly with a row that
    ''' code fetched itself.
    ''' </summary>
    Friend Sub Ini_LORRETORProposal_B(ByVal pyDataRow As DataRow)
        ' ProposalID is overwritten from the row first, so after a load updateProposalAnnexureB
        ' targets the row that was just read.
        ProposalID = pyDataRow("ProposalID")
        ' The stored number is converted to ProposalSource without a range check, so any stored
        ' value is kept as is.
        AnnexureBSource = pyDataRow("AnnexureBSource")
        IsAffectRoadReservation = pyDataRow("IsAffectRoadReservation")
        IsAnyDeductOfRoadLine = pyDataRow("IsAnyDeductOfRoadLine")
        TotalAreaRoadDeduction = pyDataRow("TotalAreaRoadDeduction")
        NetArea = pyDataRow("NetArea")
        ' Text columns are assigned the same way as numbers. Whatever the row holds replaces the
        ' current string, and the column name must match the one in the select list exactly.
        PermissibleFSIZone = pyDataRow("PermissibleFSIZone")
        NoOfTenamentsPerAcre = pyDataRow("NoOfTenamentsPerAcre")
        IsUseOfEveryRoomMarked = pyDataRow("IsUseOfEveryRoomMarked")
        IsInAccordanceRegulation = pyDataRow("IsInAccordanceRegulation")
        Average = pyDataRow("Average")
        ExistingWidthStreet = pyDataRow("ExistingWidthStreet")
        HeightOfBuilding = pyDataRow("HeightOfBuilding")
        AboveAverageGrndLevel = pyDataRow("AboveAverageGrndLevel")
        IsComplyWith83Regulation = pyDataRow("IsComplyWith83Regulation")
        IsAnyStructureOnPlot = pyDataRow("IsAnyStructureOnPlot")
        IsCorrectlyMarkedOnSitePlan = pyDataRow("IsCorrectlyMarkedOnSitePlan")
        IsDemolishMarkedYellow = pyDataRow("IsDemolishMarkedYellow")
        PlinthAreaOfStructureRet = pyDataRow("PlinthAreaOfStructureRet")
        PlinthTotFloorArea = pyDataRow("PlinthTotFloorArea")
        AnnexBPlinthArea = pyDataRow("AnnexBPlinthArea")
        AnnexBFloorArea = pyDataRow("AnnexBFloorArea")
        OverAllFloorArea = pyDataRow("OverAllFloorArea")
        IsConsumeFullFloor = pyDataRow("IsConsumeFullFloor")
        WhyNot = pyDataRow("WhyNot")
        IsBldgSetbacksonUpFloors = pyDataRow("IsBldgSetbacksonUpFloors")
        TotalNoOfTenements = pyDataRow("TotalNoOfTenements")
        WidthOfFrontOpenSpace = pyDataRow("WidthOfFrontOpenSpace")
        IsAbutsTwoMoreStreets = pyDataRow("IsAbutsTwoMoreStreets")
        IsComplyWithRegul74 = pyDataRow("IsComplyWithRegul74")
        ApplicableProvInAppendixN = pyDataRow("ApplicableProvInAppendixN")
        WidthOfSideOpenSpace = pyDataRow("WidthOfSideOpenSpace")
        WidthOfRearOpenSpace = pyDataRow("WidthOfRearOpenSpace")
        DistanceBetweenBldg = pyDataRow("DistanceBetweenBldg")
        IsComplyWithRegul75 = pyDataRow("IsComplyWithRegul75")
        IsPlotNarrow = pyDataRow("IsPlotNarrow")
        RequirmentForParking = pyDataRow("RequirmentForParking")
        ParkingSpaceProposed = pyDataRow("ParkingSpaceProposed")
        LockUpGaragesProposed = pyDataRow("LockUpGaragesProposed")
        IsLoadingUnloadinUnRegulat86 = pyDataRow("IsLoadingUnloadinUnRegulat86")
        Requirement = pyDataRow("Requirement")
        ProposedSpaceForLoadUnLoading = pyDataRow("ProposedSpaceForLoadUnLoading")
        SectionRemark4 = pyDataRow("SectionRemark4")
        MaxWidthOfBalcony = pyDataRow("MaxWidthOfBalcony")
        IsReduceOpenSpace = pyDataRow("IsReduceOpenSpace")
        TotalArea = pyDataRow("TotalArea")
        MaxWidthOtherProjection = pyDataRow("MaxWidthOtherProjection")
        IsCanopiesProposed = pyDataRow("IsCanopiesProposed")
        IsComplyWithRegula80 = pyDataRow("IsComplyWithRegula80")
        IsAmenityUnRegula54 = pyDataRow("IsAmenityUnRegula54")
        IsAnyAccessoryBldgProposed = pyDataRow("IsAnyAccessoryBldgProposed")
        PurposeAccessoryBldg = pyDataRow("PurposeAccessoryBldg")
        IsAwayFrom75Or15 = pyDataRow("IsAwayFrom75Or15")
        IsNaturalWaterCoursePass = pyDataRow("IsNaturalWaterCoursePass")
        IsSetbackProvideRegula43 = pyDataRow("IsSetbackProvideRegula43")
        NoOfWaterClosetProposed = pyDataRow("NoOfWaterClosetProposed")
        NoOfBathsClosetProposed = pyDataRow("NoOfBathsClosetProposed")
        NoOfUrinalsClosetProposed = pyDataRow("NoOfUrinalsClosetProposed")
        NoOfKitchenClosetProposed = pyDataRow("NoOfKitchenClosetProposed")
    End Sub
#End Region


#Region "Method To Update Proposal - Annexure B"
    ''' <summary>
    ''' Rewrites every column of the row whose ProposalID equals this object's ProposalID, using the
    ''' current property values. ProposalID itself is not in the SET list, so this method cannot
    ''' change a row's key. Like the others it returns Nothing, and it relies on ProposalID being
    ''' set by a load, by a caller, or before an earlier create.
    ''' </summary>
    Public Function updateProposalAnnexureB()

        Dim blnTrans As Boolean
        Dim sSql As StringBuilder

        sSql = New StringBuilder

        Try
            ' Set the update command text
            sSql.Append("UPDATE BPTMC_Proposal_AnnexureB SET ")
            ' Each "Column = value" pair is built with &, joining the property's text onto the
            ' column name. Text properties go through GetQuote as in the insert. A new column
            ' needs its own "," separator before it, and the last pair needs none before the
            ' WHERE.
            sSql.Append("AnnexureBSource =  " & AnnexureBSource)
            sSql.Append(",")
            sSql.Append("IsAffectRoadReservation =  " & IsAffectRoadReservation)
            sSql.Append(",")
            sSql.Append("IsAnyDeductOfRoadLine =  " & IsAnyDeductOfRoadLine)
            sSql.Append(",")
            sSql.Append("TotalAreaRoadDeduction =  " & TotalAreaRoadDeduction)
            sSql.Append(",")
            sSql.Append("NetArea =  " & NetArea)
            sSql.Append(",")
            sSql.Append("PermissibleFSIZone =  " & clsFunctions.GetQuote(PermissibleFSIZone, False))
            sSql.Append(",")
            sSql.Append("NoOfTenamentsPerAcre =  " & NoOfTenamentsPerAcre)
            sSql.Append(",")
            sSql.Append("IsUseOfEveryRoomMarked =  " & IsUseOfEveryRoomMarked)
            sSql.Append(",")
            sSql.Append("IsInAccordanceRegulation =  " & IsInAccordanceRegulation)
            sSql.Append(",")
            sSql.Append("Average =  " & Average)
            sSql.Append(",")
            sSql.Append("ExistingWidthStreet =  " & ExistingWidthStreet)
            sSql.Append(",")
            sSql.Append("HeightOfBuilding =  " & HeightOfBuilding)
            sSql.Append(",")
            sSql.Append("AboveAverageGrndLevel =  " & AboveAverageGrndLevel)
            sSql.Append(",")
            sSql.Append("IsComplyWith83Regulation =  " & IsComplyWith83Regulation)
            sSql.Append(",")
            sSql.Append("IsAnyStructureOnPlot =  " & IsAnyStructureOnPlot)
            sSql.Append(",")
            sSql.Append("IsCorrectlyMarkedOnSitePlan =  " & IsCorrectlyMarkedOnSitePlan)
            sSql.Append(",")
            sSql.Append("IsDemolishMarkedYellow =  " & IsDemolishMarkedYellow)
            sSql.Append(",")
            sSql.Append("PlinthAreaOfStructureRet =  " & PlinthAreaOfStructureRet)
            sSql.Append(",")
            sSql.Append("PlinthTotFloorArea =  " & PlinthTotFloorArea)
            sSql.Append(",")
            sSql.Append("AnnexBPlinthArea =  " & AnnexBPlinthArea)
            sSql.Append(",")
            sSql.Append("AnnexBFloorArea =  " & AnnexBFloorArea)
            sSql.Append(",")
            sSql.Append("OverAllFloorArea =  " & OverAllFloorArea)
            sSql.Append(",")
            sSql.Append("IsConsumeFullFloor =  " & IsConsumeFullFloor)
            sSql.Append(",")
            sSql.Append("WhyNot =  " & clsFunctions.GetQuote(WhyNot, False))
            sSql.Append(",")
            sSql.Append("IsBldgSetbacksonUpFloors =  " & IsBldgSetbacksonUpFloors)
            sSql.Append(",")
            sSql.Append("TotalNoOfTenements =  " & TotalNoOfTenements)
            sSql.Append(",")
            sSql.Append("WidthOfFrontOpenSpace =  " & WidthOfFrontOpenSpace)
            sSql.Append(",")
            sSql.Append("IsAbutsTwoMoreStreets =  " & IsAbutsTwoMoreStreets)
            sSql.Append(",")
            sSql.Append("IsComplyWithRegul74 =  " & IsComplyWithRegul74)
            sSql.Append(",")
            sSql.Append("ApplicableProvInAppendixN =  " & clsFunctions.GetQuote(ApplicableProvInAppendixN, False))
            sSql.Append(",")
            sSql.Append("WidthOfSideOpenSpace =  " & WidthOfSideOpenSpace)
            sSql.Append(",")
            sSql.Append("WidthOfRearOpenSpace =  " & WidthOfRearOpenSpace)
            sSql.Append(",")
            sSql.Append("DistanceBetweenBldg =  " & DistanceBetweenBldg)
            sSql.Append(",")
            sSql.Append("IsComplyWithRegul75 =  " & IsComplyWithRegul75)
            sSql.Append(",")
            sSql.Append("IsPlotNarrow =  " & IsPlotNarrow)
            sSql.Append(",")
            sSql.Append("RequirmentForParking =  " & clsFunctions.GetQuote(RequirmentForParking, False))
            sSql.Append(",")
            sSql.Append("ParkingSpaceProposed =  " & ParkingSpaceProposed)
            sSql.Append(",")
            sSql.Append("LockUpGaragesProposed =  " & LockUpGaragesProposed)
            sSql.Append(",")
            sSql.Append("IsLoadingUnloadinUnRegulat86 =  " & IsLoadingUnloadinUnRegulat86)
            sSql.Append(",")
            sSql.Append("Requirement =  " & clsFunctions.GetQuote(Requirement, False))
            sSql.Append(",")
            sSql.Append("ProposedSpaceForLoadUnLoading =  " & ProposedSpaceForLoadUnLoading)
            sSql.Append(",")
            sSql.Append("SectionRemark4 =  " & clsFunctions.GetQuote(SectionRemark4, False))
            sSql.Append(",")
            sSql.Append("MaxWidthOfBalcony =  " & MaxWidthOfBalcony)
            sSql.Append(",")
            sSql.Append("IsReduceOpenSpace =  " & IsReduceOpenSpace)
            sSql.Append(",")
            sSql.Append("TotalArea =  " & TotalArea)
            sSql.Append(",")
            sSql.Append("MaxWidthOtherProjection =  " & MaxWidthOtherProjection)
            sSql.Append(",")
            sSql.Append("IsCanopiesProposed =  " & IsCanopiesProposed)
            sSql.Append(",")
            sSql.Append("IsComplyWithRegula80 =  " & IsComplyWithRegula80)
            sSql.Append(",")
            sSql.Append("IsAmenityUnRegula54 =  " & IsAmenityUnRegula54)
            sSql.Append(",")
            sSql.Append("IsAnyAccessoryBldgProposed =  " & IsAnyAccessoryBldgProposed)
            sSql.Append(",")
            sSql.Append("PurposeAccessoryBldg =  " & clsFunctions.GetQuote(PurposeAccessoryBldg, False))
            sSql.Append(",")
            sSql.Append("IsAwayFrom75Or15 =  " & IsAwayFrom75Or15)
            sSql.Append(",")
            sSql.Append("IsNaturalWaterCoursePass =  " & IsNaturalWaterCoursePass)
            sSql.Append(",")
            sSql.Append("IsSetbackProvideRegula43 =  " & IsSetbackProvideRegula43)
            sSql.Append(",")
            sSql.Append("NoOfWaterClosetProposed =  " & NoOfWaterClosetProposed)
            sSql.Append(",")
            sSql.Append("NoOfBathsClosetProposed =  " & NoOfBathsClosetProposed)
            sSql.Append(",")
            sSql.Append("NoOfUrinalsClosetProposed =  " & NoOfUrinalsClosetProposed)
            sSql.Append(",")
            sSql.Append("NoOfKitchenClosetProposed =  " & NoOfKitchenClosetProposed)

            ' Add the condition
            sSql.Append(" WHERE ProposalID  = " & mlProposalID)

            ' Same sequence as the insert: the statement is finished first, then the transaction
            ' is opened, UpdateData runs, and CommitTrans closes it with the flag BeginTrans
            ' returned.
            blnTrans = clsDataAccessFunctions.BeginTrans("DataSource")

            ' Update the data...
            clsDataAccessFunctions.UpdateData(sSql.ToString(), "TCDataSource")

            clsDataAccessFunctions.CommitTrans(blnTrans, "DataSource")

        Catch oException As Exception
            ' Rolls back with the flag from BeginTrans, which is still False if the failure came
            ' while the SET list was being built.
            clsDataAccessFunctions.RollBackTrans(blnTrans, "DataSource")
            ' Logs under the same module label as CreateProposalAnnexureB, with this method's
            ' name, then rethrows so the caller sees the failure.
            clsFunctions.ErrorLog(Today, _
                        "RALNETEC.BPAMS.FormTemplates", _
                        "CALRERAProposalAppendixB", _
                        "updateProposalAnnexureB", _
                        oException.Message)
            Throw oException
        Finally

        End Try
    End Function
#End Region


#End Region

End Class
