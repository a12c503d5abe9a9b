' Keeps the fields of one inventory item and moves them to and from the database through named
' stored procedures on the shared _mainConnection. A caller sets fields through the properties, or
' loads them with SelectOne, then calls Insert, Update, Delete or one of the narrower update and
' lookup methods, each of which copies only the fields it needs into parameters. The methods that
' build their own commands open the connection themselves, close it in Finally, publish any
' exception through ExceptionManager and then return False or Nothing instead of throwing. Several
' lookups write their results back into fields such as Saldo, QtySaldo, Kdgroup and Nmdesc1, so
' the object's state after a call depends on which calls came before. New item codes are a
' three-character prefix followed by a seven-digit running number.
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.Text
Imports DRAVANIX.Common

Namespace BussinessRules
''' <summary>
''' Insert, Update, Delete, SelectAll and SelectOne override members of BRInteractionBase; every
''' other method here is specific to items. One instance holds one item at a time, and its fields
''' are shared state across all calls made on it.
''' </summary>
Public Class inventoryItem
    Inherits BRInteractionBase

#Region "Member Variables"
    ''' <summary>
    ''' Flags are SqlBoolean so an unset flag stays Null, and SqlClient sends a Null SqlTypes value
    ''' as a database NULL. The setters of Ppn, Cekexpired, Ceknobatch, srop and formalium refuse
    ''' Null, while Disctn, fdiskontrans, NonStock, Voucher, DiscountVoucher and isApproval accept
    ''' it.
    ''' </summary>
    Private _disctn As SqlTypes.SqlBoolean
    Private _ceknobatch As SqlTypes.SqlBoolean
    Private _cekexpired As SqlTypes.SqlBoolean
    Private _ppn As SqlTypes.SqlBoolean
    Private _nonstock As SqlTypes.SqlBoolean
    Private _fdiskontrans As SqlTypes.SqlBoolean
    Private _isApproval As SqlTypes.SqlBoolean

    ''' <summary>
    ''' The three supplier codes are sent together by Insert and Update. Only the second is also
    ''' used on its own, as the key of SelectByPBF and UpdateItemLeadSafetyTimeByPBF.
    ''' </summary>
    Private _kdsupplier3 As SqlString
    Private _kdsupplier2 As SqlString
    Private _kdsupplier1 As SqlString
    Private _kdmarkup As SqlString
    Private _abc As SqlString
    Private _kdgudang As SqlString
    Private _kdlokasi As SqlString = String.Empty
    Private _kdinstansi As SqlString
    Private _satuanbs As SqlString
    Private _kdBarang As SqlTypes.SqlString
    Private _satuankc As SqlString
    Private _kdLine As SqlString
    Private _kelompok As SqlString
    Private _kdtype As SqlString
    Private _kdsatuan As SqlString
    Private _kdgroup As SqlString
    Private _label1 As SqlString
    Private _label2 As SqlString
    Private _label3 As SqlString
    Private _label4 As SqlString
    Private _label As SqlString
    Private _updater As SqlString
    Private _VEN As SqlString
    Private _kdTherapi As SqlTypes.SqlString
    Private _kdDTTherapi As SqlString
    Private _userPJ As SqlString = String.Empty

    Private _lastbuy As SqlTypes.SqlDateTime
    Private _lastcount As SqlDateTime
    Private _lupdate As SqlTypes.SqlDateTime

    ''' <summary>
    ''' These quantities, rates and prices go out as Float parameters of size 8. Only the property
    ''' setters check for Null; Insert and Update send whatever the field holds, so a field never
    ''' set or loaded reaches the procedure as NULL.
    ''' </summary>
    Private _potong As SqlTypes.SqlDouble
    Private _rop As SqlDouble
    Private _markup As SqlTypes.SqlDouble
    Private _qtyoo As SqlDouble
    Private _hrgjual As SqlTypes.SqlDouble
    Private _leadtime As SqlDouble
    Private _safetystock As SqlDouble
    Private _gol As SqlTypes.SqlDouble
    Private _jenis As SqlTypes.SqlDouble
    Private _discount As SqlTypes.SqlDouble
    Private _discpasien As SqlTypes.SqlDouble
    Private _setmarkup As SqlTypes.SqlDouble
    Private _tlramount As SqlTypes.SqlDouble
    Private _tlrqty As SqlTypes.SqlDouble
    Private _saldo As SqlTypes.SqlDouble
    Private _kadar As SqlTypes.SqlDouble

    ''' <summary>
    ''' The three prices that UpdateItemPrice sends (_hargadsr, _hargadsrb, _hargastock) start at 0
    ''' instead of Null, so an unset price goes out as 0. _hargaakh also starts at 0 but is only
    ''' filled by SelectOne, and _hargalama has no start value and stays Null until set.
    ''' </summary>
    Private _hargadsr As SqlTypes.SqlMoney = 0
    Private _hargaakh As SqlTypes.SqlMoney = 0
    Private _hargalama As SqlTypes.SqlMoney
    Private _hargastock As SqlTypes.SqlMoney = 0
    Private _hargadsrb As SqlTypes.SqlMoney = 0
    Private _nmdesc1 As SqlTypes.SqlString
    Private _nmdesc2 As SqlTypes.SqlString
    Private _BarcodeID As SqlTypes.SqlString
    Private _safetytime As SqlTypes.SqlInt16

    Private _srop As SqlTypes.SqlBoolean
    Private _formalium As SqlTypes.SqlBoolean
    Private _voucher As SqlTypes.SqlBoolean
    Private _discountvoucher As SqlTypes.SqlBoolean

    Private _tender As SqlTypes.SqlString
    Private _hrgtender As SqlTypes.SqlMoney
    Private _discTender As SqlTypes.SqlDouble

    ''' <summary>
    ''' A single supplier code kept apart from the three numbered ones: it filters SelectForDiscount
    ''' and SelectForMatriksSupplierItem, and Insert and Update never send it.
    ''' </summary>
    Private _kdsupplier As SqlString

    ''' <summary>
    ''' _qtyakhir, _nhargastock and _tgltrans are read only by UpdateItemPrice: the quantity goes to
    ''' the save procedure, the stock price decides whether a price-history row is written, and the
    ''' date stamps that row.
    ''' </summary>
    Private _qtyakhir As SqlTypes.SqlDouble
    Private _nhargastock As SqlTypes.SqlMoney
    Private _tgltrans As SqlTypes.SqlDateTime
    ''' <summary>
    ''' Kept as SqlDecimal and added to Insert and Update by name and value alone, so the parameter
    ''' type is inferred from the value.
    ''' </summary>
    Private _het As SqlDecimal
    ''' <summary>
    ''' Stored as Int16 but widened with CInt and sent as Int. Insert and Update read its Value, so
    ''' it must hold a value first, either set through Pakai or loaded by SelectOne.
    ''' </summary>
    Private _pakai As SqlTypes.SqlInt16

    Private _qtySaldo As SqlDouble

    ''' <summary>
    ''' Plain Integers, so they start at 0 and are never Null. Insert, Update and Update_ROP_Dinamis
    ''' send them, and SelectOne reloads them when the columns are not NULL.
    ''' </summary>
    Private _backwardDays As Integer
    Private _forwardDays As Integer

#End Region

#Region "Constructors"

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Visual Basic calls the parameterless base constructor implicitly before this line runs; the
    ''' given string is then assigned to ConnectionString.
    ''' </summary>
    Public Sub New(ByVal strConnectionString As String)
        ConnectionString = strConnectionString
    End Sub

#End Region

#Region "Standard Data Methods"

    ''' <summary>
    ''' Sends the whole item record to spfm_InventoryItem_Insert, each parameter taken from its
    ''' field. Returns True once the procedure has run, and False after publishing any exception,
    ''' including one raised while the parameters are being built.
    ''' </summary>
    Public Overrides Function Insert() As Boolean

        Dim cmdToExecute As SqlCommand = New SqlCommand
        Dim stbFilter As StringBuilder = New StringBuilder

        cmdToExecute.CommandText = "spfm_InventoryItem_Insert"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        ' use base class' connection
        cmdToExecute.Connection = _mainConnection

        Try
            With cmdToExecute.Parameters
                ' Char and VarChar sizes cap what is sent: a longer value is cut to the size, so a
                ' twelve-character item code arrives as its first ten characters. SqlString fields
                ' still Null are sent as NULL.
                .Add(New SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdBarang))
                .Add(New SqlParameter("@skdLine", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdLine))
                .Add(New SqlParameter("@snmdesc1", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _nmdesc1))
                .Add(New SqlParameter("@snmdesc2", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _nmdesc2))
                .Add(New SqlParameter("@barcodeID", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _BarcodeID))
                .Add(New SqlParameter("@ssatuankc", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _satuankc))
                .Add(New SqlParameter("@ssatuanbs", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _satuanbs))
                .Add(New SqlParameter("@ikadar", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, String.Empty, DataRowVersion.Proposed, _kadar))
                .Add(New SqlParameter("@skdsatuan", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdsatuan))
                .Add(New SqlParameter("@skdgroup", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdgroup))
                .Add(New SqlParameter("@skelompok", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kelompok))
                .Add(New SqlParameter("@skdtype", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdtype))
                .Add(New SqlParameter("@bdisctn", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, String.Empty, DataRowVersion.Proposed, _disctn))
                ' Uses the two-argument constructor, so the type of @fdiskontrans is inferred from
                ' the SqlBoolean value rather than declared like the other flags.
                .Add(New SqlParameter("@fdiskontrans", _fdiskontrans))
                .Add(New SqlParameter("@skdsupplier1", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdsupplier1))
                .Add(New SqlParameter("@skdsupplier2", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdsupplier2))
                .Add(New SqlParameter("@skdsupplier3", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdsupplier3))
                .Add(New SqlParameter("@skdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdgudang))
                .Add(New SqlParameter("@skdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdlokasi))
                .Add(New SqlParameter("@ftlrqty", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, String.Empty, DataRowVersion.Proposed, _tlrqty))
                .Add(New SqlParameter("@ftlramount", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, String.Empty, DataRowVersion.Proposed, _tlramount))
                .Add(New SqlParameter("@skdmarkup", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdmarkup))
                .Add(New SqlParameter("@fleadtime", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, String.Empty, DataRowVersion.Proposed, _leadtime))
                .Add(New SqlParameter("@safetystock", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, String.Empty, DataRowVersion.Proposed, _safetystock))
                .Add(New SqlParameter("@safetytime", SqlDbType.SmallInt, 2, ParameterDirection.Input, False, 38, 0, String.Empty, DataRowVersion.Proposed, _safetytime))
                .Add(New SqlParameter("@bppn", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, String.Empty, DataRowVersion.Proposed, _ppn))
                .Add(New SqlParameter("@fqtyoo", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, String.Empty, DataRowVersion.Proposed, _qtyoo))
                .Add(New SqlParameter("@bcekexpired", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, String.Empty, DataRowVersion.Proposed, _cekexpired))
                .Add(New SqlParameter("@fdiscount", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, String.Empty, DataRowVersion.Proposed, _discount))
                .Add(New SqlParameter("@discpasien", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, String.Empty, DataRowVersion.Proposed, _discpasien))
                .Add(New SqlParameter("@fjenis", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, String.Empty, DataRowVersion.Proposed, _jenis))
                .Add(New SqlParameter("@fgol", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, String.Empty, DataRowVersion.Proposed, _gol))
                .Add(New SqlParameter("@fhrgjual", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, String.Empty, DataRowVersion.Proposed, _hrgjual))
                .Add(New SqlParameter("@fmarkup", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, String.Empty, DataRowVersion.Proposed, _markup))
                .Add(New SqlParameter("@bnonstock", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, String.Empty, DataRowVersion.Proposed, _nonstock))
                .Add(New SqlParameter("@fpotong", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, String.Empty, DataRowVersion.Proposed, _potong))
                ' Here the labels go out as VarChar(10), while Update sends them as VarChar(50),
                ' so a label longer than ten characters is cut on insert but not on update.
                .Add(New SqlParameter("@label1", SqlDbType.VarChar, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _label1))
                .Add(New SqlParameter("@label2", SqlDbType.VarChar, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _label2))
                .Add(New SqlParameter("@label3", SqlDbType.VarChar, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _label3))
                .Add(New SqlParameter("@label4", SqlDbType.VarChar, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _label4))
                .Add(New SqlParameter("@updater", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _updater))
                .Add(New SqlParameter("@VEN", SqlDbType.VarChar, 2, ParameterDirection.Input, True, 0, 0, String.Empty, DataRowVersion.Proposed, _VEN))
                .Add(New SqlParameter("@srop", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, String.Empty, DataRowVersion.Proposed, _srop))
                .Add(New SqlParameter("@tender", SqlDbType.VarChar, 10, ParameterDirection.Input, True, 0, 0, String.Empty, DataRowVersion.Proposed, _tender))
                .Add(New SqlParameter("@hrgTender", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, String.Empty, DataRowVersion.Proposed, _hrgtender))
                .Add(New SqlParameter("@discTender", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, String.Empty, DataRowVersion.Proposed, _discTender))
                .Add(New SqlParameter("@formalium", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, String.Empty, DataRowVersion.Proposed, _formalium))
                .Add(New SqlParameter("@skdTherapi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdTherapi))
                .Add(New SqlParameter("@skdDTTherapi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdDTTherapi))
                ' Add with a name and a non-SqlDbType value adds the parameter with that value, so
                ' @het's type is inferred from the SqlDecimal.
                .Add("@het", _het)
                .Add(New SqlParameter("@voucher", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, String.Empty, DataRowVersion.Proposed, _voucher))
                .Add(New SqlParameter("@discountvoucher", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, String.Empty, DataRowVersion.Proposed, _discountvoucher))
                ' If Pakai was never set or loaded, _pakai.Value throws SqlNullValueException
                ' here. That happens inside the Try, so the exception is published and Insert
                ' returns False before the connection is opened.
                .Add(New SqlParameter("@pakai", SqlDbType.Int, 1, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, CInt(_pakai.Value)))
                ' AddWithValue infers Int for the two day counts and Bit for the SqlBoolean
                ' approval flag.
                .AddWithValue("@backwardDays", _backwardDays)
                .AddWithValue("@forwardDays", _forwardDays)
                .AddWithValue("@approval", _isApproval)
            End With

            ' The connection is opened only after every parameter is built. Close in Finally is
            ' harmless when Open was never reached, because closing an already closed
            ' SqlConnection does not throw.
            _mainConnection.Open()
            cmdToExecute.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            ' The exception is published, not rethrown; no Return runs after it, so the Boolean
            ' function yields its default, False.
            ExceptionManager.Publish(ex)
        Finally
            ' Close connection.
            _mainConnection.Close()
            ' Only the command is disposed. _mainConnection is closed but kept, so the same object
            ' can run further calls afterwards.
            cmdToExecute.Dispose()
        End Try

    End Function


    ''' <summary>
    ''' Sends every field just as Insert does, but to spfm_InventoryItem_Update. Fields that were
    ''' neither loaded nor set go out as NULL, 0 or their start value, so load the item with
    ''' SelectOne before changing part of it.
    ''' </summary>
    Public Overrides Function Update() As Boolean

        Dim cmdToExecute As SqlCommand = New SqlCommand
        Dim stbFilter As StringBuilder = New StringBuilder

        cmdToExecute.CommandText = "spfm_InventoryItem_Update"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        ' use base class' connection
        cmdToExecute.Connection = _mainConnection

        Try
            With cmdToExecute.Parameters
                .Add(New SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdBarang))
                .Add(New SqlParameter("@skdLine", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdLine))
                .Add(New SqlParameter("@snmdesc1", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _nmdesc1))
                .Add(New SqlParameter("@snmdesc2", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _nmdesc2))
                .Add(New SqlParameter("@barcodeID", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _BarcodeID))
                .Add(New SqlParameter("@ssatuankc", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _satuankc))
                .Add(New SqlParameter("@ssatuanbs", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _satuanbs))
                .Add(New SqlParameter("@ikadar", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, String.Empty, DataRowVersion.Proposed, _kadar))
                .Add(New SqlParameter("@skdsatuan", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdsatuan))
                .Add(New SqlParameter("@skdgroup", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdgroup))
                .Add(New SqlParameter("@skelompok", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kelompok))
                .Add(New SqlParameter("@skdtype", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdtype))
                .Add(New SqlParameter("@bdisctn", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, String.Empty, DataRowVersion.Proposed, _disctn))
                .Add(New SqlParameter("@fdiskontrans", _fdiskontrans))
                .Add(New SqlParameter("@skdsupplier1", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdsupplier1))
                .Add(New SqlParameter("@skdsupplier2", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdsupplier2))
                .Add(New SqlParameter("@skdsupplier3", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdsupplier3))
                .Add(New SqlParameter("@skdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdgudang))
                .Add(New SqlParameter("@skdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdlokasi))
                .Add(New SqlParameter("@ftlrqty", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, String.Empty, DataRowVersion.Proposed, _tlrqty))
                .Add(New SqlParameter("@ftlramount", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, String.Empty, DataRowVersion.Proposed, _tlramount))
                .Add(New SqlParameter("@skdmarkup", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdmarkup))
                .Add(New SqlParameter("@fleadtime", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, String.Empty, DataRowVersion.Proposed, _leadtime))
                .Add(New SqlParameter("@safetystock", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, String.Empty, DataRowVersion.Proposed, _safetystock))
                .Add(New SqlParameter("@safetytime", SqlDbType.SmallInt, 2, ParameterDirection.Input, False, 38, 0, String.Empty, DataRowVersion.Proposed, _safetytime))
                .Add(New SqlParameter("@bppn", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, String.Empty, DataRowVersion.Proposed, _ppn))
                .Add(New SqlParameter("@fqtyoo", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, String.Empty, DataRowVersion.Proposed, _qtyoo))
                .Add(New SqlParameter("@bcekexpired", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, String.Empty, DataRowVersion.Proposed, _cekexpired))
                .Add(New SqlParameter("@fdiscount", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, String.Empty, DataRowVersion.Proposed, _discount))
                .Add(New SqlParameter("@discpasien", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, String.Empty, DataRowVersion.Proposed, _discpasien))
                .Add(New SqlParameter("@fjenis", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, String.Empty, DataRowVersion.Proposed, _jenis))
                .Add(New SqlParameter("@fgol", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, String.Empty, DataRowVersion.Proposed, _gol))
                .Add(New SqlParameter("@fhrgjual", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, String.Empty, DataRowVersion.Proposed, _hrgjual))
                .Add(New SqlParameter("@fmarkup", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, String.Empty, DataRowVersion.Proposed, _markup))
                .Add(New SqlParameter("@bnonstock", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, String.Empty, DataRowVersion.Proposed, _nonstock))
                .Add(New SqlParameter("@fpotong", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, String.Empty, DataRowVersion.Proposed, _potong))
                ' Labels may be up to fifty characters here, against ten in Insert.
                .Add(New SqlParameter("@label1", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, String.Empty, DataRowVersion.Proposed, _label1))
                .Add(New SqlParameter("@label2", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, String.Empty, DataRowVersion.Proposed, _label2))
                .Add(New SqlParameter("@label3", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, String.Empty, DataRowVersion.Proposed, _label3))
                .Add(New SqlParameter("@label4", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, String.Empty, DataRowVersion.Proposed, _label4))
                .Add(New SqlParameter("@updater", SqlDbType.Char, 15, ParameterDirection.Input, True, 0, 0, String.Empty, DataRowVersion.Proposed, _updater))
                .Add(New SqlParameter("@VEN", SqlDbType.VarChar, 2, ParameterDirection.Input, True, 0, 0, String.Empty, DataRowVersion.Proposed, _VEN))
                .Add(New SqlParameter("@srop", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, String.Empty, DataRowVersion.Proposed, _srop))
                .Add(New SqlParameter("@tender", SqlDbType.VarChar, 10, ParameterDirection.Input, True, 0, 0, String.Empty, DataRowVersion.Proposed, _tender))
                .Add(New SqlParameter("@hrgTender", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, String.Empty, DataRowVersion.Proposed, _hrgtender))
                .Add(New SqlParameter("@discTender", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, String.Empty, DataRowVersion.Proposed, _discTender))
                .Add(New SqlParameter("@formalium", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, String.Empty, DataRowVersion.Proposed, _formalium))
                .Add(New SqlParameter("@skdTherapi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdTherapi))
                .Add(New SqlParameter("@skdDTTherapi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdDTTherapi))
                .Add("@het", _het)
                .Add(New SqlParameter("@voucher", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, String.Empty, DataRowVersion.Proposed, _voucher))
                .Add(New SqlParameter("@discountvoucher", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, String.Empty, DataRowVersion.Proposed, _discountvoucher))
                ' As in Insert, a Null Pakai makes Value throw and Update returns False. The size
                ' and precision given for this Int parameter do not change the value sent.
                .Add(New SqlParameter("@pakai", SqlDbType.Int, 3, ParameterDirection.Input, False, 1, 0, String.Empty, DataRowVersion.Proposed, CInt(_pakai.Value)))
                .AddWithValue("@backwardDays", _backwardDays)
                .AddWithValue("@forwardDays", _forwardDays)
                .AddWithValue("@approval", _isApproval)
            End With

            _mainConnection.Open()
            cmdToExecute.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            ' Close connection.
            _mainConnection.Close()
            cmdToExecute.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Runs four procedures on one connection in a fixed order:
    ''' spfm_InventoryItem_SaveUpdateItemPrice with the three prices and Qtyakhir,
    ''' spfm_History_Insert_PerubahanHarga only when the stock price changed,
    ''' spfm_InventoryItem_UpdateItemPrice, and last spfm_gl_StdCost_Insert_FromItemMaster. The
    ''' updater argument, not the updater field, is the user given to each of them.
    ''' </summary>
    Public Function UpdateItemPrice(ByVal updater As String, ByVal lupdate1 As DateTime) As Boolean
        Dim cmdToExecute As SqlCommand = New SqlCommand
        Dim cmdToExecute1 As SqlCommand = New SqlCommand
        Dim cmdToExecute2 As SqlCommand = New SqlCommand
        Dim cmdToExecute3 As SqlCommand = New SqlCommand

        cmdToExecute.CommandText = "spfm_InventoryItem_UpdateItemPrice"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        cmdToExecute1.CommandText = "spfm_InventoryItem_SaveUpdateItemPrice"
        cmdToExecute1.CommandType = CommandType.StoredProcedure
        cmdToExecute2.CommandText = "spfm_History_Insert_PerubahanHarga"
        cmdToExecute2.CommandType = CommandType.StoredProcedure
        cmdToExecute3.CommandText = "spgl_StdCost_Insert_FromItemMaster"
        cmdToExecute3.CommandType = CommandType.StoredProcedure
        ' use base class' connection
        cmdToExecute.Connection = _mainConnection
        ' All four commands share _mainConnection, which is opened once before the first of them
        ' runs and closed once in Finally.
        cmdToExecute1.Connection = _mainConnection
        cmdToExecute2.Connection = _mainConnection
        cmdToExecute3.Connection = _mainConnection


        Try
            With cmdToExecute1.Parameters
                ' The save and history procedures receive the user as Char(10), while the item
                ' update takes VarChar(15) and the standard-cost call Char(15), so a user name
                ' longer than ten characters is cut only in the first two.
                .Add(New SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdBarang))
                .Add(New SqlParameter("@curhargadsr", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, String.Empty, DataRowVersion.Proposed, _hargadsr))
                .Add(New SqlParameter("@curhargadsrb", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, String.Empty, DataRowVersion.Proposed, _hargadsrb))
                .Add(New SqlParameter("@curhargastock", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, String.Empty, DataRowVersion.Proposed, _hargastock))
                .Add(New SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, updater))
                .Add(New SqlParameter("@qtyakhir", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, String.Empty, DataRowVersion.Proposed, _qtyakhir))

            End With
            With cmdToExecute.Parameters
                .Add(New SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdBarang))
                .Add(New SqlParameter("@curhargadsr", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, String.Empty, DataRowVersion.Proposed, _hargadsr))
                .Add(New SqlParameter("@curhargadsrb", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, String.Empty, DataRowVersion.Proposed, _hargadsrb))
                .Add(New SqlParameter("@curhargastock", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, String.Empty, DataRowVersion.Proposed, _hargastock))
                .Add(New SqlParameter("@updater", SqlDbType.VarChar, 15, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, updater))
            End With
            With cmdToExecute2.Parameters
                .Add(New SqlParameter("@kdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdBarang))
                ' Tgltrans stamps the history row. Its setter refuses Null, but a field that was
                ' never set is still Null and goes out as NULL.
                .Add(New SqlParameter("@tgltransaksi", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _tgltrans))
                .Add(New SqlParameter("@updater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, updater))
                .Add(New SqlParameter("@curhargastock", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, String.Empty, DataRowVersion.Proposed, _hargastock))
            End With
            With cmdToExecute3.Parameters
                .Add(New SqlParameter("@kdbarang", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdBarang))
                ' The module code is always the literal FM and @tglawal the current local time;
                ' neither comes from a field.
                .Add(New SqlParameter("@Module", SqlDbType.Char, 8, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, "FM"))
                .Add(New SqlParameter("@tglawal", SqlDbType.DateTime, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, Date.Now()))
                ' The standard cost recorded is Hargadsr, not Hargastock.
                .Add(New SqlParameter("@nilaistdcost", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, String.Empty, DataRowVersion.Proposed, _hargadsr))
                .Add(New SqlParameter("@usrinsert", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, updater))
                .Add(New SqlParameter("@usrupdate", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, updater))
            End With
            _mainConnection.Open()
            cmdToExecute1.ExecuteNonQuery()
            ' nhargastock has no start value, and Value on a Null SqlMoney throws; by this point
            ' the save procedure has already run, and the method then returns False. Example:
            ' nhargastock 1500 against Hargastock 1650 writes a history row with @curhargastock
            ' 1650, while 1500 against 1500 skips it.
            If nhargastock.Value <> Hargastock.Value Then
                cmdToExecute2.ExecuteNonQuery()
            End If
            ' No transaction is opened here: each procedure runs in its own right, so if the item
            ' update or the standard-cost insert fails, the calls already made stay applied and
            ' the method returns False.
            cmdToExecute.ExecuteNonQuery()
            cmdToExecute3.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            ' Close connection.
            _mainConnection.Close()
            cmdToExecute.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Sends only KdBarang, Discount and updater, so no other column is passed. Set those three
    ''' first; updater may be Null.
    ''' </summary>
    Public Function UpdateItemDiscount() As Boolean
        Dim cmdToExecute As SqlCommand = New SqlCommand
        Dim stbFilter As StringBuilder = New StringBuilder

        cmdToExecute.CommandText = "spfm_InventoryItem_UpdateItemDiscount"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        ' use base class' connection
        cmdToExecute.Connection = _mainConnection

        Try
            With cmdToExecute.Parameters
                .Add(New SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdBarang))
                .Add(New SqlParameter("@fdiscount", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, String.Empty, DataRowVersion.Proposed, _discount))
                .Add(New SqlParameter("@updater", SqlDbType.Char, 15, ParameterDirection.Input, True, 0, 0, String.Empty, DataRowVersion.Proposed, _updater))
            End With

            _mainConnection.Open()
            cmdToExecute.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            ' Close connection.
            _mainConnection.Close()
            cmdToExecute.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' _posting True picks spfm_InventoryItem_UpdateQtyOnOrder and False its _Minus variant. Both
    ''' receive the same KdBarang and Qtyoo, with the quantity passed as it stands in either case.
    ''' </summary>
    Public Function UpdateQtyOnOrder(ByVal _posting As Boolean) As Boolean
        Dim cmdToExecute As SqlCommand = New SqlCommand
        Dim stbFilter As StringBuilder = New StringBuilder
        If _posting = True Then
            cmdToExecute.CommandText = "spfm_InventoryItem_UpdateQtyOnOrder"
        Else
            cmdToExecute.CommandText = "spfm_InventoryItem_UpdateQtyOnOrder_Minus"
        End If
        cmdToExecute.CommandType = CommandType.StoredProcedure
        ' use base class' connection
        cmdToExecute.Connection = _mainConnection

        Try
            With cmdToExecute.Parameters
                .Add(New SqlParameter("@kdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdBarang))
                .Add(New SqlParameter("@qty", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, String.Empty, DataRowVersion.Proposed, _qtyoo))
            End With

            _mainConnection.Open()
            cmdToExecute.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            ' Close connection.
            _mainConnection.Close()
            cmdToExecute.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Passes only Leadtime and SafetyTime, with no item, supplier or line key, so which rows
    ''' change is decided entirely inside the procedure.
    ''' </summary>
    Public Function UpdateItemLeadSafetyTime() As Boolean

        Dim cmdToExecute As SqlCommand = New SqlCommand
        Dim stbFilter As StringBuilder = New StringBuilder

        cmdToExecute.CommandText = "spfm_InventoryItem_UpdateItemLeadSafetyTime"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        ' use base class' connection
        cmdToExecute.Connection = _mainConnection

        Try
            With cmdToExecute.Parameters
                .Add(New SqlParameter("@fleadtime", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, String.Empty, DataRowVersion.Proposed, _leadtime))
                .Add(New SqlParameter("@safetytime", SqlDbType.SmallInt, 2, ParameterDirection.Input, False, 38, 0, String.Empty, DataRowVersion.Proposed, _safetytime))
            End With

            _mainConnection.Open()
            cmdToExecute.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            ' Close connection.
            _mainConnection.Close()
            cmdToExecute.Dispose()
        End Try

    End Function


    ''' <summary>
    ''' Takes the same two values as UpdateItemLeadSafetyTime plus Kdsupplier2, the same key that
    ''' SelectByPBF lists items by.
    ''' </summary>
    Public Function UpdateItemLeadSafetyTimeByPBF() As Boolean

        Dim cmdToExecute As SqlCommand = New SqlCommand
        Dim stbFilter As StringBuilder = New StringBuilder

        cmdToExecute.CommandText = "spfm_InventoryItem_UpdateItemLeadSafetyTimeByPBF"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        ' use base class' connection
        cmdToExecute.Connection = _mainConnection

        Try
            With cmdToExecute.Parameters
                .Add(New SqlParameter("@kdsupplier2", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdsupplier2))
                .Add(New SqlParameter("@fleadtime", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, String.Empty, DataRowVersion.Proposed, _leadtime))
                .Add(New SqlParameter("@safetytime", SqlDbType.SmallInt, 2, ParameterDirection.Input, False, 38, 0, String.Empty, DataRowVersion.Proposed, _safetytime))
            End With

            _mainConnection.Open()
            cmdToExecute.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            ' Close connection.
            _mainConnection.Close()
            cmdToExecute.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Runs spfm_update_ROP_Dinamis_ByKdLine for kdLine with the two day counts. Set kdLine,
    ''' BackwardDays and ForwardDays first; unset day counts go out as 0, because those fields are
    ''' Integers.
    ''' </summary>
    Public Function Update_ROP_Dinamis() As Boolean

        Dim cmdToExecute As SqlCommand = New SqlCommand
        Dim stbFilter As StringBuilder = New StringBuilder

        cmdToExecute.CommandText = "spfm_update_ROP_Dinamis_ByKdLine"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        ' use base class' connection
        cmdToExecute.Connection = _mainConnection

        Try
            With cmdToExecute.Parameters
                ' @kdline is declared Char(10) here, while Insert and Update send kdLine as
                ' Char(5). The Int parameters below ignore the size and precision given.
                .Add(New SqlParameter("@kdline", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdLine))
                .Add(New SqlParameter("@backwardDays", SqlDbType.Int, 2, ParameterDirection.Input, False, 38, 0, String.Empty, DataRowVersion.Proposed, _backwardDays))
                .Add(New SqlParameter("@forwardDays", SqlDbType.Int, 2, ParameterDirection.Input, False, 38, 0, String.Empty, DataRowVersion.Proposed, _forwardDays))
            End With

            _mainConnection.Open()
            cmdToExecute.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            ' Close connection.
            _mainConnection.Close()
            cmdToExecute.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Deletes by KdBarang alone and returns True once the procedure runs, even when no row
    ''' matched, because the count returned by ExecuteNonQuery is not read.
    ''' </summary>
    Public Overrides Function Delete() As Boolean

        Dim cmdToExecute As SqlCommand = New SqlCommand

        cmdToExecute.CommandText = "spfm_InventoryItem_Delete"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        ' use base class' connection
        cmdToExecute.Connection = _mainConnection

        Try
            cmdToExecute.Parameters.Add( _
             New SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdBarang))

            _mainConnection.Open()
            cmdToExecute.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            ' Close connection.
            _mainConnection.Close()
            cmdToExecute.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Returns stock rows for every place, filtered by nmBarang. The name is trimmed and sent as
    ''' Char(1), so only its first character reaches the procedure: "  Bxyz" arrives as "B", and
    ''' Trim of Nothing gives an empty string. Returns Nothing after a published error.
    ''' </summary>
    Public Function SelectInventoryAll(ByVal nmBarang As String) As DataTable

        Dim cmdToExecute As SqlCommand = New SqlCommand
        cmdToExecute.CommandText = "spfm_SaldoInventoryAll"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        Dim toReturn As New DataTable("spfm_SaldoInventoryAll")
        Dim sdaItem As New SqlDataAdapter(cmdToExecute)
        ' use base class' connection
        ' No need to open / close connections when using 
        ' a DataAdapter - will be handled 'automagically'.
        cmdToExecute.Connection = _mainConnection

        Try


            cmdToExecute.Parameters.Add(New SqlParameter("@snama", SqlDbType.Char, 1, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, New SqlString(Trim(nmBarang))))

            ' Because the connection is already open when Fill runs, Fill leaves it open, and the
            ' Close in Finally is what closes it.
            _mainConnection.Open()
            sdaItem.Fill(toReturn)
            Return toReturn
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            ' Close connection.
            _mainConnection.Close()
            cmdToExecute.Dispose()
            sdaItem.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Sends both BarcodeID and KdBarang, each as Char(25). Either may be Null and is then sent as
    ''' NULL; the procedure decides how the two filters combine.
    ''' </summary>
    Public Function SelectAllByBarcodeID() As DataTable

        Dim cmdToExecute As SqlCommand = New SqlCommand
        cmdToExecute.CommandText = "[spfm_SaldoInventoryAllbyBarcodeID]"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        Dim toReturn As New DataTable("fm_item")
        Dim sdaItem As New SqlDataAdapter(cmdToExecute)
        ' use base class' connection
        ' No need to open / close connections when using 
        ' a DataAdapter - will be handled 'automagically'.
        cmdToExecute.Connection = _mainConnection

        Try
            cmdToExecute.Parameters.Add( _
                   New SqlParameter("@barcodeID", SqlDbType.Char, 25, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _BarcodeID))

            cmdToExecute.Parameters.Add( _
                    New SqlParameter("@kdbarang", SqlDbType.Char, 25, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdBarang))
            _mainConnection.Open()
            sdaItem.Fill(toReturn)
            Return toReturn
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            ' Close connection.
            _mainConnection.Close()
            cmdToExecute.Dispose()
            sdaItem.Dispose()
        End Try

    End Function



    ''' <summary>
    ''' Takes no parameters and returns every row the procedure gives, in a table named fm_item, or
    ''' Nothing after a published error.
    ''' </summary>
    Public Overrides Function SelectAll() As DataTable

        Dim cmdToExecute As SqlCommand = New SqlCommand
        cmdToExecute.CommandText = "spfm_InventoryItem_SelectAll"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        Dim toReturn As New DataTable("fm_item")
        Dim sdaItem As New SqlDataAdapter(cmdToExecute)
        ' use base class' connection
        ' No need to open / close connections when using 
        ' a DataAdapter - will be handled 'automagically'.
        cmdToExecute.Connection = _mainConnection

        Try
            _mainConnection.Open()
            sdaItem.Fill(toReturn)
            Return toReturn
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            ' Close connection.
            _mainConnection.Close()
            cmdToExecute.Dispose()
            sdaItem.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Loads the row of the current KdBarang into the fields. Returns the table, empty when no row
    ''' matches, or Nothing when an error was published.
    ''' </summary>
    Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
        Dim table As DataTable = ExecuteTable("spfm_InventoryItem_SelectOne", New SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdBarang))
        ' Each column is copied only when it is not DBNull, so a NULL column leaves the field as
        ' it was, which may be a value from an item loaded earlier on this same object.
        If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
            With table.Rows(0)
                ' Columns are read by name and converted with CStr, CDbl, CBool, CDec and CShort.
                ' A column missing from the result throws here, and SelectOne has no handler of
                ' its own, so that exception reaches the caller.
                If Not IsDBNull(.Item("kdBarang")) Then _kdBarang = CStr(.Item("kdBarang"))
                If Not IsDBNull(.Item("kdLine")) Then _kdLine = CStr(.Item("kdLine"))
                If Not IsDBNull(.Item("nmdesc1")) Then _nmdesc1 = CStr(.Item("nmdesc1"))
                If Not IsDBNull(.Item("nmdesc2")) Then _nmdesc2 = CStr(.Item("nmdesc2"))
                If Not IsDBNull(.Item("barcodeID")) Then _BarcodeID = CStr(.Item("barcodeID"))
                If Not IsDBNull(.Item("satuankc")) Then _satuankc = CStr(.Item("satuankc"))
                If Not IsDBNull(.Item("satuanbs")) Then _satuanbs = CStr(.Item("satuanbs"))
                If Not IsDBNull(.Item("kadar")) Then _kadar = CDbl(.Item("kadar"))
                If Not IsDBNull(.Item("kdsatuan")) Then _kdsatuan = CStr(.Item("kdsatuan"))
                If Not IsDBNull(.Item("kdgroup")) Then _kdgroup = CStr(.Item("kdgroup"))
                If Not IsDBNull(.Item("kelompok")) Then _kelompok = CStr(.Item("kelompok"))
                If Not IsDBNull(.Item("kdtype")) Then _kdtype = CStr(.Item("kdtype"))
                If Not IsDBNull(.Item("disctn")) Then _disctn = CBool(.Item("disctn"))
                If Not IsDBNull(.Item("fdiskontrans")) Then _fdiskontrans = CBool(.Item("fdiskontrans"))
                If Not IsDBNull(.Item("kdsupplier1")) Then _kdsupplier1 = CStr(.Item("kdsupplier1"))
                If Not IsDBNull(.Item("kdsupplier2")) Then _kdsupplier2 = CStr(.Item("kdsupplier2"))
                If Not IsDBNull(.Item("kdsupplier3")) Then _kdsupplier3 = CStr(.Item("kdsupplier3"))
                If Not IsDBNull(.Item("kdgudang")) Then _kdgudang = CStr(.Item("kdgudang"))
                If Not IsDBNull(.Item("kdlokasi")) Then _kdlokasi = CStr(.Item("kdlokasi"))
                If Not IsDBNull(.Item("tlrqty")) Then _tlrqty = CDbl(.Item("tlrqty"))
                If Not IsDBNull(.Item("tlramount")) Then _tlramount = CDbl(.Item("tlramount"))
                If Not IsDBNull(.Item("kdmarkup")) Then _kdmarkup = CStr(.Item("kdmarkup"))
                If Not IsDBNull(.Item("leadtime")) Then _leadtime = CDbl(.Item("leadtime"))
                If Not IsDBNull(.Item("safetystock")) Then _safetystock = CDbl(.Item("safetystock"))
                If Not IsDBNull(.Item("safetytime")) Then _safetytime = CShort(.Item("safetytime"))
                If Not IsDBNull(.Item("ppn")) Then _ppn = CBool(.Item("ppn"))
                If Not IsDBNull(.Item("qtyoo")) Then _qtyoo = CDbl(.Item("qtyoo"))
                If Not IsDBNull(.Item("cekexpired")) Then _cekexpired = CBool(.Item("cekexpired"))
                If Not IsDBNull(.Item("discount")) Then _discount = CDbl(.Item("discount"))
                If Not IsDBNull(.Item("discpasien")) Then _discpasien = CDbl(.Item("discpasien"))
                If Not IsDBNull(.Item("jenis")) Then _jenis = CDbl(.Item("jenis"))
                If Not IsDBNull(.Item("gol")) Then _gol = CDbl(.Item("gol"))
                If Not IsDBNull(.Item("hrgjual")) Then _hrgjual = CDbl(.Item("hrgjual"))
                If Not IsDBNull(.Item("markup")) Then _markup = CDbl(.Item("markup"))
                If Not IsDBNull(.Item("nonstock")) Then _nonstock = CBool(.Item("nonstock"))
                If Not IsDBNull(.Item("potong")) Then _potong = CDbl(.Item("potong"))
                If Not IsDBNull(.Item("label1")) Then _label1 = CStr(.Item("label1"))
                If Not IsDBNull(.Item("label2")) Then _label2 = CStr(.Item("label2"))
                If Not IsDBNull(.Item("label3")) Then _label3 = CStr(.Item("label3"))
                If Not IsDBNull(.Item("label4")) Then _label4 = CStr(.Item("label4"))
                If Not IsDBNull(.Item("updater")) Then _updater = CStr(.Item("updater"))
                If Not IsDBNull(.Item("VEN")) Then _VEN = CStr(.Item("VEN"))
                If Not IsDBNull(.Item("srop")) Then _srop = CBool(.Item("srop"))
                If Not IsDBNull(.Item("tender")) Then _tender = CStr(.Item("tender"))
                If Not IsDBNull(.Item("hrgTender")) Then _hrgtender = CDec(.Item("hrgTender"))
                If Not IsDBNull(.Item("discTender")) Then _discTender = CDbl(.Item("discTender"))
                If Not IsDBNull(.Item("formalium")) Then _formalium = CBool(.Item("formalium"))
                If Not IsDBNull(.Item("kdTherapi")) Then _kdTherapi = CStr(.Item("kdTherapi"))
                If Not IsDBNull(.Item("kdDTTherapi")) Then _kdDTTherapi = CStr(.Item("kdDTTherapi"))
                If Not IsDBNull(.Item("het")) Then _het = CDec(.Item("het"))
                If Not IsDBNull(.Item("voucher")) Then _voucher = CBool(.Item("voucher"))
                If Not IsDBNull(.Item("discountvoucher")) Then _discountvoucher = CBool(.Item("discountvoucher"))
                ' Loading pakai here is what lets a later Update read Pakai.Value without
                ' throwing, as long as the column is not NULL.
                If Not IsDBNull(.Item("pakai")) Then _pakai = CShort(.Item("pakai"))
                If Not IsDBNull(.Item("backwardDays")) Then _backwardDays = CInt(.Item("backwardDays"))
                If Not IsDBNull(.Item("forwardDays")) Then _forwardDays = CInt(.Item("forwardDays"))
                If Not IsDBNull(.Item("approval")) Then _isApproval = CBool(.Item("approval"))
                ' The price columns go straight into the fields, bypassing the Null checks in the
                ' Harga setters. SelectOne is the only method here that fills Hargaakh and Label.
                If Not IsDBNull(.Item("hargadsr")) Then _hargadsr = CDec(.Item("hargadsr"))
                If Not IsDBNull(.Item("hargadsrb")) Then _hargadsrb = CDec(.Item("hargadsrb"))
                If Not IsDBNull(.Item("label")) Then _label = CStr(.Item("label"))
                If Not IsDBNull(.Item("hargastock")) Then _hargastock = CDec(.Item("hargastock"))
                If Not IsDBNull(.Item("hargaakh")) Then _hargaakh = CDec(.Item("hargaakh"))
            End With
        End If
        Return table
    End Function

    Public Function SelectForROP() As DataTable
        Dim cmdToExecute As SqlCommand = New SqlCommand
        cmdToExecute.CommandText = "spfm_Item_CheckROP"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        Dim toReturn As New DataTable("fm_item")
        Dim sdaItem As New SqlDataAdapter(cmdToExecute)
        ' use base class' connection
        ' No need to open / close connections when using 
        ' a DataAdapter - will be handled 'automagically'.
        cmdToExecute.Connection = _mainConnection

        Try
            cmdToExecute.Parameters.Add( _
                  New SqlParameter("@skdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdgudang))
            cmdToExecute.Parameters.Add( _
                  New SqlParameter("@skdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdlokasi))
            cmdToExecute.Parameters.Add( _
               New SqlParameter("@snama", SqlDbType.Char, 1, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdBarang))
            _mainConnection.Open()
            sdaItem.Fill(toReturn)
            Return toReturn

        Catch ex As Exception
            ExceptionManager.Publish(ex)

        Finally
            ' Close connection.
            _mainConnection.Close()
            cmdToExecute.Dispose()
            sdaItem.Dispose()
        End Try
    End Function

    Public Function SelectForTarifObat(kdLayan As String) As DataTable
        Dim cmdToExecute As SqlCommand = New SqlCommand
        cmdToExecute.CommandText = "spfm_Item_CheckTarifObat"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        Dim toReturn As New DataTable("fm_item")
        Dim sdaItem As New SqlDataAdapter(cmdToExecute)
        ' use base class' connection
        ' No need to open / close connections when using 
        ' a DataAdapter - will be handled 'automagically'.
        cmdToExecute.Connection = _mainConnection

        Try
            cmdToExecute.Parameters.Add(New SqlParameter("@skdLayan", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, New SqlString(kdLayan)))
            cmdToExecute.Parameters.Add( _
               New SqlParameter("@snama", SqlDbType.Char, 1, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdBarang))
            _mainConnection.Open()
            sdaItem.Fill(toReturn)
            Return toReturn

        Catch ex As Exception
            ExceptionManager.Publish(ex)

        Finally
            ' Close connection.
            _mainConnection.Close()
            cmdToExecute.Dispose()
            sdaItem.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Takes no parameters, so which items appear in the search list is decided entirely by the
    ''' procedure.
    ''' </summary>
    Public Function SelectForSearchList() As DataTable

        Dim cmdToExecute As SqlCommand = New SqlCommand
        cmdToExecute.CommandText = "spfm_InventoryItem_SelectForSearchList"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        Dim toReturn As New DataTable("fm_item")
        Dim sdaItem As New SqlDataAdapter(cmdToExecute)
        ' use base class' connection
        ' No need to open / close connections when using 
        ' a DataAdapter - will be handled 'automagically'.
        cmdToExecute.Connection = _mainConnection

        Try
            _mainConnection.Open()
            sdaItem.Fill(toReturn)
            Return toReturn
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            ' Close connection.
            _mainConnection.Close()
            cmdToExecute.Dispose()
            sdaItem.Dispose()
        End Try

    End Function

    Public Function SelectKelompokTherapi() As DataTable
        Dim cmdToExecute As SqlCommand = New SqlCommand
        cmdToExecute.CommandText = "spfm_InventoryItem_SelectKelompokTherapi"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        Dim toReturn As New DataTable("fm_kelompoktherapi")
        Dim sdaItem As New SqlDataAdapter(cmdToExecute)
        ' use base class' connection
        ' No need to open / close connections when using 
        ' a DataAdapter - will be handled 'automagically'.
        cmdToExecute.Connection = _mainConnection

        Try
            cmdToExecute.Parameters.Add(New SqlParameter("@kdItem", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdBarang))
            _mainConnection.Open()
            sdaItem.Fill(toReturn)
            Return toReturn
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            ' Close connection.
            _mainConnection.Close()
            cmdToExecute.Dispose()
            sdaItem.Dispose()
        End Try
    End Function

    Public Function SelectForCoverage() As DataTable
        Dim cmdToExecute As SqlCommand = New SqlCommand
        cmdToExecute.CommandText = "spfm_Item_CheckCoverage"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        Dim toReturn As New DataTable("fm_item")
        Dim sdaItem As New SqlDataAdapter(cmdToExecute)
        ' use base class' connection
        ' No need to open / close connections when using 
        ' a DataAdapter - will be handled 'automagically'.
        cmdToExecute.Connection = _mainConnection

        Try
            cmdToExecute.Parameters.Add( _
                  New SqlParameter("@skdinstansi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdinstansi))
            cmdToExecute.Parameters.Add( _
               New SqlParameter("@snama", SqlDbType.Char, 1, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdBarang))
            _mainConnection.Open()
            sdaItem.Fill(toReturn)
            Return toReturn

        Catch ex As Exception
            ExceptionManager.Publish(ex)

        Finally
            ' Close connection.
            _mainConnection.Close()
            cmdToExecute.Dispose()
            sdaItem.Dispose()
        End Try
    End Function

    Public Function SelectForInformasiHarga() As DataTable
        Dim cmdToExecute As SqlCommand = New SqlCommand
        cmdToExecute.CommandText = "spfm_InventoryItem_SelectForInformasiHarga"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        Dim toReturn As New DataTable("fm_item")
        Dim sdaItem As New SqlDataAdapter(cmdToExecute)
        ' use base class' connection
        ' No need to open / close connections when using 
        ' a DataAdapter - will be handled 'automagically'.
        cmdToExecute.Connection = _mainConnection

        Try
            cmdToExecute.Parameters.Add( _
                   New SqlParameter("@snama", SqlDbType.Char, 1, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdBarang))
            _mainConnection.Open()
            sdaItem.Fill(toReturn)
            Return toReturn

        Catch ex As Exception
            ExceptionManager.Publish(ex)

        Finally
            ' Close connection.
            _mainConnection.Close()
            cmdToExecute.Dispose()
            sdaItem.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Takes no parameters, so the procedure alone decides which items are listed; nothing is
    ''' copied back into the fields.
    ''' </summary>
    Public Function SelectForKonfirmasiKenaikanHarga() As DataTable

        Dim cmdToExecute As SqlCommand = New SqlCommand
        cmdToExecute.CommandText = "spfm_InventoryItem_KonfirmasiKenaikanHarga"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        Dim toReturn As New DataTable("fm_item")
        Dim sdaItem As New SqlDataAdapter(cmdToExecute)
        ' use base class' connection
        ' No need to open / close connections when using 
        ' a DataAdapter - will be handled 'automagically'.
        cmdToExecute.Connection = _mainConnection

        Try
            _mainConnection.Open()
            sdaItem.Fill(toReturn)
            Return toReturn
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            ' Close connection.
            _mainConnection.Close()
            cmdToExecute.Dispose()
            sdaItem.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Abjad is sent untrimmed as Char(1), so a caller passes a single letter; anything longer is
    ''' cut to its first character, and a leading space is sent as a space.
    ''' </summary>
    Public Function SelectItemForList(ByVal Abjad As String) As DataTable
        Dim cmdToExecute As SqlCommand = New SqlCommand
        cmdToExecute.CommandText = "spfm_Item_SelectForList"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        Dim toReturn As New DataTable("fm_item")
        Dim sdaItem As New SqlDataAdapter(cmdToExecute)
        ' use base class' connection
        ' No need to open / close connections when using 
        ' a DataAdapter - will be handled 'automagically'.
        cmdToExecute.Connection = _mainConnection

        Try
            cmdToExecute.Parameters.Add( _
               New SqlParameter("@snama", SqlDbType.Char, 1, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, Abjad))
            _mainConnection.Open()
            sdaItem.Fill(toReturn)
            Return toReturn
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            ' Close connection.
            _mainConnection.Close()
            cmdToExecute.Dispose()
            sdaItem.Dispose()
        End Try
    End Function

    Public Function SelectForDiscount() As DataTable
        Dim cmdToExecute As SqlCommand = New SqlCommand
        cmdToExecute.CommandText = "spfm_Item_CheckDiskonSupplier"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        Dim toReturn As New DataTable("fm_item")
        Dim sdaItem As New SqlDataAdapter(cmdToExecute)
        ' use base class' connection
        ' No need to open / close connections when using 
        ' a DataAdapter - will be handled 'automagically'.
        cmdToExecute.Connection = _mainConnection

        Try
            cmdToExecute.Parameters.Add( _
                  New SqlParameter("@skdsupplier", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdsupplier))
            cmdToExecute.Parameters.Add( _
               New SqlParameter("@snama", SqlDbType.Char, 1, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdBarang))
            _mainConnection.Open()
            sdaItem.Fill(toReturn)
            Return toReturn
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            ' Close connection.
            _mainConnection.Close()
            cmdToExecute.Dispose()
            sdaItem.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Takes the same inputs as SelectForDiscount but a different procedure, and names the returned
    ''' table after that procedure instead of fm_item.
    ''' </summary>
    Public Function SelectForMatriksSupplierItem() As DataTable
        Dim cmdToExecute As SqlCommand = New SqlCommand
        cmdToExecute.CommandText = "spfm_Item_CheckMatriksSupplierItem"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        Dim toReturn As New DataTable("spfm_Item_CheckMatriksSupplierItem")
        Dim sdaItem As New SqlDataAdapter(cmdToExecute)
        ' use base class' connection
        ' No need to open / close connections when using 
        ' a DataAdapter - will be handled 'automagically'.
        cmdToExecute.Connection = _mainConnection

        Try
            cmdToExecute.Parameters.Add( _
                  New SqlParameter("@skdsupplier", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdsupplier))
            cmdToExecute.Parameters.Add( _
               New SqlParameter("@snama", SqlDbType.Char, 1, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdBarang))
            _mainConnection.Open()
            sdaItem.Fill(toReturn)
            Return toReturn
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            ' Close connection.
            _mainConnection.Close()
            cmdToExecute.Dispose()
            sdaItem.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Lists items by Kdsupplier2 alone; UpdateItemLeadSafetyTimeByPBF uses the same key for its
    ''' update.
    ''' </summary>
    Public Function SelectByPBF() As DataTable
        Dim cmdToExecute As SqlCommand = New SqlCommand
        cmdToExecute.CommandText = "spfm_InventoryItem_SelectByPBF"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        Dim toReturn As New DataTable("fm_item")
        Dim sdaItem As New SqlDataAdapter(cmdToExecute)
        ' use base class' connection
        ' No need to open / close connections when using 
        ' a DataAdapter - will be handled 'automagically'.
        cmdToExecute.Connection = _mainConnection

        Try
            cmdToExecute.Parameters.Add( _
                  New SqlParameter("@kdsupplier2", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdsupplier2))
            _mainConnection.Open()
            sdaItem.Fill(toReturn)
            Return toReturn
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            ' Close connection.
            _mainConnection.Close()
            cmdToExecute.Dispose()
            sdaItem.Dispose()
        End Try
    End Function

    Public Function CekQtyOnOrder() As DataTable
        Dim cmdToExecute As SqlCommand = New SqlCommand
        cmdToExecute.CommandText = "spfm_CekQtyOnOrder"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        Dim toReturn As New DataTable("fm_item")
        Dim sdaItem As New SqlDataAdapter(cmdToExecute)
        ' use base class' connection
        ' No need to open / close connections when using 
        ' a DataAdapter - will be handled 'automagically'.
        cmdToExecute.Connection = _mainConnection

        Try
            cmdToExecute.Parameters.Add(New SqlParameter("@kdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdBarang))
            _mainConnection.Open()
            sdaItem.Fill(toReturn)
            Return toReturn
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            ' Close connection.
            _mainConnection.Close()
            cmdToExecute.Dispose()
            sdaItem.Dispose()
        End Try
    End Function

#End Region

#Region "Lookups used by the pages"
    ''' <summary>
    ''' The item KdBarang with its group; the first row fills Kdgroup and Nmdesc1.
    ''' </summary>
    Public Function SelectForDataItem() As DataTable
        ' Kdgroup and Nmdesc1 are overwritten from the first row even when the columns are NULL,
        ' taking whatever ProcessNull.GetString returns for them; an empty result leaves both
        ' fields as they were.
        Dim table As DataTable = ExecuteTable("spfm_Item_SelectForDataItem", New SqlParameter("@skdBarang", _kdBarang))
        If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
            With table.Rows(0)
                _kdgroup = ProcessNull.GetString(.Item("kdgroup"))
                _nmdesc1 = ProcessNull.GetString(.Item("nmdesc1"))
            End With
        End If
        Return table
    End Function

    ''' <summary>
    ''' The stock of item <paramref name="kdBarang"/> at one warehouse and location, from the same
    ''' balance procedure the postings check: the first row fills Saldo (and Nmdesc1 when the row
    ''' carries the name). No row means the item is not held there.
    ''' </summary>
    Public Function CountSaldoByGdLokasi(ByVal kdBarang As String, ByVal kdGudang As String, ByVal kdLokasi As String) As DataTable
        ' The arguments, not the fields, pick the item and place, so KdBarang, Kdgudang and
        ' Kdlokasi are left unchanged.
        Dim table As DataTable = ExecuteTable("spfm_SaldoInventoryByGdLokasi", New SqlParameter("@skdBarang", kdBarang), New SqlParameter("@skdgudang", kdGudang), New SqlParameter("@skdlokasi", kdLokasi))
        ' With no row, Saldo keeps its previous value, so test the row count rather than Saldo to
        ' learn that the item is not held there.
        If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
            _saldo = ProcessNull.GetDouble(table.Rows(0)("saldo"))
            ' nmdesc1 is read only when the procedure returns that column; otherwise Nmdesc1 keeps
            ' its old value.
            If table.Columns.Contains("nmdesc1") Then _nmdesc1 = ProcessNull.GetString(table.Rows(0)("nmdesc1"))
        End If
        Return table
    End Function

    ''' <summary>
    ''' The stock of item <paramref name="kdBarang"/> over every warehouse and location: one row per
    ''' place, whose saldo column is added up into Saldo.
    ''' </summary>
    Public Function CountSaldo(ByVal kdBarang As String) As DataTable
        Dim table As DataTable = ExecuteTable("spfm_SaldoInventory_SelectByKdBarang", New SqlParameter("@skdBarang", kdBarang))
        ' A Nothing table leaves Saldo unchanged, while an empty table sets it to 0. Example: rows
        ' with saldo 10, 2.5 and 0 give a Saldo of 12.5.
        If table IsNot Nothing Then
            Dim total As Double = 0
            For Each row As DataRow In table.Rows
                total += ProcessNull.GetDouble(row("saldo"))
            Next
            _saldo = total
        End If
        Return table
    End Function

    ''' <summary>
    ''' The items held at one warehouse and location whose name starts with
    ''' <paramref name="nmBarang"/>, with their stock, as SelectInventoryAll lists them for every
    ''' place.
    ''' </summary>
    Public Function SelectInventoryByGdLokasiAll(ByVal kdGudang As String, ByVal kdLokasi As String, ByVal nmBarang As String) As DataTable
        ' A plain pass-through: the arguments go straight to the procedure and no field is read or
        ' written.
        Return ExecuteTable("spfm_SaldoInventoryByGdLokasiAll", New SqlParameter("@skdgudang", kdGudang), New SqlParameter("@skdlokasi", kdLokasi), New SqlParameter("@snama", nmBarang))
    End Function

    ''' <summary>
    ''' The item master record for the item page: CurrentRecord reads KdBarang, NextRecord and
    ''' PreviousRecord first move KdBarang to the neighbouring code. The fields are filled by
    ''' SelectOne.
    ''' </summary>
    Public Function SelectOne_MasterItem(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
        ' Only NextRecord and PreviousRecord move KdBarang; any other status simply reloads the
        ' current code. Example: KdBarang XYZ0000005 with NextRecord takes kdbarang from the first
        ' row of spfm_InventoryItem_SelectNext, say XYZ0000006, and then loads that item.
        If recStatus = DRAVANIXRecStatus.NextRecord OrElse recStatus = DRAVANIXRecStatus.PreviousRecord Then
            Dim table As DataTable = ExecuteTable(If(recStatus = DRAVANIXRecStatus.NextRecord, "spfm_InventoryItem_SelectNext", "spfm_InventoryItem_SelectPrev"), New SqlParameter("@skdBarang", _kdBarang))
            ' When no neighbouring row comes back, that table is returned as it is, KdBarang stays
            ' where it was and the fields are not reloaded.
            If table Is Nothing OrElse table.Rows.Count = 0 Then Return table
            _kdBarang = ProcessNull.GetString(table.Rows(0)("kdbarang"))
        End If
        ' Always CurrentRecord here, since KdBarang already names the row wanted.
        Return SelectOne(DRAVANIXRecStatus.CurrentRecord)
    End Function

    ''' <summary>
    ''' The stock of item KdBarang; the first row fills QtySaldo.
    ''' </summary>
    Public Function SelectQtyByKdBarang() As DataTable
        Dim table As DataTable = ExecuteTable("spfm_InventoryItem_SelectQtyByKdBarang", New SqlParameter("@skdBarang", _kdBarang))
        ' QtySaldo changes only when a row comes back; an empty or Nothing result leaves the
        ' previous quantity in place.
        If table IsNot Nothing AndAlso table.Rows.Count > 0 Then _qtySaldo = ProcessNull.GetDouble(table.Rows(0)("qtysaldo"))
        Return table
    End Function

    ''' <summary>
    ''' The code a new item of this name gets, the same as NewItemNumber.
    ''' </summary>
    Public Function NewNoBarang(ByVal nmItem As String) As SqlString
        ' Delegates to the NewItemNumber property, whose getter queries the database on every
        ' read, so each call is a round trip.
        Return NewItemNumber(nmItem)
    End Function

    ''' <summary>
    ''' The items with their stock between the given warehouse, location and item codes (each pair
    ''' a from and a to), for a therapy class and an active substance.
    ''' </summary>
    Public Function SelectForInformasiItem(ByVal kdGudangA As String, ByVal kdGudangB As String, ByVal kdLokasiA As String, ByVal kdLokasiB As String, ByVal kdBarangA As String, ByVal kdBarangB As String, ByVal kdTherapi As String, ByVal kdZatAktif As String) As DataTable
        Return ExecuteTable("spfm_InventoryItem_SelectForInformasiItem", New SqlParameter("@kdgudanga", kdGudangA), New SqlParameter("@kdgudangb", kdGudangB), New SqlParameter("@kdlokasia", kdLokasiA), New SqlParameter("@kdlokasib", kdLokasiB), New SqlParameter("@kdbaranga", kdBarangA), New SqlParameter("@kdbarangb", kdBarangB), New SqlParameter("@kdtherapi", kdTherapi), New SqlParameter("@kdzataktif", kdZatAktif))
    End Function

    ''' <summary>
    ''' Confirms the price rises listed in <paramref name="rows"/> (kdbarang, hargaterima) under the
    ''' user in updater, all in one transaction.
    ''' </summary>
    Public Function UpdateKonfirmasiKenaikanHarga(ByVal rows As DataTable) As Boolean
        ' The user comes from the updater field, not from an argument, so set updater before
        ' calling.
        Return ExecuteEachRow("spfm_InventoryItem_UpdateKonfirmasiKenaikanHarga", rows, New SqlParameter("@updater", _updater))
    End Function
#End Region

#Region "Other Methods"

    ''' <summary>
    ''' Builds the next item code for a name. It strips spaces and percent signs, asks
    ''' spfm_InventoryItem_GetLastNumber for the last code, then keeps that code's first three
    ''' characters and adds one to its last seven digits. Example: a last code of ABC0000041 gives
    ''' ABC0000042, and a blank last code for the name "ab c%d" gives ABC0000001.
    ''' </summary>
    Public ReadOnly Property NewItemNumber(ByVal nmItem As String) As SqlString
        Get
            ' These two lines run before the Try, so a Nothing name throws a
            ' NullReferenceException that reaches the caller instead of being published. "a b%c"
            ' and "abc" both reduce to "abc" and so send the same @InitialItem.
            nmItem = nmItem.Replace(" ", "")
            nmItem = nmItem.Replace("%", "")
            Dim sdaItemNumber As SqlDataAdapter
            Dim lastNumber As String
            Dim cmdToExecute As SqlCommand = New SqlCommand
            Dim itemNumber As String
            Dim stbFilter As StringBuilder = New StringBuilder

            cmdToExecute.CommandText = "spfm_InventoryItem_GetLastNumber"
            cmdToExecute.CommandType = CommandType.StoredProcedure

            Dim dt As DataTable = New DataTable("fm_item")
            sdaItemNumber = New SqlDataAdapter(cmdToExecute)
            cmdToExecute.Connection = _mainConnection

            Try
                ' Pass the input parameter.
                cmdToExecute.Parameters.Add(New SqlParameter("@InitialItem", SqlDbType.VarChar, _
                  30, ParameterDirection.Input, False, 23, 3, String.Empty, DataRowVersion.Proposed, nmItem))

                _mainConnection.Open()

                sdaItemNumber.Fill(dt)

                ' No row gives Nothing. After a published exception the getter also yields
                ' Nothing, because no Return runs on that path.
                If dt.Rows.Count > 0 Then

                    ' CStr on a DBNull LastNumber throws, and that error ends on the same
                    ' published path, returning Nothing.
                    lastNumber = CStr(dt.Rows(0)("LastNumber"))

                    ' A blank last code starts the sequence at 1, prefixed by the first three
                    ' characters of the name in upper case. A stripped name shorter than three
                    ' characters makes Substring throw, so the result is Nothing.
                    If Len(Trim(lastNumber)) > 0 Then
                        ' Format with "0######" pads to at least seven digits, and Right takes the
                        ' last seven characters. The code stays three plus seven characters until
                        ' the number passes 9999999, when it grows to eight digits; non-digits in
                        ' those seven characters make CInt throw.
                        itemNumber = (lastNumber.Substring(0, 3) & Format((CInt(Microsoft.VisualBasic.Right(lastNumber, 7)) + 1), "0######"))
                    Else
                        itemNumber = (nmItem.ToUpper.Substring(0, 3) & Format(1, "0######"))
                    End If
                    Dim msstr As New SqlString(itemNumber)
                    Return msstr
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                ' Close connection.
                _mainConnection.Close()
                cmdToExecute.Dispose()
                sdaItemNumber.Dispose()
            End Try

        End Get
    End Property

    ''' <summary>
    ''' Reassigns the code of every item master row inside one transaction. For each row it strips
    ''' the name as NewItemNumber does, asks spfm_ItemMaster_GetMaxCode for the last code and writes
    ''' the next one to the row whose counter matches. Returns True when all rows are written or
    ''' there are none, and False after rolling back and publishing any error.
    ''' </summary>
    Public Function CreateItemCode() As Boolean

        Dim cmdSelectAll As New SqlCommand With {.CommandType = CommandType.StoredProcedure, .CommandText = "spfm_ItemMaster_SelectAll", .Connection = _mainConnection}
        ' One-hour timeouts are given to the full read of the master table and to each update
        ' command; the max-code lookups keep the default timeout.
        cmdSelectAll.CommandTimeout = 3600
        Dim toreturn As New DataTable
        Dim sdaItemMaster As New SqlDataAdapter(cmdSelectAll)

        Try
            _mainConnection.Open()
            sdaItemMaster.Fill(toreturn)

            If toreturn IsNot Nothing Then
                Dim rowcount_1 As Integer = toreturn.Rows.Count
                If rowcount_1 > 0 Then
                    Dim counter_1 As Integer = 0
                    Dim row_1 As DataRow

                    Dim spName_1 As String = "spfm_ItemMaster_UpdateCode"
                    Dim tran As SqlTransaction

                    Dim counter_2 As Decimal
                    Dim nmitem_2 As String
                    Dim newitemcode_2 As String

                    ' The transaction starts only after the read is complete, and every later
                    ' command must name it, because SqlClient refuses to run a command on a
                    ' connection with a pending local transaction unless the command's Transaction
                    ' is set.
                    tran = _mainConnection.BeginTransaction

                    Try

                        ' Rows are handled in the order the procedure returned them. This order
                        ' matters because each lookup runs inside the same transaction and so can
                        ' see codes written by earlier passes of this loop.
                        Do While counter_1 < rowcount_1
                            row_1 = toreturn.Rows(counter_1)
                            ' counter identifies the row to update. A NULL counter or nmdesc1
                            ' makes CDec or CStr throw, and the whole batch is rolled back.
                            counter_2 = CDec(row_1("counter"))
                            nmitem_2 = CStr(row_1("nmdesc1")).Trim
                            nmitem_2 = nmitem_2.Replace(" ", "")
                            nmitem_2 = nmitem_2.Replace("%", "")

                            'cari LastNumber di database
                            Dim cmdGetLastNumber_2 As New SqlCommand With {.CommandText = "spfm_ItemMaster_GetMaxCode", .CommandType = CommandType.StoredProcedure, .Connection = _mainConnection}
                            Dim dtLast As New DataTable("maxcode")
                            Dim sdaLast As New SqlDataAdapter(cmdGetLastNumber_2)

                            cmdGetLastNumber_2.Transaction = tran

                            With cmdGetLastNumber_2.Parameters
                                ' The name is sent here as VarChar(100), against VarChar(30) in
                                ' NewItemNumber, so longer stripped names reach this lookup whole.
                                .Add(New SqlParameter("@nmdesc1", SqlDbType.VarChar, 100, ParameterDirection.Input, False, 0, 0, Nothing, DataRowVersion.Current, nmitem_2))
                            End With

                            sdaLast.Fill(dtLast)

                            If dtLast.Rows.Count > 0 Then
                                Dim lastNumber_2 As String = CStr(dtLast.Rows(0)("LastNumber"))

                                If Len(Trim(lastNumber_2)) > 0 Then
                                    ' Substring(3, 7) reads the seven digits after the prefix; a
                                    ' last code shorter than ten characters throws and rolls
                                    ' everything back. Example: ABC0000041 gives ABC0000042.
                                    newitemcode_2 = (lastNumber_2.Substring(0, 3) & Format(CInt(lastNumber_2.Substring(3, 7)) + 1, "0######"))
                                Else
                                    newitemcode_2 = (nmitem_2.ToUpper.Substring(0, 3) & Format(1, "0######"))
                                End If
                            Else
                                ' No row means no earlier code for this prefix, so it starts at
                                ' 0000001 as well.
                                newitemcode_2 = (nmitem_2.ToUpper.Substring(0, 3) & Format(1, "0######"))
                            End If

                            Dim cmdUpdate_2 As New SqlCommand

                            cmdUpdate_2.CommandText = spName_1
                            cmdUpdate_2.CommandType = CommandType.StoredProcedure
                            cmdUpdate_2.Connection = _mainConnection
                            cmdUpdate_2.CommandTimeout = 3600

                            ' Add with a name and a value infers Decimal for the counter and
                            ' NVarChar for the new code.
                            cmdUpdate_2.Parameters.Add("@counter", counter_2)
                            cmdUpdate_2.Parameters.Add("@newitemcode", newitemcode_2)
                            cmdUpdate_2.Transaction = tran
                            cmdUpdate_2.ExecuteNonQuery()
                            cmdUpdate_2 = Nothing

                            counter_1 = counter_1 + 1
                        Loop

                        ' The commit comes only after the last row, so either every row receives
                        ' its new code or, on any error, none does.
                        tran.Commit()

                    Catch ex As Exception
                        ' Returning False here still passes through the outer Finally, which
                        ' closes the connection and disposes the read command and table.
                        tran.Rollback()
                        ExceptionManager.Publish(ex)
                        Return False
                    End Try

                End If
            End If

            ' Reached after a commit, or when the master table has no rows. An error outside the
            ' inner block is published by the outer Catch, and the function then returns False by
            ' falling through.
            Return True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            ' Close connection.
            _mainConnection.Close()
            cmdSelectAll.Dispose()
            toreturn.Dispose()
        End Try
    End Function

#End Region

#Region "Public Properties"

    Public Property isApproval() As SqlTypes.SqlBoolean
        Get
            Return _isApproval
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            _isApproval = Value
        End Set
    End Property
    Public Property userPJ() As SqlString
        Get
            Return _userPJ
        End Get
        Set(ByVal Value As SqlString)
            _userPJ = Value
        End Set
    End Property
    ''' <summary>
    ''' Voucher and DiscountVoucher accept Null, which Insert and Update then send as NULL bits.
    ''' </summary>
    Public Property Voucher() As SqlTypes.SqlBoolean
        Get
            Return _voucher
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            _voucher = Value
        End Set
    End Property
    Public Property DiscountVoucher() As SqlTypes.SqlBoolean
        Get
            Return _discountvoucher
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            _discountvoucher = Value
        End Set
    End Property

    ''' <summary>
    ''' This Null check is the only guard on the key; SelectOne and SelectOne_MasterItem assign the
    ''' field directly and bypass it.
    ''' </summary>
    Public Property KdBarang() As SqlTypes.SqlString
        Get
            Return _kdBarang
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            Dim stringValue As SqlString = Value
            If stringValue.IsNull Then
                Throw New ArgumentOutOfRangeException("KdBarang", "KdBarang can't be NULL")
            End If
            _kdBarang = Value
        End Set
    End Property

    ''' <summary>
    ''' Null is refused. kdLine is also the only key sent by Update_ROP_Dinamis.
    ''' </summary>
    Public Property kdLine() As SqlTypes.SqlString
        Get
            Return _kdLine
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            Dim stringValue As SqlString = Value
            If stringValue.IsNull Then
                Throw New ArgumentOutOfRangeException("kdLine", "Productln can't be NULL")
            End If
            _kdLine = Value
        End Set
    End Property

    ''' <summary>
    ''' Null is refused here, but SelectOne, SelectForDataItem and CountSaldoByGdLokasi write the
    ''' field directly, bypassing this check.
    ''' </summary>
    Public Property Nmdesc1() As SqlTypes.SqlString
        Get
            Return _nmdesc1
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            Dim stringValue As SqlString = Value
            If stringValue.IsNull Then
                Throw New ArgumentOutOfRangeException("Nmdesc1", "Nmdesc1 can't be NULL")
            End If
            _nmdesc1 = Value
        End Set
    End Property

    Public Property Nmdesc2() As SqlTypes.SqlString
        Get
            Return _nmdesc2
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            _nmdesc2 = Value
        End Set
    End Property
    ''' <summary>
    ''' Besides Insert and Update, BarcodeID is the filter of SelectAllByBarcodeID, where it goes
    ''' out as Char(25).
    ''' </summary>
    Public Property BarcodeID() As SqlTypes.SqlString
        Get
            Return _BarcodeID
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            _BarcodeID = Value
        End Set
    End Property

    Public Property Satuankc() As SqlTypes.SqlString
        Get
            Return _satuankc
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            _satuankc = Value
        End Set
    End Property

    Public Property Satuanbs() As SqlTypes.SqlString
        Get
            Return _satuanbs
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            _satuanbs = Value
        End Set
    End Property

    Public Property Kadar() As SqlDouble
        Get
            Return _kadar
        End Get
        Set(ByVal Value As SqlDouble)
            _kadar = Value
        End Set
    End Property

    Public Property Kdsatuan() As SqlTypes.SqlString
        Get
            Return _kdsatuan
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            _kdsatuan = Value
        End Set
    End Property

    ''' <summary>
    ''' Filled by SelectForDataItem as well as SelectOne.
    ''' </summary>
    Public Property Kdgroup() As SqlTypes.SqlString
        Get
            Return _kdgroup
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            _kdgroup = Value
        End Set
    End Property

    Public Property Kelompok() As SqlTypes.SqlString
        Get
            Return _kelompok
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            _kelompok = Value
        End Set
    End Property

    Public Property Kdtype() As SqlTypes.SqlString
        Get
            Return _kdtype
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            _kdtype = Value
        End Set
    End Property

    Public Property Disctn() As SqlTypes.SqlBoolean
        Get
            Return _disctn
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            _disctn = Value
        End Set
    End Property

    Public Property fdiskontrans() As SqlTypes.SqlBoolean
        Get
            Return _fdiskontrans
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            _fdiskontrans = Value
        End Set
    End Property

    Public Property kdTherapi() As SqlString
        Get
            Return _kdTherapi
        End Get
        Set(ByVal Value As SqlString)
            _kdTherapi = Value
        End Set
    End Property
    Public Property kdDTTherapi() As SqlString
        Get
            Return _kdDTTherapi
        End Get
        Set(ByVal Value As SqlString)
            _kdDTTherapi = Value
        End Set
    End Property

    Public Property Kdsupplier1() As SqlString
        Get
            Return _kdsupplier1
        End Get
        Set(ByVal Value As SqlString)
            _kdsupplier1 = Value
        End Set
    End Property

    ''' <summary>
    ''' Besides its place in Insert and Update, this code is the key of SelectByPBF and
    ''' UpdateItemLeadSafetyTimeByPBF.
    ''' </summary>
    Public Property Kdsupplier2() As SqlString
        Get
            Return _kdsupplier2
        End Get
        Set(ByVal Value As SqlString)
            _kdsupplier2 = Value
        End Set
    End Property

    Public Property Kdsupplier3() As SqlString
        Get
            Return _kdsupplier3
        End Get
        Set(ByVal Value As SqlString)
            _kdsupplier3 = Value
        End Set
    End Property

    ''' <summary>
    ''' Used only by SelectForDiscount and SelectForMatriksSupplierItem; changing Kdsupplier1 to 3
    ''' does not affect those lookups.
    ''' </summary>
    Public Property Kdsupplier() As SqlTypes.SqlString
        Get
            Return _kdsupplier
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            _kdsupplier = Value
        End Set
    End Property

    ''' <summary>
    ''' Filters SelectForROP. The CountSaldo methods take the warehouse as an argument instead and
    ''' do not read this field.
    ''' </summary>
    Public Property Kdgudang() As SqlTypes.SqlString
        Get
            Return _kdgudang
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            _kdgudang = Value
        End Set
    End Property

    Public Property Kdlokasi() As SqlTypes.SqlString
        Get
            Return _kdlokasi
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            _kdlokasi = Value
        End Set
    End Property

    ''' <summary>
    ''' Null is refused, yet the field starts Null, so SelectForCoverage sends NULL until a value is
    ''' set.
    ''' </summary>
    Public Property KdInstansi() As SqlTypes.SqlString
        Get
            Return _kdinstansi
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            Dim stringValue As SqlString = Value
            If stringValue.IsNull Then
                Throw New ArgumentOutOfRangeException("KdInstansi", "KdInstansi can't be NULL")
            End If
            _kdinstansi = Value
        End Set
    End Property

    Public Property Hargalama() As SqlTypes.SqlMoney
        Get
            Return _hargalama
        End Get
        Set(ByVal Value As SqlTypes.SqlMoney)
            Dim moneyValue As SqlMoney = Value
            If moneyValue.IsNull Then
                Throw New ArgumentOutOfRangeException("Hargalama", "Hargalama can't be NULL")
            End If
            _hargalama = Value
        End Set
    End Property

    Public Property Hargaakh() As SqlTypes.SqlMoney
        Get
            Return _hargaakh
        End Get
        Set(ByVal Value As SqlTypes.SqlMoney)
            Dim moneyValue As SqlMoney = Value
            If moneyValue.IsNull Then
                Throw New ArgumentOutOfRangeException("Hargaakh", "Hargaakh can't be NULL")
            End If
            _hargaakh = Value
        End Set
    End Property

    ''' <summary>
    ''' Each Harga setter refuses Null, so a caller cannot reset a price to Null once it has been
    ''' set; SelectOne bypasses these setters when loading.
    ''' </summary>
    Public Property Hargadsr() As SqlTypes.SqlMoney
        Get
            Return _hargadsr
        End Get
        Set(ByVal Value As SqlTypes.SqlMoney)
            Dim moneyValue As SqlMoney = Value
            If moneyValue.IsNull Then
                Throw New ArgumentOutOfRangeException("Hargadsr", "Hargadsr can't be NULL")
            End If
            _hargadsr = Value
        End Set
    End Property

    Public Property Hargadsrb() As SqlTypes.SqlMoney
        Get
            Return _hargadsrb
        End Get
        Set(ByVal Value As SqlTypes.SqlMoney)
            Dim moneyValue As SqlMoney = Value
            If moneyValue.IsNull Then
                Throw New ArgumentOutOfRangeException("Hargadsrb", "Hargadsrb can't be NULL")
            End If
            _hargadsrb = Value
        End Set
    End Property

    Public Property Hargastock() As SqlTypes.SqlMoney
        Get
            Return _hargastock
        End Get
        Set(ByVal Value As SqlTypes.SqlMoney)
            Dim moneyValue As SqlMoney = Value
            If moneyValue.IsNull Then
                Throw New ArgumentOutOfRangeException("Hargastock", "Hargastock can't be NULL")
            End If
            _hargastock = Value
        End Set
    End Property

    Public Property Lastbuy() As SqlTypes.SqlDateTime
        Get
            Return _lastbuy
        End Get
        Set(ByVal Value As SqlTypes.SqlDateTime)
            _lastbuy = Value
        End Set
    End Property

    Public Property Lastcount() As SqlTypes.SqlDateTime
        Get
            Return _lastcount
        End Get
        Set(ByVal Value As SqlTypes.SqlDateTime)
            _lastcount = Value
        End Set
    End Property

    ''' <summary>
    ''' Setters in this block refuse Null; Insert and Update send Tlrqty and Tlramount as Float.
    ''' </summary>
    Public Property Tlrqty() As SqlTypes.SqlDouble
        Get
            Return _tlrqty
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
            Dim intValue As SqlDouble = Value
            If intValue.IsNull Then
                Throw New ArgumentOutOfRangeException("Tlrqty", "Tlrqty can't be NULL")
            End If
            _tlrqty = Value
        End Set
    End Property

    Public Property Tlramount() As SqlTypes.SqlDouble
        Get
            Return _tlramount
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
            Dim intValue As SqlDouble = Value
            If intValue.IsNull Then
                Throw New ArgumentOutOfRangeException("Tlramount", "Tlramount can't be NULL")
            End If
            _tlramount = Value
        End Set
    End Property

    Public Property Setmarkup() As SqlTypes.SqlDouble
        Get
            Return _setmarkup
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
            Dim intValue As SqlDouble = Value
            If intValue.IsNull Then
                Throw New ArgumentOutOfRangeException("Setmarkup", "Setmarkup can't be NULL")
            End If
            _setmarkup = Value
        End Set
    End Property

    Public Property Kdmarkup() As SqlTypes.SqlString
        Get
            Return _kdmarkup
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            _kdmarkup = Value
        End Set
    End Property

    Public Property Rop() As SqlTypes.SqlDouble
        Get
            Return _rop
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
            Dim intValue As SqlDouble = Value
            If intValue.IsNull Then
                Throw New ArgumentOutOfRangeException("Rop", "Rop can't be NULL")
            End If
            _rop = Value
        End Set
    End Property

    Public Property Abc() As SqlTypes.SqlString
        Get
            Return _abc
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            _abc = Value
        End Set
    End Property

    Public Property Leadtime() As SqlTypes.SqlDouble
        Get
            Return _leadtime
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
            Dim intValue As SqlDouble = Value
            If intValue.IsNull Then
                Throw New ArgumentOutOfRangeException("Leadtime", "Leadtime can't be NULL")
            End If
            _leadtime = Value
        End Set
    End Property

    Public Property SafetyStock() As SqlTypes.SqlDouble
        Get
            Return _safetystock
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
            Dim intValue As SqlDouble = Value
            If intValue.IsNull Then
                Throw New ArgumentOutOfRangeException("SafetyStock", "Safety Stock can't be NULL")
            End If
            _safetystock = Value
        End Set
    End Property

    ''' <summary>
    ''' Int16, sent as SmallInt by Insert, Update and both lead-time updates, so values outside the
    ''' Int16 range cannot be held.
    ''' </summary>
    Public Property SafetyTime() As SqlTypes.SqlInt16
        Get
            Return _safetytime
        End Get
        Set(ByVal Value As SqlTypes.SqlInt16)
            Dim intValue As SqlInt16 = Value
            If intValue.IsNull Then
                Throw New ArgumentOutOfRangeException("SafetyStock", "Safety Stock can't be NULL")
            End If
            _safetytime = Value
        End Set
    End Property

    Public Property Ppn() As SqlTypes.SqlBoolean
        Get
            Return _ppn
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            Dim bitValue As SqlBoolean = Value
            If bitValue.IsNull Then
                Throw New ArgumentOutOfRangeException("Ppn", "Ppn can't be NULL")
            End If
            _ppn = Value
        End Set
    End Property

    Public Property Qtyoo() As SqlTypes.SqlDouble
        Get
            Return _qtyoo
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
            Dim intValue As SqlDouble = Value
            If intValue.IsNull Then
                Throw New ArgumentOutOfRangeException("Qtyoo", "Qtyoo can't be NULL")
            End If
            _qtyoo = Value
        End Set
    End Property

    Public Property Cekexpired() As SqlTypes.SqlBoolean
        Get
            Return _cekexpired
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            Dim bitValue As SqlBoolean = Value
            If bitValue.IsNull Then
                Throw New ArgumentOutOfRangeException("Cekexpired", "Cekexpired can't be NULL")
            End If
            _cekexpired = Value
        End Set
    End Property

    Public Property Ceknobatch() As SqlTypes.SqlBoolean
        Get
            Return _ceknobatch
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            Dim bitValue As SqlBoolean = Value
            If bitValue.IsNull Then
                Throw New ArgumentOutOfRangeException("Ceknobatch", "Ceknobatch can't be NULL")
            End If
            _ceknobatch = Value
        End Set
    End Property

    ''' <summary>
    ''' Sent on its own, with the key and updater, by UpdateItemDiscount.
    ''' </summary>
    Public Property Discount() As SqlTypes.SqlDouble
        Get
            Return _discount
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
            Dim intValue As SqlDouble = Value
            If intValue.IsNull Then
                Throw New ArgumentOutOfRangeException("Discount", "Discount can't be NULL")
            End If
            _discount = Value
        End Set
    End Property

    Public Property DiscPasien() As SqlTypes.SqlDouble
        Get
            Return _discpasien
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
            Dim intValue As SqlDouble = Value
            If intValue.IsNull Then
                Throw New ArgumentOutOfRangeException("DiscPasien", "DiscPasien can't be NULL")
            End If
            _discpasien = Value
        End Set
    End Property

    Public Property Jenis() As SqlTypes.SqlDouble
        Get
            Return _jenis
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
            Dim intValue As SqlDouble = Value
            If intValue.IsNull Then
                Throw New ArgumentOutOfRangeException("Jenis", "Jenis can't be NULL")
            End If
            _jenis = Value
        End Set
    End Property

    Public Property Gol() As SqlTypes.SqlDouble
        Get
            Return _gol
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
            Dim intValue As SqlDouble = Value
            If intValue.IsNull Then
                Throw New ArgumentOutOfRangeException("Gol", "Gol can't be NULL")
            End If
            _gol = Value
        End Set
    End Property

    Public Property Hrgjual() As SqlTypes.SqlDouble
        Get
            Return _hrgjual
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
            Dim intValue As SqlDouble = Value
            If intValue.IsNull Then
                Throw New ArgumentOutOfRangeException("Hrgjual", "Hrgjual can't be NULL")
            End If
            _hrgjual = Value
        End Set
    End Property

    Public Property Markup() As SqlTypes.SqlDouble
        Get
            Return _markup
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
            Dim intValue As SqlDouble = Value
            If intValue.IsNull Then
                Throw New ArgumentOutOfRangeException("Markup", "Markup can't be NULL")
            End If
            _markup = Value
        End Set
    End Property

    Public Property Potong() As SqlTypes.SqlDouble
        Get
            Return _potong
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
            Dim intValue As SqlDouble = Value
            If intValue.IsNull Then
                Throw New ArgumentOutOfRangeException("Potong", "Potong can't be NULL")
            End If
            _potong = Value
        End Set
    End Property

    Public Property NonStock() As SqlTypes.SqlBoolean
        Get
            Return _nonstock
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            _nonstock = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter refuses Null, while CountSaldo and CountSaldoByGdLokasi write the field directly.
    ''' </summary>
    Public Property Saldo() As SqlTypes.SqlDouble
        Get
            Return _saldo
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
            Dim intValue As SqlDouble = Value
            If intValue.IsNull Then
                Throw New ArgumentOutOfRangeException("Saldo", "Saldo can't be NULL")
            End If
            _saldo = Value
        End Set
    End Property

    Public Property Label() As SqlTypes.SqlString
        Get
            Return _label
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            _label = Value
        End Set
    End Property

    Public Property label1() As SqlString
        Get
            Return _label1
        End Get
        Set(ByVal Value As SqlString)
            _label1 = Value
        End Set
    End Property
    Public Property label2() As SqlString
        Get
            Return _label2
        End Get
        Set(ByVal Value As SqlString)
            _label2 = Value
        End Set
    End Property
    Public Property label3() As SqlString
        Get
            Return _label3
        End Get
        Set(ByVal Value As SqlString)
            _label3 = Value
        End Set
    End Property
    Public Property label4() As SqlString
        Get
            Return _label4
        End Get
        Set(ByVal Value As SqlString)
            _label4 = Value
        End Set
    End Property
    ''' <summary>
    ''' Null is accepted. UpdateItemDiscount, Insert, Update and UpdateKonfirmasiKenaikanHarga read
    ''' this field, while UpdateItemPrice takes its user as an argument instead.
    ''' </summary>
    Public Property updater() As SqlString
        Get
            Return _updater
        End Get
        Set(ByVal Value As SqlString)
            _updater = Value
        End Set
    End Property
    Public Property VEN() As SqlString
        Get
            Return _VEN
        End Get
        Set(ByVal Value As SqlString)
            _VEN = Value
        End Set
    End Property

    Public Property srop() As SqlTypes.SqlBoolean
        Get
            Return _srop
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            Dim bitValue As SqlBoolean = Value
            If bitValue.IsNull Then
                Throw New ArgumentOutOfRangeException("srop", "Status ROP can't be NULL")
            End If
            _srop = Value
        End Set
    End Property
    Public Property tender() As SqlString
        Get
            Return _tender
        End Get
        Set(ByVal Value As SqlString)
            _tender = Value
        End Set
    End Property

    Public Property hrgTender() As SqlTypes.SqlMoney
        Get
            Return _hrgtender
        End Get
        Set(ByVal Value As SqlTypes.SqlMoney)
            Dim moneyValue As SqlMoney = Value
            If moneyValue.IsNull Then
                Throw New ArgumentOutOfRangeException("HrgTender", "Harga Tender can't be NULL")
            End If
            _hrgtender = Value
        End Set
    End Property

    Public Property discTender() As SqlTypes.SqlDouble
        Get
            Return _discTender
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
            Dim intValue As SqlDouble = Value
            If intValue.IsNull Then
                Throw New ArgumentOutOfRangeException("DiscTender", "Discount Tender can't be NULL")
            End If
            _discTender = Value
        End Set
    End Property

    Public Property formalium() As SqlTypes.SqlBoolean
        Get
            Return _formalium
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            Dim bitValue As SqlBoolean = Value
            If bitValue.IsNull Then
                Throw New ArgumentOutOfRangeException("formalium", "formalium can't be NULL")
            End If
            _formalium = Value
        End Set
    End Property

    Public Property qtyakhir() As SqlTypes.SqlDouble
        Get
            Return _qtyakhir
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
            Dim intValue As SqlDouble = Value
            If intValue.IsNull Then
                Throw New ArgumentOutOfRangeException("qtyakhir", "qtyakhir can't be NULL")
            End If
            _qtyakhir = Value
        End Set
    End Property

    ''' <summary>
    ''' Must be set before UpdateItemPrice, which reads its Value to compare with Hargastock; no
    ''' method here loads it.
    ''' </summary>
    Public Property nhargastock() As SqlTypes.SqlMoney
        Get
            Return _nhargastock
        End Get
        Set(ByVal Value As SqlTypes.SqlMoney)
            Dim moneyValue As SqlMoney = Value
            If moneyValue.IsNull Then
                Throw New ArgumentOutOfRangeException("nhargastock", "nhargastock can't be NULL")
            End If
            _nhargastock = Value
        End Set
    End Property

    ''' <summary>
    ''' Dates the price-history row written by UpdateItemPrice and is used nowhere else in this
    ''' class.
    ''' </summary>
    Public Property tgltrans() As SqlTypes.SqlDateTime
        Get
            Return _tgltrans
        End Get
        Set(ByVal Value As SqlTypes.SqlDateTime)
            Dim moneyValue As SqlDateTime = Value
            If moneyValue.IsNull Then
                Throw New ArgumentOutOfRangeException("tgltrans", "tgltrans can't be NULL")
            End If
            _tgltrans = Value
        End Set
    End Property

    Public Property Het() As SqlTypes.SqlDecimal
        Get
            Return _het
        End Get
        Set(ByVal Value As SqlTypes.SqlDecimal)
            _het = Value
        End Set
    End Property
    ''' <summary>
    ''' Must hold a value before Insert or Update, which both read Pakai.Value.
    ''' </summary>
    Public Property Pakai() As SqlTypes.SqlInt16
        Get
            Return _pakai
        End Get
        Set(ByVal Value As SqlTypes.SqlInt16)
            _pakai = Value
        End Set
    End Property

    ''' <summary>
    ''' Filled from the qtysaldo column by SelectQtyByKdBarang.
    ''' </summary>
    Public Property QtySaldo() As SqlDouble
        Get
            Return _qtySaldo
        End Get
        Set(ByVal value As SqlDouble)
            _qtySaldo = value
        End Set
    End Property

    ''' <summary>
    ''' Sent by Insert, Update and Update_ROP_Dinamis; an unset value goes out as 0.
    ''' </summary>
    Public Property BackwardDays() As Integer
        Get
            Return _backwardDays
        End Get
        Set(ByVal value As Integer)
            _backwardDays = value
        End Set
    End Property

    Public Property ForwardDays() As Integer
        Get
            Return _forwardDays
        End Get
        Set(ByVal value As Integer)
            _forwardDays = value
        End Set
    End Property

#End Region
End Class
End Namespace
