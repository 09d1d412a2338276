Imports RALNETEC.DataAccess.clsDataAccessFunctions
Imports RALNETEC.DataAccess.clsFunctions
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Public Class CALRERAChallan


#Region "PrivateVariables"
    ''' <summary>
    ''' Key of the row in BPTMC_TemplateChallan. It is set from AddData after an insert or from a
    ''' loaded row, and is used both to stamp budget details and in the UPDATE's WHERE clause.
    ''' </summary>
    Private mlChallanId As Long
    Private mlProposalID As Long
    ''' <summary>
    ''' Date fields start at 1/1/1900, the same value GetChallanRecord uses as its default date
    ''' bounds, so an unset date is written to the table as that date.
    ''' </summary>
    Private mdtCreatedOn As Date = #1/1/1900#
    Private mdtLastModified As Date = #1/1/1900#
    Private miCreatorClsId As Integer
    Private mlCreatorId As Long
    Private msChallanNo As String
    Private mdtChallandate As Date = #1/1/1900#
    Private msChallanType As String
    Private mdTotalChallanAmount As Double
    Private msPaymentMode As String
    Private msPayOrderNo As String
    Private msBranchName As String
    Private msBankName As String
    Private mdtVerificationDate As Date = #1/1/1900#
    ''' <summary>
    ''' Written to and read from the ChallanStatus column as the enum's integer value.
    ''' </summary>
    Private miChallanStatus As ChallanStatusEnum

    ''' <summary>
    ''' Holds the budget detail objects belonging to this challan. CreateBudget stamps each one with
    ''' ChallanId and inserts it, and getBudgetDetails replaces the list with those stored for the
    ''' loaded challan.
    ''' </summary>
    Private marrBUDGETDETAILS As New ArrayList

#End Region

#Region "properties"
    ''' <summary>
    ''' GetChallanRecord treats AllChallans as the signal to add no status filter. Any other value
    ''' is matched against the column as its number, for example Paid filters on ChallanStatus = 1.
    ''' </summary>
    Public Enum ChallanStatusEnum As Integer
        UnPaid = 0
        Paid = 1
        AllChallans = 2
        Reconcilation = 3
    End Enum
    Public Property ChallanStatus() As ChallanStatusEnum
        Get
            Return miChallanStatus
        End Get
        Set(ByVal Value As ChallanStatusEnum)
            miChallanStatus = Value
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
    Public Property CreatedOn() As Date
        Get
            Return mdtCreatedOn
        End Get
        Set(ByVal Value As Date)
            mdtCreatedOn = Value
        End Set
    End Property
    Public Property LastModified() As Date
        Get
            Return mdtLastModified
        End Get
        Set(ByVal Value As Date)
            mdtLastModified = Value
        End Set
    End Property
    Public Property CreatorClsId() As Integer
        Get
            Return miCreatorClsId
        End Get
        Set(ByVal Value As Integer)
            miCreatorClsId = Value
        End Set
    End Property
    Public Property CreatorId() As Long
        Get
            Return mlCreatorId
        End Get
        Set(ByVal Value As Long)
            mlCreatorId = Value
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
    Public Property Challandate() As Date
        Get
            Return mdtChallandate
        End Get
        Set(ByVal Value As Date)
            mdtChallandate = Value
        End Set
    End Property
    Public Property ChallanType() As String
        Get
            Return msChallanType
        End Get
        Set(ByVal Value As String)
            msChallanType = Value
        End Set
    End Property
    Public Property TotalChallanAmount() As Double
        Get
            Return mdTotalChallanAmount
        End Get
        Set(ByVal Value As Double)
            mdTotalChallanAmount = Value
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
    Public Property BranchName() As String
        Get
            Return msBranchName
        End Get
        Set(ByVal Value As String)
            msBranchName = Value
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
    Public Property VerificationDate() As Date
        Get
            Return mdtVerificationDate
        End Get
        Set(ByVal Value As Date)
            mdtVerificationDate = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting this replaces the whole list. Every item must be a CALRERABudgetChallanDetails,
    ''' because CreateBudget iterates the list with that type and any other object would fail the
    ''' cast.
    ''' </summary>
    Public Property BUDGETDETAILS() As ArrayList
        Get
            Return marrBUDGETDETAILS
        End Get
        Set(ByVal Value As ArrayList)
            marrBUDGETDETAILS = Value
        End Set
    End Property
#End Region

#Region "Create Challan"

    ''' <summary>
    ''' Builds one INSERT from the current field values and runs it without opening a transaction,
    ''' so it relies on the caller for atomicity. Strings and dates go through GetQuote, while the
    ''' numeric fields and the status are written unquoted.
    ''' </summary>
    Private Function CreateCALRERAChallanWithNoTransaction()

        Dim lsSql As String
        Try

            lsSql = "INSERT INTO BPTMC_TemplateChallan( ProposalID, CreatedOn, LastModified, CreatorClsId, " & vbCrLf & _
                     " CreatorId, ChallanNo, Challandate, ChallanType, TotalChallanAmount, " & vbCrLf & _
                     " PaymentMode, PayOrderNo, BranchName, BankName, VerificationDate , ChallanStatus "
            lsSql = lsSql & ")" & vbCrLf & _
                          "VALUES(" _
                          & mlProposalID & "," & GetQuote(mdtCreatedOn, False) _
                          & "," & vbCrLf & GetQuote(mdtLastModified, False) _
                          & "," & miCreatorClsId _
                          & "," & mlCreatorId _
                          & "," & vbCrLf & GetQuote(msChallanNo, False) _
                          & "," & GetQuote(mdtChallandate, False) _
                          & "," & GetQuote(msChallanType, False) _
                          & "," & vbCrLf & mdTotalChallanAmount _
                          & "," & GetQuote(msPaymentMode, False) _
                          & "," & GetQuote(msPayOrderNo, False) _
                          & "," & vbCrLf & GetQuote(msBranchName, False) _
                          & "," & GetQuote(msBankName, False) _
                          & "," & GetQuote(mdtVerificationDate, False) _
                          & "," & ChallanStatus

            lsSql = lsSql & ")" & vbCrLf

            '------ call the insert in the table
            ChallanId = AddData(lsSql, "BPTMC_TemplateChallan", "TCDataSource")

            ' The value AddData returned has been stored in ChallanId. Its backing field is
            ' returned here and is later read by CreateBudget to link detail rows to this header.
            Return mlChallanId

        Catch oExc As Exception
            ' Logs the failure and rethrows, so that CreateCALRERAChallan can roll back the
            ' surrounding transaction.
            ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates.CALRERA", "CALRERAChallan", "CreateCALRERAChallanWithNoTransaction", oExc.Message)

            Throw oExc
        Finally

        End Try

    End Function

    ''' <summary>
    ''' Inserts the header and then its budget details inside one transaction on TCDataSource. The
    ''' header must go first because CreateBudget copies the ChallanId produced by the insert onto
    ''' every detail. If either step throws, RollBackTrans is called with the flag BeginTrans
    ''' returned, and the exception is passed on.
    ''' </summary>
    Public Function CreateCALRERAChallan()
        Dim lbTrans As Boolean
        Try

            lbTrans = BeginTrans("TCDataSource")

            CreateCALRERAChallanWithNoTransaction()
            CreateBudget()
            CommitTrans(lbTrans, "TCDataSource")
        Catch oExc As Exception
            ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates.CALRERA", "CALRERAChallan", "CreateCALRERAChallan", oExc.Message)
            RollBackTrans(lbTrans, "TCDataSource")
            Throw oExc
        Finally

        End Try

    End Function

    ''' <summary>
    ''' Runs once per item in BUDGETDETAILS, in list order. With an empty list no detail rows are
    ''' written, and the header alone is still committed.
    ''' </summary>
    Private Function CreateBudget()

        Dim lobjBudgetDetails As CALRERABudgetChallanDetails
        For Each lobjBudgetDetails In BUDGETDETAILS()
            lobjBudgetDetails.ChallanID = ChallanId()
            lobjBudgetDetails.CreateBudgetDetails()
        Next

    End Function

#End Region

#Region "Get Challan"

    ''' <summary>
    ''' Builds a filtered SELECT over BPTMC_TemplateChallan and returns every matching row, but
    ''' loads only the first row into this object and then reloads BUDGETDETAILS for that challan. A
    ''' value of -1 for an id, or "ALL" for a type or number, leaves that filter out.
    ''' </summary>
    Public Function GetChallanRecord(ByVal plProposalID As Long, _
                                        Optional ByVal plChallanID As Long = -1, _
                                        Optional ByVal psChallanType As String = "ALL", _
                                        Optional ByVal psChallanNo As String = "ALL", _
                                        Optional ByVal pdtFromDate As Date = #1/1/1900#, _
                                        Optional ByVal pdtToDate As Date = #1/1/1900#, _
                                        Optional ByVal miPaymentDue As ChallanStatusEnum = ChallanStatusEnum.AllChallans, _
                                        Optional ByVal psSortOnColumn As String = "", _
                                        Optional ByVal SortBy As System.Windows.Forms.SortOrder = System.Windows.Forms.SortOrder.Ascending) As DataSet

        Dim lsSql As String
        Dim loDs As New DataSet
        Try

            lsSql = "SELECT   ChallanId, ProposalID, CreatedOn, LastModified, CreatorClsId, " & vbCrLf & _
                    " CreatorId, ChallanNo, Challandate, ChallanType, TotalChallanAmount, " & vbCrLf & _
                    " PaymentMode, PayOrderNo, BranchName, BankName, VerificationDate , ChallanStatus "
            ' WHERE 1=1 lets every optional filter below be appended the same way, with a leading
            ' AND.
            lsSql = lsSql & " FROM BPTMC_TemplateChallan WHERE 1=1 "

            If plProposalID <> -1 Then
                lsSql = lsSql & " AND ProposalID = " & plProposalID
            End If

            If plChallanID <> -1 Then
                lsSql = lsSql & " AND ChallanId= " & plChallanID
            End If
            If psChallanType <> "ALL" Then
                ' A comma in the value selects an IN list: single quotes are doubled and the text
                ' is passed to GetComma before going inside IN( ). A single value is compared with
                ' =, so A'B becomes ChallanType = 'A''B'.
                If InStr(1, psChallanType, ",") > 0 Then
                    psChallanType = GetComma(Replace(psChallanType, "'", "''"))
                    lsSql = lsSql & " AND ChallanType in(" & psChallanType & ")"

                Else
                    lsSql = lsSql & " AND ChallanType =  '" & Replace(psChallanType, "'", "''") & "'"

                End If
            End If

            ' Challan numbers follow the same single-value or comma-list rule as the challan type.
            If psChallanNo <> "ALL" Then
                If InStr(1, psChallanNo, ",") > 0 Then
                    psChallanNo = GetComma(Replace(psChallanNo, "'", "''"))
                    lsSql = lsSql & " AND ChallanNo in(" & psChallanNo & ")"

                Else
                    lsSql = lsSql & " AND ChallanNo =  '" & Replace(psChallanNo, "'", "''") & "'"

                End If
            End If

            If Len(Trim(pdtFromDate)) = 0 Then

                pdtFromDate = "01/01/1900"

            End If
            If Len(Trim(pdtToDate)) = 0 Then

                pdtFromDate = Today
            End If
            If mlProposalID = 0 And psChallanType = "ALL" And psChallanNo = "ALL" Then
                lsSql = lsSql & GetDateRangeFilteration(pdtFromDate, pdtToDate, "ChallanDate", " AND ", " BETWEEN ")
            Else
                lsSql = lsSql & GetDateRangeFilteration(pdtFromDate, pdtToDate, "ChallanDate", " AND ", " BETWEEN ")
            End If

            ' The default status, 2 (AllChallans), adds nothing to the query. As an example,
            ' UnPaid adds AND ChallanStatus = 0.
            If miPaymentDue <> ChallanStatusEnum.AllChallans Then
                lsSql = lsSql & " AND ChallanStatus =  " & miPaymentDue
            End If


            ' The caller's column list is used only when it is non-blank and made up solely of
            ' word characters, whitespace, commas, dots and square brackets. For example,
            ' "ChallanNo, Challandate" is accepted, while "ChallanNo;" falls back to ordering by
            ' ChallanId. A SortBy of None adds no ORDER BY in either branch, so row order, and
            ' with it which row is loaded into this object, is left to the database.
            If Len(Trim(psSortOnColumn)) > 0 AndAlso Regex.IsMatch(psSortOnColumn, "^[\w\s,\.\[\]]+$") Then
                If SortBy = System.Windows.Forms.SortOrder.Ascending Then
                    lsSql = lsSql & " order by " & psSortOnColumn & " ASC "
                ElseIf SortBy = System.Windows.Forms.SortOrder.Descending Then
                    lsSql = lsSql & " order by " & psSortOnColumn & " DESC "
                End If
            Else
                If SortBy = System.Windows.Forms.SortOrder.Ascending Then
                    lsSql = lsSql & " order by ChallanId ASC"
                ElseIf SortBy = System.Windows.Forms.SortOrder.Descending Then
                    lsSql = lsSql & " order by ChallanId DESC"
                End If

            End If

            loDs = GetData(lsSql, "", Nothing, "TCDataSource")
            ' With no matching challan the empty set is returned and the object is left as it was.
            If loDs.Tables(0).Rows.Count = 0 Then Return loDs
            ' When several rows match, only the first row, in the order chosen above, becomes this
            ' object's state.
            Ini_CALRERAChallan(loDs.Tables(0).Rows(0))
            ' Must follow Ini_CALRERAChallan, because it reads the ChallanId that was just loaded.
            getBudgetDetails()

            Return loDs

        Catch oExc As Exception
            ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates.CALRERA", "CALRERAChallan", "GetChallanRecord", oExc.Message)
            Throw oExc
        Finally

        End Try

    End Function
    ''' <summary>
    ''' Copies each column into its property through implicit conversion, so the row must carry all
    ''' sixteen columns. A DBNull value would raise a cast error instead of leaving a default.
    ''' </summary>
    Friend Sub Ini_CALRERAChallan(ByVal pyDataRow As DataRow)
        ChallanId = pyDataRow.Item("ChallanId")
        ProposalID = pyDataRow.Item("ProposalID")
        CreatedOn = pyDataRow.Item("CreatedOn")
        LastModified = pyDataRow.Item("LastModified")
        CreatorClsId = pyDataRow.Item("CreatorClsId")
        CreatorId = pyDataRow.Item("CreatorId")
        ChallanNo = pyDataRow.Item("ChallanNo")
        Challandate = pyDataRow.Item("Challandate")
        ChallanType = pyDataRow.Item("ChallanType")
        TotalChallanAmount = pyDataRow.Item("TotalChallanAmount")
        PaymentMode = pyDataRow.Item("PaymentMode")
        PayOrderNo = pyDataRow.Item("PayOrderNo")
        BranchName = pyDataRow.Item("BranchName")
        BankName = pyDataRow.Item("BankName")
        VerificationDate = pyDataRow.Item("VerificationDate")
        ' The stored integer is converted back to ChallanStatusEnum. Nothing here limits its
        ' range, so a number outside 0 to 3 is kept as it is.
        ChallanStatus = pyDataRow.Item("ChallanStatus")

    End Sub

    ''' <summary>
    ''' Replaces, rather than merges, the current list with the details returned for ChallanId, so
    ''' any unsaved items in BUDGETDETAILS are dropped.
    ''' </summary>
    Friend Function getBudgetDetails()

        Dim lobj As New CALRERABudgetChallanDetails
        marrBUDGETDETAILS = lobj.getBudgetDetails(ChallanId)

    End Function

#End Region

#Region "Update Challan"

    ''' <summary>
    ''' Runs the header UPDATE inside its own transaction. Budget details are not touched here, so
    ''' changes to BUDGETDETAILS are not saved by this call.
    ''' </summary>
    Public Function updateCALRERAChallan()
        Dim lbTrans As Boolean
        Try
            lbTrans = BeginTrans("TCDataSource")
            updateCALRERAChallanWithNoTransaction()
            CommitTrans(lbTrans, "TCDataSource")
        Catch oExc As Exception
            RollBackTrans(lbTrans, "TCDataSource")
            ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates.CALRERA", "CALRERAChallan", "updateCALRERAChallanWithNoTransaction", oExc.Message)
            Throw oExc
        Finally

        End Try

    End Function
    ''' <summary>
    ''' Declared Friend so that a caller already holding a transaction can reuse the statement.
    ''' Every column except the two keys is overwritten from the current fields, so the object
    ''' should be fully loaded first, for example via GetChallanRecord; otherwise unset fields
    ''' overwrite stored values, such as dates reverting to 1/1/1900.
    ''' </summary>
    Friend Function updateCALRERAChallanWithNoTransaction()
        Dim lsSql As String
        Try

            lsSql = "UPDATE BPTMC_TemplateChallan SET "

            lsSql = lsSql & " CreatedOn =  " & GetQuote(mdtCreatedOn, False) & _
                            "," & vbCrLf & " LastModified =  " & GetQuote(mdtLastModified, False) & _
                            "," & vbCrLf & " CreatorClsId =  " & miCreatorClsId & _
                            "," & vbCrLf & " CreatorId =  " & mlCreatorId & _
                            "," & vbCrLf & " ChallanNo =  " & GetQuote(msChallanNo, False) & _
                            "," & vbCrLf & " Challandate =  " & GetQuote(mdtChallandate, False) & _
                            "," & vbCrLf & " ChallanType =  " & GetQuote(msChallanType, False) & _
                            "," & vbCrLf & " TotalChallanAmount =  " & mdTotalChallanAmount & _
                            "," & vbCrLf & " PaymentMode =  " & GetQuote(msPaymentMode, False) & _
                            "," & vbCrLf & " PayOrderNo =  " & GetQuote(msPayOrderNo, False) & _
                            "," & vbCrLf & " BranchName =  " & GetQuote(msBranchName, False) & _
                            "," & vbCrLf & " BankName =  " & GetQuote(msBankName, False) & _
                            "," & vbCrLf & " VerificationDate =  " & GetQuote(mdtVerificationDate, False) & _
                            "," & vbCrLf & " ChallanStatus = " & GetQuote(CStr(miChallanStatus), False)

            ' The row is matched on both ProposalID and ChallanID, so if ProposalID does not match
            ' the stored value, no row is updated.
            lsSql = lsSql & " WHERE ProposalID = " & ProposalID & " AND ChallanID = " & ChallanId
            UpdateData(lsSql, "TCDataSource")

        Catch oExc As Exception
            ' Rethrown after logging so that the wrapping updateCALRERAChallan can roll back.
            ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates.CALRERA", "CALRERAChallan", "updateCALRERAChallanWithNoTransaction", oExc.Message)
            Throw oExc

        Finally


        End Try

    End Function

#End Region
End Class
