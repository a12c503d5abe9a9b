Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Microsoft.VisualBasic

Imports DRAVANIX.Web
Imports DRAVANIX.BussinessRules
Namespace Web.secure.utilities
    Partial Class CloseTransaksi
        Inherits PageBase

#Region " Page Load & Resource Clean Up "


        ''' <summary>
        ''' The page's default indexer with key "B132" must return True; otherwise an exception
        ''' stops the request before anything is set up.
        ''' </summary>
        Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
            If Not Me("B132") Then Throw New Exception("ACCESS DENIED<br/>You might not have permission to view this directory or page.<br/>If you believe you should be able to view this directory or page, please contact your System Administrator.")
            ' Setup runs only on first load, so a postback keeps the date and code the user
            ' entered.
            If IsPostBack Then Exit Sub

            Call prepareScreen()


            ' The link calls the client-side ShowDialogTransId and passes the rendered id of the
            ' transaction box.
            lbtnTransaksi.Attributes.Add("OnClick", "ShowDialogTransId('" & txtTransaksi.ClientID & "');")

            Me.DataBind()
        End Sub

        Private Sub prepareScreen()
            ' The processing date starts at today, and the code and name start blank.
            calProses.selectedDate = Date.Now
            txtTransaksi.Text = String.Empty
            lblNmTransaksi.Text = String.Empty
        End Sub

        ''' <summary>
        ''' The typed code is looked up under field "TRANSID". A match shows its name and refreshes
        ''' the status message. No match only clears the name and leaves the message unchanged.
        ''' </summary>
        Private Sub txtTransaksi_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTransaksi.TextChanged
            Dim objStdfieldDT As New StdfieldDT
            With objStdfieldDT
                .KdField = New SqlString("TRANSID")
                .KdUser = New SqlString(txtTransaksi.Text.Trim)

                If .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    lblNmTransaksi.Text = .NmKdUser.Value.Trim
                    Call _Open()
                Else
                    lblNmTransaksi.Text = String.Empty
                End If

            End With
            objStdfieldDT.Dispose()
            objStdfieldDT = Nothing
        End Sub


        ''' <summary>
        ''' A message appears only when a history row exists for this code and date and that row's
        ''' Posting is true. It then shows TglUpdate formatted as dd-MM-yyyy. A missing or unposted
        ''' row gives an empty message.
        ''' </summary>
        Private Sub _Open()
            Dim objClose As New HistoryCloseTransaksi
            With objClose
                .KdTransaksi = New SqlString(txtTransaksi.Text.Trim)
                .TglProses = New SqlDateTime(calProses.selectedDate)

                If .SelectByKdTransaksiTglProses.Rows.Count > 0 Then
                    If .Posting.Value Then
                        lblMessage.Text = "Pernah Di Proses Pada Tanggal " & Format(.TglUpdate.Value, "dd-MM-yyyy")
                    Else
                        lblMessage.Text = String.Empty
                    End If
                Else
                    lblMessage.Text = String.Empty
                End If

            End With
            objClose.Dispose()
            objClose = Nothing
        End Sub
        ''' <summary>
        ''' Marks the code and date as processed. Whether a history row already exists chooses
        ''' Update or Insert, and the logged-on user is recorded; _Open then refreshes the message.
        ''' </summary>
        Private Sub btnProses_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnProses.Click
            Dim objClose As New HistoryCloseTransaksi
            Dim Proses As Boolean

            With objClose
                .KdTransaksi = New SqlString(txtTransaksi.Text.Trim)
                .TglProses = New SqlDateTime(calProses.selectedDate)
                ' Posting and Usrupdate are assigned after the lookup, so these are the values
                ' saved even if the lookup filled the object from a found row.
                Proses = .SelectByKdTransaksiTglProses.Rows.Count > 0

                .Posting = New SqlBoolean(True)
                .Usrupdate = New SqlString(LoggedOnUserID.Trim)

                If Proses Then
                    .Update()
                Else
                    .Insert()
                End If
            End With
            objClose.Dispose()
            objClose = Nothing
            Call _Open()
        End Sub

        ''' <summary>
        ''' Uses the same update-or-insert path with Posting false. Unprocessing a date that was
        ''' never processed still inserts an unposted row, and the message then clears.
        ''' </summary>
        Private Sub btnUnProses_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUnProses.Click
            Dim objClose As New HistoryCloseTransaksi
            Dim Proses As Boolean

            With objClose
                .KdTransaksi = New SqlString(txtTransaksi.Text.Trim)
                .TglProses = New SqlDateTime(calProses.selectedDate)
                Proses = .SelectByKdTransaksiTglProses.Rows.Count > 0

                .Posting = New SqlBoolean(False)

                .Usrupdate = New SqlString(LoggedOnUserID.Trim)

                If Proses Then
                    .Update()
                Else
                    .Insert()
                End If
            End With
            objClose.Dispose()
            objClose = Nothing
            Call _Open()
        End Sub


#End Region

    End Class
End Namespace
