' Stand-in for System.Diagnostics.Eventing.Reader.EventLogSession, which Mono lacks (see README):
' only ExportLogAndMessages and ClearLog, as Utils.LogError calls them, done over Mono's EventLog.
' The build compiles it only where it is not on Windows.
Imports System.IO

Namespace System.Diagnostics.Eventing.Reader
    Public Enum PathType
        LogName = 1
        FilePath = 2
    End Enum

    Public Class EventLogSession
        Public Sub ExportLogAndMessages(ByVal path As String, ByVal pathType As PathType, ByVal query As String, ByVal targetFilePath As String)
            Using log As New EventLog(path), writer As New StreamWriter(targetFilePath)
                For Each entry As EventLogEntry In log.Entries
                    writer.WriteLine(String.Join(vbTab, entry.TimeGenerated.ToString("o"), entry.EntryType, entry.InstanceId, entry.Source, entry.Message))
                Next
            End Using
        End Sub

        Public Sub ClearLog(ByVal logName As String)
            Using log As New EventLog(logName)
                log.Clear()
            End Using
        End Sub
    End Class
End Namespace
