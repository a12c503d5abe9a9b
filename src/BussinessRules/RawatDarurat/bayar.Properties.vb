' Exposes the stored values of the bayar class as SqlTypes-typed properties, so each value can
' carry a database Null as well as an ordinary value. Every property reads and writes its own
' private backing field, and no property touches another's field or checks another's value. The
' setters fall into two groups: one group throws ArgumentOutOfRangeException when given a Null,
' and the other stores whatever it receives, Null included. TglKartu2 and TglKartu3 have no
' setter, so only code inside bayar can change them.
Imports System.Data.SqlTypes
Imports DRAVANIX.Medinfras.Common
Imports DRAVANIX.SystemFrameWork
Imports DRAVANIX.BussinessRules

Namespace BussinessRules.RawatDarurat
    Partial Public Class bayar
        Inherits BRInteractionBase





        ''' <summary>
        ''' The Null check runs before the assignment, so a rejected value throws and leaves the
        ''' previous _bank2 unchanged. Only the Null value is refused; any non-null value is stored
        ''' as given, with no length or format check.
        ''' </summary>
        Public Property Bank2() As SqlString
            Get
                Return _bank2
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Bank2", "Bank2 can't be NULL")
                End If
                _bank2 = Value
            End Set
        End Property
        ''' <summary>
        ''' Same Null-rejecting pattern as Bank2; the exception's ParamName is "NoKartu2", which
        ''' matches the property name.
        ''' </summary>
        Public Property NoKartu2() As SqlString
            Get
                Return _noKartu2
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("NoKartu2", "NoKartu2 can't be NULL")
                End If
                _noKartu2 = Value
            End Set
        End Property
        ''' <summary>
        ''' Read-only: there is no setter, so callers outside the class cannot assign _tglKartu2 and
        ''' only code within bayar writes it. Callers should test IsNull before reading Value,
        ''' because Value on a Null SqlDateTime throws SqlNullValueException.
        ''' </summary>
        Public ReadOnly Property TglKartu2() As SqlDateTime
            Get
                Return _tglKartu2
            End Get
        End Property
        ''' <summary>
        ''' Unlike the card and bank string setters, this SqlMoney setter has no Null check, so
        ''' SqlMoney.Null can be stored and read back. SqlMoney keeps four decimal places. An
        ''' out-of-range amount fails with OverflowException when the SqlMoney is built, before this
        ''' setter runs.
        ''' </summary>
        Public Property Bayar3() As SqlMoney
            Get
                Return _bayar3
            End Get
            Set(ByVal Value As SqlMoney)
                _bayar3 = Value
            End Set
        End Property
        ''' <summary>
        ''' Refuses Null in the same way as Bank2; a failed set leaves _kartu3 as it was.
        ''' </summary>
        Public Property Kartu3() As SqlString
            Get
                Return _kartu3
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kartu3", "Kartu3 can't be NULL")
                End If
                _kartu3 = Value
            End Set
        End Property
        Public Property Bank3() As SqlString
            Get
                Return _bank3
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Bank3", "Bank3 can't be NULL")
                End If
                _bank3 = Value
            End Set
        End Property
        Public Property NoKartu3() As SqlString
            Get
                Return _noKartu3
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("NoKartu3", "NoKartu3 can't be NULL")
                End If
                _noKartu3 = Value
            End Set
        End Property
        ''' <summary>
        ''' Read-only like TglKartu2; it has no public way to be set.
        ''' </summary>
        Public ReadOnly Property TglKartu3() As SqlDateTime
            Get
                Return _tglKartu3
            End Get
        End Property
        ''' <summary>
        ''' Accepts Null without a check, the same as Bayar3 and Bayar5.
        ''' </summary>
        Public Property Bayar4() As SqlMoney
            Get
                Return _bayar4

            End Get
            Set(ByVal Value As SqlMoney)
                _bayar4 = Value
            End Set
        End Property
        Public Property Kartu4() As SqlString
            Get
                Return _kartu4
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kartu4", "Kartu4 can't be NULL")
                End If
                _kartu4 = Value
            End Set
        End Property
        Public Property Bank4() As SqlString
            Get
                Return _bank4
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Bank4", "Bank4 can't be NULL")
                End If
                _bank4 = Value
            End Set
        End Property
        Public Property NoKartu4() As SqlString
            Get
                Return _noKartu4
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("NoKartu4", "NoKartu4 can't be NULL")
                End If
                _noKartu4 = Value
            End Set
        End Property
        ''' <summary>
        ''' Accepts Null. Arithmetic on SqlMoney gives Null when either operand is Null, so a sum
        ''' that includes a Null Bayar5 comes out Null rather than zero.
        ''' </summary>
        Public Property Bayar5() As SqlMoney
            Get
                Return _bayar5
            End Get
            Set(ByVal Value As SqlMoney)
                _bayar5 = Value
            End Set
        End Property
        ''' <summary>
        ''' Accepts Null. No code here ties Voucher to gratisvoucher or Disc, so any relationship
        ''' between them must be kept by whoever sets them.
        ''' </summary>
        Public Property Voucher() As SqlMoney
            Get
                Return _voucher
            End Get
            Set(ByVal Value As SqlMoney)
                _voucher = Value
            End Set
        End Property
        ''' <summary>
        ''' A separate field from Voucher, with its own setter and no Null check.
        ''' </summary>
        Public Property gratisvoucher() As SqlMoney
            Get
                Return _gratisvoucher
            End Get
            Set(ByVal Value As SqlMoney)
                _gratisvoucher = Value
            End Set
        End Property
        ''' <summary>
        ''' Accepts any SqlMoney, including Null and negative amounts; no range is enforced here.
        ''' </summary>
        Public Property Disc() As SqlMoney
            Get
                Return _disc
            End Get
            Set(ByVal Value As SqlMoney)
                _disc = Value
            End Set
        End Property
        ''' <summary>
        ''' SqlBoolean has three states (True, False and Null), and this setter accepts all three.
        ''' Reading Value while it is Null throws SqlNullValueException, so callers should check
        ''' IsNull first.
        ''' </summary>
        Public Property BlackList() As SqlBoolean
            Get
                Return _blacklist
            End Get
            Set(ByVal Value As SqlBoolean)
                _blacklist = Value
            End Set
        End Property
        Public Property Batal() As SqlBoolean
            Get
                Return _batal
            End Get
            Set(ByVal Value As SqlBoolean)
                _batal = Value
            End Set
        End Property
        ''' <summary>
        ''' Refuses Null. The ArgumentOutOfRangeException ParamName is "Tglbatal", spelled
        ''' differently from the property name, so code that matches on ParamName must use that
        ''' exact spelling.
        ''' </summary>
        Public Property TglBatal() As SqlDateTime
            Get
                Return _tglbatal
            End Get
            Set(ByVal Value As SqlDateTime)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Tglbatal", "Tglbatal can't be NULL")
                End If
                _tglbatal = Value
            End Set
        End Property
        Public Property Usrbatal() As SqlString
            Get
                Return _usrbatal
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Usrbatal", "Usrbatal can't be NULL")
                End If
                _usrbatal = Value
            End Set
        End Property
        Public Property Pembayar() As SqlString
            Get
                Return _pembayar
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Pembayar", "Pembayar can't be NULL")
                End If
                _pembayar = Value
            End Set
        End Property
        ''' <summary>
        ''' Selisih is one of the few SqlMoney properties that refuse Null; TotPiutang and
        ''' JmlWriteOff are the others. Bayar3-5, Voucher, gratisvoucher and Disc all accept it.
        ''' </summary>
        Public Property Selisih() As SqlMoney
            Get
                Return _selisih
            End Get
            Set(ByVal Value As SqlMoney)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Selisih", "Selisih can't be NULL")
                End If
                _selisih = Value
            End Set
        End Property
        ''' <summary>
        ''' Otomatis is the only SqlBoolean property here that refuses Null; BlackList, Batal,
        ''' Writeoff and FlagGl accept it. Its exception ParamName is the lowercase "otomatis".
        ''' </summary>
        Public Property Otomatis() As SqlBoolean
            Get
                Return _otomatis
            End Get
            Set(ByVal Value As SqlBoolean)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("otomatis", "otomatis can't be NULL")
                End If
                _otomatis = Value
            End Set
        End Property
        Public Property Keterangan() As SqlString
            Get
                Return _keterangan
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("keterangan", "keterangan can't be NULL")
                End If
                _keterangan = Value
            End Set
        End Property
        ''' <summary>
        ''' Refuses Null, as Tglinsert, TglBatal and TglWriteOff do. Only the card dates TglKartu2
        ''' and TglKartu3 lack a setter.
        ''' </summary>
        Public Property Tglupdate() As SqlDateTime
            Get
                Return _tglupdate
            End Get
            Set(ByVal Value As SqlDateTime)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Tglupdate", "Tglupdate can't be NULL")
                End If
                _tglupdate = Value
            End Set
        End Property
        Public Property Tglinsert() As SqlDateTime
            Get
                Return _tglinsert
            End Get
            Set(ByVal Value As SqlDateTime)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Tglinsert", "Tglinsert can't be NULL")
                End If
                _tglinsert = Value
            End Set
        End Property
        Public Property Usrupdate() As SqlString
            Get
                Return _usrupdate
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Usrupdate", "Usrupdate can't be NULL")
                End If
                _usrupdate = Value
            End Set
        End Property
        Public Property Usrinsert() As SqlString
            Get
                Return _usrinsert
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Usrinsert", "Usrinsert can't be NULL")
                End If
                _usrinsert = Value
            End Set
        End Property
        ''' <summary>
        ''' Refuses Null. The exception message says "Kode Instansi" rather than the property name,
        ''' but the ParamName is still "KdInstansi".
        ''' </summary>
        Public Property KdInstansi() As SqlString
            Get
                Return _kdinstansi
            End Get
            Set(ByVal value As SqlString)
                If value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdInstansi", "Kode Instansi can't be NULL")
                End If
                _kdinstansi = value
            End Set
        End Property
        ''' <summary>
        ''' Refuses Null with ParamName "totPiutang", which starts with a lowercase letter unlike
        ''' the property.
        ''' </summary>
        Public Property TotPiutang() As SqlMoney
            Get
                Return _totpiutang
            End Get
            Set(ByVal Value As SqlMoney)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("totPiutang", "Total Piutang can't be NULL")
                End If
                _totpiutang = Value
            End Set
        End Property
        ''' <summary>
        ''' Accepts Null. SqlInt32 arithmetic throws OverflowException when a result leaves the
        ''' 32-bit range, and gives Null if either operand is Null.
        ''' </summary>
        Public Property Tempo() As SqlInt32
            Get
                Return _tempo
            End Get
            Set(ByVal Value As SqlInt32)
                _tempo = Value
            End Set
        End Property
        Public Property NoRM() As SqlString
            Get
                Return _norm
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("NoRM", "No. Rekam Medis can't be NULL")
                End If
                _norm = Value
            End Set
        End Property
        ''' <summary>
        ''' Accepts Null. Nothing here requires JmlWriteOff or TglWriteOff to be set when this flag
        ''' is True.
        ''' </summary>
        Public Property Writeoff() As SqlBoolean
            Get
                Return _writeoff
            End Get
            Set(ByVal Value As SqlBoolean)
                _writeoff = Value
            End Set
        End Property
        ''' <summary>
        ''' Refuses Null even though Writeoff accepts it, so the amount can never be stored as Null,
        ''' while the flag can.
        ''' </summary>
        Public Property JmlWriteOff() As SqlMoney
            Get
                Return _jmlwriteoff
            End Get
            Set(ByVal Value As SqlMoney)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("JmlWriteOff", "Jml Write Off can't be NULL")
                End If
                _jmlwriteoff = Value
            End Set
        End Property
        ''' <summary>
        ''' Refuses Null; the exception message writes the name as "Tgl.Writeoff".
        ''' </summary>
        Public Property TglWriteOff() As SqlDateTime
            Get
                Return _tglwriteoff
            End Get
            Set(ByVal Value As SqlDateTime)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("TglWriteOff", "Tgl.Writeoff can't be NULL")
                End If
                _tglwriteoff = Value
            End Set
        End Property
        ''' <summary>
        ''' From here to the end of the class, every setter stores its value without a Null check.
        ''' </summary>
        Public Property NoInvoice() As SqlString
            Get
                Return _noinvoice
            End Get
            Set(ByVal Value As SqlString)
                _noinvoice = value
            End Set
        End Property
        Public Property nokwitansi() As SqlString
            Get
                Return _nokwitansi
            End Get
            Set(ByVal value As SqlString)
                _nokwitansi = value
            End Set
        End Property
        Public Property nobayar2() As SqlString
            Get
                Return _nobayar2
            End Get
            Set(ByVal value As SqlString)
                _nobayar2 = value
            End Set
        End Property

        Public Property app() As SqlString
            Get
                Return _app
            End Get
            Set(ByVal value As SqlString)
                _app = value
            End Set
        End Property
        Public Property pemegangkartu2() As SqlString
            Get
                Return _pemegangkartu2
            End Get
            Set(ByVal value As SqlString)
                _pemegangkartu2 = value
            End Set
        End Property
        Public Property pemegangkartu3() As SqlString
            Get
                Return _pemegangkartu3
            End Get
            Set(ByVal value As SqlString)
                _pemegangkartu3 = value
            End Set
        End Property
        Public Property pemegangkartu4() As SqlString
            Get
                Return _pemegangkartu4
            End Get
            Set(ByVal value As SqlString)
                _pemegangkartu4 = value
            End Set
        End Property
        Public Property shift() As SqlString
            Get
                Return _shift
            End Get
            Set(ByVal value As SqlString)
                _shift = value
            End Set
        End Property
        Public Property kdtpdiskon() As SqlString
            Get
                Return _kdtpdiskon
            End Get
            Set(ByVal value As SqlString)
                _kdtpdiskon = value
            End Set
        End Property
        ''' <summary>
        ''' Uses SqlDecimal rather than SqlMoney, so its precision and scale come from the assigned
        ''' value and are not fixed at four decimal places. It accepts Null.
        ''' </summary>
        Public Property depositin() As SqlDecimal
            Get
                Return _depositin
            End Get
            Set(ByVal value As SqlDecimal)
                _depositin = value
            End Set
        End Property
        ''' <summary>
        ''' Same type and Null handling as depositin; no code here links the two fields.
        ''' </summary>
        Public Property depositout() As SqlDecimal
            Get
                Return _depositout
            End Get
            Set(ByVal value As SqlDecimal)
                _depositout = value
            End Set
        End Property
        ''' <summary>
        ''' Accepts True, False or Null with no check, like the other flags except Otomatis.
        ''' </summary>
        Public Property FlagGl() As SqlBoolean
            Get
                Return _FlagGL
            End Get
            Set(ByVal value As SqlBoolean)
                _FlagGL = value
            End Set
        End Property
    End Class
End Namespace
