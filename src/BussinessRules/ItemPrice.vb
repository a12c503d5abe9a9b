' Looks up an item's price by running the GetItemPrice stored procedure with the item, unit group,
' unit, business partner, class, transaction date and app ID as parameters. It returns the
' procedure's result set as a DataTable. The call uses the connection held by the base class, and
' that connection is opened and closed within the call.
Imports Microsoft.VisualBasic

Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports DRAVANIX.Common

Namespace BussinessRules
Public Class ItemPrice
    Inherits BRInteractionBase

#Region " Class Member Declarations "
    Private BasePrice, Price, DeductiblePrice, Discount As Decimal
#End Region

#Region " Class Constructors "
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal strConnectionString As String)
        MyBase.New()
        Me.ConnectionString = strConnectionString
    End Sub
#End Region

#Region " Class Methods "
    ''' <summary>
    ''' Returns Nothing instead of throwing when any step fails, because the exception is published
    ''' and then swallowed. Callers must check for Nothing before reading rows.
    ''' </summary>
    Public Function GetItemPrice(ByVal _itemID As String, ByVal _unitGroupID As String, ByVal _unitID As String, _
                                 ByVal _businessPartnerID As String, ByVal _classID As String, ByVal _transactionDate As DateTime, ByVal _appID As String) As DataTable
        Dim cmdToExecute As SqlCommand = New SqlCommand
        cmdToExecute.CommandText = "GetItemPrice"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        Dim dt As DataTable = New DataTable("GetItemPrice")
        Dim da As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)

        cmdToExecute.Connection = _mainConnection
        Try
            cmdToExecute.Parameters.AddWithValue("@itemID", _itemID)
            cmdToExecute.Parameters.AddWithValue("@unitGroupID", _unitGroupID)
            cmdToExecute.Parameters.AddWithValue("@unitID", _unitID)
            cmdToExecute.Parameters.AddWithValue("@businessPartnerID", _businessPartnerID)
            cmdToExecute.Parameters.AddWithValue("@classID", _classID)
            cmdToExecute.Parameters.AddWithValue("@transactionDate", _transactionDate)
            cmdToExecute.Parameters.AddWithValue("@appID", _appID)

            ' The connection is opened before Fill, so the adapter uses it as it is and does not
            ' open or close it itself. The Finally block then closes it whether or not Fill
            ' succeeded.
            _mainConnection.Open()
            da.Fill(dt)
            GetItemPrice = dt

        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
            da.Dispose()
        End Try
    End Function
#End Region

End Class
End Namespace
