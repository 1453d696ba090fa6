' Stand-in for the Cassandra log store (a Cassandra server reached at a host), which can't be had here.
' Keeps each row it is sent as a tab-separated line in <temp folder>/cassandra-<host>/<table>, to be read back.
Public Class CassandraLogStore
    Private ReadOnly strFolder As String

    Public Sub New(ByVal strHost As String)
        strFolder = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "cassandra-" & strHost)).FullName
    End Sub

    Public Sub Insert(ByVal strTable As String, ByVal ParamArray values() As String)
        SyncLock GetType(CassandraLogStore)
            IO.File.AppendAllText(IO.Path.Combine(strFolder, strTable), String.Join(vbTab, values) & vbLf)
        End SyncLock
    End Sub
End Class
