Imports System.Data.SqlTypes
Imports DRAVANIX.BussinessRules

Namespace Common.BussinessRules
    ''' <summary>
    ''' The hospital's own data (name, address, telephone, fax, e-mail, website) printed in the
    ''' headers of notes, labels and boards.
    ''' </summary>
    Public Class datars
        Inherits Global.DRAVANIX.BussinessRules.BRInteractionBase

        ''' <summary>
        ''' Until SelectOne finds a row, each field keeps the default SqlString, which is Null.
        ''' </summary>
        Private _nmrs, _almrs1, _noteleponrs1, _noteleponrs2, _noteleponrs3, _nofaxrs, _email, _website As SqlString

        ''' <summary>
        ''' Reads the hospital row into the properties and returns it; no row leaves them as they
        ''' were.
        ''' </summary>
        Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
            Dim table As DataTable = ExecuteTable("sprs_datars_SelectOne")
            If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
                ' Only the first row is read; any further rows are ignored.
                With table.Rows(0)
                    ' ProcessNull.GetString turns a NULL column into an empty string, so after a
                    ' load no field is Null. A missing name reads as an empty, non-null SqlString.
                    _nmrs = ProcessNull.GetString(.Item("nmrs"))
                    _almrs1 = ProcessNull.GetString(.Item("almrs1"))
                    _noteleponrs1 = ProcessNull.GetString(.Item("noteleponrs1"))
                    _noteleponrs2 = ProcessNull.GetString(.Item("noteleponrs2"))
                    _noteleponrs3 = ProcessNull.GetString(.Item("noteleponrs3"))
                    _nofaxrs = ProcessNull.GetString(.Item("nofaxrs"))
                    _email = ProcessNull.GetString(.Item("email"))
                    _website = ProcessNull.GetString(.Item("website"))
                End With
            End If
            ' The table is returned as ExecuteTable gave it, empty or Nothing included. This lets
            ' a caller tell a failed lookup from a loaded one, which the properties cannot once an
            ' earlier call has filled them.
            Return table
        End Function

        ''' <summary>
        ''' The properties are read-only, and only SelectOne sets them.
        ''' </summary>
        Public ReadOnly Property nmrs() As SqlString
            Get
                Return _nmrs
            End Get
        End Property

        Public ReadOnly Property almrs1() As SqlString
            Get
                Return _almrs1
            End Get
        End Property

        Public ReadOnly Property noteleponrs1() As SqlString
            Get
                Return _noteleponrs1
            End Get
        End Property

        Public ReadOnly Property noteleponrs2() As SqlString
            Get
                Return _noteleponrs2
            End Get
        End Property

        Public ReadOnly Property noteleponrs3() As SqlString
            Get
                Return _noteleponrs3
            End Get
        End Property

        Public ReadOnly Property nofaxrs() As SqlString
            Get
                Return _nofaxrs
            End Get
        End Property

        Public ReadOnly Property email() As SqlString
            Get
                Return _email
            End Get
        End Property

        Public ReadOnly Property website() As SqlString
            Get
                Return _website
            End Get
        End Property
    End Class
End Namespace
