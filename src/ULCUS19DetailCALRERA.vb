Imports RALNETEC.DataAccess
''' <summary>
''' Holds one NT_US19Detail row keyed by ULCOrderID, with an Exemptions count and an Area. None of
''' the writes here opens a transaction.
''' </summary>
Public Class ULCUS19DetailCALRERA
    Private mlULCOrderID As Long
    Private miExemptions As Integer
    Private mdArea As Double

    Public Property ULCOrderID() As Long
        Get
            Return mlULCOrderID
        End Get
        Set(ByVal Value As Long)
            mlULCOrderID = Value
        End Set
    End Property

    Public Property Exemptions() As Integer
        Get
            Return miExemptions
        End Get
        Set(ByVal Value As Integer)
            miExemptions = Value
        End Set
    End Property
    Public Property Area() As Double
        Get
            Return mdArea
        End Get
        Set(ByVal Value As Double)
            mdArea = Value
        End Set
    End Property

    ''' <summary>
    ''' Inserts the three fields and returns ULCOrderID, which is taken from the object and not from
    ''' the database. Area uses the invariant culture, so 12.5 is written as "12.5" whatever the
    ''' machine's decimal separator is.
    ''' </summary>
    Public Function Create()

        Dim sbSql As New System.Text.StringBuilder
        Try
            sbSql.Append("Insert Into NT_US19Detail ").Append("(ULCOrderID, Exemptions, ").Append("Area )  ").Append(" Values (").Append(CStr(mlULCOrderID) + ", ").Append(CStr(miExemptions) + ", ").Append(mdArea.ToString(Globalization.CultureInfo.InvariantCulture) + ")")
            clsDataAccessFunctions.AddData(sbSql.ToString, "NT_US19Detail", "TCDataSource")
            Return ULCOrderID

        Catch ex As Exception

            clsFunctions.ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates", "ULCUS19Detail", "Create", ex.Message)
            Throw (ex)

        Finally
            sbSql = Nothing

        End Try

    End Function


#Region "Get ULCUS19 based on ULCOrderID"
    ''' <summary>
    ''' Copies the first matching row into the properties. When no row matches, only ULCOrderID is
    ''' reset to 0, while Exemptions and Area keep their old values. The DataSet is disposed after
    ''' the copy and nothing is returned.
    ''' </summary>
    Public Function GetULCUS19ByID(ByVal plULCOrderID As Long)
        Dim ds As DataSet
        Dim SqlStr As New System.Text.StringBuilder
        Try
            SqlStr.Append(" Select ULCOrderID, Exemptions, ").Append(" Area  ").Append(" From NT_US19Detail where 1 = 1 ")

            SqlStr.Append(" AND ULCOrderID = ").Append(plULCOrderID)

            ds = clsDataAccessFunctions.GetData(SqlStr.ToString, , , "TCDataSource")

            If (ds.Tables(0).Rows.Count <> 0) Then
                Call Ini_NTULCUS19(ds.Tables(0).Rows(0))
            Else
                mlULCOrderID = 0
            End If
        Catch ex As Exception

            clsFunctions.ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates", "NTULC", "GetULCList", ex.Message)
            Throw (ex)
        Finally
            ' ds is still Nothing when GetData throws, so the check avoids calling Dispose on it.
            If ds IsNot Nothing Then ds.Dispose()
            ds = Nothing
            SqlStr = Nothing
        End Try
    End Function
#End Region

#Region "subRoutine to fill VO from Database"
    Friend Sub Ini_NTULCUS19(ByVal pyDataRow As DataRow)
        Me.ULCOrderID = CLng(pyDataRow.Item("ULCOrderID"))
        Me.Exemptions = CInt(pyDataRow.Item("Exemptions"))
        Me.Area = CDbl(pyDataRow.Item("Area"))
    End Sub
#End Region

    ''' <summary>
    ''' ULCOrderID is both set and matched to the same value, so only Exemptions and Area actually
    ''' change. Area is formatted with the invariant culture, as in Create.
    ''' </summary>
    Public Function Update()
        Dim SqlStr As New System.Text.StringBuilder
        Try
            SqlStr.Append(" UPDate NT_US19Detail set  ")
            SqlStr.Append(" ULCOrderID = ").Append(ULCOrderID)
            SqlStr.Append(",").Append(" Exemptions = ").Append(Exemptions)
            SqlStr.Append(",").Append(" Area = ").Append(Area.ToString(Globalization.CultureInfo.InvariantCulture))
            SqlStr.Append(" where ULCOrderID = ").Append(ULCOrderID)
            clsDataAccessFunctions.UpdateData(SqlStr.ToString, "TCDataSource")
        Catch ex As Exception
            clsFunctions.ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates", "ULCUS19Detail", "Update", ex.Message)
            Throw (ex)
        Finally
            SqlStr = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Removes every NT_US19Detail row with this object's ULCOrderID. The properties are left
    ''' unchanged afterwards.
    ''' </summary>
    Public Function Delete()
        Dim SqlStr As New System.Text.StringBuilder
        Try

            SqlStr.Append(" Delete From NT_US19Detail Where ULCOrderID = ").Append(ULCOrderID)
            clsDataAccessFunctions.DeleteData(SqlStr.ToString, "TCDataSource")
        Catch ex As Exception
            clsFunctions.ErrorLog(Today, "RALNETEC.BPAMS.FormTemplates", "ULCUS19Detail", "Delete", ex.Message)
            Throw (ex)
        Finally
            SqlStr = Nothing
        End Try
    End Function

End Class
