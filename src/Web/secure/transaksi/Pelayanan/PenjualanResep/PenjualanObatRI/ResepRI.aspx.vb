' A partial page class deriving from PageBase that holds private state fields and an empty
' constructor; the fields get their values only from their initializers.
Imports DRAVANIX.Medinfras.Common
Imports DRAVANIX.Medinfras.Web.Common
Imports DRAVANIX.Medinfras.Web.Common.Controls
Imports Telerik.Web.UI.GridColumn
Imports System.Web.UI.WebControls

Namespace Web.secure.transaksi.Pelayanan.PenjualanResep.PenjualanObatRI
    Partial Class resepri
        Inherits PageBase

#Region " Private Variables "
        Private MODULE_ID As String = "84001"
        ''' <summary>
        ''' Fields without an initializer start at their type defaults: False for Boolean and 0 for
        ''' Double.
        ''' </summary>
        Private _post As Boolean
        ''' <summary>
        ''' String fields start as String.Empty rather than Nothing, so string operations on them
        ''' need no null check before first assignment.
        ''' </summary>
        Private _noreg As String = String.Empty
        Private _SellPrice As Double
        Private _markup As Double
        Private _jaminobatrj As Boolean
        Private _jmdiscobatrj As Double
        Private _SellPriceFinal As Double
        Private _selisih As Double
        Private _kdgudang As String = String.Empty
        Private _kdlokasi As String = String.Empty
        Private _Cekposting As Boolean
        Private _nobuktiri As String = String.Empty
        Private _kdpnjfm As String = String.Empty
        Private _fnobuktipnj As Boolean
        Private _nojo As String = String.Empty
        Private _kdlayan As String = String.Empty
        Private _noresep As String = String.Empty
        Private _App As String = String.Empty


#End Region

        ''' <summary>
        ''' The empty body still runs an implicit MyBase.New() call, so PageBase construction
        ''' happens first.
        ''' </summary>
        Public Sub New()
        End Sub

    End Class
End Namespace
