Imports RALNETEC.DataAccess
Public Class CALRERAReconcilChallan

    ''' <summary>
    ''' Row key of BPTMC_ReconcilChallan. Create never writes it, because it is left out of the
    ''' INSERT column list. Update uses it as its only filter. getReconcilationChallanByID resets it
    ''' to 0 when no row is found.
    ''' </summary>
    Private mlSrNo As Long = 0
    Private mlChallanId As Long = 0
    Private mlProposalID As Long = 0
    Private msChallanNo As String
    Private msReceiptNo As String
    Private msPaymentMode As String
    Private msPayOrderNo As String
    Private msBankName As String
    Private msBranchName As String
    Private mdChallanAmount As Double = 0.0
    ''' <summary>
    ''' Both dates start at 1/1/1900, so an object whose dates were never set still passes a
    ''' concrete date through GetQuote into the INSERT or UPDATE text.
    ''' </summary>
    Private mdtChallanDate As Date = #1/1/1900#
    Private mdtReconcileDate As Date = #1/1/1900#
    Private msDeptType As String
    Public Property SrNo() As Long
        Get
            Return mlSrNo
        End Get
        Set(ByVal Value As Long)
            mlSrNo = Value
        End Set
    End Property
    Public Property ChallanId() As Long
        Get
            Return mlChallanId
        End Get
        Set(ByVal Value As Long)
            mlChallanId = Value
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
    Public Property ChallanNo() As String
        Get
            Return msChallanNo
        End Get
        Set(ByVal Value As String)
            msChallanNo = Value
        End Set
    End Property
    Public Property ReceiptNo() As String
        Get
            Return msReceiptNo
        End Get
        Set(ByVal Value As String)
            msReceiptNo = Value
        End Set
    End Property
    Public Property PaymentMode() As String
        Get
            Return msPaymentMode
        End Get
        Set(ByVal Value As String)
            msPaymentMode = Value
        End Set
    End Property
    Public Property PayOrderNo() As String
        Get
            Return msPayOrderNo
        End Get
        Set(ByVal Value As String)
            msPayOrderNo = Value
        End Set
    End Property
    Public Property BankName() As String
        Get
            Return msBankName
        End Get
        Set(ByVal Value As String)
            msBankName = Value
        End Set
    End Property
    Public Property BranchName() As String
        Get
            Return msBranchName
        End Get
        Set(ByVal Value As String)
            msBranchName = Value
        End Set
    End Property
    Public Property ChallanAmount() As Double
        Get
            Return mdChallanAmount
        End Get
        Set(ByVal Value As Double)
            mdChallanAmount = Value
        End Set
    End Property
    Public Property ChallanDate() As Date
        Get
            Return mdtChallanDate
        End Get
        Set(ByVal Value As Date)
            mdtChallanDate = Value
        End Set
    End Property
    Public Property ReconcileDate() As Date
        Get
            Return mdtReconcileDate
        End Get
        Set(ByVal Value As Date)
            mdtReconcileDate = Value
        End Set
    End Property
    Public Property DeptType() As String
        Get
            Return msDeptType
        End Get
        Set(ByVal Value As String)
            msDeptType = Value
        End Set
    End Property

#Region "Insert Request Details"
    ''' <summary>
    ''' Builds one INSERT covering every column except SrNo and runs it inside a transaction. It
    ''' returns whatever AddData returns. On any error it rolls back, logs and rethrows, so the
    ''' caller sees the original exception.
    ''' </summary>
    Public Function Create()
        Dim blnIsTransPending As Boolean
        Dim sbSql As New System.Text.StringBuilder
        Try
            ' The flag returned here is passed to both CommitTrans and RollBackTrans. If
            ' BeginTrans itself throws, the flag stays False and the Catch block still calls
            ' RollBackTrans with it.
            blnIsTransPending = clsDataAccessFunctions.BeginTrans()
            ' The value order must match the column list exactly. ChallanId, ProposalID and
            ' ChallanAmount are appended as bare numbers. Every string and both dates go through
            ' GetQuote first.
            sbSql.Append(" Insert Into BPTMC_ReconcilChallan ").Append("(ChallanId,ProposalID,ChallanNo,ReceiptNo,PaymentMode,PayOrderNo,BankName,BranchName,ChallanAmount,ChallanDate,ReconcileDate,DeptType )").Append(" Values (").Append(ChallanId).Append(",").Append(ProposalID).Append(",").Append(clsFunctions.GetQuote(ChallanNo)).Append(",").Append(clsFunctions.GetQuote(ReceiptNo)).Append(",").Append(clsFunctions.GetQuote(PaymentMode)).Append(",").Append(clsFunctions.GetQuote(PayOrderNo)).Append(",").Append(clsFunctions.GetQuote(BankName)).Append(",").Append(clsFunctions.GetQuote(BranchName)).Append(",").Append(ChallanAmount).Append(",").Append(clsFunctions.GetQuote(ChallanDate)).Append(",").Append(clsFunctions.GetQuote(ReconcileDate)).Append(",").Append(clsFunctions.GetQuote(DeptType)).Append(")")
            Create = clsDataAccessFunctions.AddData(sbSql.ToString, "BPTMC_ReconcilChallan", "TCDataSource")
            clsDataAccessFunctions.CommitTrans(blnIsTransPending)
        Catch EX As Exception
            clsDataAccessFunctions.RollBackTrans(blnIsTransPending)
            clsFunctions.ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates", "CALRERAReconcilChallan", "Create", EX.Message)
            Throw (EX)
        Finally
            sbSql = Nothing
        End Try
    End Function
#End Region

#Region "Update  Details"
    ''' <summary>
    ''' Rewrites every stored column, ChallanId and ProposalID included, for the row whose SrNo
    ''' equals this object's SrNo. It opens no transaction and returns nothing explicitly. SrNo must
    ''' be loaded first, for example by getReconcilationChallanByID.
    ''' </summary>
    Public Function Update()
        Dim SqlStr As New System.Text.StringBuilder
        Try
            SqlStr.Append(" UPDate BPTMC_ReconcilChallan set  ")
            SqlStr.Append(" ChallanId = ").Append(ChallanId)
            SqlStr.Append(",").Append("ProposalID = ").Append(ProposalID)
            SqlStr.Append(",").Append("ChallanNo = ").Append(clsFunctions.GetQuote(ChallanNo))
            SqlStr.Append(",").Append("ReceiptNo = ").Append(clsFunctions.GetQuote(ReceiptNo))
            SqlStr.Append(",").Append("PaymentMode = ").Append(clsFunctions.GetQuote(PaymentMode))
            SqlStr.Append(",").Append("PayOrderNo = ").Append(clsFunctions.GetQuote(PayOrderNo))
            SqlStr.Append(",").Append("BankName = ").Append(clsFunctions.GetQuote(BankName))
            SqlStr.Append(",").Append("BranchName = ").Append(clsFunctions.GetQuote(BranchName))
            SqlStr.Append(",").Append("ChallanAmount = ").Append(ChallanAmount)
            SqlStr.Append(",").Append("ChallanDate = ").Append(clsFunctions.GetQuote(ChallanDate))
            SqlStr.Append(",").Append("ReconcileDate = ").Append(clsFunctions.GetQuote(ReconcileDate))
            SqlStr.Append(",").Append("DeptType = ").Append(clsFunctions.GetQuote(DeptType))
            ' SrNo is the only filter. After a lookup that found nothing, SrNo is 0 and the
            ' statement targets SrNo = 0.
            SqlStr.Append(" where SrNo = ").Append(SrNo)
            clsDataAccessFunctions.UpdateData(SqlStr.ToString, "TCDataSource")
        Catch EX As Exception
            clsFunctions.ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates", "ULCUS84Head", "Update", EX.Message)
            Throw (EX)
        Finally
            SqlStr = Nothing
        End Try
    End Function
#End Region

#Region "getReconcilation Challan based on  proposal ID"
    ''' <summary>
    ''' Filters on ChallanId, not on proposal. The first matching row is copied into this object's
    ''' properties, and the whole DataSet is returned. If two rows share a ChallanId, both come back
    ''' in the DataSet but only the first fills the properties. When nothing matches, only SrNo is
    ''' reset to 0 and every other property keeps its earlier value.
    ''' </summary>
    Public Function getReconcilationChallanByID(ByVal pyChallanID As Long) As DataSet
        Dim SQLStr As String
        Dim Ds As DataSet
        Try
            SQLStr = "SELECT  * "
            SQLStr += " FROM BPTMC_ReconcilChallan WHERE ChallanId = " & pyChallanID
            Ds = clsDataAccessFunctions.GetData(SQLStr, , , "TCDataSource")
            If (Ds.Tables(0).Rows.Count > 0) Then
                Call Ini_ReconcilChallan(Ds.Tables(0).Rows(0))
            Else
                mlSrNo = 0

            End If
            Return Ds
        Catch EX As Exception
            clsFunctions.ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates", "CALRERAReconcilChallan", "getReconcilationChallanByID", EX.Message)
            Throw (EX)
        End Try
    End Function
    ''' <summary>
    ''' Copies one row into the properties through the setters. A DBNull in any column makes its
    ''' CStr, CLng, CDbl or CDate conversion throw. The calling lookup then logs the error and
    ''' rethrows it.
    ''' </summary>
    Friend Sub Ini_ReconcilChallan(ByVal pyDataRow As DataRow)
        Me.SrNo = CLng(pyDataRow.Item("SrNo"))
        Me.ChallanId = CLng(pyDataRow.Item("ChallanId"))
        Me.ProposalID = CLng(pyDataRow.Item("ProposalID"))
        Me.ChallanNo = CStr(pyDataRow.Item("ChallanNo"))
        Me.ReceiptNo = CStr(pyDataRow.Item("ReceiptNo"))
        Me.PaymentMode = CStr(pyDataRow.Item("PaymentMode"))
        Me.PayOrderNo = CStr(pyDataRow.Item("PayOrderNo"))
        Me.BankName = CStr(pyDataRow.Item("BankName"))
        Me.BranchName = CStr(pyDataRow.Item("BranchName"))
        Me.ChallanAmount = CDbl(pyDataRow.Item("ChallanAmount"))
        Me.ChallanDate = CDate(pyDataRow.Item("ChallanDate"))
        Me.ReconcileDate = CDate(pyDataRow.Item("ReconcileDate"))
        Me.DeptType = CStr(pyDataRow.Item("DeptType"))
    End Sub
#End Region



#Region "Get Reconciliation Challan list based on proposedID"
    ''' <summary>
    ''' Lists every row for a proposal. SortOrder is spliced in as the ORDER BY column, and
    ''' ChallanId is used when SortOrder is blank. For example, "ChallanDate" with DESCENDING gives
    ''' "... order by ChallanDate DESC". An Orderby value that is neither ASCENDING nor DESCENDING
    ''' adds no ORDER BY at all. This method never touches the object's properties.
    ''' </summary>
    Public Function GetReconciliationChallan(ByVal mliProposalID As Long, Optional ByVal SortOrder As String = "", Optional ByVal Orderby As SortOrderEnum = SortOrderEnum.ASCENDING) As DataSet

        Dim Sql As String
        Sql = "SELECT  * "
        Sql = Sql & " FROM BPTMC_ReconcilChallan WHERE ProposalID = " & mliProposalID
        ' Trim runs before Len, so a SortOrder made only of spaces counts as blank and falls back
        ' to ChallanId.
        If (Len(Trim(SortOrder)) <> 0) Then
            If (Orderby = SortOrderEnum.ASCENDING) Then
                Sql = Sql & " order by " & SortOrder & " ASC"
            ElseIf (Orderby = SortOrderEnum.DESCENDING) Then
                Sql = Sql & " order by " & SortOrder & " DESC"
            End If
        Else
            If (Orderby = SortOrderEnum.ASCENDING) Then
                Sql = Sql & " order by ChallanId ASC"
            ElseIf (Orderby = SortOrderEnum.DESCENDING) Then
                Sql = Sql & " order by ChallanId DESC"
            End If
        End If

        ' Only the GetData call is inside Try, so errors are logged under this method's name and
        ' rethrown.
        Try
            Return clsDataAccessFunctions.GetData(Sql, , , "TCDataSource")
        Catch ex As Exception
            clsFunctions.ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates", "CALRERAReconcilChallan", "GetReconciliationChallan", ex.Message)
            Throw (ex)
        Finally

        End Try
    End Function

#End Region

End Class
