Imports System
Imports System.Text
Imports RALNETEC.DataAccess

''' <summary>
''' Represents one objection head for a proposal together with its ArrayList of NTObjectionDetails
''' lines, and saves or loads both as a unit. Create and Update each open a transaction on
''' TCDataSource, write the head row, pass the head key down to every line, and commit only after
''' the lines are written, rolling back on any failure. Loading goes the other way:
''' getNTObjectionHead fills the properties from the first matching head row, then replaces the line
''' list by querying NTObjectionDetails with the resulting ObjHeadID. ObjHeadID is the shared state
''' that ties the head to its lines in every path.
''' </summary>
Public Class NTObjectionHead
#Region "Properties"
    Private mlObjHeadID As Int64 = 0
    Public Property ObjHeadID() As Int64
        Get
            Return mlObjHeadID
        End Get
        Set(ByVal Value As Int64)
            mlObjHeadID = Value
        End Set
    End Property
    Dim mlProposalID As Int64 = 0
    Public Property ProposalID() As Int64
        Get
            Return mlProposalID
        End Get
        Set(ByVal Value As Int64)
            mlProposalID = Value
        End Set
    End Property
    Dim mdtObjectionDate As Date = #1/1/1900#
    Public Property ObjectionDate() As Date
        Get
            Return mdtObjectionDate
        End Get
        Set(ByVal Value As Date)
            mdtObjectionDate = Value
        End Set
    End Property
    Dim mlCreatedByID As Int64 = 0
    Public Property CreatedByID() As Int64
        Get
            Return mlCreatedByID
        End Get
        Set(ByVal Value As Int64)
            mlCreatedByID = Value
        End Set
    End Property
#End Region
    ''' <summary>
    ''' The head row is inserted first because its new key, returned by AddData, is what
    ''' createObjectionDetails stamps onto every line. On success the function returns no value, so
    ''' callers read the key from ObjHeadID. The Boolean from BeginTrans is handed back unchanged to
    ''' CommitTrans or RollBackTrans.
    ''' </summary>
    Public Function Create()
        Dim trns As Boolean
        Dim lsSQL As New StringBuilder

        Try
            trns = clsDataAccessFunctions.BeginTrans("TCDataSource")

            lsSQL.Append(" Insert Into NT_ObjectionHead ")
            lsSQL.Append("( ProposalID,ObjectionDate,CreatedByID ) ")
            lsSQL.Append(" Values (")
            lsSQL.Append(ProposalID).Append(",")
            lsSQL.Append(clsFunctions.GetQuote(ObjectionDate))
            lsSQL.Append(",").Append(CreatedByID).Append(")")

            ObjHeadID = clsDataAccessFunctions.AddData(lsSQL.ToString, "NT_ObjectionHead", "TCDataSource")
            createObjectionDetails()

            clsDataAccessFunctions.CommitTrans(trns, "TCDataSource")

        Catch ex As Exception
            clsDataAccessFunctions.RollBackTrans(trns, "TCDataSource")
            Create = -1
            clsFunctions.ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates", "NTObjectionHead", "Create", ex.Message)
            Throw (ex)
        Finally
            lsSQL = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Lines owned by the head. Create and Update write the items in this list, and
    ''' getNTObjectionDetails replaces the list when loading.
    ''' </summary>
    Dim marrNTObjectionDetails As ArrayList = New ArrayList

    Public Property NTObjectionDetails() As ArrayList
        Get
            Return marrNTObjectionDetails
        End Get
        Set(ByVal Value As ArrayList)
            marrNTObjectionDetails = Value

        End Set
    End Property

    ''' <summary>
    ''' Overwrites each line's ObjHeadID before inserting it, so lines can be added to the list
    ''' before the head has a key. Any failed insert propagates to Create, which rolls back the
    ''' whole transaction.
    ''' </summary>
    Private Function createObjectionDetails()
        Dim lobjNTObjectionDetails As NTObjectionDetails
        Try
            For Each lobjNTObjectionDetails In Me.NTObjectionDetails
                lobjNTObjectionDetails.ObjHeadID = ObjHeadID
                lobjNTObjectionDetails.Create()
            Next
        Catch ex As Exception
            Throw (ex)
        End Try
    End Function

    ''' <summary>
    ''' Rewrites all head columns for the row keyed by the current ObjHeadID, then replaces the
    ''' lines. Both steps run inside one transaction and are rolled back together if either fails.
    ''' </summary>
    Public Function Update()
        Dim trns As Boolean
        Dim lsSQL As New StringBuilder
        Try
            trns = clsDataAccessFunctions.BeginTrans("TCDataSource")
            lsSQL.Append(" UPDate NT_ObjectionHead set  ")
            lsSQL.Append(" ObjHeadID = ").Append(ObjHeadID)
            lsSQL.Append(",").Append("ProposalID = ").Append(ProposalID).Append(",").Append("ObjectionDate = ").Append(clsFunctions.GetQuote(ObjectionDate)).Append(",").Append("CreatedByID = ").Append(CreatedByID)
            lsSQL.Append(" where ObjHeadID = ").Append(ObjHeadID)

            clsDataAccessFunctions.UpdateData(lsSQL.ToString, "TCDataSource")
            updateObjectionDetails()
            clsDataAccessFunctions.CommitTrans(trns, "TCDataSource")
        Catch ex As Exception
            clsDataAccessFunctions.RollBackTrans(trns, "TCDataSource")
            clsFunctions.ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates", "NTObjectionHead", "Update", ex.Message)
            Throw (ex)
        Finally
            lsSQL = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Lines are not matched one by one: every stored line of the head is removed and the current
    ''' list is inserted afresh. A line dropped from the list therefore disappears from the table,
    ''' and an empty list leaves the head with no lines.
    ''' </summary>
    Private Function updateObjectionDetails()
        Dim lobjNTObjectionDetails As NTObjectionDetails
        Try
            lobjNTObjectionDetails = New NTObjectionDetails
            lobjNTObjectionDetails.ObjHeadID = ObjHeadID
            lobjNTObjectionDetails.Delete() 'delete old details and save new list
            For Each lobjNTObjectionDetails In Me.NTObjectionDetails
                lobjNTObjectionDetails.ObjHeadID = ObjHeadID
                lobjNTObjectionDetails.Create()
            Next
        Catch ex As Exception
            Throw (ex)
        End Try
    End Function
    ''' <summary>
    ''' Passing -1 means no filter on that column, so with both arguments at -1 the query matches
    ''' every head. Only the first returned row is used, and the query has no ORDER BY, so which row
    ''' that is among several matches is up to the database. When nothing matches, ObjHeadID becomes
    ''' 0, the other properties keep their earlier values, and the line list is still reloaded for
    ''' that key.
    ''' </summary>
    Public Function getNTObjectionHead(Optional ByVal plObjHeadID As Int64 = -1, Optional ByVal plProposalID As Int64 = -1)
        Dim ldtNTObjectionHead As DataTable
        Dim lsSQL As New StringBuilder
        Try
            lsSQL.Append(" Select * from  ")
            lsSQL.Append(" NT_ObjectionHead where 1 = 1 ")
            If plObjHeadID <> -1 Then lsSQL.Append(" AND ObjHeadID = ").Append(plObjHeadID)
            If plProposalID <> -1 Then lsSQL.Append(" AND ProposalID = ").Append(plProposalID)
            ldtNTObjectionHead = clsDataAccessFunctions.GetData(lsSQL.ToString, , Nothing, "TCDataSource").Tables(0)
            If ldtNTObjectionHead.Rows.Count > 0 Then
                Ini_NTObjectionHead(ldtNTObjectionHead.Rows(0))
            Else
                mlObjHeadID = 0
            End If
            getNTObjectionDetails()
        Catch ex As Exception
            clsFunctions.ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates", "NTObjectionHead", "getNTObjectionHead", ex.Message)
            Throw (ex)
        End Try
    End Function
    ''' <summary>
    ''' Each column must be non-null and convertible to its property type.
    ''' </summary>
    Friend Sub Ini_NTObjectionHead(ByVal pyDataRow As DataRow)
        ObjHeadID = pyDataRow("ObjHeadID")
        ProposalID = pyDataRow("ProposalID")
        ObjectionDate = pyDataRow("ObjectionDate")
        CreatedByID = pyDataRow("CreatedByID")
    End Sub
    ''' <summary>
    ''' Replaces the list object rather than clearing it, so an ArrayList obtained earlier from the
    ''' NTObjectionDetails property no longer reflects this head.
    ''' </summary>
    Public Function getNTObjectionDetails()
        Dim objNT As New NTObjectionDetails
        marrNTObjectionDetails = objNT.getObjectionDetails(ObjHeadID)
    End Function
    ''' <summary>
    ''' Returns the joined DataSet, which, unlike the loaded list, also carries ObjDesc for each
    ''' line.
    ''' </summary>
    Public Function getNTObjectionDetailsDataSet()
        Dim objNT As New NTObjectionDetails
        Return objNT.getObjectionDetails(ObjHeadID, True)
    End Function

End Class
