' Declares a result-code enum with only AllOk, a record-position enum, and the common data-access
' contract, whose SelectOne reads the current record unless another position is passed.
Namespace BussinessRules

    Public Enum QISBRErr As Integer
        AllOk = 0
    End Enum

    Public Enum DRAVANIXRecStatus As Integer
        CurrentRecord = 0
        NextRecord = 1
        PreviousRecord = 2
        TraceRecord = 3
    End Enum

    Public Interface ICommonDBAccess
        Function Insert() As Boolean
        Function Update() As Boolean
        Function Delete() As Boolean
        Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
        Function SelectAll() As DataTable
    End Interface

End Namespace
