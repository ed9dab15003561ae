' Serves one shared LinkedServerCollection from MemoryCache. On a cache miss it builds a new
' collection, which queries the database in its constructor, and caches it under a resource key
' that LinkedServerCollection.Reload removes.
#Region " Referencias "
Imports System.Runtime.Caching
#End Region

Namespace OBRIVIA
Partial Public Class Extends

#Region " Propiedades "
    Public Shared ReadOnly Property LinkedServers As LinkedServerCollection
        Get
            Dim servers As LinkedServerCollection = CType(MemoryCache.Default.Get(Resources.StringTable.GetString0(), Nothing), LinkedServerCollection)
            If servers Is Nothing Then
                servers = New LinkedServerCollection()
                Dim policy As New CacheItemPolicy
                policy.SlidingExpiration = New TimeSpan(2, 0, 0)
                ' NotRemovable prevents eviction under memory pressure, but the two-hour sliding
                ' expiration still drops an entry left unread for two hours.
                policy.Priority = CacheItemPriority.NotRemovable
                MemoryCache.Default.Add(Resources.StringTable.GetString0(), servers, policy, Nothing)
            End If
            Return servers
        End Get
    End Property

#End Region

End Class
End Namespace
