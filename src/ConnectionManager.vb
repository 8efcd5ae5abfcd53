''' <summary>
''' Forwards each call to modCYRIREX.SHConnection behind a busy flag. A call made while another is
''' still in progress returns at once without reaching the unit. The flag is a plain field with no
''' locking.
''' </summary>
Public Class ConnectionManager
    ''' <summary>
    ''' Cleared when each forwarded call ends, also when it throws.
    ''' </summary>
    Private InConnectionManager As Boolean

    ''' <summary>
    ''' The constructor sets the flag to False itself, so a new instance lets its first call through
    ''' to the unit.
    ''' </summary>
    Public Sub New()
        'In and out, wash and brush
        InConnectionManager = False
    End Sub
    Public Function ChangeDirectory(ByVal NewDirectory As String) As Integer
        ' The busy defaults are 0 for numbers, "" for text and False for FileExists. They cannot
        ' be told apart from a real 0 or empty reply.
        If InConnectionManager Then Return 0

        ' Setting the flag before the unit call and clearing it in Finally sends any other call on
        ' this instance into the busy branch until the unit call returns. This includes a call
        ' made from inside that unit call.
        InConnectionManager = True
        Try
            ' Assigning to the function name sets the return value. If the unit call throws, the
            ' exception reaches the caller after Finally runs, and no busy default is returned.
            ChangeDirectory = modCYRIREX.SHConnection.ChangeDirectory(NewDirectory)
        Finally
            InConnectionManager = False
        End Try
    End Function

    Public Function CheckConnStatus() As Integer
        ' TestConnection treats a busy return of 0 as connected.
        If InConnectionManager Then Return 0

        ' Every method shares this one flag. For example, CheckConnStatus called while
        ' GetDirectoryTree is still running returns 0 without asking the unit.
        InConnectionManager = True
        Try
            CheckConnStatus = modCYRIREX.SHConnection.CheckConnStatus()
        Finally
            InConnectionManager = False
        End Try
    End Function
    Public Function ConnectTo(ByVal IPAddress As String, ByVal iType As Integer) As Integer
        ' A busy return of 0 also passes the success check in Connect2Device.
        If InConnectionManager Then Return 0

        ' A ConnectTo issued while any other wrapper call is running makes no connection attempt
        ' at all. SelectInterface, ConnectTo and then GetConnectedString therefore each reach the
        ' unit only if none overlaps another call.
        InConnectionManager = True
        Try
            ConnectTo = modCYRIREX.SHConnection.ConnectTo(IPAddress, iType)
        Finally
            InConnectionManager = False
        End Try
    End Function

    Public Sub Disconnect()
        ' A Sub wrapper gives no sign that a busy call was skipped, so a caller that must know has
        ' to check Available before calling.
        If InConnectionManager Then Exit Sub

        InConnectionManager = True
        Try
            modCYRIREX.SHConnection.Disconnect()
        Finally
            InConnectionManager = False
        End Try
    End Sub
    Public Function FileExists(ByVal Filename As String) As Boolean
        If InConnectionManager Then Return False

        InConnectionManager = True
        Try
            FileExists = modCYRIREX.SHConnection.FileExists(Filename)
        Finally
            InConnectionManager = False
        End Try
    End Function
    Public Function GetAppMode() As Integer
        If InConnectionManager Then Return 0

        InConnectionManager = True
        Try
            GetAppMode = modCYRIREX.SHConnection.GetAppMode()
        Finally
            InConnectionManager = False
        End Try
    End Function
    ''' <summary>
    ''' This wrapper returns Long while its siblings return Integer, so the busy 0 here is a Long 0.
    ''' </summary>
    Public Function GetCommandResponse(ByVal Command As Integer, ByVal Param As Integer) As Long
        If InConnectionManager Then Return 0

        InConnectionManager = True
        Try
            GetCommandResponse = modCYRIREX.SHConnection.GetCommandResponse(Command, Param)
        Finally
            InConnectionManager = False
        End Try
    End Function

    Public Function GetConnectedString() As String
        If InConnectionManager Then Return ""

        InConnectionManager = True
        Try
            ' The property or parameterless function is read without parentheses. The text it
            ' returns is passed through unchanged.
            GetConnectedString = modCYRIREX.SHConnection.GetConnectedString
        Finally
            InConnectionManager = False
        End Try
    End Function

    Public Function GetConnectionStatus() As Boolean
        ' Unlike the other calls, this one reports True when the wrapper is busy.
        If InConnectionManager Then Return True

        InConnectionManager = True
        Try
            GetConnectionStatus = modCYRIREX.SHConnection.GetConnectionStatus
        Finally
            InConnectionManager = False
        End Try
    End Function

    Public Function GetDirectoryTree() As String
        If InConnectionManager Then Return ""

        InConnectionManager = True
        Try
            GetDirectoryTree = modCYRIREX.SHConnection.GetDirectoryTree
        Finally
            InConnectionManager = False
        End Try
    End Function

    Public Function GetDirectory() As String
        If InConnectionManager Then Return ""

        InConnectionManager = True
        Try
            GetDirectory = modCYRIREX.SHConnection.GetDirectory
        Finally
            InConnectionManager = False
        End Try
    End Function

    Public Function GetFile(ByRef LocalFilename As String, ByVal RemoteFilename As String, Optional ByVal fileNum As Integer = 0) As Integer

        ' A busy GetFile returns 0 before the unit is asked for any transfer, so this call sends
        ' no request for RemoteFilename.
        If InConnectionManager Then Return 0

        InConnectionManager = True
        Try
            GetFile = modCYRIREX.SHConnection.GetFile(LocalFilename, RemoteFilename)
        Finally
            InConnectionManager = False
        End Try
    End Function

    Public Function MakeDirectory(ByVal sDirectory As String) As Integer
        If InConnectionManager Then Return 0

        InConnectionManager = True
        Try
            MakeDirectory = modCYRIREX.SHConnection.MakeDirectory(sDirectory)
        Finally
            InConnectionManager = False
        End Try
    End Function
    Public Sub RemoveFile(ByVal Filename As String)
        If InConnectionManager Then Exit Sub

        InConnectionManager = True
        Try
            ' When busy, the file stays in place and the caller is not told.
            modCYRIREX.SHConnection.RemoveFile(Filename)
        Finally
            InConnectionManager = False
        End Try
    End Sub

    Public Sub RemoveFolder(ByVal FolderName As String)
        ' Return in a Sub ends it just as Exit Sub does in the other Sub wrappers.
        If InConnectionManager Then Return

        InConnectionManager = True
        Try
            modCYRIREX.SHConnection.RemoveFolder(FolderName)
        Finally
            InConnectionManager = False
        End Try
    End Sub

    Public Function SaveCurrentMeasurement(ByVal Filename As String) As Integer
        If InConnectionManager Then Return 0

        InConnectionManager = True
        Try
            SaveCurrentMeasurement = modCYRIREX.SHConnection.SaveCurrentMeasurement(Filename)
        Finally
            InConnectionManager = False
        End Try
    End Function

    Public Function SelectInterface(ByVal iType As Integer) As Integer
        If InConnectionManager Then Return 0

        InConnectionManager = True
        Try
            SelectInterface = modCYRIREX.SHConnection.SelectInterface(iType)
        Finally
            InConnectionManager = False
        End Try
    End Function
    Public Function SendFile(ByVal LocalFilename As String, ByVal RemoteFilename As String) As Integer

        ' A busy SendFile returns 0 and the unit receives nothing from LocalFilename.
        If InConnectionManager Then Return 0

        InConnectionManager = True
        Try
            SendFile = modCYRIREX.SHConnection.SendFile(LocalFilename, RemoteFilename)
        Finally
            InConnectionManager = False
        End Try
    End Function

    Public Function SendKey2Unit(ByVal vKey As Integer) As Integer
        If InConnectionManager Then Return 0

        InConnectionManager = True
        Try
            ' vKey passes through unchanged. The wrapper does not check its range.
            SendKey2Unit = modCYRIREX.SHConnection.SendKey2Unit(vKey)
        Finally
            InConnectionManager = False
        End Try
    End Function
    Public Sub SetConnectionTimeOut(ByVal iSeconds As Integer)
        ' If this is skipped while busy, the unit never receives iSeconds, so any timeout it
        ' already holds stays in force for later calls.
        If InConnectionManager Then Exit Sub

        InConnectionManager = True
        Try
            modCYRIREX.SHConnection.SetConnectionTimeOut(iSeconds)
        Finally
            InConnectionManager = False
        End Try
    End Sub

    Public Function VarLenCommand(ByVal Cmd As Integer, ByVal Data2Send As String, ByVal iLength As Integer) As Integer
        If InConnectionManager Then Return 0

        InConnectionManager = True
        Try
            ' Cmd, Data2Send and iLength reach the unit unchanged. The wrapper does not compare
            ' iLength with the length of Data2Send.
            VarLenCommand = modCYRIREX.SHConnection.VarLenCommand(Cmd, Data2Send, iLength)
        Finally
            InConnectionManager = False
        End Try
    End Function

    ''' <summary>
    ''' True when no forwarded call is in progress.
    ''' </summary>
    Public Function Available() As Boolean
        ' This reads the flag once. Any call made after this check can still find the flag set,
        ' because another call may set it in between.
        Return (InConnectionManager = False)
    End Function

    ''' <summary>
    ''' Forces the flag off, even if a call may still be running.
    ''' </summary>
    Public Sub ClearBusyFlag()
        ' If a forwarded call is still running when this clears the flag, a second call can reach
        ' the unit at the same time. The first call's Finally will then clear the flag that the
        ' second call set.
        InConnectionManager = False
    End Sub

End Class
