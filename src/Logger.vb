' Appends timestamped error, info and warning entries to a dated text file in the folder given by
' AppPathManager.LogsPath, creating the folder when needed. Every method swallows its own
' failures, so logging never throws into the caller.
Imports System.IO

Public Class Logger
    ''' <summary>
    ''' The file name is fixed once, when the class is first used, so a process that runs past
    ''' midnight keeps writing to the earlier day's file.
    ''' </summary>
    Private Shared ReadOnly _logFileName As String = "SystemLog_" & DateTime.Now.ToString("yyyyMMdd") & ".txt"
    Private Shared ReadOnly Property _logFolderPath As String
        Get
            ' The folder path is fetched again on every access rather than stored, so each entry
            ' uses the current LogsPath value.
            Return AppPathManager.LogsPath
        End Get
    End Property

    Public Shared Sub LogError(ex As Exception, Optional context As String = "")
        Try
            If Not Directory.Exists(_logFolderPath) Then Directory.CreateDirectory(_logFolderPath)
            Dim fullPath As String = Path.Combine(_logFolderPath, _logFileName)
            ' Error entries span several lines and end with a 50-dash separator, which keeps
            ' consecutive exceptions apart in the file.
            Dim logMessage As String =
                $"[{DateTime.Now:yyyy-MM-dd HH:mm:ss}]" & vbCrLf &
                $"Context: {context}" & vbCrLf &
                $"Exception: {ex.Message}" & vbCrLf &
                $"StackTrace: {ex.StackTrace}" & vbCrLf &
                New String("-"c, 50) & vbCrLf
            File.AppendAllText(fullPath, logMessage)
        Catch
        End Try
    End Sub

    Public Shared Sub LogInfo(message As String)
        Try
            If Not Directory.Exists(_logFolderPath) Then Directory.CreateDirectory(_logFolderPath)
            Dim fullPath As String = Path.Combine(_logFolderPath, _logFileName)
            Dim logMessage As String = $"[{DateTime.Now:yyyy-MM-dd HH:mm:ss}] INFO: {message}" & vbCrLf
            File.AppendAllText(fullPath, logMessage)
        Catch
        End Try
    End Sub

    Public Shared Sub LogWarning(message As String)
        Try
            If Not Directory.Exists(_logFolderPath) Then Directory.CreateDirectory(_logFolderPath)
            Dim fullPath As String = Path.Combine(_logFolderPath, _logFileName)
            Dim logMessage As String = $"[{DateTime.Now:yyyy-MM-dd HH:mm:ss}] WARNING: {message}" & vbCrLf
            File.AppendAllText(fullPath, logMessage)
        Catch
        End Try
    End Sub
End Class
