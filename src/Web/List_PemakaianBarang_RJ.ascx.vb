Imports System.Web.UI.WebControls

Namespace Web
''' <summary>
''' One service of an outpatient transaction on Web/PemakaianBarang_RJ.aspx, which loads a section
''' of this control for each usage header (pakaiObatHD) and fills its captions and its grid of
''' items: the page handles adding an item, editing a listed one and posting the section through the
''' three events, each raised with this section as its source.
''' </summary>
Public Class List_PemakaianBarang_RJ
    Inherits System.Web.UI.UserControl

    ''' <summary>A command of a listed item ("select"); enable tells whether the section may still change.</summary>
    Public Event onItemCommand(ByVal enable As Boolean, ByVal source As Object, ByVal e As DataGridCommandEventArgs)
    ''' <summary>Add an item to the usage header IDPakaiObat.</summary>
    Public Event onAddNew(ByVal source As Object, ByVal IDPakaiObat As String)
    ''' <summary>Post the usage header IDPakaiObat.</summary>
    Public Event onItemPosting(ByVal source As Object, ByVal IDPakaiObat As String)

    Private Sub gridItems_ItemCommand(ByVal source As Object, ByVal e As DataGridCommandEventArgs) Handles gridItems.ItemCommand
        RaiseEvent onItemCommand(btnPostingItem.Enabled, Me, e)
    End Sub

    Private Sub btnAddNewRow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddNewRow.Click
        RaiseEvent onAddNew(Me, SectionHeaderCaption_IDPakaiOBat.Text.Trim)
    End Sub

    Private Sub btnPostingItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPostingItem.Click
        RaiseEvent onItemPosting(Me, SectionHeaderCaption_IDPakaiOBat.Text.Trim)
    End Sub
End Class
End Namespace
