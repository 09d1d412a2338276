' Holds one NT_ULCUnderSection20a1 record and its list of ULCUS20a1TableScheme child rows, and
' moves both to and from the TCDataSource store. Create and Update each open a transaction. They
' write the parent row with SQL built from the properties, then write the children and commit; on
' any error they roll back, log and rethrow. Create stores the parent ID returned by AddData
' before inserting the children, because each child is stamped with that ID. Reading goes the
' other way: getUS20a1Head fills the properties from the first matching row, then reloads the
' child list for whatever ULCUS20a1ID it ended with.
Option Explicit On

Imports System.Text
Imports RALNETEC.DataAccess
Imports RALNETEC.DataAccess.clsFunctions
Imports RALNETEC.DataAccess.clsDataAccessFunctions

Public Class ULCUS20a1
    Dim mlULCUS20a1ID As Long
    Dim mlULCOrderID As Long
    Dim miTypeOfScheme As Integer
    Dim miIsUS84AmgSubmitted As Integer
    Dim msUS84AmgDetails As String
    Dim msInwardNo As String
    Dim mdtApplicationDate As Date
    Dim msVillage As String
    Dim msSurveyNo As String
    Dim mdTotalSurplusArea As Double
    Dim mdLandDetained As Double
    Dim mdLandUnderScheme As Double
    Dim mdAreaReservation As Double
    Dim mdLandHandedOver As Double
    Dim mdExemptedArea As Double
    Dim mdOpenSpace As Double
    Dim mdNetArea As Double
    Dim miIsHandedFree As Integer
    Dim mdBuildUpAreaSold As Double
    ''' <summary>
    ''' Child rows saved by Create and Update. Every element must be a ULCUS20a1TableScheme, because
    ''' the save loops use a typed control variable and any other element raises
    ''' InvalidCastException.
    ''' </summary>
    Dim marrULCUS20aTableScheme As System.Collections.ArrayList

    Sub New()
        mlULCUS20a1ID = 0
        mlULCOrderID = 0
        miTypeOfScheme = 0
        ' The two Integer flags, this one and IsHandedFree, start at 2 rather than 0, and the
        ' String fields are left Nothing.
        miIsUS84AmgSubmitted = 2
        ' A new object carries 1/1/1900 as its application date until one is set or loaded.
        mdtApplicationDate = #1/1/1900#
        mdTotalSurplusArea = 0
        mdLandDetained = 0
        mdLandUnderScheme = 0
        mdAreaReservation = 0
        mdLandHandedOver = 0
        mdExemptedArea = 0
        mdOpenSpace = 0
        mdNetArea = 0
        miIsHandedFree = 2
        mdBuildUpAreaSold = 0

        ' With an empty list, Create inserts no child rows and Update removes every stored child
        ' row for this ID.
        marrULCUS20aTableScheme = New ArrayList
    End Sub

#Region "Properties"
    Public Property ULCUS20a1ID() As Long
        Get
            Return mlULCUS20a1ID
        End Get
        Set(ByVal Value As Long)
            mlULCUS20a1ID = Value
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
    Public Property TypeOfScheme() As Integer
        Get
            Return miTypeOfScheme
        End Get
        Set(ByVal Value As Integer)
            miTypeOfScheme = Value
        End Set
    End Property
    Public Property IsUS84AmgSubmitted() As Integer
        Get
            Return miIsUS84AmgSubmitted
        End Get
        Set(ByVal Value As Integer)
            miIsUS84AmgSubmitted = Value
        End Set
    End Property
    Public Property US84AmgDetails() As String
        Get
            Return msUS84AmgDetails
        End Get
        Set(ByVal Value As String)
            msUS84AmgDetails = Value
        End Set
    End Property
    Public Property InwardNo() As String
        Get
            Return msInwardNo
        End Get
        Set(ByVal Value As String)
            msInwardNo = Value
        End Set
    End Property
    Public Property ApplicationDate() As Date
        Get
            Return mdtApplicationDate
        End Get
        Set(ByVal Value As Date)
            mdtApplicationDate = Value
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
    Public Property SurveyNo() As String
        Get
            Return msSurveyNo
        End Get
        Set(ByVal Value As String)
            msSurveyNo = Value
        End Set
    End Property
    Public Property TotalSurplusArea() As Double
        Get
            Return mdTotalSurplusArea
        End Get
        Set(ByVal Value As Double)
            mdTotalSurplusArea = Value
        End Set
    End Property
    Public Property LandDetained() As Double
        Get
            Return mdLandDetained
        End Get
        Set(ByVal Value As Double)
            mdLandDetained = Value
        End Set
    End Property
    Public Property LandUnderScheme() As Double
        Get
            Return mdLandUnderScheme
        End Get
        Set(ByVal Value As Double)
            mdLandUnderScheme = Value
        End Set
    End Property
    Public Property AreaReservation() As Double
        Get
            Return mdAreaReservation
        End Get
        Set(ByVal Value As Double)
            mdAreaReservation = Value
        End Set
    End Property
    Public Property LandHandedOver() As Double
        Get
            Return mdLandHandedOver
        End Get
        Set(ByVal Value As Double)
            mdLandHandedOver = Value
        End Set
    End Property
    Public Property ExemptedArea() As Double
        Get
            Return mdExemptedArea
        End Get
        Set(ByVal Value As Double)
            mdExemptedArea = Value
        End Set
    End Property
    Public Property OpenSpace() As Double
        Get
            Return mdOpenSpace
        End Get
        Set(ByVal Value As Double)
            mdOpenSpace = Value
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
    Public Property IsHandedFree() As Integer
        Get
            Return miIsHandedFree
        End Get
        Set(ByVal Value As Integer)
            miIsHandedFree = Value
        End Set
    End Property
    Public Property BuildUpAreaSold() As Double
        Get
            Return mdBuildUpAreaSold
        End Get
        Set(ByVal Value As Double)
            mdBuildUpAreaSold = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting Nothing here makes the For Each loops in Create and Update throw
    ''' NullReferenceException, which those methods then roll back, log and rethrow.
    ''' </summary>
    Public Property ULCUS20aTableScheme() As System.Collections.ArrayList
        Get
            Return marrULCUS20aTableScheme
        End Get
        Set(ByVal Value As System.Collections.ArrayList)
            marrULCUS20aTableScheme = Value
        End Set
    End Property

#End Region


#Region "Database operations"

    Public Function Create()
        Dim lbTrans As Boolean
        Dim lsSql As New StringBuilder

        Try
            ' The parent and child writes all happen between this call and CommitTrans. Any
            ' exception along the way reaches the Catch, which passes the same flag to
            ' RollBackTrans.
            lbTrans = BeginTrans("TCDataSource")
            ' ULCUS20a1ID is not in the column list because its value comes back from AddData. The
            ' other eighteen columns and values must stay in the same order, with strings and the
            ' date passed through GetQuote and numbers appended as text.
            lsSQL.Append(" Insert Into NT_ULCUnderSection20a1 ") _
               .Append("(ULCOrderID,TypeOfScheme,IsUS84AmgSubmitted,US84AmgDetails,InwardNo,ApplicationDate,Village,SurveyNo,") _
               .Append(" TotalSurplusArea,LandDetained,LandUnderScheme,AreaReservation,LandHandedOver,ExemptedArea,OpenSpace,NetArea,IsHandedFree,BuildUpAreaSold )") _
               .Append(" Values (") _
               .Append(ULCOrderID).Append(",") _
               .Append(TypeOfScheme).Append(",") _
               .Append(IsUS84AmgSubmitted).Append(",") _
               .Append(clsFunctions.GetQuote(US84AmgDetails)).Append(",") _
               .Append(clsFunctions.GetQuote(InwardNo)).Append(",") _
               .Append(clsFunctions.GetQuote(ApplicationDate)).Append(",") _
               .Append(clsFunctions.GetQuote(Village)).Append(",") _
               .Append(clsFunctions.GetQuote(SurveyNo)).Append(",") _
               .Append(TotalSurplusArea).Append(",") _
               .Append(LandDetained).Append(",") _
               .Append(LandUnderScheme).Append(",") _
               .Append(AreaReservation).Append(",") _
               .Append(LandHandedOver).Append(",") _
               .Append(ExemptedArea).Append(",") _
               .Append(OpenSpace).Append(",") _
               .Append(NetArea).Append(",") _
               .Append(IsHandedFree).Append(",") _
               .Append(BuildUpAreaSold).Append(")")

            ' The ID returned here must be assigned before createUS20TableScheme runs, because
            ' that method copies it into every child before inserting.
            ULCUS20a1ID = clsDataAccessFunctions.AddData(lsSQL.ToString, "NT_ULCUnderSection20a1", "TCDataSource")
            createUS20TableScheme()
            CommitTrans(lbTrans, "TCDataSource")
        Catch loExp As Exception
            RollBackTrans(lbTrans, "TCDataSource")
            Create = -1
            ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates", "ULCUS20a1", "Create", loExp.Message)
            ' The original exception reaches the caller after logging, so callers must handle it
            ' themselves.
            Throw (loExp)
        Finally
            lsSql = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Stamps each child with the current ULCUS20a1ID and inserts it, in list order. For example,
    ''' with three children and an ID of 57, three inserts run, each carrying ULCUS20a1ID 57. The
    ''' first failure stops the loop and propagates to Create's rollback.
    ''' </summary>
    Private Function createUS20TableScheme()
        Try
            Dim lobjUS20Table As ULCUS20a1TableScheme
            For Each lobjUS20Table In ULCUS20aTableScheme
                lobjUS20Table.ULCUS20a1ID = ULCUS20a1ID
                lobjUS20Table.Create()
            Next
        Catch ex As Exception
            Throw (ex)
        End Try
    End Function
    ''' <summary>
    ''' Rewrites every column of the row whose ULCUS20a1ID matches the current property, then
    ''' replaces that row's children. ULCUS20a1ID is used only in the WHERE clause and is never
    ''' itself changed.
    ''' </summary>
    Public Function Update()
        Dim lbTrans As Boolean
        Dim lsSql As New StringBuilder

        Try
            lbTrans = BeginTrans("TCDataSource")
            lsSQL.Append(" UPDate NT_ULCUnderSection20a1 set  ").Append(" ULCOrderID = ").Append(ULCOrderID)

            lsSQL.Append(",").Append("TypeOfScheme = ").Append(TypeOfScheme)
            lsSQL.Append(",").Append("IsUS84AmgSubmitted = ").Append(IsUS84AmgSubmitted)
            lsSQL.Append(",").Append("US84AmgDetails = ").Append(clsFunctions.GetQuote(US84AmgDetails))
            lsSQL.Append(",").Append("InwardNo = ").Append(clsFunctions.GetQuote(InwardNo))
            lsSQL.Append(",").Append("ApplicationDate = ").Append(clsFunctions.GetQuote(ApplicationDate))
            lsSQL.Append(",").Append("Village = ").Append(clsFunctions.GetQuote(Village))
            lsSQL.Append(",").Append("SurveyNo = ").Append(clsFunctions.GetQuote(SurveyNo))
            lsSQL.Append(",").Append("TotalSurplusArea = ").Append(TotalSurplusArea)
            lsSQL.Append(",").Append("LandDetained = ").Append(LandDetained)
            lsSQL.Append(",").Append("LandUnderScheme = ").Append(LandUnderScheme)
            lsSQL.Append(",").Append("AreaReservation = ").Append(AreaReservation)
            lsSQL.Append(",").Append("LandHandedOver = ").Append(LandHandedOver)
            lsSQL.Append(",").Append("ExemptedArea = ").Append(ExemptedArea)
            lsSQL.Append(",").Append("OpenSpace = ").Append(OpenSpace)
            lsSQL.Append(",").Append("NetArea = ").Append(NetArea)
            lsSQL.Append(",").Append("IsHandedFree = ").Append(IsHandedFree)
            lsSQL.Append(",").Append("BuildUpAreaSold = ").Append(clsFunctions.GetQuote(CStr(BuildUpAreaSold)))
            lsSQL.Append(" where ULCUS20a1ID = ").Append(ULCUS20a1ID)
            clsDataAccessFunctions.UpdateData(lsSQL.ToString, "TCDataSource")
            ' Runs before CommitTrans, so a failure in the child replacement reaches the Catch and
            ' RollBackTrans is called instead of the commit.
            updateUS20aTableScheme()
            CommitTrans(lbTrans, "TCDataSource")
        Catch loExp As Exception
            RollBackTrans(lbTrans, "TCDataSource")
            ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates", "ULCUS20a1", "Update", loExp.Message)
            Throw (loExp)
        Finally
            lsSql = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Makes the stored children match the in-memory list. One Delete removes all rows for this
    ''' ULCUS20a1ID, then each list element is inserted. The delete must come first, or it would
    ''' also remove the rows just inserted.
    ''' </summary>
    Private Function updateUS20aTableScheme()
        ' This instance only carries the ID for Delete. The For Each below then reassigns obj to
        ' each list element in turn.
        Dim obj As New ULCUS20a1TableScheme
        Try
            obj.ULCUS20a1ID = ULCUS20a1ID
            obj.Delete()

            For Each obj In ULCUS20aTableScheme
                obj.ULCUS20a1ID = ULCUS20a1ID
                obj.Create()
            Next

        Catch ex As Exception
            Throw (ex)
        End Try
    End Function
    ''' <summary>
    ''' Loads the header for an order. With the default -1, only ULCOrderID filters; for example,
    ''' order 42 gives "where ULCOrderID = 42". Any other value also requires that ULCUS20a1ID. If
    ''' several rows match, only the first returned row is used.
    ''' </summary>
    Public Function getUS20a1Head(ByVal plULCOrderID As Long, Optional ByVal plULCUS20a1ID As Long = -1)
        Dim lsSql As New StringBuilder
        Dim tblMain As DataTable

        Try
            lsSQL.Append(" Select * from  ").Append(" NT_ULCUnderSection20a1 where ULCOrderID = ") _
               .Append(plULCOrderID)
            If plULCUS20a1ID <> -1 Then lsSQL.Append(" AND ULCUS20a1ID = ").Append(plULCUS20a1ID)

            tblMain = clsDataAccessFunctions.GetData(lsSQL.ToString, , , "TCDataSource").Tables(0)
            If (tblMain.Rows.Count > 0) Then
                'initiating value of object
                Ini_NTULCUS20a1(tblMain.Rows(0))
            Else
                ' On a miss only the ID is reset to 0, and every other property keeps its prior
                ' value.
                ULCUS20a1ID = 0
            End If
            ' Runs whether or not a row matched, so after a miss the child list is reloaded for ID
            ' 0.
            getULCUS20aTableScheme()
        Catch ex As Exception
            ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates", "ULCUS20a1", "getUS20a1Head", ex.Message)
            Throw (ex)
        End Try

    End Function

    ''' <summary>
    ''' A DBNull in any column makes CType throw. getUS20a1Head logs and rethrows that error, and the
    ''' fields read before the bad column stay set.
    ''' </summary>
    Friend Sub Ini_NTULCUS20a1(ByVal pyDataRow As DataRow)
        ULCUS20a1ID = CType(pyDataRow.Item("ULCUS20a1ID"), Long)
        ULCOrderID = CType(pyDataRow.Item("ULCOrderID"), Long)
        TypeOfScheme = CType(pyDataRow.Item("TypeOfScheme"), Integer)
        IsUS84AmgSubmitted = CType(pyDataRow.Item("IsUS84AmgSubmitted"), Integer)
        US84AmgDetails = CType(pyDataRow.Item("US84AmgDetails"), String)
        InwardNo = CType(pyDataRow.Item("InwardNo"), String)
        ApplicationDate = CType(pyDataRow.Item("ApplicationDate"), Date)
        Village = CType(pyDataRow.Item("Village"), String)
        SurveyNo = CType(pyDataRow.Item("SurveyNo"), String)
        TotalSurplusArea = CType(pyDataRow.Item("TotalSurplusArea"), Double)
        LandDetained = CType(pyDataRow.Item("LandDetained"), Double)
        LandUnderScheme = CType(pyDataRow.Item("LandUnderScheme"), Double)
        AreaReservation = CType(pyDataRow.Item("AreaReservation"), Double)
        LandHandedOver = CType(pyDataRow.Item("LandHandedOver"), Double)
        ExemptedArea = CType(pyDataRow.Item("ExemptedArea"), Double)
        OpenSpace = CType(pyDataRow.Item("OpenSpace"), Double)
        NetArea = CType(pyDataRow.Item("NetArea"), Double)
        IsHandedFree = CType(pyDataRow.Item("IsHandedFree"), Integer)
        BuildUpAreaSold = CType(pyDataRow.Item("BuildUpAreaSold"), Double)
    End Sub

    ''' <summary>
    ''' Reads children for the current ULCUS20a1ID, so it gives the right rows only once that ID is
    ''' set, as getUS20a1Head does before calling it. The result lands in the field, not in a return
    ''' value.
    ''' </summary>
    Public Function getULCUS20aTableScheme()
        Dim lobjUS20TableScheme As New ULCUS20a1TableScheme
        ' The list is replaced by the query result. A failed query raises its error instead.
        marrULCUS20aTableScheme = CType(lobjUS20TableScheme.getUS20aTableSchemeDetails(ULCUS20a1ID), ArrayList)

    End Function
    ''' <summary>
    ''' Runs the same query as getULCUS20aTableScheme but returns the DataSet, which also carries
    ''' the TSDesc column from the master table. The stored list is left unchanged.
    ''' </summary>
    Public Function getULCUS20aTableSchemeDataSet() As DataSet
        Dim lobjUS20TableScheme As New ULCUS20a1TableScheme
        getULCUS20aTableSchemeDataSet = CType(lobjUS20TableScheme.getUS20aTableSchemeDetails(ULCUS20a1ID, True), DataSet)

    End Function
#End Region

 
End Class
