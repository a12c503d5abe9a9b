Imports System.Data.SqlTypes

Namespace Common
    ''' <summary>
    ''' Turns a database value (a DataRow item, a SqlTypes value or text) into a plain value, giving
    ''' the type's empty value for DBNull, Nothing and SqlTypes nulls.
    ''' </summary>
    Public NotInheritable Class ProcessNull
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Besides Nothing and DBNull, any INullable counts as null when its IsNull is true, such
        ''' as SqlString.Null or SqlDecimal.Null.
        ''' </summary>
        Private Shared Function IsNullValue(ByVal value As Object) As Boolean
            If value Is Nothing OrElse IsDBNull(value) Then Return True
            If TypeOf value Is INullable Then Return CType(value, INullable).IsNull
            Return False
        End Function

        ''' <summary>
        ''' ToString is not trimmed, so padded char columns keep their trailing spaces.
        ''' </summary>
        Public Shared Function GetString(ByVal value As Object) As String
            If IsNullValue(value) Then Return String.Empty
            Return value.ToString()
        End Function

        Public Shared Function GetDecimal(ByVal value As Object) As Decimal
            ' Blank or whitespace-only text gives 0. Other text goes through CDec under the
            ' current culture, and text that is not a number throws.
            If IsNullValue(value) OrElse GetString(value).Trim = String.Empty Then Return 0D
            Return CDec(GetString(value))
        End Function

        Public Shared Function GetDouble(ByVal value As Object) As Double
            If IsNullValue(value) OrElse GetString(value).Trim = String.Empty Then Return 0.0R
            Return CDbl(GetString(value))
        End Function

        Public Shared Function GetInt16(ByVal value As Object) As Int16
            If IsNullValue(value) OrElse GetString(value).Trim = String.Empty Then Return 0S
            ' CShort throws OverflowException outside -32768 to 32767.
            Return CShort(GetString(value))
        End Function

        Public Shared Function GetInt32(ByVal value As Object) As Integer
            ' CInt rounds fractional text to the nearest even integer, e.g. "2.5" gives 2 and
            ' "3.5" gives 4.
            If IsNullValue(value) OrElse GetString(value).Trim = String.Empty Then Return 0
            Return CInt(GetString(value))
        End Function

        Public Shared Function GetDateTime(ByVal value As Object) As DateTime
            ' A null date comes back as DateTime.MinValue, which callers must test for.
            If IsNullValue(value) Then Return DateTime.MinValue
            If TypeOf value Is SqlDateTime Then Return CType(value, SqlDateTime).Value
            Return CDate(value)
        End Function

        Public Shared Function GetBoolean(ByVal value As Object) As Boolean
            ' Null gives False. Otherwise CBool accepts True or False text, and for numbers any
            ' nonzero value is True.
            If IsNullValue(value) Then Return False
            If TypeOf value Is SqlBoolean Then Return CType(value, SqlBoolean).Value
            Return CBool(value)
        End Function
    End Class
End Namespace
