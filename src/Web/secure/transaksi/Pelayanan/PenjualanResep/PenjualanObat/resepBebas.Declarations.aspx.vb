Imports DRAVANIX.Common
Imports DRAVANIX.SystemFrameWork
Imports DRAVANIX.SystemFrameWork.Classes
Imports DRAVANIX.SystemFrameWork.Entities
Imports DRAVANIX.SystemFrameWork.Interfaces
Imports DRAVANIX.Medinfras
Imports DRAVANIX.Medinfras.Common
Imports DRAVANIX.Medinfras.Common.Classes
Imports DRAVANIX.Medinfras.Common.Entities
Imports DRAVANIX.Medinfras.Common.Interfaces
Imports DRAVANIX.Medinfras.Web.Common
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Telerik.Web.UI
Imports System.Drawing
Imports DRAVANIX.Medinfras.Web.Common.Component
Imports DRAVANIX.Medinfras.DataAccessLayer

Namespace Web.secure.transaksi.Pelayanan.PenjualanResep.PenjualanObat
  Partial Class resepBebas
    Inherits PageBase

#Region "Constant"
#End Region
#Region "Property Page Declare"
#End Region

  End Class

End Namespace
