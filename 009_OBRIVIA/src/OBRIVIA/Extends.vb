' Defines the linked-server model: each LinkedServer names a connection string and holds a keyed
' Collection of related connections, and LinkedServerCollection indexes servers by that name.
' Creating a collection queries a configured database at once and groups the rows by server name,
' so construction can throw. Reload only evicts the cached copy stored under the key that
' Extends.LinkedServers reads, so the next read of that property builds a fresh collection.
Imports System.Data.SqlClient


Namespace OBRIVIA
Partial Public Class Extends
#Region "Object Definition"
    <Serializable()>
    Public Class LinkedServer
        Public ConnectionStringName As String
        Public RelatedConnections As Collection = New Collection
    End Class
    <Serializable()>
    Public Class LinkedServerCollection
        Inherits OBRIVIA.Utilities.General.ClassCollection(Of LinkedServer)

        Public Sub Reload()
            ' This instance keeps its data, so callers still holding it see the old servers.
            If Runtime.Caching.MemoryCache.Default.Contains(Resources.StringTable.GetString0(), Nothing) Then Runtime.Caching.MemoryCache.Default.Remove(Resources.StringTable.GetString0())
        End Sub

        Public Sub New()
            LoadLinkedServers()
        End Sub

        ''' <summary>
        ''' Servers are keyed by ConnectionStringName. Any exception, such as from a Nothing server
        ''' or name or from the base Add, is swallowed and reported as False.
        ''' </summary>
        Public Overloads Function Add(Server As LinkedServer) As Boolean
            Try
                MyBase.Add(Server.ConnectionStringName.ToString, Server)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        Public Overloads Function Remove(Server As LinkedServer) As Boolean
            Try
                MyBase.Remove(Server.ConnectionStringName.ToString)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        Public Overloads Function Contains(ConnectionStringName As String) As Boolean
            Try
                Return Me.Keys.Contains(ConnectionStringName)
            Catch ex As Exception
                Return False
            End Try
        End Function
        Private Sub LoadLinkedServers()
            Dim rels As DataTable
            Try
                ' GetDataRelations rethrows any failure, and the error surfaces through the
                ' wrapped exception below.
                rels = GetDataRelations()


                For Each lr_relation As DataRow In rels.Rows
                    If Not Me.Contains(lr_relation(Resources.StringTable.GetString158()).ToString) Then
                        Dim server As New LinkedServer
                        server.ConnectionStringName = lr_relation(Resources.StringTable.GetString158()).ToString
                        Me.Add(server)
                    End If
                    ' Collection.Add takes the item first and the key second, so the third column
                    ' becomes the key, and a repeated key throws and aborts the whole load. For
                    ' example, rows (A,x,k1), (A,y,k2) and (B,z,k3) give two servers: A with two
                    ' related entries and B with one.
                    Me.Item(lr_relation(Resources.StringTable.GetString158()).ToString).RelatedConnections.Add(lr_relation(Resources.StringTable.GetString159()).ToString, lr_relation(Resources.StringTable.GetString160()).ToString)
                Next
            Catch ex As Exception
                Throw New InvalidOperationException(Resources.StringTable.GetString161(), ex)
            End Try
        End Sub
        Private Function GetDataRelations() As DataTable
            Dim dt As New DataTable
            ' The connection string is looked up by name in the application configuration.
            Dim conStr As System.Configuration.ConnectionStringSettings = System.Configuration.ConfigurationManager.ConnectionStrings.Item(Resources.StringTable.GetString163())
            Dim conn = Utilities.SQL.DbProvider.CreateConnection(conStr)
            Dim cmd = Utilities.SQL.DbProvider.CreateCommand(Resources.StringTable.GetString162(), conn)
            Dim dataAdapt = Utilities.SQL.DbProvider.CreateDataAdapter(conStr)
            cmd.CommandType = CommandType.Text
            Try
                conn.Open()
                dataAdapt.SelectCommand = cmd
                dataAdapt.Fill(dt)
                Return dt
            Finally
                conn.Close()
                dataAdapt.Dispose()
                conn.Dispose()
            End Try
        End Function
    End Class
#End Region
End Class
End Namespace
