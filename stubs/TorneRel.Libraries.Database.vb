' Stand-in for the TorneRel.Libraries.Database library (MySQL and MySQLConnector), which no package
' registry serves. Only the members that the service calls, over MySql.Data.
Namespace TorneRel.Libraries.Database

    Public Class MySQL
        Implements IDisposable

        Private ReadOnly strConnection As String

        Public Sub New(ByVal strUser As String, ByVal strPassword As String, ByVal strHost As String)
            strConnection = "server=" & strHost & ";user id=" & strUser & ";password=" & strPassword & ";charset=utf8mb4"
        End Sub

        ' Values in args are bound to @p0, @p1, … in the SQL.
        Private Function Prepare(ByVal strDBName As String, ByVal strSql As String, ByVal args() As Object) As Global.MySql.Data.MySqlClient.MySqlCommand
            Dim conn As New Global.MySql.Data.MySqlClient.MySqlConnection(strConnection & ";database=" & strDBName)
            conn.Open()
            Dim cmd As New Global.MySql.Data.MySqlClient.MySqlCommand(strSql, conn)
            For i As Integer = 0 To args.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, args(i))
            Next
            Return cmd
        End Function

        Public Function Execute(ByVal strDBName As String, ByVal strSql As String, ByVal ParamArray args() As Object) As MySQLDriverCS.MySQLDataReader
            Dim cmd = Prepare(strDBName, strSql, args)
            Return New MySQLDriverCS.MySQLDataReader(cmd.ExecuteReader(CommandBehavior.CloseConnection))
        End Function

        ' Answers the number of rows changed.
        Public Function ExecuteNoQuery(ByVal strDBName As String, ByVal strSql As String, ByVal ParamArray args() As Object) As Integer
            Using cmd = Prepare(strDBName, strSql, args)
                Using cmd.Connection
                    Return cmd.ExecuteNonQuery()
                End Using
            End Using
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class MySQLConnector
        Inherits MySQL

        Public Sub New(ByVal strUser As String, ByVal strPassword As String, ByVal strHost As String)
            MyBase.New(strUser, strPassword, strHost)
        End Sub
    End Class

End Namespace
