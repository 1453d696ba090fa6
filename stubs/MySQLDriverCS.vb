' Stand-in for the MySQLDriverCS library's MySQLDataReader, which no package registry serves.
' Wraps a MySql.Data reader; fields come back as text, as MySQL's text protocol gives them.
Namespace MySQLDriverCS

    Public Class MySQLDataReader
        Implements IDisposable

        Private ReadOnly rdr As Global.MySql.Data.MySqlClient.MySqlDataReader

        Public Sub New(ByVal reader As Global.MySql.Data.MySqlClient.MySqlDataReader)
            rdr = reader
        End Sub

        Public Function Read() As Boolean
            Return rdr.Read()
        End Function

        Public ReadOnly Property FieldCount() As Integer
            Get
                Return rdr.FieldCount
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal strColumn As String) As String
            Get
                Return Item(rdr.GetOrdinal(strColumn))
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal i As Integer) As String
            Get
                Dim value As Object = rdr.GetValue(i)
                If TypeOf value Is DateTime Then
                    Return CDate(value).ToString(If(rdr.GetDataTypeName(i) = "DATE", "yyyy-MM-dd", "yyyy-MM-dd HH:mm:ss"))
                End If
                Return Convert.ToString(value, Globalization.CultureInfo.InvariantCulture)
            End Get
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
            rdr.Dispose()
        End Sub
    End Class

End Namespace
