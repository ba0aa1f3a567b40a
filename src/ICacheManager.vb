' Defines a keyed cache contract: typed retrieval, timed storage, presence checks, and removal by
' key, by pattern or entirely.
Imports System.Runtime.Caching

Public Interface ICacheManager
    Function [Get](Of T)(ByVal key As String) As T
    Sub [Set](ByVal key As String, ByVal data As Object, ByVal cacheTime As Int32)
    Function [IsSet](ByVal key As String) As Boolean
    Sub Remove(ByVal key As String)
    Sub RemoveByPattern(ByVal pattern As String)
    Sub Clear()
End Interface
