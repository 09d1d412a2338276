' Stand-in for NTExtract of the maker's RALNETEC.BPAMS.FormTemplates library, which is not
' available here: only the member that this library calls.
Imports System.Data.SqlClient
Imports RALNETEC.DataAccess

Namespace RALNETEC.BPAMS.FormTemplates

    Public Class NTExtract

        ''' <summary>
        ''' The NT_ExtrctAttorGrpDetails row with that key, with its OwnerIDs.
        ''' </summary>
        Public Function GetNTExtractAttornyGroupDetailsByID(ByVal plID As Long) As DataTable
            Return clsDataAccessFunctions.GetData("SELECT * FROM NT_ExtrctAttorGrpDetails WHERE AttorGrpID = @ID", "", {New SqlParameter("@ID", plID)}, "TCDataSource").Tables(0)
        End Function

    End Class

End Namespace
