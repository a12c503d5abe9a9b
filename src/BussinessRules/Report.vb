' Loads report definitions from the Report table. GetReportDataByReportCode returns the rows
' matching one report code and copies the first of them into this object's properties.
' SelectByUserGroupID lists the active, already published reports linked to a user group. Both use
' the shared base class connection, open and close it on each call, and publish any error and
' return Nothing instead of throwing.
Imports System.Text
Imports System.Data.SqlClient
Imports DRAVANIX.Common

Namespace BussinessRules
Public Class Report
    Inherits BRInteractionBase

    Private _reportID As String
    Private _parentReportID As String
    Private _reportCaption As String
    Private _url As String
    Private _reportParameter As String
    Private _appID As String
    Private _reportFileName As String
    Private _description As String
    Private _isHeader As Boolean
    Private _isActive As Boolean
    Private _publishDate As DateTime

    ''' <summary>
    ''' Filter for SelectByUserGroupID, so it must be set through UserGroupID before that call.
    ''' </summary>
    Private _UserGroupID As String

#Region " Data Access Method "
    'Untuk Melakukan Proses Query Data Laporan
    Public Function GetReportDataByReportCode(ByVal rptCode As String) As DataTable
        Dim SQLCmd As New SqlCommand

        SQLCmd.CommandText = "SELECT * FROM Report WHERE ReportID = @ReportID"
        SQLCmd.CommandType = CommandType.Text

        Dim dtb As DataTable = New DataTable("rpt_data")
        Dim DTA As SqlDataAdapter
        DTA = New SqlDataAdapter(SQLCmd)
        SQLCmd.Connection = _mainConnection
        Try
            ' A Nothing code is sent as an empty string rather than as a missing value, and the
            ' code is passed as a parameter instead of being placed in the SQL text.
            SQLCmd.Parameters.AddWithValue("@ReportID", If(rptCode, String.Empty))
            _mainConnection.Open()
            DTA.Fill(dtb)
            ' Only the first matching row is copied into the fields. With no match the fields keep
            ' whatever they held before, so check the row count of the returned table rather than
            ' the properties.
            If dtb.Rows.Count > 0 Then
                _reportID = dtb.Rows(0).Item("ReportID").ToString
                _parentReportID = ProcessNull.GetString(dtb.Rows(0).Item("ParentReportID").ToString)
                _reportCaption = dtb.Rows(0).Item("ReportCaption").ToString
                _url = dtb.Rows(0).Item("Url").ToString
                _reportParameter = dtb.Rows(0).Item("ReportParameter").ToString
                _appID = dtb.Rows(0).Item("AppID").ToString
                _reportFileName = dtb.Rows(0).Item("ReportFIleName").ToString
                ' Convert.ToBoolean and Convert.ToDateTime throw on a DBNull column. The error is
                ' then published and Nothing is returned, while the fields already assigned in
                ' this block stay changed.
                _isHeader = Convert.ToBoolean(dtb.Rows(0).Item("isHeader"))
                _isActive = Convert.ToBoolean(dtb.Rows(0).Item("isActive"))
                _description = dtb.Rows(0).Item("Description").ToString
                _publishDate = Convert.ToDateTime(dtb.Rows(0).Item("PublishDate"))
            End If

            Return dtb

        Catch ex As Exception
            ExceptionManager.Publish(ex)

        Finally
            _mainConnection.Close()
            SQLCmd.Dispose()
            DTA.Dispose()
        End Try

    End Function
#End Region

    Public Property ReportCode() As String
        Get
            Return _reportID
        End Get
        Set(ByVal Value As String)
            _reportID = Value
        End Set
    End Property

    Public Property ParentReportCode() As String
        Get
            Return _parentReportID
        End Get
        Set(ByVal Value As String)
            _parentReportID = Value
        End Set
    End Property

    Public Property ReportCaption() As String
        Get
            Return _reportCaption
        End Get
        Set(ByVal Value As String)
            _reportCaption = Value
        End Set
    End Property

    Public Property Url() As String
        Get
            Return _url
        End Get
        Set(ByVal Value As String)
            _url = Value
        End Set
    End Property

    Public Property ReportParameter() As String
        Get
            Return _reportParameter
        End Get
        Set(ByVal Value As String)
            _reportParameter = Value
        End Set
    End Property

    Public Property AppID() As String
        Get
            Return _appID
        End Get
        Set(ByVal Value As String)
            _appID = Value
        End Set
    End Property

    Public Property ReportFileName() As String
        Get
            Return _reportFileName
        End Get
        Set(ByVal Value As String)
            _reportFileName = Value
        End Set
    End Property

    Public Property IsHeader() As Boolean
        Get
            Return _isHeader
        End Get
        Set(ByVal Value As Boolean)
            _isHeader = Value
        End Set
    End Property

    Public Property IsActive() As Boolean
        Get
            Return _isActive
        End Get
        Set(ByVal Value As Boolean)
            _isActive = Value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return _description
        End Get
        Set(ByVal Value As String)
            _description = Value
        End Set
    End Property

    Public Property PublishDate() As DateTime
        Get
            Return _publishDate
        End Get
        Set(ByVal Value As DateTime)
            _publishDate = Value
        End Set
    End Property

    Public Property UserGroupID() As String
        Get
            Return _UserGroupID
        End Get
        Set(ByVal Value As String)
            _UserGroupID = Value
        End Set
    End Property

    ''' <summary>
    ''' Lists reports linked to UserGroupID that are active, belong to AppID 'FM_' and have a
    ''' publish date no later than today.
    ''' </summary>
    Public Function SelectByUserGroupID() As DataTable
        Dim SQLCmd As New SqlCommand
        ' CONVERT style 112 turns both dates into yyyymmdd text, so the comparison ignores the
        ' time of day and a report published later today already shows.
        SQLCmd.CommandText = "SELECT ugr.UserGroupID, r.* FROM UserGroupReport ugr INNER JOIN Report r on r.ReportID = ugr.ReportID WHERE ugr.UserGroupID = @UserGroupID AND r.isActive = 1 AND CONVERT(varchar(8),r.PublishDate,112) <= CONVERT(varchar(8),GETDATE(),112) AND r.AppID = 'FM_'"
        SQLCmd.CommandType = CommandType.Text

        Dim dtb As DataTable = New DataTable("ReportByUserGroupID")
        Dim DTA As SqlDataAdapter
        DTA = New SqlDataAdapter(SQLCmd)
        SQLCmd.Connection = _mainConnection

        Try
            SQLCmd.Parameters.Add("@UserGroupID", _UserGroupID)
            _mainConnection.Open()
            DTA.Fill(dtb)
            Return dtb

        Catch ex As Exception
            ExceptionManager.Publish(ex)

        Finally
            ' Closing in Finally lets the next call on this object open the shared connection
            ' again, whether the fill succeeded or failed.
            _mainConnection.Close()
            SQLCmd.Dispose()
            DTA.Dispose()
        End Try
    End Function

End Class
End Namespace
