Imports System
Imports System.Data.SqlClient

Namespace BussinessRules
    ''' <summary>
    ''' Holds price components in memory only and never touches the database. Nothing checks ranges,
    ''' so negative values or values over 100 are kept as given. Every component is 0 until it is
    ''' set.
    ''' </summary>
    Public NotInheritable Class Price
        Dim _komptr1 As Decimal
        Dim _komptr1sl As Decimal
        Dim _dkomptr1 As Decimal
        Dim _komptr1bb As Decimal
        Dim _komptr1dtd As Decimal
        Dim _markup As Decimal
        Dim _pdiskon As Decimal

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Stored exactly as given, with no rounding or limits.
        ''' </summary>
        Public Property pdiskon() As Decimal
            Get
                Return _pdiskon
            End Get
            Set(ByVal value As Decimal)
                _pdiskon = value
            End Set
        End Property

        Public Property komptr1dtd() As Decimal
            Get
                Return _komptr1dtd
            End Get
            Set(ByVal value As Decimal)
                _komptr1dtd = value
            End Set
        End Property

        Public Property komptr1bb() As Decimal
            Get
                Return _komptr1bb
            End Get
            Set(ByVal value As Decimal)
                _komptr1bb = value
            End Set
        End Property

        Public Property dkomptr1() As Decimal
            Get
                Return _dkomptr1
            End Get
            Set(ByVal value As Decimal)
                _dkomptr1 = value
            End Set
        End Property

        Public Property komptr1sl() As Decimal
            Get
                Return _komptr1sl
            End Get
            Set(ByVal value As Decimal)
                _komptr1sl = value
            End Set
        End Property

        Public Property komptr1() As Decimal
            Get
                Return _komptr1
            End Get
            Set(ByVal value As Decimal)
                _komptr1 = value
            End Set
        End Property

        ''' <summary>
        ''' Stored exactly as given, with no rounding or limits.
        ''' </summary>
        Public Property markup() As Decimal
            Get
                Return _markup
            End Get
            Set(ByVal value As Decimal)
                _markup = value
            End Set
        End Property
    End Class
End Namespace
