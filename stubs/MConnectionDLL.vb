' Stand-in for the instrument maker's connection library (ConnectionDLL.MConnectionDLL), which
' can't be had here. The instrument is not rebuilt: its memory is a folder on this machine, named
' by the environment variable PATMANAGER_UNIT, else the folder Unit beside the program. Instrument
' paths map below it ("/card0/usr/A.vsg" is <folder>/card0/usr/A.vsg). A link is made only to
' "USB" or a loopback address; every other address is refused and nothing is contacted.
Imports System.IO

Namespace ConnectionDLL

    Public Class MConnectionDLL
        Private Linked As Boolean = False
        Private LinkName As String = ""
        Private CurrentDirectory As String = "/"

        Private Shared Function UnitFolder() As String
            Dim Folder As String = Environment.GetEnvironmentVariable("PATMANAGER_UNIT")
            If String.IsNullOrEmpty(Folder) Then Folder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Unit")
            Return Folder
        End Function

        ' An instrument path made absolute: as it is, or relative to the current folder.
        Private Function Absolute(ByVal UnitPath As String) As String
            If UnitPath.StartsWith("/") Then Return UnitPath
            Return CurrentDirectory.TrimEnd("/"c) & "/" & UnitPath
        End Function

        Private Function LocalPath(ByVal UnitPath As String) As String
            Return Path.Combine(UnitFolder(), Absolute(UnitPath).TrimStart("/"c))
        End Function

        Private Function Answer() As Integer
            If Linked Then Return 0
            Return -1
        End Function

        Public Function ConnectTo(ByVal IPAddress As String, ByVal iType As Integer) As Integer
            Linked = False
            If Not Directory.Exists(UnitFolder()) Then Return -2
            If IPAddress <> "USB" AndAlso IPAddress <> "localhost" AndAlso Not IPAddress.StartsWith("127.") Then Return -1
            Linked = True
            LinkName = IPAddress
            CurrentDirectory = "/"
            Return 0
        End Function

        Public Sub Disconnect()
            Linked = False
        End Sub

        Public Function CheckConnStatus() As Integer
            Return Answer()
        End Function

        Public Function GetConnectionStatus() As Boolean
            Return Linked
        End Function

        Public Function GetConnectedString() As String
            If Not Linked Then Return "Not Connected"
            If LinkName = "USB" Then Return "Connected via USB"
            Return "Connected to " & LinkName
        End Function

        Public Function SendKey2Unit(ByVal vKey As Integer) As Integer
            Return Answer()
        End Function

        ' The folder answers at once, so no time-out applies.
        Public Sub SetConnectionTimeOut(ByVal iSeconds As Integer)
        End Sub

        Public Function FileExists(ByVal Filename As String) As Boolean
            If Not Linked Then Return False
            If Filename.EndsWith("/.") Then Return Directory.Exists(LocalPath(Filename))
            Return File.Exists(LocalPath(Filename))
        End Function

        Public Function ChangeDirectory(ByVal NewDirectory As String) As Integer
            If Not Linked OrElse Not Directory.Exists(LocalPath(NewDirectory)) Then Return -1
            CurrentDirectory = Absolute(NewDirectory)
            Return 0
        End Function

        ' The current folder, a line a file: name, extension, kind, size in bytes, date.
        Public Function GetDirectory() As String
            Return Listing(SearchOption.TopDirectoryOnly)
        End Function

        ' The same for every file below the current folder, each named by its path from there.
        Public Function GetDirectoryTree() As String
            Return Listing(SearchOption.AllDirectories)
        End Function

        Private Function Listing(ByVal Depth As SearchOption) As String
            If Not Linked Then Return ""
            Dim Folder As String = LocalPath(CurrentDirectory)
            Dim Lines As New List(Of String)
            For Each Item As String In Directory.GetFiles(Folder, "*", Depth)
                Dim Info As New FileInfo(Item)
                Dim Name As String = Path.ChangeExtension(Item.Substring(Folder.Length).TrimStart(Path.DirectorySeparatorChar), Nothing)
                Lines.Add(Name.Replace(Path.DirectorySeparatorChar, "/"c) & " " & Info.Extension.TrimStart("."c) & " f " &
                          Info.Length.ToString() & " " & Info.LastWriteTime.ToString("yyyyMMdd"))
            Next
            Return String.Join(vbLf, Lines.ToArray())
        End Function

        Public Function GetFile(ByVal LocalFilename As String, ByVal RemoteFilename As String) As Integer
            Return FileWork(Sub() File.Copy(LocalPath(RemoteFilename), LocalFilename, True))
        End Function

        Public Function SendFile(ByVal LocalFilename As String, ByVal RemoteFilename As String) As Integer
            Return FileWork(Sub() File.Copy(LocalFilename, LocalPath(RemoteFilename), True))
        End Function

        Public Function RemoveFile(ByVal Filename As String) As Integer
            Return FileWork(Sub() File.Delete(LocalPath(Filename)))
        End Function

        Public Function MakeDirectory(ByVal sDirectory As String) As Integer
            Return FileWork(Sub() Directory.CreateDirectory(LocalPath(sDirectory)))
        End Function

        Public Function RemoveFolder(ByVal FolderName As String) As Integer
            Return FileWork(Sub() Directory.Delete(LocalPath(FolderName)))
        End Function

        Private Function FileWork(ByVal Work As Action) As Integer
            If Not Linked Then Return -1
            Try
                Work()
                Return 0
            Catch ex As Exception
                Return -2
            End Try
        End Function

        ' Instrument commands that no job of the program reaches.
        Public Function GetAppMode() As Integer
            Return Answer()
        End Function

        Public Function GetCommandResponse(ByVal Command As Integer, ByVal Param As Integer) As Long
            Return Answer()
        End Function

        Public Function SaveCurrentMeasurement(ByVal Filename As String) As Integer
            Return Answer()
        End Function

        Public Function SelectInterface(ByVal iType As Integer) As Integer
            Return Answer()
        End Function

        Public Function VarLenCommand(ByVal Cmd As Integer, ByVal Data2Send As String, ByVal iLength As Integer) As Integer
            Return Answer()
        End Function
    End Class

End Namespace
