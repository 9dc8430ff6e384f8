Imports System.Collections.Concurrent

Namespace SellaVik
    ''' <summary>
    ''' Hands out one lock object for each key, the same object every time for the same key, so
    ''' that runs sharing a key are serialized by SyncLock.
    ''' </summary>
    Public Class LockManager
        Private Shared ReadOnly locks As New ConcurrentDictionary(Of String, Object)

        Public Shared Function GetLock(ByVal key As String) As Object
            Return locks.GetOrAdd(key, Function(k) New Object)
        End Function
    End Class
End Namespace
