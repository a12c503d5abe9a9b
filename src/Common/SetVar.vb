Imports System.Data.SqlClient
Imports System.Data.SqlTypes

Namespace Common
    ''' <summary>
    ''' The system variables (app, kode, nilai). GetValue leaves the value it read in the shared
    ''' nilai, where the callers read it; Update writes app, kode and nilai back.
    ''' </summary>
    Public Class SetVar
        Public Shared app As String
        Public Shared kode As String
        Public Shared nilai As SqlString

        ''' <summary>
        ''' Reads variable <paramref name="name"/> of <paramref name="appPrefix"/> into nilai, which
        ''' is Null when there is no such variable, and returns its text.
        ''' </summary>
        Public Shared Function GetValue(ByVal name As String, ByVal appPrefix As String) As String
            Dim table As DataTable = Methods.ExecuteTable("sprs_SetVar_GetValue", _
                New SqlParameter("@kode", name), New SqlParameter("@app", appPrefix))
            If table Is Nothing OrElse table.Rows.Count = 0 OrElse IsDBNull(table.Rows(0)("nilai")) Then
                nilai = SqlString.Null
                Return String.Empty
            End If
            nilai = New SqlString(CStr(table.Rows(0)("nilai")))
            Return nilai.Value
        End Function

        Public Shared Function Update() As Boolean
            Return Methods.ExecuteTable("sprs_SetVar_Update", New SqlParameter("@app", app), _
                New SqlParameter("@kode", kode), New SqlParameter("@nilai", nilai)) IsNot Nothing
        End Function

        Public Shared Function SelectAll() As DataTable
            Return Methods.ExecuteTable("sprs_SetVar_SelectAll")
        End Function

        Public Function SelectAll_byAPP() As DataTable
            Return Methods.ExecuteTable("sprs_SetVar_SelectAll_byAPP", New SqlParameter("@app", app))
        End Function
    End Class
End Namespace
