''' <summary>
''' Appends one line per message, with the date and time, to the log file
''' LocalApplicationData\[company]\[title]\[version].log, creating its folder when it is missing.
''' </summary>
Public Class Logging
    ' Shared, so that lines from the host's thread and the timer's thread never interleave.
    Private Shared ReadOnly _lock As New Object
    Private ReadOnly _path As String

    Public Sub New(ByVal companyName As String, ByVal title As String, ByVal version As String)
        _path = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), companyName, title, version & ".log")
    End Sub

    Public Sub LogMessageToFile(ByVal message As String)
        SyncLock _lock
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(_path))
            IO.File.AppendAllText(_path, DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & message & Environment.NewLine)
        End SyncLock
    End Sub
End Class
