Imports System
Imports System.Data
Imports System.Collections
Imports System.Data.OleDb
Imports System.Text
Imports RALNETEC.DataAccess

Public Class ULCUS84HeadCALRERA
#Region "Class Level Declaration"
	Private mlULCUS84ID As Long = 0
	Private mlULCOrderID As Long = 0
	Private msCaseNo As String
	''' <summary>
	''' ResultDate defaults to 1/1/1900, and that value is written by Create or Update whenever the
	''' caller never sets a date.
	''' </summary>
	Private mdtResultDate As Date = #1/1/1900#
	Private msApplicantName As String
	Private msApplicantAddress As String
	Private miNoofPlotOwnedBy As Integer = 0
	Private mdAreaUnderOwner As Double = 0
	Private mdAreaDeduction As Double = 0
	Private mdGreenBeltLand As Double = 0
	Private mdSurplusArea As Double = 0
	Private msSurveyNo As String
	''' <summary>
	''' The detail list starts as an empty ArrayList, so Create and Update write no details if none
	''' were added. getULCUS84Details replaces the whole list with what is loaded from the table.
	''' The For Each loops cast each entry to ULCUS84DetailsCALRERA, so any other type in the list
	''' throws.
	''' </summary>
	Private marrULCUS84Details As New ArrayList
#End Region

#Region "Class Property Declarations"
	Public Property ULCUS84ID() As Long
		Get
			Return mlULCUS84ID
		End Get
		Set(ByVal Value As Long)
			mlULCUS84ID = Value
		End Set
	End Property

	Public Property ULCOrderID() As Long
		Get
			Return mlULCOrderID
		End Get
		Set(ByVal Value As Long)
			mlULCOrderID = Value
		End Set
	End Property

	Public Property CaseNo() As String
		Get
			Return msCaseNo
		End Get
		Set(ByVal Value As String)
			msCaseNo = Value
		End Set
	End Property

	Public Property ResultDate() As Date
		Get
			Return mdtResultDate
		End Get
		Set(ByVal Value As Date)
			mdtResultDate = Value
		End Set
	End Property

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

	Public Property NoofPlotOwnedBy() As Integer
		Get
			Return miNoofPlotOwnedBy
		End Get
		Set(ByVal Value As Integer)
			miNoofPlotOwnedBy = Value
		End Set
	End Property

	Public Property AreaUnderOwner() As Double
		Get
			Return mdAreaUnderOwner
		End Get
		Set(ByVal Value As Double)
			mdAreaUnderOwner = Value
		End Set
	End Property

	Public Property AreaDeduction() As Double
		Get
			Return mdAreaDeduction
		End Get
		Set(ByVal Value As Double)
			mdAreaDeduction = Value
		End Set
	End Property

	Public Property GreenBeltLand() As Double
		Get
			Return mdGreenBeltLand
		End Get
		Set(ByVal Value As Double)
			mdGreenBeltLand = Value
		End Set
	End Property

	Public Property SurplusArea() As Double
		Get
			Return mdSurplusArea
		End Get
		Set(ByVal Value As Double)
			mdSurplusArea = Value
		End Set
	End Property

	Public Property SurveyNo() As String
		Get
			Return msSurveyNo
		End Get
		Set(ByVal Value As String)
			msSurveyNo = Value
		End Set
	End Property

	Public Property ULCUS84Details() As ArrayList
		Get
			Return marrULCUS84Details
		End Get
		Set(ByVal Value As ArrayList)
			' The setter replaces the list itself. Assigning Nothing makes the For Each loops in
			' createUS84Details and updateUS84Details throw.
			marrULCUS84Details = Value
		End Set
	End Property

#End Region
#Region "Class SubRoutine For Inserting Data"

	''' <summary>
	''' Create opens a transaction on "TCDataSource", inserts the head, stores the value returned by
	''' AddData as ULCUS84ID, inserts the details, and then commits. Any exception rolls back using
	''' the lbTrans flag from BeginTrans, is logged, and is rethrown.
	''' </summary>
	Public Function Create()
		Dim lbTrans As Boolean
		Dim strBuilder As New System.Text.StringBuilder
		Try
			lbTrans = clsDataAccessFunctions.BeginTrans("TCDataSource")

			strBuilder.Append(" Insert Into NT_ULCUnderSection84 ").Append("(ULCOrderID,CaseNo,ResultDate,ApplicantName,ApplicantAddress,").Append(" NoofPlotOwnedBy,AreaUnderOwner,AreaDeduction,GreenBeltLand,SurplusArea,SurveyNo )").Append(" Values (").Append(Me.ULCOrderID).Append(",").Append(clsFunctions.GetQuote(Me.CaseNo, False)).Append(",").Append(clsFunctions.GetQuote(Me.ResultDate, False)).Append(",").Append(clsFunctions.GetQuote(Me.ApplicantName, False)).Append(",").Append(clsFunctions.GetQuote(Me.ApplicantAddress, False)).Append(",").Append(Me.NoofPlotOwnedBy).Append(",").Append(Me.AreaUnderOwner).Append(",").Append(Me.AreaDeduction).Append(",").Append(Me.GreenBeltLand).Append(",").Append(Me.SurplusArea).Append(",").Append(clsFunctions.GetQuote(Me.SurveyNo, False)).Append(")")
			' This must run before createUS84Details, because each detail takes the head key
			' assigned here.
			Me.ULCUS84ID = clsDataAccessFunctions.AddData(strBuilder.ToString, "NT_ULCUnderSection84", "TCDataSource")
			createUS84Details()
			clsDataAccessFunctions.CommitTrans(lbTrans, "TCDataSource")
		Catch exp As Exception
			clsDataAccessFunctions.RollBackTrans(lbTrans, "TCDataSource")
			Create = -1
			clsFunctions.ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates", "ULCUS84Head", "Create", exp.Message)
			Throw exp
		Finally
			strBuilder = Nothing
		End Try
	End Function
	''' <summary>
	''' createUS84Details stamps each listed detail with this head's ULCUS84ID, overwriting any
	''' earlier value, and calls its Create, which also sets that detail's ULCUS84DetailID. The
	''' first failure stops the loop and reaches the caller's Catch, which rolls back.
	''' </summary>
	Private Function createUS84Details()
		Try
			Dim oUS84DetailsBO As ULCUS84DetailsCALRERA
			For Each oUS84DetailsBO In Me.ULCUS84Details
				oUS84DetailsBO.ULCUS84ID = Me.ULCUS84ID
				oUS84DetailsBO.Create()
			Next
		Catch exp As Exception
			Throw exp
		End Try
	End Function
#End Region

#Region "Class SubRoutine For Updating Data"

	''' <summary>
	''' Update rewrites the head row selected by ULCUS84ID and then replaces its details, all
	''' between BeginTrans and CommitTrans. A failure in either step rolls back the transaction and
	''' rethrows.
	''' </summary>
	Public Function Update()
		Dim lbTrans As Boolean
		Dim strBuilder As New System.Text.StringBuilder
		Try
			lbTrans = clsDataAccessFunctions.BeginTrans("TCDataSource")
			strBuilder.Append(" UPDate NT_ULCUnderSection84 set  ").Append(" ULCOrderID = ").Append(Me.ULCOrderID)
			strBuilder.Append(",").Append("CaseNo = ").Append(clsFunctions.GetQuote(Me.CaseNo, False))
			strBuilder.Append(",").Append("ResultDate = ").Append(clsFunctions.GetQuote(Me.ResultDate, False))
			strBuilder.Append(",").Append("ApplicantName = ").Append(clsFunctions.GetQuote(Me.ApplicantName, False))
			strBuilder.Append(",").Append("ApplicantAddress = ").Append(clsFunctions.GetQuote(Me.ApplicantAddress, False))
			strBuilder.Append(",").Append("NoofPlotOwnedBy = ").Append(Me.NoofPlotOwnedBy)
			strBuilder.Append(",").Append("AreaUnderOwner = ").Append(Me.AreaUnderOwner)
			strBuilder.Append(",").Append("AreaDeduction = ").Append(Me.AreaDeduction)
			strBuilder.Append(",").Append("GreenBeltLand = ").Append(Me.GreenBeltLand)
			strBuilder.Append(",").Append("SurplusArea = ").Append(Me.SurplusArea)
			strBuilder.Append(",").Append("SurveyNo = ").Append(clsFunctions.GetQuote(Me.SurveyNo, False))
			strBuilder.Append(" where ULCUS84ID = ").Append(Me.ULCUS84ID)
			clsDataAccessFunctions.UpdateData(strBuilder.ToString(), "TCDataSource")
			' The details are rebuilt only after the head update succeeds, inside the same
			' transaction.
			updateUS84Details()
			clsDataAccessFunctions.CommitTrans(lbTrans, "TCDataSource")
			Exit Function
		Catch exp As Exception
			clsDataAccessFunctions.RollBackTrans(lbTrans, "TCDataSource")
			clsFunctions.ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates", "ULCUS84Head", "Update", exp.Message)
			Throw exp
		Finally
			strBuilder = Nothing
		End Try
	End Function
#End Region

#Region "Class SubRoutine For Getting Data"

	''' <summary>
	''' getUS84Head loads into Me only the first row matching the order ID, plus ULCUS84ID when that
	''' is not -1. With no match, ULCUS84ID is set to 0 and the other properties keep their earlier
	''' values. The detail list is reloaded either way, using whatever ULCUS84ID now holds.
	''' </summary>
	Public Function getUS84Head(ByVal plULCOrderID As Long, Optional ByVal plULCUS84ID As Long = -1)
		Dim strBuilder As New System.Text.StringBuilder
		Dim dtbUS84HeadDetails As DataTable
		Try
			' Select * is used, so Ini_NTULCUS84 depends on the table still having every column it
			' reads by name.
			strBuilder.Append(" Select * from  ").Append(" NT_ULCUnderSection84 where ULCOrderID = ").Append(plULCOrderID)
			If plULCUS84ID <> -1 Then
				strBuilder.Append(" AND ULCUS84ID = ").Append(plULCUS84ID)
			End If
			dtbUS84HeadDetails = clsDataAccessFunctions.GetData(strBuilder.ToString(), "", Nothing, "TCDataSource").Tables(0)
			If dtbUS84HeadDetails.Rows.Count > 0 Then
				Ini_NTULCUS84(dtbUS84HeadDetails.Rows(0))
			Else
				Me.ULCUS84ID = 0
			End If
			getULCUS84Details()

		Catch exp As Exception
			clsFunctions.ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates", "ULCUS84Details", "getUS84Details", exp.Message)
			Throw exp
		End Try
	End Function

	''' <summary>
	''' getULCUS84Details replaces the detail list with the objects loaded for the current
	''' ULCUS84ID, so ULCUS84ID must be set before this is called.
	''' </summary>
	Public Function getULCUS84Details()
		Dim oUS84Details As New ULCUS84DetailsCALRERA
		Me.marrULCUS84Details = oUS84Details.getUS84Details(Me.ULCUS84ID, , False)
	End Function

#End Region


	''' <summary>
	''' getULCUS84DetailsDataSet runs the same query but returns the DataSet and leaves the stored
	''' detail list untouched.
	''' </summary>
	Function getULCUS84DetailsDataSet() As System.Data.DataSet
		Dim oUS84Details As New ULCUS84DetailsCALRERA
		Return oUS84Details.getUS84Details(Me.ULCUS84ID, , True)
	End Function

	''' <summary>
	''' Unlike the detail class's method of the same name, this one fills Me. Each column is
	''' converted implicitly to its property type, so a DBNull or a non-numeric value in a numeric
	''' or date column throws.
	''' </summary>
	Friend Sub Ini_NTULCUS84(ByVal pyDataRow As DataRow)
		With Me
			.ULCUS84ID = pyDataRow("ULCUS84ID")
			.ULCOrderID = pyDataRow("ULCOrderID")
			.CaseNo = pyDataRow("CaseNo")
			.ResultDate = pyDataRow("ResultDate")
			.ApplicantName = pyDataRow("ApplicantName")
			.ApplicantAddress = pyDataRow("ApplicantAddress")
			.NoofPlotOwnedBy = pyDataRow("NoofPlotOwnedBy")
			.AreaUnderOwner = pyDataRow("AreaUnderOwner")
			.AreaDeduction = pyDataRow("AreaDeduction")
			.GreenBeltLand = pyDataRow("GreenBeltLand")
			.SurplusArea = pyDataRow("SurplusArea")
			.SurveyNo = pyDataRow("SurveyNo")
		End With
		Exit Sub


	End Sub
#Region "Class Subroutine For Deleting Data"
	''' <summary>
	''' Delete removes only the head row whose ULCUS84ID matches. This method does not touch the
	''' detail rows.
	''' </summary>
	Public Function Delete()
		Dim strBuilder As New System.Text.StringBuilder
		Try
			strBuilder.Append(" Delete From NT_ULCUnderSection84 Where ULCUS84ID = ").Append(Me.ULCUS84ID)
			clsDataAccessFunctions.DeleteData(strBuilder.ToString(), "TCDataSource")
			Exit Function
		Catch exp As Exception
			clsFunctions.ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates", "ULCUS84Head", "Delete", exp.Message)
			Throw exp
		Finally
			strBuilder = Nothing
		End Try
	End Function
	''' <summary>
	''' updateUS84Details uses a temporary object holding only ULCUS84ID to delete every stored
	''' detail of this head, then recreates each entry in the list. For example, if head 7 has three
	''' stored details and the list holds two, head 7 ends with two rows, each with a new
	''' ULCUS84DetailID returned by AddData.
	''' </summary>
	Private Function updateUS84Details()
		Try
			Dim oUS84Details As New ULCUS84DetailsCALRERA
			Dim oUS84DetailsBO As ULCUS84DetailsCALRERA
			' ULCUS84ID must be set before Delete runs, because Delete filters on that key alone.
			oUS84Details.ULCUS84ID = Me.ULCUS84ID
			oUS84Details.Delete()
			For Each oUS84DetailsBO In Me.ULCUS84Details
				oUS84DetailsBO.ULCUS84ID = Me.ULCUS84ID
				oUS84DetailsBO.Create()
			Next
		Catch exp As Exception
			Throw exp
		End Try
	End Function
#End Region
End Class
