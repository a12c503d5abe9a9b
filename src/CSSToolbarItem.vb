''' <summary>
''' Toolbar action codes, numbered implicitly from zero: tidNew is 0 through tidNext at 7.
''' </summary>
Public Enum CSSToolbarItem As Integer
    tidNew
    tidSave
    tidDelete
    tidApprove
    tidVoid
    tidPrint
    tidPrevious
    tidNext
End Enum
