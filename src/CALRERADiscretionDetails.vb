' Holds one discretion record for a proposal and rule in private fields, and reads and writes it
' through shared data-access helpers on the "TCDataSource" connection. Callers set the properties
' first and then call CreateDiscretionDetails, CreateDiscretionStatus or UpdateDiscretionDetails,
' which build SQL text from those fields. Each of these writes runs between BeginTrans and
' CommitTrans, and calls RollBackTrans when an exception is caught. The Get methods take their
' filters as arguments instead of fields, add one AND clause for each non-zero filter to a "1=1"
' base, and return what GetData gives back.
Imports RALNETEC.DataAccess.clsDataAccessFunctions
Imports RALNETEC.DataAccess.clsFunctions


Public Class CALRERADiscretionDetails
    Private mlProposalID As Long
    Private mlDesignationID As Long
    Private mlRuleID As Long
    Private mlPersonID As Long
    Private mdtCreatedOn As DateTime
    Private mdtLastModified As DateTime
    Private msDiscretionRemarks As String
    ''' <summary>
    ''' Not written by CreateDiscretionDetails; only CreateDiscretionStatus stores it, as "Y" or "N"
    ''' in a separate status table.
    ''' </summary>
    Private mbApprovalStatus As Boolean

    Public Property ProposalID() As Long
        Get
            Return mlProposalID
        End Get
        Set(ByVal Value As Long)
            mlProposalID = Value
        End Set
    End Property
    Public Property DesignationID() As Long
        Get
            Return mlDesignationID
        End Get
        Set(ByVal Value As Long)
            mlDesignationID = Value
        End Set
    End Property
    Public Property RuleID() As Long
        Get
            Return mlRuleID
        End Get
        Set(ByVal Value As Long)
            mlRuleID = Value
        End Set
    End Property
    Public Property PersonID() As Long
        Get
            Return mlPersonID
        End Get
        Set(ByVal Value As Long)
            mlPersonID = Value
        End Set
    End Property
    
    Public Property CreatedOn() As DateTime
        Get
            Return mdtCreatedOn
        End Get
        Set(ByVal Value As DateTime)
            mdtCreatedOn = Value
        End Set
    End Property
    Public Property LastModified() As DateTime
        Get
            Return mdtLastModified
        End Get
        Set(ByVal Value As DateTime)
            mdtLastModified = Value
        End Set
    End Property
    Public Property DiscretionRemarks() As String
        Get
            Return msDiscretionRemarks
        End Get
        Set(ByVal Value As String)
            msDiscretionRemarks = Value
        End Set
    End Property
    Public Property ApprovalStatus() As Boolean
        Get
            Return mbApprovalStatus
        End Get
        Set(ByVal Value As Boolean)
            mbApprovalStatus = Value
        End Set
    End Property

    ''' <summary>
    ''' Inserts the current field values as one row of BPTMC_DescretionDetails. It returns
    ''' mlProposalID on success and 0 if any step throws. Because it is declared without As, the
    ''' result is typed Object.
    ''' </summary>
    Public Function CreateDiscretionDetails()
        '--------------------------------------------
        'Purpose    : To Create  Discretion Details
        'Date       : 20 Apr 2007
        '--------------------------------------------
        Dim lbTrans As Boolean
        Dim lsSql As String
        Try
            '-- Begin the Transaction
            lbTrans = BeginTrans("TCDataSource")
            ' The column list and the VALUES list must stay in the same order: the three IDs and
            ' PersonID, then CreatedOn, LastModified and DiscretionRemarks.
            lsSql = " Insert Into BPTMC_DescretionDetails(ProposalID, DesignationID, RuleID, PersonID, CreatedOn, " & vbCrLf & _
            " LastModified, DiscretionRemarks "
            lsSql = lsSql & ")" & vbCrLf
            ' The IDs are joined in as bare numbers, while the dates and the remarks go through
            ' GetQuote.
            lsSql = lsSql & "VALUES(" & mlProposalID & "," & _
                                         mlDesignationID & "," & _
                                         mlRuleID & "," & _
                                         mlPersonID & "," & _
                                         GetQuote(mdtCreatedOn) & "," & _
                                         GetQuote(mdtLastModified) & "," & _
                                         GetQuote(msDiscretionRemarks)
            lsSql = lsSql & ")" & vbCrLf
            Call AddData(lsSql, "BPTMC_DescretionDetails", "TCDataSource")
            ' The lbTrans flag returned by BeginTrans is handed to CommitTrans or RollBackTrans so
            ' that both act on the transaction begun here.
            Call CommitTrans(lbTrans, "TCDataSource")
            Return mlProposalID
        Catch objException As Exception
            'Rollback the Initiated Transaction
            Call RollBackTrans(lbTrans, "TCDataSource")
            Return 0
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Keeps one status row per ProposalID and RuleID by checking for an existing row first and
    ''' then either updating it or inserting it. For example, with ProposalID 12, RuleID 3 and
    ''' ApprovalStatus True, an existing row becomes "update ... set ApprovalStatus = GetQuote("Y")
    ''' where ProposalID = 12 and RuleID = 3". It returns mlProposalID on success and 0 on any
    ''' exception.
    ''' </summary>
    Public Function CreateDiscretionStatus()
        '--------------------------------------------
        'Purpose    : To Create  Discretion Status
        'Date       : 20 Apr 
        '--------------------------------------------
        Dim lbTrans As Boolean
        Dim lsSql, lsStatus As String
        Dim ldt As DataTable
        Try
            ' True maps to "Y" and False to "N", the same codes that GetDiscretionStatus reads
            ' back.
            If mbApprovalStatus = True Then
                lsStatus = "Y"
            End If
            If mbApprovalStatus = False Then
                lsStatus = "N"
            End If
            '-- Begin the Transaction
            lbTrans = BeginTrans("TCDataSource")
            lsSql = "Select  ProposalID from BPTMC_Discr_RuleStatus where ProposalID = " & mlProposalID & " and RuleID = " & mlRuleID & ""
            ldt = GetData(lsSql, "", Nothing, "TCDataSource").Tables(0)
            ' Any matching row leads to the update branch, which rewrites every row for this
            ' ProposalID and RuleID pair.
            If ldt.Rows.Count > 0 Then
                lsSql = " update  BPTMC_Discr_RuleStatus set ApprovalStatus = " & GetQuote(lsStatus) & ""
                lsSql = lsSql & " where ProposalID = " & mlProposalID & " and RuleID = " & mlRuleID & ""
            Else
                lsSql = " Insert Into BPTMC_Discr_RuleStatus(ProposalID, RuleID, ApprovalStatus "
                lsSql = lsSql & ")" & vbCrLf
                lsSql = lsSql & "VALUES( " & mlProposalID & "," & _
                                             mlRuleID & "," & _
                                             " " & GetQuote(lsStatus)
                lsSql = lsSql & ")" & vbCrLf
            End If
            ' AddData runs the statement whichever branch built it, update or insert.
            Call AddData(lsSql, "BPTMC_Discr_RuleStatus", "TCDataSource")
            Call CommitTrans(lbTrans, "TCDataSource")
            Return mlProposalID
        Catch objException As Exception
            'Rollback the Initiated Transaction
            Call RollBackTrans(lbTrans, "TCDataSource")
            Return 0
        Finally

        End Try
    End Function

    ''' <summary>
    ''' A zero argument means that filter is left out, so a call with no arguments returns every
    ''' row. For example, plProposalID 5 and plRuleID 2 give "... WHERE 1 = 1 AND ProposalId = 5 AND
    ''' RuleID = 2". Because the catch block is empty, the function returns Nothing on failure.
    ''' </summary>
    Public Function GetDiscretionDetails(Optional ByVal plProposalID As Long = 0, _
                                     Optional ByVal plDesignationID As Long = 0, _
                                     Optional ByVal plRuleID As Long = 0, _
                                     Optional ByVal plPersonID As Long = 0) As DataSet

        Dim lsSql As String
        Try

            lsSql = " SELECT ProposalID, DesignationID, RuleID, PersonID, CreatedOn, " & vbCrLf & _
            " LastModified, DiscretionRemarks "
            lsSql = lsSql & " From BPTMC_DescretionDetails WHERE 1 = 1 "

            If plProposalID <> 0 Then
                lsSql = lsSql & " AND ProposalId = " & plProposalID
            End If
            If plDesignationID <> 0 Then
                lsSql = lsSql & " AND  DesignationID = " & plDesignationID
            End If

            If plRuleID <> 0 Then
                lsSql = lsSql & " AND  RuleID = " & plRuleID
            End If

            If plPersonID <> 0 Then
                lsSql = lsSql & " AND  PersonID = " & plPersonID
            End If
            GetDiscretionDetails = GetData(lsSql, "", Nothing, "TCDataSource")
        Catch objException As Exception
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Returns the first matching row's ApprovalStatus, trimmed and upper-cased, so a stored " y "
    ''' comes back as "Y". It returns "N" when there are no rows or any error occurs. With both
    ''' arguments left at zero, it reads the first row of the whole table.
    ''' </summary>
    Public Function GetDiscretionStatus(Optional ByVal plProposalID As Long = 0, _
                                     Optional ByVal plRuleID As Long = 0) As String
        'Purpose    : To Get  Discretion Status
        'Date       : 20 Apr 
        Dim lsSql As String
        Dim ldt As DataTable
        Dim lsStatus As String
        Try
            lsSql = " select ApprovalStatus from BPTMC_Discr_RuleStatus where 1=1 "

            If plProposalID <> 0 Then
                lsSql = lsSql & " AND ProposalID = " & plProposalID
            End If
            If plRuleID <> 0 Then
                lsSql = lsSql & " AND RuleID = " & plRuleID
            End If
            ldt = GetData(lsSql, "", Nothing, "TCDataSource").Tables(0)
            If ldt.Rows.Count > 0 Then
                ' The value is read straight into a String, so a database NULL in this column
                ' throws and the catch block returns "N".
                lsStatus = ldt.Rows(0)("ApprovalStatus")
                GetDiscretionStatus = UCase(lsStatus.Trim)
            Else
                GetDiscretionStatus = "N"
            End If
        Catch objException As Exception
            GetDiscretionStatus = "N"
        End Try
    End Function

    ''' <summary>
    ''' Builds a WHERE fragment only for flag 1, using pvFlagValue(0) as ProposalID and
    ''' pvFlagValue(1) as RuleID. For example, {7, 4} gives " ProposalID  = 7 AND RuleID = 4". Any
    ''' other flag leaves the result as Nothing.
    ''' </summary>
    Private Function GetDiscretionDetailsSQLCondition(ByVal plFlag As Long, _
                                    ByVal pvFlagValue As Object) As String
        Select Case plFlag
            Case 1
                GetDiscretionDetailsSQLCondition = " ProposalID  = " & _
                    CLng(pvFlagValue(0)) & " AND RuleID = " & CLng(pvFlagValue(1))
        End Select
    End Function


    ''' <summary>
    ''' Sets PersonID, LastModified and DiscretionRemarks from the fields, but picks rows by the
    ''' three arguments rather than by the ID fields. CreatedOn is left unchanged. The function
    ''' result is Nothing whether or not the update succeeds.
    ''' </summary>
    Public Function UpdateDiscretionDetails(ByVal plProposalID As Long, _
                                            ByVal plRuleID As Long, _
                                    ByVal plDesignationID As Long)

        Dim lbTrans As Boolean
        Dim lsSql As String
        Try
            '-- Begin the Transaction
            lbTrans = BeginTrans("TCDataSource")
            lsSql = "UPDATE BPTMC_DescretionDetails SET "
            lsSql = lsSql & " PersonID = " & mlPersonID & " , " & vbCrLf & _
            " LastModified = " & GetQuote(mdtLastModified) & " , " & vbCrLf & _
            " DiscretionRemarks = " & GetQuote(msDiscretionRemarks)

            lsSql = lsSql & " WHERE ProposalID = " & plProposalID & " AND " & _
                             "RuleID = " & plRuleID & " AND " & _
                             "DesignationID = " & plDesignationID
            ' UpdateData is used here, whereas the insert and upsert methods call AddData.
            Call UpdateData(lsSql, "TCDataSource")
            '-- Commit the Current Transaction
            Call CommitTrans(lbTrans, "TCDataSource")
        Catch objException As Exception
            'Rollback the Initiated Transaction
            Call RollBackTrans(lbTrans, "TCDataSource")
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Lists master rules ordered by RuleID. A zero plRuleID means no rule filter, and psType
    ''' "ALL", in any letter case, means no Type filter.
    ''' </summary>
    Public Function GetDiscretionMaster(Optional ByVal plRuleID As Long = 0, _
                                          Optional ByVal psType As String = "ALL") As DataSet
        Dim lsSql As String
        Try
            lsSql = ""
            lsSql = "SELECT   RuleID,  RuleDescription , Type   "
            lsSql = lsSql & " FROM BPTMC_DiscretionMaster  WHERE  1=1 "
            If plRuleID <> 0 Then
                lsSql = lsSql & " AND RuleID = " & plRuleID
            End If
            If UCase(psType) <> "ALL" Then
                ' Single quotes in psType are doubled before it is wrapped in quotes, so "a'b"
                ' becomes Type = 'a''b'.
                lsSql = lsSql & " AND Type  = '" & Replace(psType, "'", "''") & "' "
            End If
            lsSql = lsSql & " order by RuleID  ASC "
            ' As in GetDiscretionDetails, the empty catch block leaves the result as Nothing when
            ' the query fails.
            GetDiscretionMaster = GetData(lsSql, "", Nothing, "TCDataSource")
        Catch objException As Exception

        Finally

        End Try
    End Function
End Class
