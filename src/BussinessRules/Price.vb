Imports System
Imports System.Data.SqlClient

Namespace BussinessRules
    ''' <summary>
    ''' Holds price components in memory; GetItemPrice fills one from the price procedure. Nothing
    ''' checks ranges, so negative values or values over 100 are kept as given. Every component is 0
    ''' until it is set.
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
        ''' The price of item <paramref name="itemID"/> for a registration (or prescription) of
        ''' application <paramref name="appID"/>, unit group and unit, class and business partner on
        ''' <paramref name="transactionDate"/>, from the GetItemPrice procedure as
        ''' CommonFunction_.GetItemPrice1 reads it (Price into komptr1, DeductiblePrice into
        ''' komptr1sl, BasePrice into dkomptr1, Discount into komptr1bb). The last three arguments
        ''' are not used by this lookup.
        ''' </summary>
        Public Shared Function GetItemPrice(ByVal registrationNo As String, ByVal appID As String, ByVal itemID As String, ByVal unitGroupID As String, ByVal unitID As String, ByVal classID As String, ByVal businessPartnerID As String, ByVal transactionDate As Date, ByVal reserved1 As String, ByVal reserved2 As String, ByVal reserved3 As String) As Price
            Return CommonFunction_.GetItemPrice1(registrationNo, appID, itemID, unitGroupID, unitID, classID, businessPartnerID, transactionDate)
        End Function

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
