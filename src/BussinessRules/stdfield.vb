Imports System.Data.SqlClient
Imports DRAVANIX.Common

Namespace BussinessRules
    ''' <summary>
    ''' The standard-field detail (a user code and its name within a field) under the name most
    ''' callers use: StdfieldDT, with the lookup of one code's name and the list of label printers.
    ''' </summary>
    Public Class stdfield
        Inherits StdfieldDT

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal strConnectionString As String)
            MyBase.New(strConnectionString)
        End Sub

        ''' <summary>
        ''' The name (nmkduser) of code <paramref name="kdUser"/> in field <paramref name="kdField"/>,
        ''' e.g. the label printer under "DirectPrint" / "FMETIKET"; empty when there is none.
        ''' </summary>
        Public Function GetValueStdfield(ByVal kdField As String, ByVal kdUser As String) As String
            Dim table As DataTable = ExecuteTable("sprs_StdField_Detil_SelectOne", New SqlParameter("@kdfield", kdField), New SqlParameter("@kduser", kdUser))
            If table Is Nothing OrElse table.Rows.Count = 0 Then Return String.Empty
            Return ProcessNull.GetString(table.Rows(0)("nmkduser")).Trim
        End Function

        ''' <summary>
        ''' The printers of field "DirectPrint" that labels can go to: the printer name in nmkduser
        ''' and its description in keterangan.
        ''' </summary>
        Public Function GetPrinterEtiketList() As DataTable
            Return ExecuteTable("sprs_StdField_Detil_SelectByKdfield", New SqlParameter("@kdfield", "DirectPrint"))
        End Function
    End Class
End Namespace
