Imports System
Imports System.Data
Imports System.Collections
Imports System.Data.OleDb
Imports System.Text
Imports RALNETEC.DataAccess

Public Class ULCUS84DetailsCALRERA
#Region "Class Level Declaration"
	Private mlULCUS84DetailID As Long = 0
	Private mlULCUS84ID As Long = 0
	Private msVillage As String
	Private msTaluka As String
	Private msSNoHNo As String
	Private msTotalArea As String
	Private msResrvType As String
	Private msResArea As String
	Private msGreenBelt As String
	Private msRoadWideng As String
	Private msResrvArea As String
	Private msNetDvpArea As String
	Private msUnDvpArea As String
	Private msOpenSpc As String
	Private msRecrArea As String
	Private msAreaRemained As String
	Private msSurplusArea As String
#End Region

#Region "Class Property Declarations"
	Public Property ULCUS84DetailID() As Long
		Get
			Return mlULCUS84DetailID
		End Get
		Set(ByVal Value As Long)
			mlULCUS84DetailID = Value
		End Set
	End Property

	Public Property ULCUS84ID() As Long
		Get
			Return mlULCUS84ID
		End Get
		Set(ByVal Value As Long)
			mlULCUS84ID = Value
		End Set
	End Property

	Public Property Village() As String
		Get
			Return msVillage
		End Get
		Set(ByVal Value As String)
			msVillage = Value
		End Set
	End Property

	Public Property Taluka() As String
		Get
			Return msTaluka
		End Get
		Set(ByVal Value As String)
			msTaluka = Value
		End Set
	End Property

	Public Property SNoHNo() As String
		Get
			Return msSNoHNo
		End Get
		Set(ByVal Value As String)
			msSNoHNo = Value
		End Set
	End Property

	Public Property TotalArea() As String
		Get
			Return msTotalArea
		End Get
		Set(ByVal Value As String)
			msTotalArea = Value
		End Set
	End Property

	Public Property ResrvType() As String
		Get
			Return msResrvType
		End Get
		Set(ByVal Value As String)
			msResrvType = Value
		End Set
	End Property

	Public Property ResArea() As String
		Get
			Return msResArea
		End Get
		Set(ByVal Value As String)
			msResArea = Value
		End Set
	End Property

	Public Property GreenBelt() As String
		Get
			Return msGreenBelt
		End Get
		Set(ByVal Value As String)
			msGreenBelt = Value
		End Set
	End Property

	Public Property RoadWideng() As String
		Get
			Return msRoadWideng
		End Get
		Set(ByVal Value As String)
			msRoadWideng = Value
		End Set
	End Property

	Public Property ResrvArea() As String
		Get
			Return msResrvArea
		End Get
		Set(ByVal Value As String)
			msResrvArea = Value
		End Set
	End Property

	Public Property NetDvpArea() As String
		Get
			Return msNetDvpArea
		End Get
		Set(ByVal Value As String)
			msNetDvpArea = Value
		End Set
	End Property

	Public Property UnDvpArea() As String
		Get
			Return msUnDvpArea
		End Get
		Set(ByVal Value As String)
			msUnDvpArea = Value
		End Set
	End Property

	Public Property OpenSpc() As String
		Get
			Return msOpenSpc
		End Get
		Set(ByVal Value As String)
			msOpenSpc = Value
		End Set
	End Property

	Public Property RecrArea() As String
		Get
			Return msRecrArea
		End Get
		Set(ByVal Value As String)
			msRecrArea = Value
		End Set
	End Property

	Public Property AreaRemained() As String
		Get
			Return msAreaRemained
		End Get
		Set(ByVal Value As String)
			msAreaRemained = Value
		End Set
	End Property

	Public Property SurplusArea() As String
		Get
			Return msSurplusArea
		End Get
		Set(ByVal Value As String)
			msSurplusArea = Value
		End Set
	End Property

#End Region
#Region "Class SubRoutine For Inserting Data"

	''' <summary>
	''' Create inserts one detail row and stores the value returned by AddData in ULCUS84DetailID,
	''' which is also the return value. ULCUS84ID must be set first, because it goes in unquoted and
	''' defaults to 0; the head class does this in createUS84Details. ULCUS84DetailID is not in the
	''' column list. On any exception the method logs it under its own name and rethrows it, so the
	''' caller gets the exception rather than a return value.
	''' </summary>
	Public Function Create()
		Dim strBuilder As New System.Text.StringBuilder
		Try

			' The column list and the Values list must stay in the same order, so a new column has
			' to be added to both at the same position. ULCUS84ID is appended as a bare number,
			' and each string property goes through GetQuote.
			strBuilder.Append(" Insert Into NT_ULCUnderSec84Details ").Append("(ULCUS84ID,Village,Taluka,SNoHNo,TotalArea,ResrvType,").Append(" ResArea,GreenBelt,RoadWideng,ResrvArea,NetDvpArea, ").Append(" UnDvpArea,OpenSpc,RecrArea,AreaRemained,SurplusArea ) ").Append(" Values (").Append(Me.ULCUS84ID).Append(",").Append(clsFunctions.GetQuote(Me.Village, False)).Append(",").Append(clsFunctions.GetQuote(Me.Taluka, False)).Append(",").Append(clsFunctions.GetQuote(Me.SNoHNo, False)).Append(",").Append(clsFunctions.GetQuote(Me.TotalArea, False)).Append(",").Append(clsFunctions.GetQuote(Me.ResrvType, False)).Append(",").Append(clsFunctions.GetQuote(Me.ResArea, False)).Append(",").Append(clsFunctions.GetQuote(Me.GreenBelt, False)).Append(",").Append(clsFunctions.GetQuote(Me.RoadWideng, False)).Append(",").Append(clsFunctions.GetQuote(Me.ResrvArea, False)).Append(",").Append(clsFunctions.GetQuote(Me.NetDvpArea, False)).Append(",").Append(clsFunctions.GetQuote(Me.UnDvpArea, False)).Append(",").Append(clsFunctions.GetQuote(Me.OpenSpc, False)).Append(",").Append(clsFunctions.GetQuote(Me.RecrArea, False)).Append(",").Append(clsFunctions.GetQuote(Me.AreaRemained, False)).Append(",").Append(clsFunctions.GetQuote(Me.SurplusArea, False)).Append(")")
			' The key stored here is the one Update later uses in its WHERE clause, so an object
			' must pass through Create or Ini_NTULCUS84 before Update can reach its row.
			Me.ULCUS84DetailID = clsDataAccessFunctions.AddData(strBuilder.ToString, "NT_ULCUnderSec84Details", "TCDataSource")
			Return Me.ULCUS84DetailID
		Catch exp As Exception
			Create = -1
			clsFunctions.ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates", "ULCUS84Details", "Create", exp.Message)
			Throw exp
		Finally
			strBuilder = Nothing
		End Try
	End Function

	''' <summary>
	''' Ini_NTULCUS84 fills the object passed in as ayULCUS84Details, not Me; getUS84Details calls
	''' it once per row with a fresh object. The column names must match those selected in
	''' getUS84Details, or the lookup throws. Each value is converted implicitly to the property
	''' type, so a DBNull in any column makes that assignment throw.
	''' </summary>
	Friend Sub Ini_NTULCUS84(ByVal pyDataRow As DataRow, ByVal ayULCUS84Details As ULCUS84DetailsCALRERA)
		With ayULCUS84Details
			.ULCUS84DetailID = pyDataRow("ULCUS84DetailID")
			.ULCUS84ID = pyDataRow("ULCUS84ID")
			.Village = pyDataRow("Village")
			.Taluka = pyDataRow("Taluka")
			.SNoHNo = pyDataRow("SNoHNo")
			.TotalArea = pyDataRow("TotalArea")
			.ResrvType = pyDataRow("ResrvType")
			.ResArea = pyDataRow("ResArea")
			.GreenBelt = pyDataRow("GreenBelt")
			.RoadWideng = pyDataRow("RoadWideng")
			.ResrvArea = pyDataRow("ResrvArea")
			.NetDvpArea = pyDataRow("NetDvpArea")
			.UnDvpArea = pyDataRow("UnDvpArea")
			.OpenSpc = pyDataRow("OpenSpc")
			.RecrArea = pyDataRow("RecrArea")
			.AreaRemained = pyDataRow("AreaRemained")
			.SurplusArea = pyDataRow("SurplusArea")
		End With
		Exit Sub
	End Sub
#End Region

#Region "Class SubRoutine For Updating Data"

	''' <summary>
	''' Update rewrites every column, including ULCUS84ID, of the single row whose ULCUS84DetailID
	''' equals this object's key. The caller must therefore have filled all properties, since an
	''' unset string is written through GetQuote like any other value.
	''' </summary>
	Public Function Update()
		Dim strBuilder As New System.Text.StringBuilder
		Try
			strBuilder.Append(" UPDate NT_ULCUnderSec84Details set  ").Append(" ULCUS84ID = ").Append(Me.ULCUS84ID)
			strBuilder.Append(",").Append("Village = ").Append(clsFunctions.GetQuote(Me.Village, False))
			strBuilder.Append(",").Append("Taluka = ").Append(clsFunctions.GetQuote(Me.Taluka, False))
			strBuilder.Append(",").Append("SNoHNo = ").Append(clsFunctions.GetQuote(Me.SNoHNo, False))
			strBuilder.Append(",").Append("TotalArea = ").Append(clsFunctions.GetQuote(Me.TotalArea, False))
			strBuilder.Append(",").Append("ResrvType = ").Append(clsFunctions.GetQuote(Me.ResrvType, False))
			strBuilder.Append(",").Append("ResArea = ").Append(clsFunctions.GetQuote(Me.ResArea, False))
			strBuilder.Append(",").Append("GreenBelt = ").Append(clsFunctions.GetQuote(Me.GreenBelt, False))
			strBuilder.Append(",").Append("RoadWideng = ").Append(clsFunctions.GetQuote(Me.RoadWideng, False))
			strBuilder.Append(",").Append("ResrvArea = ").Append(clsFunctions.GetQuote(Me.ResrvArea, False))
			strBuilder.Append(",").Append("NetDvpArea = ").Append(clsFunctions.GetQuote(Me.NetDvpArea, False))
			strBuilder.Append(",").Append("UnDvpArea = ").Append(clsFunctions.GetQuote(Me.UnDvpArea, False))
			strBuilder.Append(",").Append("OpenSpc = ").Append(clsFunctions.GetQuote(Me.OpenSpc, False))
			strBuilder.Append(",").Append("RecrArea = ").Append(clsFunctions.GetQuote(Me.RecrArea, False))
			strBuilder.Append(",").Append("AreaRemained = ").Append(clsFunctions.GetQuote(Me.AreaRemained, False))

			strBuilder.Append(",").Append("SurplusArea = ").Append(clsFunctions.GetQuote(Me.SurplusArea, False))
			' The filter is on the detail key alone, so only this object's row is changed, even
			' though Delete works on the whole parent group.
			strBuilder.Append(" where ULCUS84DetailID = ").Append(Me.ULCUS84DetailID)
			clsDataAccessFunctions.UpdateData(strBuilder.ToString(), "TCDataSource")
			Exit Function
		Catch exp As Exception
			clsFunctions.ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates", "ULCUS84Details", "Update", exp.Message)
			Throw exp
		Finally
			strBuilder = Nothing
		End Try
	End Function
#End Region

#Region "Class SubRoutine For Deleting Data"
	''' <summary>
	''' Delete removes every detail row that shares this object's ULCUS84ID, not just the row named
	''' by ULCUS84DetailID. updateUS84Details in the head class depends on this to clear all
	''' children before it inserts them again.
	''' </summary>
	Public Function Delete()
		Dim strBuilder As New System.Text.StringBuilder
		Try
			strBuilder.Append(" Delete From NT_ULCUnderSec84Details Where ULCUS84ID = ").Append(Me.ULCUS84ID)
			clsDataAccessFunctions.DeleteData(strBuilder.ToString(), "TCDataSource")
			Exit Function
		Catch exp As Exception
			clsFunctions.ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates", "ULCUS84Details", "Delete", exp.Message)
			Throw exp
		Finally
			strBuilder = Nothing
		End Try
	End Function
#End Region

#Region "Class SubRoutine For Retrieving Data"
	''' <summary>
	''' getUS84Details always filters by the parent key, and adds a filter on the detail key when
	''' plULCUS84DetailID is not -1. For example, (5) returns all details of parent 5, and (5, 12)
	''' returns only rows matching both keys. With ReturnDs True the raw DataSet is returned.
	''' Otherwise the result is an ArrayList of new objects built by Ini_NTULCUS84.
	''' </summary>
	Public Function getUS84Details(ByVal plULCUS84ID As Long, Optional ByVal plULCUS84DetailID As Long = -1, Optional ByVal ReturnDs As Boolean = False)

		Dim strBuilder As New System.Text.StringBuilder
		Dim odsULCUS84Details As New DataSet

		Dim oULCUS84Details As ULCUS84DetailsCALRERA
		Dim arr As New ArrayList
		Try
			' Every column that Ini_NTULCUS84 reads must appear in this select list, because a
			' missing column makes that lookup throw.
			strBuilder.Append(" Select ULCUS84DetailID,ULCUS84ID,Village,Taluka,SNoHNo,")
			strBuilder.Append(" TotalArea,ResrvType,ResArea,GreenBelt,RoadWideng,ResrvArea,NetDvpArea,")
			strBuilder.Append(" UnDvpArea,OpenSpc,RecrArea,AreaRemained,SurplusArea from  ")
			strBuilder.Append(" NT_ULCUnderSec84Details where ULCUS84ID = ").Append(plULCUS84ID)
			If plULCUS84DetailID <> -1 Then
				strBuilder.Append(" AND ULCUS84DetailID = ").Append(plULCUS84DetailID)
			End If

			odsULCUS84Details = clsDataAccessFunctions.GetData(strBuilder.ToString(), "", Nothing, "TCDataSource")

			' This return comes before any row handling, so a DataSet caller gets all rows exactly
			' as the query produced them.
			If ReturnDs Then
				getUS84Details = odsULCUS84Details
				Return getUS84Details
			End If

			' With no rows the list stays empty, and the caller receives an empty ArrayList rather
			' than Nothing.
			If (odsULCUS84Details.Tables(0).Rows.Count <> 0) Then
				Dim iRow As Integer
				For iRow = 0 To odsULCUS84Details.Tables(0).Rows.Count - 1
					' A new object is built for each row, so every list entry is a separate
					' instance that the caller can change on its own.
					oULCUS84Details = New ULCUS84DetailsCALRERA
					Ini_NTULCUS84(odsULCUS84Details.Tables(0).Rows(iRow), oULCUS84Details)
					arr.Add(oULCUS84Details)
				Next
			End If
			Return arr
		Catch exp As Exception
			clsFunctions.ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates", "ULCUS84Details", "getUS84Details", exp.Message)
			Throw exp
		End Try
	End Function
#End Region

End Class
