' Loads and saves one building row of BPTMC_BuildingDetails, which belongs to a BPTMC_BuildingHead
' row through BuildingHeadID. Save inserts the row when BuildingID is zero or less and updates it
' otherwise, all inside a transaction on "TCDataSource". GetBuildingDetails and
' CALRERABuildingHead.GetBuildingHead both hand a DataRow to FillData, which copies its columns
' into the properties.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports RALNETEC.DataAccess

Public Class CALRERABuildingDetails

#Region " Declaration "

	''' <summary>
	''' Links the row to its header; CALRERABuildingHead.SaveDetails overwrites it with the header's
	''' ID before each Save.
	''' </summary>
	Private mlBuildingHeadID As Long
	''' <summary>
	''' Zero or less means the row is not stored yet, which makes Save insert rather than update.
	''' </summary>
	Private mlBuildingID As Long
	Private msBuildingName As String
	Private msBuildingUse As String
	Private msBuildingSubUse As String
	Private msBuildingType As String
	Private miBedsSeatingCapacity As Integer

#End Region

#Region " Properties "

	Public Property BuildingHeadID() As Long
		Get
			Return mlBuildingHeadID
		End Get
		Set(ByVal Value As Long)
			mlBuildingHeadID = Value
		End Set
	End Property

	Public Property BuildingID() As Long
		Get
			Return mlBuildingID
		End Get
		Set(ByVal Value As Long)
			mlBuildingID = Value
		End Set
	End Property

	Public Property BuildingName() As String
		Get
			Return msBuildingName
		End Get
		Set(ByVal Value As String)
			msBuildingName = Value
		End Set
	End Property

	Public Property BuildingUse() As String
		Get
			Return msBuildingUse
		End Get
		Set(ByVal Value As String)
			msBuildingUse = Value
		End Set
	End Property

	Public Property BuildingSubUse() As String
		Get
			Return msBuildingSubUse
		End Get
		Set(ByVal Value As String)
			msBuildingSubUse = Value
		End Set
	End Property

	Public Property BuildingType() As String
		Get
			Return msBuildingType
		End Get
		Set(ByVal Value As String)
			msBuildingType = Value
		End Set
	End Property

	Public Property BedsSeatingCapacity() As Integer
		Get
			Return miBedsSeatingCapacity
		End Get
		Set(ByVal Value As Integer)
			miBedsSeatingCapacity = Value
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
			' Both CommitTrans and RollBackTrans take this flag, so every path out of the Try
			' passes them the same value.
			lblnIsTransOn = clsDataAccessFunctions.BeginTrans("TCDataSource")
			' For example, a new object with BuildingID 0 is inserted; if AddData returns 17,
			' BuildingID becomes 17 and a second Save updates WHERE BuildingID=17.
			If Me.BuildingID <= 0 Then
				lsSQL = "INSERT INTO BPTMC_BuildingDetails " & _
				"(BuildingHeadID,BuildingName,BuildingUse," & _
						"BuildingSubUse,BuildingType,BedsSeatingCapacity) VALUES  (" _
						& Me.BuildingHeadID & "," _
						& clsFunctions.GetQuote(Me.BuildingName, False) & "," _
						& clsFunctions.GetQuote(Me.BuildingUse, False) & "," _
						& clsFunctions.GetQuote(Me.BuildingSubUse, False) & "," _
						& clsFunctions.GetQuote(Me.BuildingType, False) & "," _
						& Me.BedsSeatingCapacity & ")"
				' Whatever AddData returns becomes BuildingID, so a later Save on this object goes
				' to the UPDATE branch when that value is above zero.
				llRetID = clsDataAccessFunctions.AddData(lsSQL, "BPTMC_BuildingDetails", "TCDataSource")
				Me.BuildingID = llRetID
			Else
				' BuildingHeadID is rewritten too, so changing it moves this row under another
				' header.
				lsSQL = "UPDATE BPTMC_BuildingDetails SET" _
						& " BuildingHeadID=" & Me.BuildingHeadID _
						& ",BuildingName=" & clsFunctions.GetQuote(Me.BuildingName, False) _
						& ",BuildingUse=" & clsFunctions.GetQuote(Me.BuildingUse, False) _
						& ",BuildingSubUse=" & clsFunctions.GetQuote(Me.BuildingSubUse, False) _
						& ",BuildingType=" & clsFunctions.GetQuote(Me.BuildingType, False) _
						& ",BedsSeatingCapacity=" & Me.BedsSeatingCapacity _
						& " WHERE BuildingID=" & Me.BuildingID
				clsDataAccessFunctions.UpdateData(lsSQL, "TCDataSource")
			End If
			Call clsDataAccessFunctions.CommitTrans(lblnIsTransOn, "TCDataSource")
		Catch ex As Exception
			' Errors are rolled back, logged and rethrown, so the caller knows the row was not
			' saved.
			Call clsDataAccessFunctions.RollBackTrans(lblnIsTransOn, "TCDataSource")
			Call clsFunctions.ErrorLog(Today(), _
				"RALNETEC.BPAMS.FormTemplates.CALRERA", "CALRERABuildingDetails", "Save", ex.Message)
			Throw
		Finally

		End Try
	End Sub

	Public Sub GetBuildingDetails(ByVal piBuildingHeadID As Long)
		Dim lsSQL As String
		Dim ldtData As DataTable
		Try
			lsSQL = " SELECT BuildingHeadID,BuildingID,BuildingName,BuildingUse,BuildingSubUse,BuildingType,BedsSeatingCapacity" _
			& " FROM BPTMC_BuildingDetails " _
			& " WHERE BuildingHeadID = " & piBuildingHeadID
			ldtData = clsDataAccessFunctions.GetData(lsSQL, "", Nothing, "TCDataSource").Tables(0)
			' Only the first matching row is copied, even when the header has several details.
			' With no rows, the properties keep their current values.
			If ldtData.Rows.Count <> 0 Then
				FillData(ldtData.Rows(0))
			End If
		Catch ex As Exception
			Call clsFunctions.ErrorLog(Today(), _
				"RALNETEC.BPAMS.FormTemplates.CALRERA", "GetBuildingDetails", "Save", ex.Message)
			Throw
		Finally
			ldtData = Nothing
		End Try
	End Sub

	''' <summary>
	''' Columns are read by name, so any row carrying all seven columns works, including the joined
	''' header-and-detail rows from GetBuildingHead. A missing column throws and reaches the Catch.
	''' </summary>
	Friend Sub FillData(ByVal dtBuildingDetails As DataRow)

		Try

			Me.BuildingHeadID = dtBuildingDetails("BuildingHeadID")
			Me.BuildingID = dtBuildingDetails("BuildingID")
			Me.BuildingName = dtBuildingDetails("BuildingName")
			Me.BuildingUse = dtBuildingDetails("BuildingUse")
			Me.BuildingSubUse = dtBuildingDetails("BuildingSubUse")
			Me.BuildingType = dtBuildingDetails("BuildingType")
			Me.BedsSeatingCapacity = dtBuildingDetails("BedsSeatingCapacity")

		Catch ex As Exception
			Call clsFunctions.ErrorLog(Today(), _
				"RALNETEC.BPAMS.FormTemplates.CALRERA", "GetBuildingDetails", "FillData", ex.Message)
			' Err.Raise throws a new error built from Err's number, source and description, so the
			' caller does not get the original exception object.
			Err.Raise(Err.Number, Err.Source, Err.Description)

		Finally

		End Try

	End Sub
#End Region

End Class
