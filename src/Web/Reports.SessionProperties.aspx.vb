' Keeps four report-page strings in session state under fixed "Cache:RptAspx:" keys, so they
' persist across requests in one user session. Each property reads its key back as a string and
' removes it when given an empty value.
Namespace Web
Partial Public Class Reports
    Inherits PageBase

    Public Property Session_rpt() As String
        Get
            Try
                ' A missing key yields Nothing, not String.Empty; the catch covers only a failed
                ' session access or a stored value that cannot convert to String.
                Return CType(Session("Cache:RptAspx:rpt:"), String)
            Catch ex As Exception
                Return String.Empty
            End Try
        End Get
        Set(ByVal value As String)
            ' VB string equality treats "" as equal to Nothing, so assigning either removes the
            ' key, and a later read returns Nothing.
            If value = Nothing Then
                Session.Remove("Cache:RptAspx:rpt:")
            Else
                Session("Cache:RptAspx:rpt:") = value
            End If
        End Set
    End Property
    Public Property Session_ReportCaption() As String
        Get
            Try
                Return CType(Session("Cache:RptAspx:reportCaption:"), String)
            Catch ex As Exception
                Return String.Empty
            End Try
        End Get
        Set(ByVal value As String)
            ' The same rule applies here: assigning "" or Nothing clears the caption key.
            If value = Nothing Then
                Session.Remove("Cache:RptAspx:reportCaption:")
            Else
                Session("Cache:RptAspx:reportCaption:") = value
            End If
        End Set
    End Property
    Public Property Session_ReturnUrl() As String
        Get
            Try
                Return CType(Session("Cache:RptAspx:returnUrl:"), String)
            Catch ex As Exception
                Return String.Empty
            End Try
        End Get
        Set(ByVal value As String)
            If value = Nothing Then
                Session.Remove("Cache:RptAspx:returnUrl:")
            Else
                Session("Cache:RptAspx:returnUrl:") = value
            End If
        End Set
    End Property
    Public Property Session_par() As String
        Get
            Try
                Return CType(Session("Cache:RptAspx:par:"), String)
            Catch ex As Exception
                Return String.Empty
            End Try
        End Get
        Set(ByVal value As String)
            ' Clearing par this way leaves the other three keys untouched.
            If value = Nothing Then
                Session.Remove("Cache:RptAspx:par:")
            Else
                Session("Cache:RptAspx:par:") = value
            End If
        End Set
    End Property
End Class
End Namespace
