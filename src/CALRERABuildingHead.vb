Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports RALNETEC.DataAccess

''' <summary>
''' Header row of BPTMC_BuildingHead for one proposal, with its list of CALRERABuildingDetails
''' saved and loaded alongside it.
''' </summary>
Public Class CALRERABuildingHead

#Region " Declaration "

	Private mlProposalID As Long
	Private mlBuildingHeadID As Long
	''' <summary>
	''' CreatedOn is written only on insert. An update always sets LastModified from Today and
	''' never changes CreatedOn.
	''' </summary>
	Private mdtCreatedOn As Date = Today
	Private mdtLastModified As Date = #1/1/1900#
	Private msAreaZone As String
	Private miNoOfBuldings As Integer
	Private miIsViciAerodromes As Integer = 2
	Private mdDistanceFromAerodromes As Double
	Private miIsViciBibiKaMaqbara As Integer = 2
	''' <summary>
	''' Every item must be an CALRERABuildingDetails, because SaveDetails casts each one. Any
	''' other type throws inside Save.
	''' </summary>
	Private mAlBuildingDetails As New ArrayList

#End Region

#Region " Properties "

	Public Property objBuildingDetails() As ArrayList
		Get
			Return mAlBuildingDetails
		End Get
		Set(ByVal Value As ArrayList)
			mAlBuildingDetails = Value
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

	Public Property BuildingHeadID() As Long
		Get
			Return mlBuildingHeadID
		End Get
		Set(ByVal Value As Long)
			mlBuildingHeadID = Value
		End Set
	End Property

	Public ReadOnly Property CreatedOn() As Date
		Get
			Return mdtCreatedOn
		End Get
	End Property

	Public ReadOnly Property LastModified() As Date
		Get
			Return mdtLastModified
		End Get
	End Property

	Public Property AreaZone() As String
		Get
			Return msAreaZone
		End Get
		Set(ByVal Value As String)
			msAreaZone = Value
		End Set
	End Property

	Public Property NoOfBuldings() As Integer
		Get
			Return miNoOfBuldings
		End Get
		Set(ByVal Value As Integer)
			miNoOfBuldings = Value
		End Set
	End Property

	Public Property IsViciAerodromes() As Integer
		Get
			Return miIsViciAerodromes
		End Get
		Set(ByVal Value As Integer)
			miIsViciAerodromes = Value
		End Set
	End Property

	Public Property DistanceFromAerodromes() As Double
		Get
			Return mdDistanceFromAerodromes
		End Get
		Set(ByVal Value As Double)
			mdDistanceFromAerodromes = Value
		End Set
	End Property

	Public Property IsViciBibiKaMaqbara() As Integer
		Get
			Return miIsViciBibiKaMaqbara
		End Get
		Set(ByVal Value As Integer)
			miIsViciBibiKaMaqbara = Value
		End Set
	End Property

#End Region

#Region " Methods "

	'***********************************************************************************************
	'Procedure:			Save()
	'Purpose:			Save Information
	'***********************************************************************************************

	Public Sub Save()
		Dim lsSQL As String
		Dim llRetID As Long
		Dim lblnIsTransOn As Boolean
		Try
			lblnIsTransOn = clsDataAccessFunctions.BeginTrans("TCDataSource")
			' Zero or less means the header is not yet stored, so it is inserted and the
			' returned ID is kept. Otherwise the row with that ID is updated.
			If Me.BuildingHeadID <= 0 Then
				lsSQL = "INSERT INTO BPTMC_BuildingHead " & _
				"(ProposalID,  CreatedOn,LastModified,AreaZone,NoOfBuldings," _
						& "IsViciAerodromes,DistanceFromAerodromes,IsViciBibiKaMaqbara ) VALUES  (" _
						& Me.ProposalID & "," _
						& clsFunctions.GetQuote(Format(Me.CreatedOn, "yyyyMMdd"), False) & "," _
						& clsFunctions.GetQuote(Format(Me.LastModified, "yyyyMMdd"), False) & "," _
						& clsFunctions.GetQuote(Me.AreaZone, False) & "," _
						& Me.NoOfBuldings & "," _
						& Me.IsViciAerodromes & "," _
						& Me.DistanceFromAerodromes.ToString(Globalization.CultureInfo.InvariantCulture) & "," _
						& Me.IsViciBibiKaMaqbara & ")"
				llRetID = clsDataAccessFunctions.AddData(lsSQL, "BPTMC_BuildingHead", "TCDataSource")
				Me.BuildingHeadID = llRetID
			Else
				lsSQL = " UPDATE BPTMC_BuildingHead SET " _
				& " ProposalID =" & Me.ProposalID _
				& ", LastModified =" & clsFunctions.GetQuote(Format(Today(), "yyyyMMdd"), False) _
				& ", AreaZone =" & clsFunctions.GetQuote(Me.AreaZone, False) _
				& ", NoOfBuldings =" & Me.NoOfBuldings _
				& ", IsViciAerodromes =" & Me.IsViciAerodromes _
				& ", DistanceFromAerodromes =" & Me.DistanceFromAerodromes.ToString(Globalization.CultureInfo.InvariantCulture) _
				& ", IsViciBibiKaMaqbara =" & Me.IsViciBibiKaMaqbara _
				& "  WHERE BuildingHeadID =" & Me.BuildingHeadID
				clsDataAccessFunctions.UpdateData(lsSQL, "TCDataSource")
			End If
			' Details are saved after the header so a newly inserted header already has its
			' BuildingHeadID, and before CommitTrans.
			Call SaveDetails()
			Call clsDataAccessFunctions.CommitTrans(lblnIsTransOn, "TCDataSource")
		Catch ex As Exception
			Call clsDataAccessFunctions.RollBackTrans(lblnIsTransOn, "TCDataSource")
			' A header inserted by this call was rolled back with it, so its ID is dropped.
			If llRetID > 0 Then Me.BuildingHeadID = 0
			Call clsFunctions.ErrorLog(Today(), _
				"RALNETEC.BPAMS.FormTemplates.CALRERA", "CALRERABuildingHead", "Save", ex.Message)
			Throw
		Finally

		End Try
	End Sub

	''' <summary>
	''' Replaces rather than merges: all stored detail rows of this header are deleted, then
	''' each listed object, loaded or new, is inserted again under this header's ID. An empty
	''' list leaves no details.
	''' </summary>
	Private Sub SaveDetails()
		Dim lsSQL As String
		lsSQL = "DELETE FROM BPTMC_BuildingDetails" & _
				" WHERE BuildingHeadID = " & Me.BuildingHeadID
		Call clsDataAccessFunctions.DeleteData(lsSQL, "TCDataSource")
		Dim lcBuildingDetails As CALRERABuildingDetails
		' Each detail's Save logs and rethrows its errors, so a failing row stops this loop and
		' the header's Save rolls back.
		For Each lcBuildingDetails In mAlBuildingDetails
			lcBuildingDetails.BuildingHeadID = Me.BuildingHeadID
			lcBuildingDetails.BuildingID = 0
			lcBuildingDetails.Save()
		Next
	End Sub

	Public Sub GetBuildingHead(ByVal piProposalID As Long)
		Dim lsSQL As String
		Dim ldtData As DataTable
		Dim lrRow As DataRow
		Dim lcBuildingDetails As CALRERABuildingDetails
		Try
			' Returns one row per detail row, each repeating the header columns. A header with
			' no detail rows returns one row whose detail columns are empty.
			lsSQL = " SELECT BLDGHead.*, BPTMC_BuildingDetails.* " _
			& " FROM BPTMC_BuildingHead BLDGHead " _
			& " Left Outer join BPTMC_BuildingDetails on BLDGHead.BuildingHeadID = BPTMC_BuildingDetails.BuildingHeadID " _
			& " WHERE ProposalID = " & piProposalID

			ldtData = clsDataAccessFunctions.GetData(lsSQL, "", Nothing, "TCDataSource").Tables(0)
			If ldtData.Rows.Count <> 0 Then
				FillData(ldtData.Rows(0))
			End If
			' The list is not cleared first, so calling this twice adds every detail again.
			For Each lrRow In ldtData.Rows
				If IsDBNull(lrRow("BuildingID")) Then Continue For
				lcBuildingDetails = New CALRERABuildingDetails
				lcBuildingDetails.FillData(lrRow)
				mAlBuildingDetails.Add(lcBuildingDetails)
				lcBuildingDetails = Nothing
			Next
		Catch ex As Exception
			Call clsFunctions.ErrorLog(Today(), _
				"RALNETEC.BPAMS.FormTemplates.CALRERA", "CALRERABuildingHead", "GetBuildingHead", ex.Message)
			Throw
		Finally
			ldtData = Nothing
		End Try
	End Sub

	Friend Sub FillData(ByVal dtBuildingHead As DataRow)

		Try
			Me.BuildingHeadID = dtBuildingHead("BuildingHeadID")
			Me.ProposalID = dtBuildingHead("ProposalID")
			mdtCreatedOn = dtBuildingHead("CreatedOn")
			mdtLastModified = dtBuildingHead("LastModified")
			Me.AreaZone = dtBuildingHead("AreaZone")
			Me.NoOfBuldings = dtBuildingHead("NoOfBuldings")
			Me.IsViciAerodromes = dtBuildingHead("IsViciAerodromes")
			Me.DistanceFromAerodromes = dtBuildingHead("DistanceFromAerodromes")
			Me.IsViciBibiKaMaqbara = dtBuildingHead("IsViciBibiKaMaqbara")
		Catch ex As Exception
			Call clsFunctions.ErrorLog(Today(), _
				"RALNETEC.BPAMS.FormTemplates.CALRERA", "CALRERABuildingHead", "FillData", ex.Message)
			Err.Raise(Err.Number, Err.Source, Err.Description)
		Finally
		End Try
	End Sub

#End Region

End Class
