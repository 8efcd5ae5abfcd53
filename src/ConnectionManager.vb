''' <summary>
''' Forwards each call to modCYRIREX.SHConnection behind a busy flag. A call made while another is
''' still in progress returns at once without reaching the unit. The flag is a plain field with no
''' locking.
''' </summary>
Public Class ConnectionManager
    ''' <summary>
    ''' If a forwarded call throws, this stays True and every later call returns its default until
    ''' ClearBusyFlag runs.
    ''' </summary>
    Private Shadows InConnectionManager As Boolean

    Public Sub New()
        'In and out, wash and brush
        InConnectionManager = False
    End Sub
    Public Function ChangeDirectory(ByVal NewDirectory As String) As Integer
        ' The busy defaults are 0 for numbers, "" for text and False for FileExists. They cannot
        ' be told apart from a real 0 or empty reply.
        If InConnectionManager Then Return 0

        InConnectionManager = True
        ChangeDirectory = modCYRIREX.SHConnection.ChangeDirectory(NewDirectory)
        InConnectionManager = False
    End Function

    Public Function CheckConnStatus() As Integer
        ' TestConnection treats a busy return of 0 as connected.
        If InConnectionManager Then Return 0

        InConnectionManager = True
        CheckConnStatus = modCYRIREX.SHConnection.CheckConnStatus()
        InConnectionManager = False
    End Function
    Public Function ConnectTo(ByVal IPAddress As String, ByVal iType As Integer) As Integer
        ' A busy return of 0 also passes the success check in Connect2Device.
        If InConnectionManager Then Return 0

        InConnectionManager = True
        ConnectTo = modCYRIREX.SHConnection.ConnectTo(IPAddress, iType)
        InConnectionManager = False
    End Function

    Public Sub Disconnect()
        If InConnectionManager Then Exit Sub

        InConnectionManager = True
        modCYRIREX.SHConnection.Disconnect()
        InConnectionManager = False
    End Sub
    Public Function FileExists(ByVal Filename As String) As Boolean
        If InConnectionManager Then Return False

        InConnectionManager = True
        FileExists = modCYRIREX.SHConnection.FileExists(Filename)
        InConnectionManager = False
    End Function
    Public Function GetAppMode() As Integer
        If InConnectionManager Then Return 0

        InConnectionManager = True
        GetAppMode = modCYRIREX.SHConnection.GetAppMode()
        InConnectionManager = False
    End Function
    Public Function GetCommandResponse(ByVal Command As Integer, ByVal Param As Integer) As Long
        If InConnectionManager Then Return 0

        InConnectionManager = True
        GetCommandResponse = modCYRIREX.SHConnection.GetCommandResponse(Command, Param)
        InConnectionManager = False
    End Function

    Public Function GetConnectedString() As String
        If InConnectionManager Then Return ""

        InConnectionManager = True
        GetConnectedString = modCYRIREX.SHConnection.GetConnectedString
        InConnectionManager = False
    End Function

    Public Function GetConnectionStatus() As Boolean
        ' Unlike the other calls, this one reports True when the wrapper is busy.
        If InConnectionManager Then Return True

        InConnectionManager = True
        GetConnectionStatus = modCYRIREX.SHConnection.GetConnectionStatus
        InConnectionManager = False
    End Function

    Public Function GetDirectoryTree() As String
        If InConnectionManager Then Return ""

        InConnectionManager = True
        GetDirectoryTree = ""
        GetDirectoryTree = modCYRIREX.SHConnection.GetDirectoryTree
        InConnectionManager = False
    End Function

    Public Function GetDirectory() As String
        If InConnectionManager Then Return ""

        InConnectionManager = True
        GetDirectory = ""
        GetDirectory = modCYRIREX.SHConnection.GetDirectoryTree
        InConnectionManager = False
    End Function

    Public Function GetFile(ByRef LocalFilename As String, ByVal RemoteFilename As String, Optional ByVal fileNum As Integer = 0) As Integer

        If InConnectionManager Then Return 0

        InConnectionManager = True
        GetFile = modCYRIREX.SHConnection.GetFile(LocalFilename, RemoteFilename)
        InConnectionManager = False
    End Function

    Public Function MakeDirectory(ByVal sDirectory As String) As Integer
        If InConnectionManager Then Return 0

        InConnectionManager = True
        MakeDirectory = modCYRIREX.SHConnection.MakeDirectory(sDirectory)
        InConnectionManager = False
    End Function
    Public Sub RemoveFile(ByVal Filename As String)
        If InConnectionManager Then Exit Sub

        InConnectionManager = True
        modCYRIREX.SHConnection.RemoveFile(Filename)
        InConnectionManager = False
    End Sub

    Public Sub RemoveFolder(ByVal FolderName As String)
        If InConnectionManager Then Return

        InConnectionManager = True
        modCYRIREX.SHConnection.RemoveFolder(FolderName)
        InConnectionManager = False
    End Sub

    Public Function SaveCurrentMeasurement(ByVal Filename As String) As Integer
        If InConnectionManager Then Return 0

        InConnectionManager = True
        SaveCurrentMeasurement = modCYRIREX.SHConnection.SaveCurrentMeasurement(Filename)
        InConnectionManager = False
    End Function

    Public Function SelectInterface(ByVal iType As Integer) As Integer
        If InConnectionManager Then Return 0

        InConnectionManager = True
        SelectInterface = modCYRIREX.SHConnection.SelectInterface(iType)
        InConnectionManager = False
    End Function
    Public Function SendFile(ByVal LocalFilename As String, ByVal RemoteFilename As String) As Integer

        If InConnectionManager Then Return 0

        InConnectionManager = True
        SendFile = modCYRIREX.SHConnection.SendFile(LocalFilename, RemoteFilename)
        InConnectionManager = False
    End Function

    Public Function SendKey2Unit(ByVal vKey As Integer) As Integer
        If InConnectionManager Then Return 0

        InConnectionManager = True
        SendKey2Unit = modCYRIREX.SHConnection.SendKey2Unit(vKey)
        InConnectionManager = False
    End Function
    Public Sub SetConnectionTimeOut(ByVal iSeconds As Integer)
        If InConnectionManager Then Exit Sub

        InConnectionManager = True
        modCYRIREX.SHConnection.SetConnectionTimeOut(iSeconds)
        InConnectionManager = False
    End Sub

    Public Function VarLenCommand(ByVal Cmd As Integer, ByVal Data2Send As String, ByVal iLength As Integer) As Integer
        If InConnectionManager Then Return 0

        InConnectionManager = True
        VarLenCommand = modCYRIREX.SHConnection.VarLenCommand(Cmd, Data2Send, iLength)
        InConnectionManager = False
    End Function

    ''' <summary>
    ''' True when no forwarded call is in progress.
    ''' </summary>
    Public Function Available() As Boolean
        Return (InConnectionManager = False)
    End Function

    ''' <summary>
    ''' Forces the flag off, even if a call may still be running.
    ''' </summary>
    Public Sub ClearBusyFlag()
        InConnectionManager = False
    End Sub

End Class
