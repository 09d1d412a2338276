' Raises objections against a proposal by checking its extracts, property cards and NA order in
' the TCDataSource database, and records each failed rule as an NT_ObjectionDetails row under an
' NT_ObjectionHead row. CheckProposalforObjections inserts a new head, runs all five checks and
' returns the objection rows written under that head. GenerateObjections either inserts a head or
' reuses the latest one after clearing its details, runs only the checks tied to documents in the
' proposal's checklist, and returns whether any detail was written. Every check writes through
' InsertObjectionInTable, which depends on mlObjectionHeadID and miCaseType being set first.
' GetObjectionList reads back the latest head's objections.
Imports System.Text
Imports RALNETEC.DataAccess.clsDataAccessFunctions
Imports RALNETEC.DataAccess.clsFunctions
Imports RALNETEC.BPAMS.FormTemplates

Public Class NT_Objections
    '--- Variable declaration ----------------------
    Private blnObjectionInserted As Boolean
    ''' <summary>
    ''' Scratch table and row reused by every query in the class; each query overwrites them, so no
    ''' value survives from one check to the next.
    ''' </summary>
    Private ayDataTable As DataTable
    Private ayDataRow As DataRow
    ''' <summary>
    ''' ObjHeadID of the head row the current run writes under. Each entry point sets it before any
    ''' check runs, and InsertObjectionInTable both reads the proposal from it and inserts details
    ''' against it.
    ''' </summary>
    Private mlObjectionHeadID As Long
    Private strQuery As String
    Private Const _NoDocument As String = "No document exists."
    Private Const _NoObjection As String = "No objection."
    ''' <summary>
    ''' Table names used when building SQL and passed to AddData along with the insert text.
    ''' </summary>
    Private Const _ObjectionTableName As String = "NT_ObjectionDetails"
    Private Const _ObjectionHeadTableName As String = "NT_ObjectionHead"
    ''' <summary>
    ''' Set True when a check query returns rows, and read to decide whether that check raises its
    ''' objection. CheckConditions_7_12_Objection and CheckConditions_PRC_Objection each leave it
    ''' False on their last line, and InsertObjectionInTable clears it after a write, so the next
    ''' check starts from False.
    ''' </summary>
    Private blnIsBINotChecked As Boolean
    ''' <summary>
    ''' Set only by GenerateObjections. InsertObjectionInTable passes it to GetDocumentCheckList
    ''' when deciding whether a document is verified.
    ''' </summary>
    Private miCaseType As Integer

    '--- User defined Enumeration ------------------
    Public Enum CaseType
        NewCase = 1
        Repairs = 2
        ChageOfUse = 3
    End Enum




    ''' <summary>
    ''' Inserts a new objection head and runs all five checks without consulting the document
    ''' checklist. It returns a DataSet of remarks, objection description and document name for that
    ''' head only. It returns Nothing when the proposal is missing, when the ID is not positive, or
    ''' when an exception is logged.
    ''' </summary>
    Public Function CheckProposalforObjections(ByVal plProposalID As Long _
                    , ByVal plCreatedByID As Long _
                    , Optional ByVal plCheckDate As Date = #12:00:00 AM#) _
                    As DataSet
        Dim sbSQL As New System.Text.StringBuilder
        ' When the ID is zero or negative, the method shows a message and reaches End Function
        ' without a Return, so the caller gets Nothing.
        If plProposalID > 0 Then

            strQuery = "SELECT ProposalID, InwardDate  FROM BPPMC_TemplateProposals WHERE ProposalID = " & plProposalID

            Try
                ayDataTable = GetData(strQuery, "", Nothing, "TCDataSource").Tables(0)
                If ayDataTable.Rows.Count <> 0 Then

                    ayDataRow = ayDataTable.Rows(0)

                    ' The passed check date is always replaced by the proposal's InwardDate. The
                    ' midnight test below therefore acts on the stored inward date, not on the
                    ' argument.
                    plCheckDate = ayDataTable.Rows(0)("InwardDate")
                    ' A stored ProposalID of 0 is treated the same as no matching row.
                    If ayDataRow("ProposalID") = 0 Then
                        MsgBox("Proposal with this ID number dosen't exist.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Document Objections")
                        Return Nothing

                    Else
                        ' #12:00:00 AM# carries no date part, so it equals the default Date. An
                        ' unset inward date therefore falls back to today.
                        If plCheckDate = #12:00:00 AM# Then
                            plCheckDate = Today
                        End If

                        sbSQL.Append("Insert Into ").Append(_ObjectionHeadTableName).Append("(ProposalID, ObjectionDate, CreatedByID)")
                        ' ObjectionDate is stamped with the current time, not with the check date.
                        sbSQL.Append(" Values (").Append(plProposalID).Append(",").Append(GetQuote(Now)).Append(",").Append(plCreatedByID).Append(")")
                        ' AddData's return value is taken as the new ObjHeadID. This must run
                        ' before the checks, because each insert they trigger references it.
                        mlObjectionHeadID = AddData(sbSQL.ToString, _ObjectionHeadTableName, "TCDataSource")

                        ' All five checks run in this fixed order, and each may add its own detail
                        ' rows under the new head.
                        CheckConditions_NAOrder_DATE(plProposalID, plCheckDate)
                        CheckConditions_PropertyCardDetails_DATE(plProposalID, plCheckDate)
                        CheckConditions_ExtractDetails_DATE(plProposalID, plCheckDate)
                        CheckConditions_7_12_Objection(plProposalID)
                        CheckConditions_PRC_Objection(plProposalID, plCheckDate)

                        ' Returns the objections of the head written by this run.
                        strQuery = "SELECT NT_ObjectionDetails.Remarks, " _
                                        & "NT_ObjectionMaster.ObjectionDesciption, " _
                                        & "NT_Document_Master.DocumentName " _
                                        & "FROM NT_ObjectionHead " _
                                        & "INNER JOIN NT_ObjectionDetails " _
                                        & "ON NT_ObjectionHead.ObjHeadID = NT_ObjectionDetails.ObjHeadID " _
                                        & "INNER JOIN NT_ObjectionMaster " _
                                        & "ON NT_ObjectionDetails.ObjectionID = NT_ObjectionMaster.ObjectionID " _
                                        & "INNER JOIN NT_Document_Master " _
                                        & "ON NT_ObjectionMaster.DocumentID = NT_Document_Master.DocumentID " _
                                        & "WHERE NT_ObjectionHead.CreatedByID = " & plCreatedByID & " " _
                                        & "AND NT_ObjectionHead.ProposalID = " & plProposalID & " " _
                                        & "AND NT_ObjectionHead.ObjHeadID = " & mlObjectionHeadID

                        Return GetData(strQuery, "", Nothing, "TCDataSource")
                    End If

                Else

                    MsgBox("Proposal with this ID number dosen't exist.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Document Objections")
                    Return Nothing

                End If

            Catch eLORRETOR As Exception

                ' An exception is logged and the function returns Nothing. A head row inserted
                ' before the failure remains in the table.
                ErrorLog(Today(), "RALNETEC.BPAMS.FormTemplates", "NT_Objections", "CheckProposalforobjection", eLORRETOR.Message)
            End Try


        Else
            MsgBox("This is an invalid ProposalID number.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Document Objections")
        End If
    End Function

    ''' <summary>
    ''' Joins the proposal to its NA order and compares PlotArea with LandArea on the first joined
    ''' row only. For example, 500 against 480 raises objection 21 with no remarks. When there is no
    ''' NA order row, nothing is raised.
    ''' </summary>
    Private Sub CheckConditions_NAOrder_DATE(ByVal plProposalID As Long _
                    , ByVal plCheckDate As Date)

        strQuery = " SELECT PlotArea, LandArea FROM BPPMC_TemplateProposals PROP, NT_NAOrder NA  " _
            & "WHERE PROP.ProposalID = " & plProposalID _
            & " AND PROP.ProposalID = NA.ProposalID "

        ayDataTable = GetData(strQuery, "", Nothing, "TCDataSource").Tables(0)

        If ayDataTable.Rows.Count > 0 Then

            ayDataRow = ayDataTable.Rows(0)

            If ayDataRow("PlotArea") <> ayDataRow("LandArea") Then
                InsertObjectionInTable(21)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Raises objection 15 once, however many extracts are stale, with no remarks listing them.
    ''' </summary>
    Private Sub CheckConditions_ExtractDetails_DATE(ByVal plProposalID As Long _
                    , ByVal plCheckDate As Date)

        ' Counts extracts whose UtaraDate plus six months is earlier than the check date. An
        ' extract dated eight months before the check date gives a date two months before it, so
        ' it is counted.
        strQuery = "SELECT ISNULL(COUNT(UtaraDate), 0) AS [InvalidUtaraDateCount] " _
            & "FROM NT_ExtractDetails " _
            & "WHERE ProposalID = " & plProposalID _
            & " AND DATEADD(mm, 6, UtaraDate) < " & GetQuote(Format(plCheckDate, "dd-MMM-yyyy"))

        ayDataTable = GetData(strQuery, "", Nothing, "TCDataSource").Tables(0)

        ' An aggregate query without GROUP BY returns one row, so the count normally decides. The
        ' empty-table branch passes 101, which InsertObjectionInTable returns on without writing.
        If ayDataTable.Rows.Count = 0 Then
            InsertObjectionInTable(101)
        Else
            ayDataRow = ayDataTable.Rows(0)

            If ayDataRow("InvalidUtaraDateCount") <> 0 Then
                'Date is not valid. insert into table
                InsertObjectionInTable(15)
            Else

            End If
        End If

    End Sub

    ''' <summary>
    ''' Same rule as the extract check, applied to property card dates. A card dated seven months
    ''' before the check date passes DATEADD as one month before it and is counted, raising
    ''' objection 22 once.
    ''' </summary>
    Private Sub CheckConditions_PropertyCardDetails_DATE(ByVal plProposalID As Long _
                    , ByVal plCheckDate As Date)

        strQuery = "SELECT ISNULL(COUNT(CardDate), 0) AS [InvalidCardDateCount] " _
            & "FROM NT_PropCardDetails " _
            & "WHERE ProposalID = " & plProposalID _
            & " AND DATEADD(mm, 6, CardDate) < " & GetQuote(Format(plCheckDate, "dd-MMM-yyyy"))

        ayDataTable = GetData(strQuery, "", Nothing, "TCDataSource").Tables(0)

        If ayDataTable.Rows.Count = 0 Then
            InsertObjectionInTable(101)
        Else
            ayDataRow = ayDataTable.Rows(0)

            If ayDataRow("InvalidCardDateCount") <> 0 Then
                'Date is not valid. insert into table
                InsertObjectionInTable(22)
            Else

            End If
        End If

    End Sub

    ''' <summary>
    ''' Writes one detail row, but only after confirming that the objection's document is verified.
    ''' The method reads the proposal from the current head and the DocumentID from
    ''' NT_ObjectionMaster. It then fetches that document's checklist entry for miCaseType and
    ''' inserts only when VerifiedFlag on its first row is 1. Objections against unverified
    ''' documents are therefore dropped silently.
    ''' </summary>
    Private Sub InsertObjectionInTable(ByVal plObjectionID As Long _
                    , Optional ByVal msRemarks As String = "")
        ' 101 is the marker the callers pass when there is nothing to check; it never reaches the
        ' table.
        If plObjectionID = 101 Then
            Exit Sub
        End If

        'Check whether the document against which the Objection is raised is verified.
        Dim sbSQL As New System.Text.StringBuilder
        Dim lDocumentID As Long
        Dim lProposalID As Long
        Dim lVerifiedFlag As Integer
        Dim ObjDocument As New NT_DocumentMaster
        Dim ayDataSet As DataSet
        sbSQL.Append("Select Proposalid from NT_ObjectionHead where ObjHeadID = " & mlObjectionHeadID)
        ' The proposal is read back from the head row rather than passed in, so mlObjectionHeadID
        ' must already point to an existing head.
        lProposalID = GetValue(sbSQL.ToString, "TCDataSource")
        sbSQL = New System.Text.StringBuilder
        sbSQL.Append("Select DocumentID From NT_ObjectionMaster where ObjectionID = " & plObjectionID)
        lDocumentID = GetValue(sbSQL.ToString, "TCDataSource")
        ayDataSet = ObjDocument.GetDocumentCheckList(miCaseType, NT_DocumentMaster.DocumentType.All, lProposalID, False, 0, NT_DocumentMaster.DocumentGroup.All, lDocumentID, " DocumentGroupID, SortID ")

        ' An empty checklist result makes Rows(0) throw. The exception propagates to the calling
        ' entry point's Catch, which ends the run.
        lVerifiedFlag = ayDataSet.Tables(0).Rows(0).Item("VerifiedFlag")

        If lVerifiedFlag <> 1 Then
            Exit Sub
        End If

        strQuery = "INSERT INTO NT_ObjectionDetails(ObjHeadID, ObjectionID, Remarks) VALUES(" _
                    & mlObjectionHeadID & ", " _
                    & plObjectionID & ", " _
                    & GetQuote(msRemarks) & ")"

        AddData(strQuery, _ObjectionTableName, "TCDataSource")
        ' After a write, the found-rows flag is cleared and the run is marked as having produced
        ' an objection.
        blnIsBINotChecked = False
        blnObjectionInserted = True
    End Sub

    ''' <summary>
    ''' Checks extract (7/12) signatures and BI flags for the proposal and raises up to four
    ''' objections. Owner groups whose OwnerGroupStatus is not 1 or 2 raise 17. Unsigned attorney
    ''' groups raise 18. Extracts with a blank PossesionCategory raise 19. Owners, attorney groups
    ''' and extracts whose BIChecked is not 1 together raise 20.
    ''' </summary>
    Private Sub CheckConditions_7_12_Objection(ByVal plProposalID As Long)
        Dim i As Integer
        Dim s7_12_OwnerName As String = ""
        blnIsBINotChecked = False
        'Owner
        strQuery = " SELECT * FROM NT_ExtrctOwnerDetails ExtOwn, NT_ExtractDetails Ext  " _
       & "WHERE Ext.Proposalid =  " & plProposalID _
        & " AND Ext.ExtractID = ExtOwn.ExtractID " _
        & " AND Ext.ExtractDetailID = ExtOwn.ExtractDetailID " _
      & " AND OwnerGroupStatus not in (1,2) "

        ayDataTable = GetData(strQuery, "", Nothing, "TCDataSource").Tables(0)

        For i = 0 To ayDataTable.Rows.Count - 1

            ayDataRow = ayDataTable.Rows(i)
            ' Remarks entries take the form "Extract<UtaraNo> <OwnerName>" with no space after
            ' "Extract". For example, extracts 12 and 15 with owners A and B give "Extract12
            ' A,Extract15 B" once the trailing comma is trimmed.
            s7_12_OwnerName = s7_12_OwnerName & "Extract" & ayDataRow("UtaraNo") & " " & ayDataRow("OwnerName") & ","
            blnIsBINotChecked = True
        Next
        If blnIsBINotChecked = True Then
            'Owner Sign is not verified.
            InsertObjectionInTable(17, s7_12_OwnerName.TrimEnd(CChar(",")))
        End If

        ' The string and flag are reset between groups, so each objection's remarks list only its
        ' own rows.
        s7_12_OwnerName = ""
        blnIsBINotChecked = False
        'Power of Attorney
        strQuery = "  SELECT * FROM NT_ExtrctAttorGrpDetails ExtPAH, NT_ExtractDetails Ext  " _
      & "WHERE Ext.Proposalid =  " & plProposalID _
       & " AND Ext.ExtractID = ExtPAH.ExtractID " _
       & " AND Ext.ExtractDetailID = ExtPAH.ExtractDetailID " _
     & " AND PAHSigned  = 0 "

        ayDataTable = GetData(strQuery, "", Nothing, "TCDataSource").Tables(0)

        For i = 0 To ayDataTable.Rows.Count - 1

            ayDataRow = ayDataTable.Rows(i)
            ' For attorney groups, the OwnerIDs column is listed instead of a name.
            s7_12_OwnerName = s7_12_OwnerName & "Extract" & ayDataRow("UtaraNo") & " " & ayDataRow("OwnerIDs") & ","
            blnIsBINotChecked = True
        Next
        If blnIsBINotChecked = True Then
            'Owner Sign is not verified.
            InsertObjectionInTable(18, s7_12_OwnerName.TrimEnd(CChar(",")))
        End If

        'Personalized Signature
        s7_12_OwnerName = ""
        blnIsBINotChecked = False
        strQuery = " SELECT * FROM NT_ExtractDetails Ext " _
                  & "WHERE Ext.Proposalid = " & plProposalID _
                 & " AND rtrim(ltrim(PossesionCategory)) = '' "

        ayDataTable = GetData(strQuery, "", Nothing, "TCDataSource").Tables(0)

        For i = 0 To ayDataTable.Rows.Count - 1
            ayDataRow = ayDataTable.Rows(i)
            ' Only the extract number is listed, because the row concerns the extract itself and
            ' not an owner.
            s7_12_OwnerName = s7_12_OwnerName & "Extract" & ayDataRow("UtaraNo") & ","
            blnIsBINotChecked = True

        Next
        If blnIsBINotChecked = True Then
            InsertObjectionInTable(19, s7_12_OwnerName.TrimEnd(CChar(",")))
        End If

        'Owner Page No
        s7_12_OwnerName = ""
        ' The three BIChecked queries below share this one string and flag without resetting in
        ' between. Any of them finding rows raises a single objection 20 whose remarks list
        ' owners, attorney groups and extracts together.
        blnIsBINotChecked = False
        strQuery = " SELECT * FROM NT_ExtrctOwnerDetails ExtOwn, NT_ExtractDetails Ext  " _
       & "WHERE Ext.Proposalid =  " & plProposalID _
        & " AND Ext.ExtractID = ExtOwn.ExtractID " _
        & " AND Ext.ExtractDetailID = ExtOwn.ExtractDetailID " _
      & " AND ExtOwn.BIChecked  <> 1 "

        ayDataTable = GetData(strQuery, "", Nothing, "TCDataSource").Tables(0)

        For i = 0 To ayDataTable.Rows.Count - 1

            ayDataRow = ayDataTable.Rows(i)
            s7_12_OwnerName = s7_12_OwnerName & "Extract" & ayDataRow("UtaraNo") & " " & ayDataRow("OwnerName") & ","
            blnIsBINotChecked = True
        Next

        'Power of Attorney Page No
        strQuery = " SELECT * FROM NT_ExtrctAttorGrpDetails ExtPAH, NT_ExtractDetails Ext  " _
      & "WHERE Ext.Proposalid =  " & plProposalID _
       & " AND Ext.ExtractID = ExtPAH.ExtractID " _
       & " AND Ext.ExtractDetailID = ExtPAH.ExtractDetailID " _
     & " AND ExtPAH.BIChecked  <> 1 "

        ayDataTable = GetData(strQuery, "", Nothing, "TCDataSource").Tables(0)

        For i = 0 To ayDataTable.Rows.Count - 1

            ayDataRow = ayDataTable.Rows(i)
            s7_12_OwnerName = s7_12_OwnerName & "Extract" & ayDataRow("UtaraNo") & " " & ayDataRow("OwnerIDs") & ","
            blnIsBINotChecked = True
        Next


        'Personalized Signature
        strQuery = " SELECT * FROM NT_ExtractDetails Ext  " _
      & "WHERE Ext.Proposalid =  " & plProposalID _
      & " AND BIChecked  <> 1 "

        ayDataTable = GetData(strQuery, "", Nothing, "TCDataSource").Tables(0)

        For i = 0 To ayDataTable.Rows.Count - 1
            ayDataRow = ayDataTable.Rows(i)
            s7_12_OwnerName = s7_12_OwnerName & "Extract" & ayDataRow("UtaraNo") & ","
            blnIsBINotChecked = True

        Next
        If blnIsBINotChecked = True Then
            InsertObjectionInTable(20, s7_12_OwnerName.TrimEnd(CChar(",")))
        End If
        ' Left False so the next check starts clean.
        s7_12_OwnerName = ""
        blnIsBINotChecked = False

    End Sub


    ''' <summary>
    ''' Property card counterpart of the 7/12 check, raising up to four objections. Owners whose
    ''' OwnerSignStatus is not 1 or 2 raise 24. Unsigned attorney groups raise 25. Cards with a
    ''' blank SheetNo raise 26. The three BIChecked queries share one remarks string and raise 27.
    ''' </summary>
    Private Sub CheckConditions_PRC_Objection(ByVal plProposalID As Long _
               , ByVal plCheckDate As Date)
        Dim i As Integer
        ' The string starts as Nothing, which VB's & operator treats as an empty string, so the
        ' first append works without initialisation.
        Dim sPRCOwnerNameandCard As String
        strQuery = " SELECT * FROM NT_PrpCrdOwnerDetails PRCOwn, NT_PropCardDetails PRC  " _
      & "WHERE PRC.Proposalid =  " & plProposalID _
       & " AND PRC.CardID = PRCOwn.CardID " _
       & " AND PRC.CardDetailID = PRCOwn.CardDetailID " _
     & " AND PRCown.OwnerSignStatus not in (1,2) "

        ayDataTable = GetData(strQuery, "", Nothing, "TCDataSource").Tables(0)

        For i = 0 To ayDataTable.Rows.Count - 1
            ayDataRow = ayDataTable.Rows(i)
            ' Owner entries use "PRC " with a space, while attorney and card entries below use
            ' "PRC" without one. For example, card 7 owner A and card 8 give "PRC 7 A,PRC8".
            sPRCOwnerNameandCard = sPRCOwnerNameandCard & "PRC " & ayDataRow("CardNo") & " " & ayDataRow("OwnerName") & ","
            blnIsBINotChecked = True

        Next
        ' This first group does not clear the flag itself, so it relies on the flag being False on
        ' entry.
        If blnIsBINotChecked = True Then
            'Owner Sign is not verified.
            InsertObjectionInTable(24, sPRCOwnerNameandCard.TrimEnd(CChar(",")))
        End If
        sPRCOwnerNameandCard = ""
        blnIsBINotChecked = False

        'Power Of Attorney
        strQuery = " SELECT * FROM NT_PrpCrdAttorGrpDetails PRCPAH, NT_PropCardDetails PRC  " _
      & "WHERE PRC.Proposalid =  " & plProposalID _
       & " AND PRC.CardID = PRCPAH.CardID " _
       & " AND PRC.CardDetailID = PRCPAH.CardDetailID " _
     & " AND PAHSigned  = 0 "

        ayDataTable = GetData(strQuery, "", Nothing, "TCDataSource").Tables(0)
        For i = 0 To ayDataTable.Rows.Count - 1
            ayDataRow = ayDataTable.Rows(i)
            sPRCOwnerNameandCard = sPRCOwnerNameandCard & "PRC" & ayDataRow("CardNo") & " " & ayDataRow("OwnerIDs") & ","
            blnIsBINotChecked = True
        Next
        'Owner Sign is not verified.
        If blnIsBINotChecked = True Then
            InsertObjectionInTable(25, sPRCOwnerNameandCard.TrimEnd(CChar(",")))
        End If
        sPRCOwnerNameandCard = ""
        blnIsBINotChecked = False


        'Personalized Signature
        strQuery = "  SELECT * FROM NT_PropCardDetails  WHERE proposalid =  " & plProposalID _
      & " AND rtrim(ltrim(SheetNo)) = '' "

        ayDataTable = GetData(strQuery, "", Nothing, "TCDataSource").Tables(0)

        For i = 0 To ayDataTable.Rows.Count - 1
            ayDataRow = ayDataTable.Rows(i)
            sPRCOwnerNameandCard = sPRCOwnerNameandCard & "PRC" & ayDataRow("CardNo") & ","
            blnIsBINotChecked = True
        Next
        'Sheet Number
        If blnIsBINotChecked = True Then
            InsertObjectionInTable(26, sPRCOwnerNameandCard.TrimEnd(CChar(",")))
        End If
        ' The string and flag are reset here, so objection 27 does not include the blank-sheet
        ' cards.
        sPRCOwnerNameandCard = ""
        blnIsBINotChecked = False

        'Owner Page No


        strQuery = " SELECT * FROM NT_PrpCrdOwnerDetails PRCOwn,NT_PropCardDetails PRC  " _
      & "WHERE PRC.Proposalid =  " & plProposalID _
       & " AND PRC.CardID = PRCOwn.CardID " _
       & " AND PRC.CardDetailID = PRCOwn.CardDetailID " _
     & " AND PRCOwn.BIChecked  <> 1  "

        ' This query and the two below accumulate into one string and flag, so any unchecked
        ' owner, attorney group or card raises a single objection 27.
        ayDataTable = GetData(strQuery, "", Nothing, "TCDataSource").Tables(0)

        For i = 0 To ayDataTable.Rows.Count - 1
            ayDataRow = ayDataTable.Rows(i)
            sPRCOwnerNameandCard = sPRCOwnerNameandCard & "PRC " & ayDataRow("CardNo") & " " & ayDataRow("OwnerName") & ","
            blnIsBINotChecked = True

        Next
        'Power Of Attorney
        strQuery = " SELECT * FROM NT_PrpCrdAttorGrpDetails PRCPAH, NT_PropCardDetails PRC  " _
      & "WHERE PRC.Proposalid =  " & plProposalID _
       & " AND PRC.CardID = PRCPAH.CardID " _
       & " AND PRC.CardDetailID = PRCPAH.CardDetailID " _
     & " AND PRCPAH.BIChecked  <> 1 "

        ayDataTable = GetData(strQuery, "", Nothing, "TCDataSource").Tables(0)

        For i = 0 To ayDataTable.Rows.Count - 1
            ayDataRow = ayDataTable.Rows(i)
            sPRCOwnerNameandCard = sPRCOwnerNameandCard & "PRC" & ayDataRow("CardNo") & " " & ayDataRow("OwnerIDs") & ","
            blnIsBINotChecked = True
        Next

        'Personalized Signature
        strQuery = "  SELECT * FROM NT_PropCardDetails  WHERE proposalid =  " & plProposalID _
      & " AND BIChecked  <> 1 "

        ayDataTable = GetData(strQuery, "", Nothing, "TCDataSource").Tables(0)

        For i = 0 To ayDataTable.Rows.Count - 1
            ayDataRow = ayDataTable.Rows(i)
            sPRCOwnerNameandCard = sPRCOwnerNameandCard & "PRC" & ayDataRow("CardNo") & ","
            blnIsBINotChecked = True
        Next
        If blnIsBINotChecked = True Then
            'BI check is not verified.
            InsertObjectionInTable(27, sPRCOwnerNameandCard.TrimEnd(CChar(",")))
        End If
        sPRCOwnerNameandCard = ""
        blnIsBINotChecked = False

    End Sub

    ''' <summary>
    ''' Runs only the checks for documents present in the proposal's checklist for pyCaseType and
    ''' returns True when at least one detail row was written. When pbUpdateObjection is True, the
    ''' latest head for this proposal and creator is reused after its details are deleted; otherwise
    ''' a new head is inserted. A document listed more than once in the checklist runs its checks
    ''' again.
    ''' </summary>
    Public Function GenerateObjections(ByVal plProposalID As Long _
                 , ByVal plCreatedByID As Long _
                 , ByVal pyCaseType As CaseType _
                 , Optional ByVal plCheckDate As Date = #12:00:00 AM# _
                 , Optional ByVal pbUpdateObjection As Boolean = False) _
                 As Boolean
        Dim ayDS As New DataSet
        Dim i As Integer, lDocID As Integer
        Dim ObjDocument As New NT_DocumentMaster
        Dim sbSQL As New System.Text.StringBuilder
        Dim sbSQL1 As New System.Text.StringBuilder
        ' Cleared so the return value reflects only this call.
        blnObjectionInserted = False
        ' Stored for InsertObjectionInTable, which needs the case type for its verified-document
        ' lookup.
        miCaseType = pyCaseType

        If plProposalID > 0 Then

            strQuery = "SELECT ProposalID, InwardDate  FROM BPPMC_TemplateProposals WHERE ProposalID = " & plProposalID

            Try
                ayDataTable = GetData(strQuery, "", Nothing, "TCDataSource").Tables(0)

                If ayDataTable.Rows.Count <> 0 Then

                    ayDataRow = ayDataTable.Rows(0)

                    plCheckDate = ayDataTable.Rows(0)("InwardDate")
                    If ayDataRow("ProposalID") = 0 Then
                        MsgBox("Proposal with this ID number dosen't exist.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Document Objections")
                        Return False
                    End If

                    If plCheckDate = #12:00:00 AM# Then
                        plCheckDate = Today
                    End If

                    ' The head insert is built up front because both the new-head path and the
                    ' no-earlier-head update path execute it.
                    sbSQL1 = New Text.StringBuilder
                    sbSQL1.Append("Insert Into ").Append(_ObjectionHeadTableName).Append("(ProposalID, ObjectionDate, CreatedByID)")
                    sbSQL1.Append(" Values (").Append(plProposalID).Append(",").Append(GetQuote(Now)).Append(",").Append(plCreatedByID).Append(")")

                    If pbUpdateObjection = True Then
                        sbSQL = New Text.StringBuilder
                        ' max(ObjHeadID) selects the most recent head written by this creator for
                        ' this proposal. For example, with heads 5 and 9 it yields 9.
                        sbSQL.Append(" Select max(ObjHeadID) as ObjHeadID from ").Append(_ObjectionHeadTableName).Append(" where ProposalID = ").Append(plProposalID)
                        sbSQL.Append(" AND CreatedByID = ").Append(plCreatedByID)

                        mlObjectionHeadID = GetValue(sbSQL.ToString, "TCDataSource")

                        ' For a Long, Nothing equals 0, so both tests check for the case where no
                        ' earlier head exists, which falls back to inserting one.
                        If mlObjectionHeadID = Nothing Or mlObjectionHeadID = 0 Then
                            mlObjectionHeadID = AddData(sbSQL1.ToString, _ObjectionHeadTableName, "TCDataSource")
                        Else
                            sbSQL = New Text.StringBuilder
                            ' Existing details are deleted, so the reused head ends up holding
                            ' only the objections raised by this run.
                            sbSQL.Append(" Delete from ").Append(_ObjectionTableName).Append(" Where ObjHeadID = ").Append(mlObjectionHeadID)
                            DeleteData(sbSQL.ToString, "TCDataSource")
                        End If
                    Else
                        mlObjectionHeadID = AddData(sbSQL1.ToString, _ObjectionHeadTableName, "TCDataSource")
                    End If


                    ' The document filter is left at its default, so the whole checklist is
                    ' returned, ordered by group and sort order.
                    ayDS = ObjDocument.GetDocumentCheckList(pyCaseType, NT_DocumentMaster.DocumentType.All, plProposalID, False, 0, NT_DocumentMaster.DocumentGroup.All, , " DocumentGroupID, SortID ")

                    ' With an empty checklist, the 101 call writes nothing and Exit Function
                    ' returns the default False.
                    If ayDS.Tables(0).Rows.Count = 0 Then
                        InsertObjectionInTable(101)
                        Exit Function
                    End If

                    For i = 0 To ayDS.Tables(0).Rows.Count - 1
                        lDocID = ayDS.Tables(0).Rows(i).Item("DocumentID")
                        ' Document IDs map to checks: 4 runs the extract date and 7/12 checks, 3
                        ' runs the card date and PRC checks, and 20 runs the NA order check.
                        Select Case lDocID
                            Case 4
                                CheckConditions_ExtractDetails_DATE(plProposalID, plCheckDate)
                                CheckConditions_7_12_Objection(plProposalID)
                            Case 3
                                CheckConditions_PropertyCardDetails_DATE(plProposalID, plCheckDate)
                                CheckConditions_PRC_Objection(plProposalID, plCheckDate)
                            Case 20
                                CheckConditions_NAOrder_DATE(plProposalID, plCheckDate)
                            ' Document 25 and every other ID run no check.
                            Case 25
                            Case Else
                        End Select
                    Next

                    ' True only when InsertObjectionInTable wrote at least one row during this
                    ' call.
                    Return blnObjectionInserted
                Else

                    Return False
                End If

            Catch eLORRETOR As Exception

                ' Any failure is logged and reported as False. A head inserted or cleared earlier
                ' in the run is left as it is.
                ErrorLog(Today(), "RALNETEC.BPAMS.FormTemplates", "NT_Objections", "CheckProposalforobjection", eLORRETOR.Message)
                Return False
            End Try


        Else
            ' An ID that is not positive shows a message and falls through, so the Boolean result
            ' is False.
            MsgBox("This is an invalid ProposalID number.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Document Objections")
        End If
    End Function

    ''' <summary>
    ''' Converts mlID with Val, which reads leading digits, so "12abc" becomes 12 and a non-numeric
    ''' value becomes 0. It then returns OwnerIDs from the first attorney group row. When no row is
    ''' found or the lookup throws, the exception is swallowed and the unassigned result, Nothing,
    ''' is returned.
    ''' </summary>
    Public Function getHolderName(ByVal mlID As String) As String
        Dim adt As DataTable
        Dim objNTE As New NTExtract
        Dim lsOwnerIDs As String
        adt = New DataTable
        Try

            adt = objNTE.GetNTExtractAttornyGroupDetailsByID(Val(mlID))
            If adt.Rows.Count > 0 Then lsOwnerIDs = adt.Rows(0).Item("OwnerIDs")

        Catch ex As Exception

        Finally

            objNTE = Nothing
            adt = Nothing
        End Try
        Return lsOwnerIDs

    End Function

    ''' <summary>
    ''' Returns the objections under the latest head for the proposal, whatever its creator. The
    ''' outer joins keep the head even when it has no details; in that case ObjHeadIDChk is -1 and
    ''' the detail and master columns are null. On exception, the error is logged and Nothing is
    ''' returned.
    ''' </summary>
    Public Function GetObjectionList(ByVal plProposalID As Long, Optional ByVal plDocumentID As Long = -1) As DataSet
        Dim sbSQL As New Text.StringBuilder

        Try

            sbSQL.Append(" SELECT OBJDETAILS.Remarks as Remarks, OBJMAST.ObjectionDesciption as ObjectionDesciption, " _
            & " DOCMAST.DocumentName as DocumentName, OBJHEAD.CreatedByID as CreatedByID, ") _
            .Append(" OBJHEAD.ObjHeadID as ObjHeadID , ") _
            .Append("  OBJHEAD.ProposalID as ProposalID , ") _
            .Append("  OBJHEAD.ObjectionDate  as ObjectionDate , ") _
            .Append(" isnull(OBJDETAILS.ObjHeadID,-1) as ObjHeadIDChk, ") _
            .Append(" OBJDETAILS.ObjectionID as ObjectionID   ") _
            .Append(" FROM" & vbTab & "NT_Document_Master DOCMAST ") _
            .Append(" RIGHT OUTER JOIN NT_ObjectionHead OBJHEAD ") _
            .Append(" LEFT OUTER JOIN NT_ObjectionDetails OBJDETAILS ON OBJHEAD.ObjHeadID = OBJDETAILS.ObjHeadID ") _
            .Append(" LEFT OUTER JOIN NT_ObjectionMaster OBJMAST ON OBJDETAILS.ObjectionID = OBJMAST.ObjectionID ON DOCMAST.DocumentID =  " _
            & "              OBJMAST.DocumentID ") _
            .Append(" WHERE ") _
            .Append(" OBJHEAD.ObjHeadID = (Select max(ObjHeadID) FROM NT_ObjectionHead WHERE Proposalid =" & plProposalID & ") ")
            ' The default of -1 means no document filter. Any other value also drops head-only
            ' rows, because their DocumentID is null and fails the equality test.
            If (plDocumentID <> -1) Then
                sbSQL.Append(" AND DOCMAST.DocumentID = " & plDocumentID & " ")
            End If

            Return GetData(sbSQL.ToString(), "", Nothing, "TCDataSource")

        Catch eTCP As Exception
            ErrorLog(Today(), "RALNETEC.BPAMS.FormTemplates", "NT_Objections", "GetObjection", eTCP.Message)

        End Try
    End Function

End Class
