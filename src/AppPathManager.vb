Imports System.IO

''' <summary>
''' Knows the data folder chosen at first run and the folders inside it. The chosen path is kept in
''' datapath.txt beside the program, so later starts find it.
''' </summary>
Public Class AppPathManager
    Private Shared ReadOnly _configFile As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "datapath.txt")
    Private Shared _dataPath As String

    Public Shared ReadOnly Property DataPath As String
        Get
            If _dataPath Is Nothing AndAlso File.Exists(_configFile) Then _dataPath = File.ReadAllText(_configFile).Trim()
            Return If(_dataPath, "")
        End Get
    End Property

    Public Shared ReadOnly Property IsFirstRun As Boolean
        Get
            Return DataPath = ""
        End Get
    End Property

    Public Shared ReadOnly Property DatabasePath As String
        Get
            Return Path.Combine(DataPath, "database", "weighdata.db")
        End Get
    End Property

    Public Shared ReadOnly Property SlipsPath As String
        Get
            Return Path.Combine(DataPath, "slips")
        End Get
    End Property

    Public Shared ReadOnly Property LogsPath As String
        Get
            Return Path.Combine(DataPath, "logs")
        End Get
    End Property

    ''' <summary>
    ''' Creates the folder with its sub-folders and remembers it. Returns (False, reason) when the
    ''' folder cannot be made.
    ''' </summary>
    Public Shared Function SavePath(folder As String) As (Boolean, String)
        Try
            Dim full = Path.GetFullPath(folder)
            For Each name In {"database", "slips", "logs"}
                Directory.CreateDirectory(Path.Combine(full, name))
            Next
            File.WriteAllText(_configFile, full)
            _dataPath = full
            Return (True, "")
        Catch ex As Exception
            Return (False, ex.Message)
        End Try
    End Function
End Class
