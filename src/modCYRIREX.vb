' Holds the shared connection state and helper routines for a remote instrument reached through a
' ConnectionManager over USB, Ethernet or serial. Connect2Device chooses a target from
' ConnectionMode and sCurrentIP, connects with a short timeout, then restores DefaultTimeout and
' confirms the link through TestConnection. TestConnection refreshes ConnectionString, and
' bReconnect records the latest connect or disconnect outcome. VerifyMemoryDevice needs a live
' connection because it probes and changes directories on the unit. The remaining routines format
' sizes and file details, parse numbers, wait while pumping UI messages, filter textbox keys, and
' probe internet reachability.
Imports ConnectionDLL
Imports System.Net.Sockets
Imports System.Globalization
Imports System.Threading

Public Module modCYRIREX
    ''' <summary>
    ''' Win32 edit-control message number, passed as wMsg to SetTabStops.
    ''' </summary>
    Public Const EM_SETTABSTOPS As Integer = 203
    ''' <summary>
    ''' Display names in the same order as the ConnectionModes members.
    ''' </summary>
    Public ReadOnly sConnectionStrings() As String = {"USB", "Ethernet", "Serial"}


    'Path to PAT files / EXE
    Public ReadOnly BasePath As String = Application.StartupPath

    'File system root path for remote instrument
    Public sUnitRootPath As String = "/card0/"

    Public sCurrentIP As String = "0.0.0.0"
    Public ConnectionMode As ConnectionModes = ConnectionModes.ConnectViaEthernet
    Public Enum ConnectionModes
        ConnectViaUSB
        ConnectViaEthernet
        ConnectRS232
    End Enum
    Public ConnectionString As String = "Not Connected"

    'External shell
    Public Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hwnd As Integer, _
        ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, _
        ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer

    'Routine to set the tabstops within a Multiline Textbox
    Public Declare Function SetTabStops Lib "user32" Alias "SendMessageA" (ByVal handle As IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, _
                                ByRef lParam As Integer) As Integer
    ''' <summary>
    ''' Set to the result of the last Connect2Device call and cleared by DisconnectDevice.
    ''' </summary>
    Public bReconnect As Boolean = False


    Public WithEvents MyConnection As New ConnectionManager
    Public WithEvents SHConnection As New MConnectionDLL  'IP VERSION
    Public bUseProxy As Boolean = False
    Public sProxyUsername As String = ""
    Public sProxyPassword As String = ""
    Public sProxyDomain As String = ""
    Public bHaltTimer As Boolean = False

    'Timeout Defined somewhere globally.
    Public DefaultTimeout As Integer = 60

    'Hides instructions for WebSite Auto start
    Public HideInstructions As Boolean = False
    ''' <summary>
    ''' The fixed en-US formats give culture-independent number output.
    ''' </summary>
    Public nfi As NumberFormatInfo = New CultureInfo("en-US", False).NumberFormat
    Public nfd As CultureInfo = New CultureInfo("en-US", False)
    ''' <summary>
    ''' Read once at module initialisation, so a later change to the thread culture is not reflected
    ''' in TestKey.
    ''' </summary>
    Public CultureDot As String = Threading.Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator

    Public Declare Function Beep Lib "kernel32" (ByVal dwFreq As Integer, ByVal dwDuration As Integer) As Integer

    'Returns a formatted description of the file suitable for display to users
    Function FileDescription(ByVal Filename As String) As String
        ' Returns "" both for Nothing and for a path that does not exist.
        Dim Description As String = ""
        Dim Info As IO.FileInfo
        If Filename Is Nothing Then Return ""
        If IO.File.Exists(Filename) = True Then
            Info = New IO.FileInfo(Filename)
            ' Only reached after File.Exists succeeded, so "Unsaved file." appears only if the
            ' file disappears between the two checks.
            If Info.Exists = True Then
                Description = "Full Path:" & vbTab & Info.DirectoryName & vbCrLf
                Description = Description & "Created:" & vbTab & Format(Info.CreationTime) & vbCrLf
                Description = Description & "Modified:" & vbTab & Format(Info.LastWriteTime) & vbCrLf
                Description = Description & "Accessed:" & vbTab & Format(Info.LastAccessTime) & vbCrLf
                ' Files under 10000 bytes are shown in bytes. Larger ones are shown in rounded KB,
                ' so 20480 bytes becomes "20 KB".
                If Info.Length < 10000 Then
                    Description = Description & "Size:" & vbTab & Format(Info.Length, "#,##0 Bytes") & vbCrLf
                Else
                    Description = Description & "Size:" & vbTab & Format(Info.Length / 1024, "#,##0 KB") & vbCrLf
                End If
            Else
                Description = "Unsaved file."
            End If
        End If
        Return Description
    End Function
    ''' <summary>
    ''' Returns True only when ConnectTo gives a non-negative result and the follow-up
    ''' TestConnection succeeds.
    ''' </summary>
    Function Connect2Device(Optional ByVal Quiet As Boolean = False) As Boolean
        Dim bResult As Boolean
        Dim VType As Integer
        Dim sResult As Integer

        bReconnect = False
        ' The RS232 branch leaves this initial address in place.
        Dim sIP As String = "172.26.202.34"
        If ConnectionMode = ConnectionModes.ConnectViaUSB Then
            ' Every mode uses connection type 3, and only the target and timeout differ.
            VType = 3
            DefaultTimeout = 60
            sIP = "USB"
        ElseIf ConnectionMode = ConnectionModes.ConnectRS232 Then
            DefaultTimeout = 20
            VType = 3
        Else
            DefaultTimeout = 60
            VType = 3
            If InStr(sCurrentIP, "@") > 0 Then
                sIP = Mid(sCurrentIP, InStr(sCurrentIP, "@") + 1)
            Else
                sIP = sCurrentIP
            End If
        End If

        sIP = Trim(sIP)
        bResult = False
        Try
            MyConnection.ClearBusyFlag()
            ' A 3-second limit makes a failed attempt return quickly. The longer DefaultTimeout is
            ' applied only after a successful connect.
            MyConnection.SetConnectionTimeOut(3)
            sResult = MyConnection.ConnectTo(sIP, VType)
            ' A negative result means failure. On USB, -3 is reported as an unstable link rather
            ' than a missing cable.
            If sResult >= 0 Then
                MyConnection.SetConnectionTimeOut(DefaultTimeout)
                bResult = TestConnection()
            Else
                ' Errors from disconnecting a half-open link are swallowed so the user message is
                ' still shown.
                Try
                    MyConnection.Disconnect()
                Catch ex As Exception
                End Try
                If Quiet = False Then
                    Dim Message As String = "The remote connection has failed or could not be established."
                    If ConnectionMode = ConnectionModes.ConnectViaUSB Then
                        If sResult = -3 Then                'Usb not stable
                            Message &= vbNewLine & vbNewLine & "The USB connection was not stable."
                            Message &= vbNewLine & "Please wait a few seconds and try again."
                        Else
                            Message &= vbNewLine & vbNewLine & "Check that you have a USB cable connecting"
                            Message &= vbNewLine & "your PC and target instrument."
                            Message &= vbNewLine & vbNewLine & "Your computer may take several seconds to recognize"
                            Message &= vbNewLine & "and prepare a USB connection after you plug it in."
                            Message &= vbNewLine & "Wait at least 5 seconds after connecting a cable or"
                            Message &= vbNewLine & "powering on the unit before attempting to reconnect."
                            Message &= vbNewLine & vbNewLine & "If you cannot establish a connection you may need"
                            Message &= vbNewLine & "updated USB device drivers or updated device firmware."
                        End If
                    Else
                        Message &= vbNewLine & vbNewLine & "Verify that you have an Ethernet cable connecting your device"
                        Message &= vbNewLine & "and that you have entered/selected the correct IP address."
                        Message &= vbNewLine & vbNewLine & "If you have switched application modes, please wait until the"
                        Message &= vbNewLine & "new application has completed its initialization."
                    End If
                    MsgBox(Message, MsgBoxStyle.Information, "Remote Connection Failure")
                End If
                Application.DoEvents()
            End If
        Catch err As SocketException
            MsgBox("Communication Error:" & vbNewLine & err.Message, MsgBoxStyle.Critical)
        End Try

        bReconnect = bResult
        Return bResult
    End Function

    ''' <summary>
    ''' In serial mode the link is closed only if a test shows it alive. The result is False when a
    ''' non-serial link still tests alive after Disconnect, and serial mode always returns True.
    ''' </summary>
    Function DisconnectDevice() As Boolean
        bReconnect = False
        If ConnectionMode <> ConnectionModes.ConnectRS232 OrElse TestConnection() = True Then
            MyConnection.Disconnect()
        End If

        If ConnectionMode <> ConnectionModes.ConnectRS232 AndAlso TestConnection() = True Then
            Return False
        Else
            Return True
        End If
    End Function
    Function TestConnection() As Boolean
        'Check for connection. Assume that state of existing connection is 
        'unknown and test it.
        Dim NewState As Boolean

        ' With no manager, NewState is False and the status becomes "Not Connected".
        NewState = Not (MyConnection Is Nothing)
        If NewState = True Then
            Try
                Application.DoEvents()
                ' The plain And evaluates both operands. USB with Available sends key 127 and
                ' treats 0 as success, while USB without Available is not probed and counts as
                ' connected.
                If ConnectionMode = ConnectionModes.ConnectViaUSB And MyConnection.Available Then
                    Dim Result As Integer
                    Result = MyConnection.SendKey2Unit(127)
                    NewState = Result = 0
                ElseIf ConnectionMode <> ConnectionModes.ConnectViaUSB Then
                    NewState = MyConnection.CheckConnStatus() = 0
                End If
            Catch
                ' Any exception during a probe counts as disconnected.
                NewState = False
            End Try
        End If
        If NewState = True Then
            If ConnectionMode = ConnectionModes.ConnectViaUSB And (MyConnection.Available = False) Then
                ConnectionString = "Connected via USB"
            Else
                ConnectionString = MyConnection.GetConnectedString()
            End If
        Else
            ConnectionString = "Not Connected"
        End If
        Application.DoEvents()
        Return NewState
    End Function
    ''' <summary>
    ''' The result is False when the root has no "usr" folder, and the root is reset to "/card0/". A
    ''' filename starting with "/card0/" forces True. The directory change runs in every case.
    ''' </summary>
    Function VerifyMemoryDevice(Optional ByVal Filename As String = "") As Boolean
        VerifyMemoryDevice = True
        If MyConnection.FileExists(sUnitRootPath & "usr/.") = False Then
            sUnitRootPath = "/card0/"
            VerifyMemoryDevice = False
        End If
        If Filename.StartsWith("/card0/") Then
            'User intent is apparently to connect via USB to a
            'unit with external memory
            VerifyMemoryDevice = True
        End If
        MyConnection.ChangeDirectory(sUnitRootPath & "usr")
    End Function

    'Calculate the lowest multiple of n to hold m
    Function MakeMultipleOf(ByVal n As Integer, ByVal m As Integer) As Integer
        ' A non-zero remainder converts to True. With n=512, m=1000 the result is 1024, and m=1024
        ' returns 1024 unchanged. When n is 0, Mod raises DivideByZeroException.
        If m Mod n Then
            Return n * (m \ n + 1)
        Else
            Return m
        End If
    End Function
    Function FileSizeToString(ByVal Size As Integer) As String
        ' The thresholds are decimal but the divisors are 1024. So 999 returns "999" with no unit,
        ' 1500 gives "1.5 KB", and 2000000 gives "1.9 MB".
        If Size < 1000 Then
            Return Size.ToString
        ElseIf Size < 1000 * 1000 Then
            Return (Size / 1024).ToString("#,##0.0 KB")
        Else
            Return (Size / 1024 / 1024).ToString("#,##0.0 MB")
        End If
    End Function
    Public Function rVal(ByVal Value As String) As Single
        ' Commas are removed first because Val stops at the first non-numeric character, so
        ' "1,234.5" gives 1234.5.
        Value = Replace(Value, ",", "")
        rVal = Val(Value)
    End Function

    Public Sub Wait(ByVal TimeoutSeconds As Single)
        ' The thread sleeps between the two DoEvents calls, so the UI does not respond during the
        ' wait.
        Application.DoEvents()
        System.Threading.Thread.Sleep(CInt(1000 * TimeoutSeconds))
        Application.DoEvents()
    End Sub
    Public Sub Pause(ByVal TimeoutSeconds As Single)
        Dim T As Date = Now
        ' This busy loop keeps the UI responsive but uses CPU. The whole-second difference must
        ' exceed TimeoutSeconds, so Pause(2) runs about three seconds.
        Do
            Application.DoEvents()
        Loop Until (DateDiff(DateInterval.Second, T, Now) > TimeoutSeconds)
    End Sub
    Public Function TestKey(ByVal FocusBox As Windows.Forms.TextBox, ByVal k As Char) As Boolean
        ' Returns True for a key the box should not take as typed. A second decimal separator
        ' returns True unless the whole text is selected and would be replaced.
        If k = CultureDot Then
            Return (FocusBox.Text.IndexOf(CultureDot) > -1) And Not (FocusBox.SelectedText.Length = FocusBox.Text.Length)
        ElseIf k = "-" Or k = "+" Then
            Dim x As Single
            ' If parsing fails, x stays 0 and the text becomes "0". Otherwise "+" or "-" flips the
            ' sign of the value, so "3" becomes "-3", and the key itself is returned as True.
            Single.TryParse(FocusBox.Text, x)
            FocusBox.Text = (-x).ToString
            Return True
        Else
            ' Only digits and backspace return False.
            Return Not (IsNumeric(k) Or k = Chr(8))
        End If
    End Function

    Public Function IsConnectionAvailable() As Boolean
        ' Initialize the WebRequest and WebResponse objects.
        Dim webRequest As System.Net.WebRequest
        Dim webResponse As System.Net.WebResponse

        'Define the URL you want to use.
        Dim Url As New System.Uri("HTTP://www.vendor.example")

        'Initialize the Request and Responses.
        webRequest = System.Net.WebRequest.Create(Url)

        ' Credentials go to the request's default proxy, either the configured account or the
        ' current user's.
        If bUseProxy Then
            webRequest.Proxy.Credentials = New System.Net.NetworkCredential(sProxyUsername, sProxyPassword, sProxyDomain)
        Else
            webRequest.Proxy.Credentials = System.Net.CredentialCache.DefaultNetworkCredentials
        End If
        webResponse = Nothing

        'Attempt to get a response from the server...
        Try
            ' GetResponse throws for failing HTTP statuses and network errors, so only a
            ' successful response returns True.
            webResponse = webRequest.GetResponse
            webResponse.Close()
            webRequest = Nothing
            Return True

            'Catch any exception that occurs.
        Catch ex As Exception
            Trace.WriteLine(ex.Message)
            If Not (webResponse Is Nothing) Then webResponse.Close()
            webRequest = Nothing
            Return False
        End Try
    End Function
End Module
