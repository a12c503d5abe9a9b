Partial Public Class  ReOrderSR_List
End Class
