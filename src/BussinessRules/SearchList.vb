Imports System.Data.SqlClient

Namespace BussinessRules
    ''' <summary>
    ''' A search list of the search page (SearchList.aspx?cd=SearchID): the parameters that its
    ''' search procedure takes from the calling page.
    ''' </summary>
    Public Class SearchList
        Inherits BRInteractionBase

        Private _searchID As String

        Public Property SearchID() As String
            Get
                Return _searchID
            End Get
            Set(ByVal value As String)
                _searchID = value
            End Set
        End Property

        ''' <summary>
        ''' The parameters of search SearchID in their order, one row each, the name in column
        ''' PARAMETER_NAME.
        ''' </summary>
        Public Function GetParamSP() As DataTable
            Return ExecuteTable("sprs_SearchList_GetParamSP", New SqlParameter("@SearchID", _searchID))
        End Function
    End Class
End Namespace
