Imports System.IO
Imports Microsoft.Win32

Public Class frmPatternManager
    ''' <summary>
    ''' Default target RMS for CalcRMS when no other target is given. CalcRMS scales a pattern up
    ''' toward this level when the peak-based gain alone would leave it quieter.
    ''' </summary>
    Const MinRMS As Integer = 6000

    ''' <summary>
    ''' The numbers match the data type codes of the MAT-file format, so MATLABImport can compare
    ''' the type field read from a file directly with these members. The MATtypes text table in
    ''' MATLABImport uses the same indices.
    ''' </summary>
    Public Enum MATData As Integer
        'cannot change values these constants are used in file - we dont want future changes to renumber these
        Int8 = 1
        UInt8 = 2
        Int16 = 3
        UInt16 = 4
        Int32 = 5
        UInt32 = 6
        Single32 = 7
        Double64 = 9
        Int64 = 12
    End Enum

    'Global Variables
    Private MouseX As Integer = 0
    Private ScrollX As Integer = 0
    Private MouseDwn As Boolean = False

    ''' <summary>
    ''' chkXY_CheckedChanged sets this to 0 when chkXY is checked and to 1 otherwise. DrawData draws
    ''' the three-band time view for 0 and the constellation plus CCDF for any other value.
    ''' </summary>
    Private GraphMode As Integer = 0 '0=X Y 1= Polar, CCDF
    ''' <summary>
    ''' The GotFocus handlers of the two lists set this to whichever list last received focus.
    ''' </summary>
    Private lvFocus As ListView

    'graphing variables
    Private ZoomLevel As Integer = 0
    Private ZoomPoint As Integer = 0 'Point in time to hold steady while zooming

    ''' <summary>
    ''' Off-screen image that every Draw routine renders into. ShowGraph and pnlGraph_Paint copy it
    ''' to the panel, and each full redraw disposes the previous bitmap before creating one sized to
    ''' pnlGraph.
    ''' </summary>
    Private MyBitmap As Bitmap      'Graph image
    ''' <summary>
    ''' DrawDataXY recomputes these from scrlZoom, scrlSlide and the bitmap size on every draw, so
    ''' they describe only the last drawn view.
    ''' </summary>
    Private xLeft As Integer                'left most point of plotting area
    Private xScale As Single                'scale to convert data to pixel units
    Private xWidth As Integer               'width of entire plot area 
    Private yTop As Integer                 'offset to the 0 point (vertical center of plot area
    Private yScale As Single                'scale factor to convert y data values to pixels 
    Private yHeight As Integer              'height, in pixels, of the top half of the graph area
    Private MaxY As Single                  'Maximum Y data value
    Private MinY As Single                  'Minimum Y data value (used only to shift graph display)
    Private YScrollScale As Single = 0.1    'vertical scroll scale


    'Pattern Data
    Private Eyes() As Integer   'real data
    Private Qs() As Integer     'imaginary data'
    ''' <summary>
    ''' Holds 0 or 1, and is read from and saved to the registry. ResamplePattern stops searching
    ''' for a seamless repeat count when it is 0. The import and header dialogs show and change it.
    ''' </summary>
    Private ResampleMode As Integer = 1

    'Current pattern header values
    Private Sorting As SortOrder = SortOrder.Descending

    ''' <summary>
    ''' Background color that marks active patterns in lvRemote. SetRemoteFocus tells active rows
    ''' from stored files only by comparing BackColor with this value.
    ''' </summary>
    Dim ActiveColor As System.Drawing.Color = Color.FromArgb(240, 255, 240)

    Public Enum HeadModes As Integer
        Local = 0
        Remote = 1
    End Enum
    ''' <summary>
    ''' In-memory form of the 272-byte .vsg header. GetHeader and SaveVSGFile map the fields, in
    ''' this order, to byte offsets 0, 16, 40, 124, 128, 132, 136, 140, 144, 148 and 152. Numbers
    ''' use BitConverter order and text fields are padded.
    ''' </summary>
    Public Structure Header
        Public [Type] As String    '16 bytes
        Public Name As String   '24 bytes
        Public Description As String    '84 bytes
        Public Bandwidth As Integer 'bandwidth in Hz (32 bits)
        Public RMSValue As Integer  'amplitude in rms (32 bits)
        Public StartBlock As Integer '(32 bits)
        ''' <summary>
        ''' The importers build this as month × 1,000,000 + day × 10,000 + year, so a month below
        ''' ten gives seven digits; HeaderDate handles both lengths.
        ''' </summary>
        Public PatDate As Integer '8 digit date MMDDYYYY (32 bits)
        ''' <summary>
        ''' Four bytes per sample (two for I, two for Q), so GetHeader takes the sample count as
        ''' Length / 4.
        ''' </summary>
        Public Length As Integer '32 bits
        Public mc1 As Single  'front end correction (32 bits)
        Public mc2 As Single  'front end correction (32 bits)
        Public ThreedB As Single     '3dB Bandwidth (32 bits)
        Public Reserved As String
    End Structure
    ''' <summary>
    ''' LocalHeader holds the header of the pattern currently in Eyes and Qs. GetHeader, both
    ''' importers, ResamplePattern and EditHeader change it, and SaveVSGFile writes whatever it
    ''' holds at call time.
    ''' </summary>
    Dim LocalHeader As Header
    Dim RemoteHeader As Header
    ''' <summary>
    ''' Only a starting value: the Load handler replaces it with the PatternFolder registry setting,
    ''' or a Patterns folder under the startup path.
    ''' </summary>
    Dim LocalPath As String = "C:\Product Development\PATManager\PAT"

    ''' <summary>
    ''' Message filter registered in Load. Its MouseWheel event drives MyFilter_MouseWheel, which
    ''' zooms the graph when the pointer is over pnlGraph.
    ''' </summary>
    WithEvents MyFilter As New MyAppFilter
    ''' <summary>
    ''' Declared WithEvents so the dialog's CalculateRMS, ResampleData and ScaleRMS events reach
    ''' this form while EditHeader has it open.
    ''' </summary>
    WithEvents frmEdit As frmHeaderEdit


    ''' <summary>
    ''' Settings are restored before the first list load, because ReloadLocalList needs LocalPath.
    ''' The radio button chosen here later decides how TryConnection connects.
    ''' </summary>
    Private Sub frmPatternManager_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'read registry to get current IP, local folder path and other variables
        Dim regKey As RegistryKey
        ' Creating and closing the subkey first makes sure it exists, so the read-only OpenSubKey
        ' below returns a key on first run as well.
        Registry.CurrentUser.CreateSubKey("Software\CYRIREX\CurrentApp").Close()
        regKey = Registry.CurrentUser.OpenSubKey("Software\CYRIREX\CurrentApp", False)
        ' Registry values come back as Object and are converted implicitly. Each default applies
        ' when its value is absent, and HideInstructions keeps its current value as its default.
        sCurrentIP = regKey.GetValue("CurrentIP", "0.0.0.0")
        ConnectionMode = regKey.GetValue("ConnectionMode", "1")
        ResampleMode = regKey.GetValue("ResampleMode", "1")
        LocalPath = regKey.GetValue("PatternFolder", Application.StartupPath & "\Patterns")
        HideInstructions = regKey.GetValue("HideInstructions", HideInstructions)
        regKey.Close()

        ReloadLocalList()
        If ConnectionMode = ConnectionModes.ConnectViaUSB Then
            radioUSB.Checked = True
        Else
            radioEthernet.Checked = True
        End If

        ' ValidateIP also writes the normalised text back to sCurrentIP.
        txtIPAddress.Text = ValidateIP(sCurrentIP)

        lblZoom.Text = ""
        lblRange.Text = ""
        ' Mouse wheel messages reach MyFilter_MouseWheel only once the filter is registered with
        ' the application.
        Application.AddMessageFilter(MyFilter)


    End Sub
    Private Sub frmPatternManager_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        'set registry variables so we can use better values next time
        Dim regKey As RegistryKey
        ' Same create-then-open step as in Load, this time opening the key writable. Only the
        ' folder, the resample mode and the instruction flag are stored here.
        Registry.CurrentUser.CreateSubKey("Software\CYRIREX\CurrentApp").Close()
        regKey = Registry.CurrentUser.OpenSubKey("Software\CYRIREX\CurrentApp", True)
        regKey.SetValue("PatternFolder", LocalPath)
        regKey.SetValue("ResampleMode", ResampleMode)
        regKey.SetValue("HideInstructions", HideInstructions)
        regKey.Close()

    End Sub

    ''' <summary>
    ''' A confirmed choice reloads lvLocal at once, so the list, lblLocal and every path built later
    ''' from LocalPath point at the new folder.
    ''' </summary>
    Private Sub bttnFolder_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bttnFolder.Click
        'Prompt the user to select a PC folder to store and open Pattern files from
        Dim dlgFolder As New FolderBrowserDialog
        dlgFolder.Description = "Select the path where your local Patterns are stored."
        dlgFolder.RootFolder = Environment.SpecialFolder.MyComputer
        dlgFolder.SelectedPath = LocalPath
        dlgFolder.ShowNewFolderButton = False
        If dlgFolder.ShowDialog() = Windows.Forms.DialogResult.OK Then
            LocalPath = dlgFolder.SelectedPath
            ReloadLocalList()
        End If
    End Sub

    ''' <summary>
    ''' .txt and .csv both go through the ASCII import dialog and .mat goes to MATLABImport. Each
    ''' importer writes its resulting .vsg itself.
    ''' </summary>
    Private Sub bttnImport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bttnImport.Click
        'Import Patterns in ASCII or Matlab format
        Dim Filename As String
        Dim Samples As Integer

        Dim Description As String
        Dim dlgLoad As New OpenFileDialog
        dlgLoad.CheckFileExists = True
        dlgLoad.CheckPathExists = True
        Description = "All supported file types (*.txt, *.csv *.mat)|*.txt;*.csv;*.mat"
        Description = Description & "|ASCII data files (*.txt)|*.txt"
        Description = Description & "|Comma separated values (*.csv)|*.csv"
        Description = Description & "|MatLab data files (*.mat)|*.mat"
        dlgLoad.Filter = Description

        dlgLoad.FilterIndex = 1
        dlgLoad.InitialDirectory = LocalPath
        dlgLoad.Multiselect = False

        If dlgLoad.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Filename = dlgLoad.FileName
            If File.Exists(Filename) Then
                Samples = 0 'reset buffer length to 0

                If Path.GetExtension(Filename).ToLower = ".txt" Then
                    Samples = ASCIIImport(Filename)
                ElseIf Path.GetExtension(Filename).ToLower = ".csv" Then
                    Samples = ASCIIImport(Filename)
                ElseIf Path.GetExtension(Filename).ToLower = ".mat" Then
                    Samples = MATLABImport(Filename)

                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sends each selected local .vsg to the instrument's /card0/usr folder, which ReloadRemoteList
    ''' shows as Internal memory. TryConnection's result is kept as bAlreadyConnected and the link
    ''' is closed afterward only when it is False. Success is judged by GetConnectionStatus.
    ''' </summary>
    Private Sub bttnCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bttnCopy.Click
        Dim bAlreadyConnected As Boolean
        Dim SourceFile As String, TargetFile As String
        ' Without a selection there is nothing to copy, so no connection is attempted.
        If lvLocal.SelectedItems.Count < 1 Then Return
        bAlreadyConnected = TryConnection()
        If MyConnection.GetConnectionStatus Then
            Me.Cursor = Cursors.WaitCursor
            If lvLocal.SelectedItems.Count = 1 Then
                SourceFile = LocalPath & "\" & lvLocal.SelectedItems(0).Text & ".vsg"
                TargetFile = "/card0/usr/" & lvLocal.SelectedItems(0).Text & ".vsg"
                If File.Exists(SourceFile) Then
                    MyConnection.SendFile(SourceFile, TargetFile)
                End If
            Else
                SourceFile = ""
                Dim nCurrentFile As Integer
                For nCurrentFile = 0 To lvLocal.SelectedItems.Count - 1
                    SourceFile = LocalPath & "\" & lvLocal.SelectedItems(nCurrentFile).Text & ".vsg"
                    TargetFile = "/card0/usr/" & lvLocal.SelectedItems(nCurrentFile).Text & ".vsg"
                    If File.Exists(SourceFile) Then
                        MyConnection.SendFile(SourceFile, TargetFile)
                    End If
                Next
            End If
            ' Disconnecting comes before ReloadRemoteList, which opens and closes its own
            ' connection.
            If Not bAlreadyConnected Then DisconnectDevice()
            ReloadRemoteList()

            Me.Cursor = Cursors.Default
            ' The dialog's checkbox is read back into HideInstructions, which FormClosing stores
            ' in the registry so the dialog can stay hidden on later runs.
            If HideInstructions = False Then
                Dim dlgInstructions As New frmPatInstruct()
                dlgInstructions.chkHideInstructions.Checked = HideInstructions
                Dim Instructions As String
                Instructions = "Selected patterns have been loaded to the instrument." & vbNewLine & vbNewLine
                Instructions = Instructions & "These patterns are now available on your instrument, but they must be loaded into active memory "
                Instructions = Instructions & "before they can be played.  To move a pattern into active memory use the Pattern Manager "
                Instructions = Instructions & "available on the instrument through the VSG application menus."
                dlgInstructions.lblInstructions.Text = Instructions
                dlgInstructions.ShowDialog()
                HideInstructions = dlgInstructions.chkHideInstructions.Checked
            End If
        Else
            MsgBox("Could not complete connection to unit.  Nothing copied.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
        End If
    End Sub
    ''' <summary>
    ''' A single selection is deleted after a confirmation that names the file. A multiple selection
    ''' asks once and skips paths that no longer exist. The list is reloaded in either case,
    ''' including after Cancel.
    ''' </summary>
    Private Sub bttnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bttnDelete.Click
        Dim TargetFile As String
        If lvLocal.SelectedItems.Count < 1 Then Return
        Me.Cursor = Cursors.WaitCursor
        If lvLocal.SelectedItems.Count = 1 Then
            TargetFile = LocalPath & "\" & lvLocal.SelectedItems(0).Text & ".vsg"
            If MsgBox("Delete file: " & TargetFile, MsgBoxStyle.OkCancel + MsgBoxStyle.Question, "Delete File?") = MsgBoxResult.Ok Then
                File.Delete(TargetFile)
            End If
        Else
            If MsgBox("Delete all selected files? ", MsgBoxStyle.OkCancel + MsgBoxStyle.Question, "Delete File?") = MsgBoxResult.Ok Then
                TargetFile = ""
                Dim nCurrentFile As Integer
                For nCurrentFile = 0 To lvLocal.SelectedItems.Count - 1
                    TargetFile = LocalPath & "\" & lvLocal.SelectedItems(nCurrentFile).Text & ".vsg"
                    If File.Exists(TargetFile) Then
                        File.Delete(TargetFile)
                    End If
                Next
            End If
        End If
        ReloadLocalList()
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Runs the ASCII import dialog, converts its values to full-scale integers, builds a header,
    ''' lets ResamplePattern convert to the chosen output rate and saves next to the source file.
    ''' Returns the sample count from the dialog, or 0 on Cancel, which leaves Eyes and Qs with one
    ''' zero element each.
    ''' </summary>
    Private Function ASCIIImport(ByVal Filename As String) As Integer
        Dim dlgImport As New frmAaciiImport()
        dlgImport.SampleMode = ResampleMode
        dlgImport.Initialize(Filename)
        ASCIIImport = 0
        If dlgImport.ShowDialog() <> Windows.Forms.DialogResult.OK Then
            ReDim Eyes(0)
            ReDim Qs(0)
            ASCIIImport = 0
        Else
            ASCIIImport = dlgImport.Counter
            ResampleMode = dlgImport.SampleMode
            ReDim Eyes(ASCIIImport - 1)
            ReDim Qs(ASCIIImport - 1)
            If ASCIIImport > 0 Then
                ' Gain that maps the dialog's peak to 32767. For example, a peak of 2.0 gives
                ' 16383.5, so a value of -1.0 becomes about -16384 after conversion to Integer.
                Dim SF As Single = 32767 / dlgImport.Max
                For n As Integer = 0 To ASCIIImport - 1
                    Eyes(n) = SF * dlgImport.Eyes(n)
                    Qs(n) = SF * dlgImport.Qs(n)
                Next

                ' Replaces the last three characters with vsg, which works because every extension
                ' the import filter offers has three letters.
                Filename = Filename.Substring(0, Filename.Length - 3) & "vsg"
                LocalHeader.Name = Path.GetFileNameWithoutExtension(Filename)
                LocalHeader.Description = "Imported ASCII data file: " & Path.GetFileNameWithoutExtension(Filename)
                LocalHeader.Type = "ANRSIG V1.00"
                ' Month × 1,000,000 + day × 10,000 + four-digit year, the digit layout that
                ' HeaderDate splits back apart.
                LocalHeader.PatDate = 1000000 * Now.Month + 10000 * Now.Day + Now.Year
                ' The dialog's sample rate is in MHz, and the header stores Hz.
                LocalHeader.Bandwidth = 1000000 * dlgImport.SampleRate
                ' CalcRMS(True) may rescale Eyes and Qs toward MinRMS and may ask about clipping
                ' before returning the resulting RMS.
                LocalHeader.RMSValue = CalcRMS(True)
                LocalHeader.StartBlock = 0
                ' Four bytes per sample. ResamplePattern recomputes this after changing the sample
                ' count.
                LocalHeader.Length = 4 * ASCIIImport
                ' ResamplePattern rewrites Eyes, Qs and several header fields, and may save its
                ' own copy through a save dialog. SaveVSGFile then writes the final state to the
                ' path next to the source file.
                ResamplePattern(dlgImport.OutputRate, dlgImport.SampleRate)
                SaveVSGFile(Filename)

            End If
        End If
    End Function

    ''' <summary>
    ''' Parses a MAT-file whose first data element is compressed and reads one numeric matrix from
    ''' it into Eyes and Qs. After the user confirms in frmMATImport, it scales, resamples and saves
    ''' the result as .vsg next to the source. Returns the row count, or 0 when the file is rejected
    ''' or the user cancels; both cases reset Eyes and Qs to one element.
    ''' </summary>
    Private Function MATLABImport(ByVal Filename As String) As Integer
        Pause(0.25)

        Dim matfile As New IO.FileStream(Filename, FileMode.Open, FileAccess.Read, FileShare.None)

        ' This 128-byte buffer first takes the fixed text header and then serves as scratch for
        ' every field read. Its size also caps the variable name length.
        Dim src() As Byte = New Byte(127) {}

        matfile.Read(src, 0, src.Length)
        Dim Header As String = System.Text.Encoding.ASCII.GetString(src, 0, 128).Trim

        ' Tag of the first data element: a 4-byte type code followed by a 4-byte byte count.
        matfile.Read(src, 0, 4)
        Dim MatType As Integer = System.BitConverter.ToInt32(src, 0)

        matfile.Read(src, 0, 4)
        Dim MatLen As Integer = System.BitConverter.ToInt32(src, 0)

        ' Only a compressed element (miCOMPRESSED) holds the variable as it is read below.
        If MatType <> 15 Then
            matfile.Close()
            MsgBox("Unsupported data format (datatype = " & MatType.ToString() & ")." & vbNewLine & "Import Aborted.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
            Return 0
        End If
        Dim infl As Stream
        Try
            ' Inflate returns a stream rewound to 0 that holds the decompressed element. The
            ' source file is closed in Finally whether or not decompression throws.
            infl = Inflate(matfile, MatLen)
        Finally
            matfile.Close()
        End Try
        ' Inside the decompressed element, this is the matrix element's own type and length tag.
        infl.Read(src, 0, 4)
        MatType = System.BitConverter.ToInt32(src, 0)

        infl.Read(src, 0, 4)
        MatLen = System.BitConverter.ToInt32(src, 0)

        ' Skips the 8-byte array-flags tag and the first flags byte. The next byte carries flag
        ' bits, where the bit of value 8 marks a complex array.
        infl.Read(src, 0, 9)
        infl.Read(src, 0, 1)
        Dim MayBeComplex As Boolean = CBool(src(0) And 8)
        ' In the standard MAT layout these 14 bytes are the remaining six flag bytes plus the
        ' 8-byte tag of the dimensions sub-element, which leaves the stream at the two dimension
        ' values.
        infl.Read(src, 0, 14) ' unknown bytes

        infl.Read(src, 0, 4)
        ' nDimX, the row count, becomes the sample count. nDimY appears only in the summary text.
        Dim nDimX As Integer = System.BitConverter.ToInt32(src, 0)
        infl.Read(src, 0, 4)
        Dim nDimY As Integer = System.BitConverter.ToInt32(src, 0)

        ' Skips the 4-byte type field of the name tag; the following 4 bytes give the name length.
        infl.Read(src, 0, 4)
        'unknown bytes
        infl.Read(src, 0, 4)
        Dim NameLen As Integer = System.BitConverter.ToInt32(src, 0)

        Dim Abort As Boolean = False
        Dim Cause As String = ""
        ' A negative name length, or one longer than the 128-byte buffer, marks the import for
        ' abort. The length is zeroed so later reads stay in bounds and parsing can reach the
        ' error message.
        If NameLen < 0 OrElse NameLen > src.Length Then
            Abort = True
            Cause = "Invalid variable name length: " & NameLen.ToString()
            NameLen = 0
        End If
        infl.Read(src, 0, NameLen)
        Dim NameOfVar As String = System.Text.Encoding.ASCII.GetString(src, 0, NameLen).Trim

        Dim Summary As String
        Summary = " Imported file: " & vbTab & Path.GetFileName(Filename) & vbNewLine
        Summary = Summary & " Variable:" & vbTab & NameOfVar & vbNewLine

        ' MAT data elements start on 8-byte boundaries, so the bytes after the name are skipped up
        ' to the next multiple of 8. Example: a 6-byte name ends at position 54, 54 Mod 8 = 6, so
        ' 2 bytes are skipped to reach 56.
        Dim nSkip As Integer = infl.Position Mod 8
        If nSkip Then nSkip = 8 - nSkip
        infl.Read(src, 0, nSkip)
        ' Tag of the real-part data element. Its type code selects the reading loop below.
        infl.Read(src, 0, 4)
        MatType = System.BitConverter.ToInt32(src, 0)
        infl.Read(src, 0, 4)
        MatLen = System.BitConverter.ToInt32(src, 0)

        ' infl.Length is the size in bytes of the whole decompressed element, not the sample
        ' count.
        Summary = Summary & " Length:" & vbTab & infl.Length.ToString("#,##0") & vbNewLine
        Summary = Summary & " Complex:" & vbTab & MayBeComplex.ToString & vbNewLine
        Summary = Summary & " Dimensions:" & vbTab & nDimX.ToString("#,0") & " × " & nDimY.ToString("#,0") & vbNewLine
        ' Text for type codes, indexed by the same numbers as MATData. Unused codes stay empty,
        ' and a code outside 0 to 12 adds no data type line.
        Dim MATtypes(12) As String
        MATtypes(0) = ""
        MATtypes(1) = "8-bit integer"
        MATtypes(2) = "8-bit unsigned integer"
        MATtypes(3) = "16-bit integer"
        MATtypes(4) = "16-bit unsigned integer"
        MATtypes(5) = "32-bit integer"
        MATtypes(6) = "32-bit unsigned integer"
        MATtypes(7) = "32-bit Float"
        MATtypes(8) = ""
        MATtypes(9) = "64-bit Float"
        MATtypes(10) = ""
        MATtypes(11) = ""
        MATtypes(12) = "64-bit integer"
        If MatType >= 0 AndAlso MatType < MATtypes.Length Then
            Summary = Summary & " Data type:" & vbTab & MATtypes(MatType)
        End If

        ' Every value takes at least one byte, so a row count above the bytes left in the stream
        ' cannot be valid. The check also keeps the ReDim below from allocating an oversized
        ' array.
        If nDimX < 0 OrElse nDimX > infl.Length - infl.Position Then
            Abort = True
            Cause = "Invalid dimensions: " & nDimX.ToString()
            nDimX = 0
        End If
        ' With nDimX zeroed, these become empty arrays with upper bound -1.
        ReDim Eyes(nDimX - 1)
        ReDim Qs(nDimX - 1)
        Try
            Select Case MatType

                ' When the complex flag is clear, the second run of nDimX values (the next column
                ' in column-major order) becomes Q. When it is set, the 8-byte tag of the
                ' imaginary-part element is skipped between the real and imaginary runs. The same
                ' pattern repeats for each width below.
                Case MATData.Int8, MATData.UInt8
                    If Not MayBeComplex Then
                        For nStep As Integer = 0 To nDimX - 1
                            infl.Read(src, 0, 1)
                            ' Bytes above 127 are treated as two's-complement 8-bit numbers, for
                            ' the unsigned type code as well. For example, 200 becomes -56.
                            If src(0) > 127 Then
                                Eyes(nStep) = src(0) - 256
                            Else
                                Eyes(nStep) = src(0)
                            End If
                        Next
                        For nStep As Integer = 0 To nDimX - 1
                            infl.Read(src, 0, 1)
                            If src(0) > 127 Then
                                Qs(nStep) = src(0) - 256
                            Else
                                Qs(nStep) = src(0)
                            End If
                        Next
                    Else
                        For nStep As Integer = 0 To nDimX - 1
                            infl.Read(src, 0, 1)
                            If src(0) > 127 Then
                                Eyes(nStep) = src(0) - 256
                            Else
                                Eyes(nStep) = src(0)
                            End If
                        Next
                        infl.Read(src, 0, 8)
                        For nStep As Integer = 0 To nDimX - 1
                            infl.Read(src, 0, 1)
                            If src(0) > 127 Then
                                Qs(nStep) = src(0) - 256
                            Else
                                Qs(nStep) = src(0)
                            End If
                        Next
                    End If
                ' 16-bit values are read as signed for both type codes and stored unscaled.
                ' RescaleData brings the peak to 32767 after the user confirms.
                Case MATData.Int16, MATData.UInt16
                    If Not MayBeComplex Then
                        For nStep As Integer = 0 To nDimX - 1
                            infl.Read(src, 0, 2)
                            Eyes(nStep) = System.BitConverter.ToInt16(src, 0)
                        Next
                        For nStep As Integer = 0 To nDimX - 1
                            infl.Read(src, 0, 2)
                            Qs(nStep) = System.BitConverter.ToInt16(src, 0)
                        Next
                    Else
                        For nStep As Integer = 0 To nDimX - 1
                            infl.Read(src, 0, 2)
                            Eyes(nStep) = System.BitConverter.ToInt16(src, 0)
                        Next
                        infl.Read(src, 0, 8)
                        For nStep As Integer = 0 To nDimX - 1
                            infl.Read(src, 0, 2)
                            Qs(nStep) = System.BitConverter.ToInt16(src, 0)
                        Next
                    End If
                ' 32-bit values go into the Integer arrays unscaled and are read as signed for
                ' both type codes. RescaleData later normalises them.
                Case MATData.Int32, MATData.UInt32
                    If Not MayBeComplex Then
                        For nStep As Integer = 0 To nDimX - 1
                            infl.Read(src, 0, 4)
                            Eyes(nStep) = System.BitConverter.ToInt32(src, 0)
                        Next
                        For nStep As Integer = 0 To nDimX - 1
                            infl.Read(src, 0, 4)
                            Qs(nStep) = System.BitConverter.ToInt32(src, 0)
                        Next
                    Else
                        For nStep As Integer = 0 To nDimX - 1
                            infl.Read(src, 0, 4)
                            Eyes(nStep) = System.BitConverter.ToInt32(src, 0)
                        Next
                        infl.Read(src, 0, 8)
                        For nStep As Integer = 0 To nDimX - 1
                            infl.Read(src, 0, 4)
                            Qs(nStep) = System.BitConverter.ToInt32(src, 0)
                        Next

                    End If
                Case MATData.Int64 'normalize 64bit to 16bit
                    Dim I64 As Long() = New Long(nDimX - 1) {}
                    Dim Q64 As Long() = New Long(nDimX - 1) {}
                    Dim Max As Long = 0
                    If Not MayBeComplex Then
                        For nStep As Integer = 0 To nDimX - 1
                            infl.Read(src, 0, 8)
                            I64(nStep) = System.BitConverter.ToInt64(src, 0)
                            If I64(nStep) > Long.MinValue Then
                                Max = Math.Max(Math.Abs(I64(nStep)), Max)
                            Else
                                Max = Long.MaxValue
                            End If

                        Next
                        For nStep As Integer = 0 To nDimX - 1
                            infl.Read(src, 0, 8)
                            Q64(nStep) = System.BitConverter.ToInt64(src, 0)
                            If Q64(nStep) > Long.MinValue Then
                                Max = Math.Max(Math.Abs(Q64(nStep)), Max)
                            Else
                                Max = Long.MaxValue
                            End If
                        Next
                    Else
                        For nStep As Integer = 0 To nDimX - 1
                            infl.Read(src, 0, 8)
                            I64(nStep) = System.BitConverter.ToInt64(src, 0)
                            If I64(nStep) > Long.MinValue Then
                                Max = Math.Max(Math.Abs(I64(nStep)), Max)
                            Else
                                Max = Long.MaxValue
                            End If
                        Next
                        infl.Read(src, 0, 8)
                        For nStep As Integer = 0 To nDimX - 1
                            infl.Read(src, 0, 8)
                            Q64(nStep) = System.BitConverter.ToInt64(src, 0)
                            If Q64(nStep) > Long.MinValue Then
                                Max = Math.Max(Math.Abs(Q64(nStep)), Max)
                            Else
                                Max = Long.MaxValue
                            End If
                        Next
                    End If
                    ' An all-zero matrix would otherwise divide by zero. A peak of 1 leaves zeros
                    ' as zeros.
                    If Max = 0 Then Max = 1 'we should not accept max=0
                    ' Example: a peak of 65534 gives sc = 0.5, so -1000 becomes -500.
                    Dim sc As Double = 32767 / Max
                    For nStep As Integer = 0 To nDimX - 1
                        Eyes(nStep) = sc * I64(nStep)
                        Qs(nStep) = sc * Q64(nStep)
                    Next

                ' Floats are widened to Double and normalised the same way. A peak of 0.5 gives sc
                ' = 65534, so 0.25 gives 16383.5, which rounds to the even value 16384.
                Case MATData.Single32      '32 bit value
                    Dim I64 As Double() = New Double(nDimX - 1) {}
                    Dim Q64 As Double() = New Double(nDimX - 1) {}
                    Dim Max As Double = 0
                    If Not MayBeComplex Then
                        For nStep As Integer = 0 To nDimX - 1
                            infl.Read(src, 0, 4)
                            I64(nStep) = System.BitConverter.ToSingle(src, 0)
                            Max = Math.Max(Math.Abs(I64(nStep)), Max)
                        Next
                        For nStep As Integer = 0 To nDimX - 1
                            infl.Read(src, 0, 4)
                            Q64(nStep) = System.BitConverter.ToSingle(src, 0)
                            Max = Math.Max(Math.Abs(Q64(nStep)), Max)
                        Next

                    Else
                        For nStep As Integer = 0 To nDimX - 1
                            infl.Read(src, 0, 4)
                            I64(nStep) = System.BitConverter.ToSingle(src, 0)
                            Max = Math.Max(Math.Abs(I64(nStep)), Max)
                        Next
                        infl.Read(src, 0, 8)
                        For nStep As Integer = 0 To nDimX - 1
                            infl.Read(src, 0, 4)
                            Q64(nStep) = System.BitConverter.ToSingle(src, 0)
                            Max = Math.Max(Math.Abs(Q64(nStep)), Max)
                        Next

                    End If
                    If Max = 0 Then Max = 1

                    Dim sc As Double = 32767 / Max
                    For nStep As Integer = 0 To nDimX - 1
                        Eyes(nStep) = sc * I64(nStep)
                        Qs(nStep) = sc * Q64(nStep)
                    Next

                Case MATData.Double64      '64 Bit Value (double)
                    Dim I64 As Double() = New Double(nDimX - 1) {}
                    Dim Q64 As Double() = New Double(nDimX - 1) {}
                    Dim Max As Double = 0
                    If Not MayBeComplex Then
                        For nStep As Integer = 0 To nDimX - 1
                            infl.Read(src, 0, 8)
                            I64(nStep) = System.BitConverter.ToDouble(src, 0)
                            Max = Math.Max(Math.Abs(I64(nStep)), Max)
                        Next
                        For nStep As Integer = 0 To nDimX - 1
                            infl.Read(src, 0, 8)
                            Q64(nStep) = System.BitConverter.ToDouble(src, 0)
                            Max = Math.Max(Math.Abs(Q64(nStep)), Max)
                        Next
                    Else
                        For nStep As Integer = 0 To nDimX - 1
                            infl.Read(src, 0, 8)
                            I64(nStep) = System.BitConverter.ToDouble(src, 0)
                            Max = Math.Max(Math.Abs(I64(nStep)), Max)
                        Next
                        infl.Read(src, 0, 8)
                        For nStep As Integer = 0 To nDimX - 1
                            infl.Read(src, 0, 8)
                            Q64(nStep) = System.BitConverter.ToDouble(src, 0)
                            Max = Math.Max(Math.Abs(Q64(nStep)), Max)
                        Next
                    End If
                    If Max = 0 Then Max = 1
                    Dim sc As Double = 32767 / Max
                    For nStep As Integer = 0 To nDimX - 1
                        Eyes(nStep) = sc * I64(nStep)
                        Qs(nStep) = sc * Q64(nStep)
                    Next

                ' Any other type code aborts with an empty Cause, which selects the datatype
                ' message below.
                Case Else
                    Abort = True
            End Select
        Catch ex As Exception
            Abort = True
            Cause = ex.Message
        End Try

        infl.Close()
        Dim Msg As String
        ' The summary dialog lets the user set the input rate, output rate and resample mode.
        ' Cancel discards the loaded data.
        If Not Abort Then
            'give user option to change
            Dim dlgImport As New frmMATImport()
            dlgImport.SampleMode = ResampleMode
            dlgImport.Initialize(Summary)

            If dlgImport.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim SampleRate As Single = dlgImport.SampleRate
                Dim SampleOutputRate As Single = dlgImport.OutputRate
                ResampleMode = dlgImport.SampleMode
                ' Brings the peak of Eyes and Qs to 32767 before CalcRMS, which matters for the
                ' integer types read unscaled above.
                RescaleData()
                LocalHeader.Name = NameOfVar
                LocalHeader.Description = "Imported MAT data file: " & Path.GetFileNameWithoutExtension(Filename)
                LocalHeader.Type = "ANRSIG V1.00"
                LocalHeader.PatDate = 1000000 * Now.Month + 10000 * Now.Day + Now.Year
                ' The header bandwidth is the output rate, in Hz. ResamplePattern sets it again
                ' from the same rate.
                LocalHeader.Bandwidth = 1000000 * SampleOutputRate
                LocalHeader.RMSValue = CalcRMS(True)
                LocalHeader.StartBlock = 0
                ' Sample count before resampling. ResamplePattern replaces it with the new count.
                LocalHeader.Length = 4 * nDimX
                ' Converts from the input rate to the output rate and may save a copy through its
                ' own save dialog. The .vsg next to the source is written afterward with the final
                ' data.
                ResamplePattern(SampleOutputRate, SampleRate)
                Filename = Filename.Substring(0, Filename.Length - 3) & "vsg"

                SaveVSGFile(Filename)
            Else
                nDimX = 0
                ReDim Eyes(0)
                ReDim Qs(0)
            End If
        Else
            nDimX = 0
            ReDim Eyes(0)
            ReDim Qs(0)
            If Cause.Length > 0 Then
                Msg = "Unsupported data format." & vbNewLine
                Msg = Msg & Cause
            Else
                Msg = "Unsupported data format (datatype = " & MatType.ToString() & ")." & vbNewLine & "Import Aborted."
            End If
            MsgBox(Msg, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
        End If
        Return nDimX
    End Function


    ''' <summary>
    ''' Rebuilds lvLocal from the header of each .vsg in LocalPath. The column order matters
    ''' elsewhere: subitem 1 is size, 2 description, 3 bandwidth, 4 RMS, 5 date, 6 type and 7
    ''' pattern name, and EditHeader, ResamplePattern and lvRemote_ItemSelectionChanged use these
    ''' indices. A row whose full path equals Filename is selected and scrolled into view.
    ''' </summary>
    Private Sub ReloadLocalList(Optional ByRef Filename As String = "")
        Dim Enc As System.Text.Encoding
        Dim FileArray() As String
        Dim fileBits() As Byte
        Dim thisFile As FileStream
        Dim thisItem As ListViewItem
        Dim itemToSelect As New ListViewItem
        Dim nIndex As Integer

        lvLocal.Items.Clear()
        ' A missing folder leaves the list empty and leaves lblLocal unchanged.
        If Directory.Exists(LocalPath) = False Then Return
        FileArray = Directory.GetFiles(LocalPath, "*.vsg")
        Enc = System.Text.Encoding.ASCII
        lblLocal.Text = "Local Patterns: " & LocalPath
        Me.Cursor = Cursors.WaitCursor

        For nIndex = 0 To FileArray.Length - 1
            thisFile = File.OpenRead(FileArray(nIndex))
            ' Only the leading header bytes are read, so listing stays quick for large patterns.
            ReDim fileBits(272)
            thisFile.Read(fileBits, 0, fileBits.Length)
            thisFile.Close()
            thisItem = lvLocal.Items.Add(Path.GetFileNameWithoutExtension(FileArray(nIndex)))

            ' The size column comes from the header's Length field, not from the file size on
            ' disk.
            thisItem.SubItems.Add((BitConverter.ToInt32(fileBits, 140) / 1024).ToString("#,##0 KB"))
            thisItem.SubItems.Add(zTrim(Enc.GetString(fileBits, 40, 84)))
            thisItem.SubItems.Add((BitConverter.ToInt32(fileBits, 124) / 1000000).ToString("#,0.000 MHz"))
            thisItem.SubItems.Add(BitConverter.ToInt32(fileBits, 128).ToString("#,0"))
            thisItem.SubItems.Add(HeaderDate(BitConverter.ToInt32(fileBits, 136)))
            thisItem.SubItems.Add(zTrim(Enc.GetString(fileBits, 0, 16)))
            thisItem.SubItems.Add(zTrim(Enc.GetString(fileBits, 16, 24)))
            ' itemToSelect starts as a detached item, so when no path matches, no row of lvLocal
            ' becomes selected.
            If FileArray(nIndex).Equals(Filename) Then
                itemToSelect = thisItem
            End If

        Next
        itemToSelect.Selected = True
        itemToSelect.EnsureVisible()
        lvLocal.Focus()
        Me.Cursor = Cursors.Default
    End Sub
    'Converts an integer(as stored in the header) to a readable date
    Private Function HeaderDate(ByVal iDate As Integer) As String
        Dim sDate As String
        sDate = iDate.ToString
        ' Only 7- or 8-digit values get slashes. The first insert goes before the last four digits
        ' (the year) and the second before the two digits ahead of them, so MMDDYYYY becomes
        ' MM/DD/YYYY and MDDYYYY becomes M/DD/YYYY. Shorter values are returned unchanged.
        If sDate.Length > 6 Then
            sDate = sDate.Insert(sDate.Length - 4, "/")
            sDate = sDate.Insert(sDate.Length - 7, "/")
        End If
        Return (sDate)
    End Function

    'updates several other controls when a local file gains focus
    Private Sub lvLocal_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvLocal.GotFocus
        ' Remote-only buttons are disabled here and the local ones are set by SetLocalFocus, so
        ' only the focused list's buttons are active.
        lvFocus = lvLocal
        lblLocal.BackColor = Color.Blue
        lblRemote.BackColor = Color.Gray
        SetLocalFocus()

        bttnCopy2PC.Enabled = False
        bttnLoad.Enabled = False
        bttnPlay.Enabled = False
        bttnRemoteDelete.Enabled = False
        bttnClear.Enabled = False
    End Sub
    ''' <summary>
    ''' Button states follow the selection only while lvLocal has focus, because
    ''' lvRemote_ItemSelectionChanged also changes this selection.
    ''' </summary>
    Private Sub lvLocal_ItemSelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles lvLocal.ItemSelectionChanged
        If Me.lvLocal.Focused Then
            SetLocalFocus()
        End If
        If lvLocal.SelectedItems.Count <> 1 Then Return
        ' GetHeader loads Eyes and Qs before the scrollbars are reset. Setting scrlZoom raises
        ' scrlZoom_ValueChanged, which redraws with whatever is loaded, so this order makes that
        ' redraw show the new pattern.
        GetHeader(HeadModes.Local)
        scrlSlide.Value = 0
        scrlZoom.Value = 100
        DrawData()

    End Sub

    Private Sub lvLocal_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvLocal.KeyDown
        If e.KeyCode = Keys.F5 Then
            'User Pressed the refresh key - need to reload file list
            If lvLocal.SelectedItems.Count > 0 Then
                ' F5 passes the full path of the first selected pattern, so it stays selected
                ' after the reload.
                ReloadLocalList(LocalPath & "\" & lvLocal.SelectedItems(0).Text & ".vsg")
            Else
                ReloadLocalList()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Handles both lists. ListViewComparer sorts by the clicked column index in the shared
    ''' direction.
    ''' </summary>
    Private Sub lvList_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvLocal.ColumnClick, lvRemote.ColumnClick
        Dim ClickedList As ListView = DirectCast(sender, ListView)
        'toggle direction
        If Sorting = SortOrder.Ascending Then
            Sorting = SortOrder.Descending
        Else
            Sorting = SortOrder.Ascending
        End If
        'Perform sort
        ClickedList.ListViewItemSorter = New ListViewComparer(e.Column, Sorting)

        'Sort direction arrows
        Dim HeaderText As String
        For i As Integer = 0 To ClickedList.Columns.Count - 1
            HeaderText = ClickedList.Columns(i).Text
            ' Strips any arrow left by an earlier click, so only the clicked column carries one.
            If HeaderText.StartsWith("↑ ") Or HeaderText.StartsWith("↓ ") Then HeaderText = HeaderText.Substring(2)

            If e.Column = i Then
                If Sorting = SortOrder.Ascending Then
                    HeaderText = "↑ " & HeaderText
                Else
                    HeaderText = "↓ " & HeaderText
                End If
            End If
            ClickedList.Columns(i).Text = HeaderText
        Next

    End Sub
    ''' <summary>
    ''' Copy and delete need any selection. Header editing needs exactly one row whose file still
    ''' exists, because EditHeader rewrites that file.
    ''' </summary>
    Private Sub SetLocalFocus()
        Dim bSelected As Boolean
        Dim bJustOne As Boolean

        bSelected = lvLocal.SelectedItems.Count > 0
        bJustOne = (lvLocal.SelectedItems.Count = 1)
        If bJustOne Then bJustOne = File.Exists(LocalPath & "\" & lvLocal.SelectedItems(0).Text & ".vsg")
        bttnCopy.Enabled = bSelected
        bttnDelete.Enabled = bSelected
        bttnEditHeader.Enabled = bJustOne
    End Sub
    ''' <summary>
    ''' Mirrors lvLocal_GotFocus: SetRemoteFocus sets the remote buttons and the local-only buttons
    ''' are disabled.
    ''' </summary>
    Private Sub lvRemote_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvRemote.GotFocus
        lvFocus = lvRemote
        lblLocal.BackColor = Color.Gray
        lblRemote.BackColor = Color.Blue
        SetRemoteFocus()
        bttnCopy.Enabled = False
        bttnEditHeader.Enabled = False
        bttnDelete.Enabled = False
    End Sub
    Private Sub lvRemote_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvRemote.KeyDown
        'User Pressed the refresh key - need to reload file list
        If e.KeyCode = Keys.F5 Then
            ReloadRemoteList()
        End If
    End Sub
    ''' <summary>
    ''' Clears the local selection and, for a single remote selection, selects the local row whose
    ''' file name or header name (subitem 7) equals the remote name. That selection runs
    ''' lvLocal_ItemSelectionChanged, which loads and draws the pattern, so the note drawn below
    ''' lands on the fresh graph.
    ''' </summary>
    Private Sub lvRemote_ItemSelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles lvRemote.ItemSelectionChanged
        SetRemoteFocus()
        Dim FoundLocal As Boolean = False
        lvLocal.SelectedItems.Clear()
        If lvRemote.SelectedItems.Count = 1 Then
            Dim CurCell As String = lvRemote.SelectedItems(0).Text
            Dim curRow As ListViewItem

            'Loop through and search for the corresponding local pattern
            For Each curRow In lvLocal.Items
                If curRow.Text.Equals(CurCell) Then
                    curRow.Selected = True
                    FoundLocal = True
                    Exit For
                ElseIf curRow.SubItems(7).Text.Equals(CurCell) Then   'Pattern Name
                    curRow.Selected = True
                    FoundLocal = True
                    Exit For
                End If
            Next

            Dim fnt As New Font("Arial", 10)
            'If it's NOT on the local system we need to display a warning message to the user
            If FoundLocal = False Then
                If MyBitmap IsNot Nothing Then MyBitmap.Dispose()
                MyBitmap = New Bitmap(pnlGraph.Width, pnlGraph.Height)
                Dim g As Graphics = Graphics.FromImage(MyBitmap)
                g.FillRectangle(Brushes.Black, 0, 0, MyBitmap.Width, MyBitmap.Height)
                Dim sMsg As String
                sMsg = "No local copy to display"
                Dim Pos As Integer = g.MeasureString(sMsg, fnt).Width
                g.DrawString(sMsg, fnt, Brushes.White, (MyBitmap.Width - Pos) / 2, MyBitmap.Height \ 4)
                g.Dispose()
                ShowGraph()
            Else

                ' Draws the note over the existing bitmap in the same translucent-box style as
                ' TransparentWrite.
                Dim g As Graphics = Graphics.FromImage(MyBitmap)
                'I know that in this case it's already on the screen. Put a note in to tell the user that
                Dim sMsg As String
                sMsg = "Displaying pattern from local file."
                Dim iWidth As Integer = g.MeasureString(sMsg, fnt).Width
                Dim iHeight As Integer = g.MeasureString(sMsg, fnt).Height
                Dim MyBrush As New SolidBrush(Color.FromArgb(100, 0, 0, 0))
                g.FillRectangle(MyBrush, (MyBitmap.Width - iWidth) \ 2, MyBitmap.Height \ 4, iWidth, iHeight)
                MyBrush.Dispose()
                MyBrush = New System.Drawing.SolidBrush(Color.FromArgb(255, 255, 255))
                g.DrawString(sMsg, fnt, MyBrush, (MyBitmap.Width - iWidth) \ 2, MyBitmap.Height \ 4)
                g.Dispose()
                ShowGraph()
                MyBrush.Dispose()
            End If
            fnt.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Rows are classified by background color as active entries or stored files. Copy to PC, load
    ''' and delete need at least one stored file selected. Play needs a single selected row that is
    ''' active, and Clear needs any active row.
    ''' </summary>
    Private Sub SetRemoteFocus()
        Dim bOnePlus As Boolean
        Dim bActive As Boolean
        Dim nCur As Integer

        bOnePlus = False
        bActive = False
        For nCur = 0 To lvRemote.SelectedItems.Count - 1
            bActive = bActive Or lvRemote.SelectedItems(nCur).BackColor.Equals(ActiveColor)
            bOnePlus = bOnePlus Or Not lvRemote.SelectedItems(nCur).BackColor.Equals(ActiveColor)
        Next
        bttnCopy2PC.Enabled = bOnePlus
        bttnLoad.Enabled = bOnePlus
        bttnRemoteDelete.Enabled = bOnePlus
        bttnPlay.Enabled = (bActive And (lvRemote.SelectedItems.Count = 1))
        bttnClear.Enabled = bActive
    End Sub
    ''' <summary>
    ''' In Local mode, reads the selected file's header into LocalHeader and its samples into Eyes
    ''' and Qs; other modes change nothing. Text fields are trimmed of spaces only, which removes
    ''' the padding SaveVSGFile writes.
    ''' </summary>
    Private Sub GetHeader(ByVal Mode As HeadModes)
        If Mode = HeadModes.Local Then
            If lvLocal.SelectedItems.Count <= 0 Then Return
            Dim PatFile As String = LocalPath & "\" & lvLocal.SelectedItems(0).Text & ".vsg"
            If File.Exists(PatFile) = False Then Return
            Dim Enc As System.Text.Encoding
            Dim Buffer() As Byte
            Dim thisFile As FileStream
            Dim SampleCount As Integer

            Enc = System.Text.Encoding.ASCII
            ReDim Buffer(272)
            thisFile = File.OpenRead(PatFile)
            thisFile.Read(Buffer, 0, Buffer.Length)
            LocalHeader.Type = Enc.GetString(Buffer, 0, 16).Trim 'Type
            LocalHeader.Name = Enc.GetString(Buffer, 16, 24).Trim
            LocalHeader.Description = Enc.GetString(Buffer, 40, 84).Trim 'Description
            LocalHeader.Bandwidth = BitConverter.ToInt32(Buffer, 124) 'Bandwidth/sample rate
            LocalHeader.RMSValue = BitConverter.ToInt32(Buffer, 128) 'RMS value
            LocalHeader.StartBlock = BitConverter.ToInt32(Buffer, 132) 'Trigger position in samples
            LocalHeader.PatDate = BitConverter.ToInt32(Buffer, 136) 'Pattern date
            LocalHeader.Length = BitConverter.ToInt32(Buffer, 140) 'Pattern length (bytes)
            LocalHeader.mc1 = BitConverter.ToSingle(Buffer, 144) 'I/Q amplitude correction (6 db)
            LocalHeader.mc2 = BitConverter.ToSingle(Buffer, 148) 'I/Q amplitude correction (2 db)
            LocalHeader.ThreedB = BitConverter.ToSingle(Buffer, 152) '3dB Bandwidth

            thisFile.Position = 272
            ' Example: a Length of 40000 gives 10000 samples. Eyes(n) comes from bytes 4n and
            ' 4n+1, and Qs(n) from bytes 4n+2 and 4n+3.
            SampleCount = LocalHeader.Length / 4
            ReDim Buffer(LocalHeader.Length - 1)
            ReDim Eyes(SampleCount - 1)
            ReDim Qs(SampleCount - 1)
            thisFile.Read(Buffer, 0, Buffer.Length)
            thisFile.Close()
            For nPos As Integer = 0 To SampleCount - 1
                Eyes(nPos) = BitConverter.ToInt16(Buffer, 4 * nPos)
                Qs(nPos) = BitConverter.ToInt16(Buffer, 4 * nPos + 2)
            Next

        ElseIf lvRemote.SelectedItems.Count > 0 Then
            'we generally won't be copy the header for remote patterns
        End If
    End Sub
    ''' <summary>
    ''' Single entry point for redraws. In the non-XY mode, order matters: DrawDataPolar creates the
    ''' bitmap and fills its left half, then DrawDataCCDF draws into the right half of that same
    ''' bitmap.
    ''' </summary>
    Private Sub DrawData()
        If IsNothing(Eyes) Then Exit Sub
        If GraphMode = 0 Then 'XY Mode
            DrawDataXY()
        Else 'Polar and CCDF mode
            DrawDataPolar()
            DrawDataCCDF()
        End If
    End Sub
    ''' <summary>
    ''' Draws three stacked bands, each a third of the height: I, Q and the magnitude sqrt(I² + Q²).
    ''' Only the black background is drawn unless exactly one local row is selected.
    ''' </summary>
    Private Sub DrawDataXY()
        Dim I As Integer        'used for loops
        Dim Pos1 As Integer
        Dim Pos2 As Integer
        Dim Bandwidth As Single
        Dim Count As Integer = Eyes.Length
        Dim nDecimate As Integer 'decimation factor for samples with minimial amounts of motion within pixel
        If MyBitmap IsNot Nothing Then MyBitmap.Dispose()
        MyBitmap = New Bitmap(pnlGraph.Width, pnlGraph.Height)
        Dim g As Graphics = Graphics.FromImage(MyBitmap)
        g.FillRectangle(Brushes.Black, 0, 0, MyBitmap.Width, MyBitmap.Height)
        If Eyes.Length = 0 Then Return
        If lvLocal.SelectedItems.Count <> 1 Then Exit Sub
        Me.Cursor = Cursors.WaitCursor


        MaxY = 36000
        MinY = -36000

        ' A scrlZoom value of 100 fits the whole pattern (xScale = width / Count) and 0 gives one
        ' pixel per sample, with a fourth-root curve between. Example: width 800 with 8000 samples
        ' at zoom 100 gives 1 + 1 × (0.1 - 1) = 0.1.
        xScale = 1 + (scrlZoom.Value / 100) ^ 0.25 * (MyBitmap.Width / Count - 1)
        xWidth = (Count - 1) * xScale
        ' Moving scrlSlide from 0 to its maximum (the panel width) shifts the view from the start
        ' until the last sample meets the right edge. When fully zoomed out, xWidth is about the
        ' bitmap width, so xLeft stays near 0.
        xLeft = scrlSlide.Value / scrlSlide.Maximum * (MyBitmap.Width - xWidth)

        Dim QPen As Pen

        Dim GridPen As Pen = New Pen(Color.Gray, 3)

        Dim CenterLine As Integer = MyBitmap.Height / 3
        Dim RangeEnd As Double, RangeStart As Double 'end and start of the displayed time range

        Dim IPen As Pen
        Dim MagnitudePen As Pen
        IPen = New Pen(Color.Yellow)
        QPen = New Pen(Color.Green)

        ' When there are more than four samples per pixel, only every nDecimate-th sample is
        ' drawn. With xScale 0.1, 0.25 / 0.1 = 2.5 rounds to 2 on conversion to Integer.
        nDecimate = Math.Max(1, 0.25 / xScale)

        g.DrawLine(GridPen, 0, MyBitmap.Height \ 3 - 1, MyBitmap.Width, MyBitmap.Height \ 3 - 1)
        g.DrawLine(GridPen, 0, 2 * MyBitmap.Height \ 3 - 1, MyBitmap.Width, 2 * MyBitmap.Height \ 3 - 1)
        GridPen.Width = 1

        g.DrawLine(GridPen, 0, MyBitmap.Height \ 6, MyBitmap.Width, MyBitmap.Height \ 6)
        g.DrawLine(GridPen, 0, 3 * MyBitmap.Height \ 6, MyBitmap.Width, 3 * MyBitmap.Height \ 6)
        GridPen.Dispose()


        yScale = MyBitmap.Height / 3 / (MaxY - MinY)

        yHeight = (MaxY - MinY) * yScale

        ' Starts at the first sample at the left edge of the view (xLeft is zero or negative) and
        ' stops once a segment reaches the right edge. Each step draws from sample i - nDecimate
        ' to sample i.
        For i = (0 - xLeft) / xScale + nDecimate To Count - 1 Step nDecimate

            If i - nDecimate >= 0 Then

                Pos1 = yScale * (MaxY - Eyes(i - nDecimate))
                Pos2 = yScale * (MaxY - Eyes(i))
                g.DrawLine(IPen, xLeft + (i - nDecimate) * xScale, Pos1, xLeft + i * xScale, Pos2)


                Pos1 = CenterLine + yScale * (MaxY - Qs(i - nDecimate))
                Pos2 = CenterLine + yScale * (MaxY - Qs(i))
                g.DrawLine(QPen, xLeft + (i - nDecimate) * xScale, Pos1, xLeft + i * xScale, Pos2)
                If (xLeft + i * xScale) >= MyBitmap.Width Then
                    Exit For
                End If

            End If
        Next
        IPen.Dispose()
        QPen.Dispose()

        ' The magnitude band sits in the bottom third with a range of -1000 to 52000, but yScale
        ' keeps the ±36000 span. Magnitude 52000 therefore sits at the band's top and 0 sits 52000
        ' × yScale below it.
        CenterLine = CenterLine * 2
        MaxY = 52000
        MinY = -1000


        MagnitudePen = New Pen(Color.LightBlue)
        For i = (0 - xLeft) / xScale + nDecimate To Count - 1 Step nDecimate

            If i - nDecimate >= 0 Then

                Pos1 = CenterLine + yScale * (MaxY - Math.Sqrt((Eyes(i - nDecimate) ^ 2 + (Qs(i - nDecimate) ^ 2))))
                Pos2 = CenterLine + yScale * (MaxY - Math.Sqrt((Eyes(i) ^ 2 + (Qs(i) ^ 2))))

                g.DrawLine(MagnitudePen, xLeft + (i - nDecimate) * xScale, Pos1, xLeft + i * xScale, Pos2)
                If (xLeft + i * xScale) >= MyBitmap.Width Then
                    Exit For
                End If
            End If
        Next
        MagnitudePen.Dispose()
        ' Dividing the header bandwidth in Hz by one million gives samples per microsecond, so
        ' pixels / xScale / Bandwidth is a time in microseconds, the unit TimeScale expects.
        ' Example: 800 px at xScale 0.1 is 8000 samples, which is 800 µs at 10 MHz.
        Bandwidth = LocalHeader.Bandwidth / 1000000
        Dim TimeRange As Double = (MyBitmap.Width / xScale) / Bandwidth
        RangeEnd = TimeRange
        RangeStart = 0
        ' Start and end are computed only when the view is both panned and zoomed in. Otherwise
        ' the range runs from 0 to the full view width.
        If scrlSlide.Value > 0 And scrlZoom.Value < 100 Then
            RangeStart = (0 - xLeft) / xScale / Bandwidth
            RangeEnd = (MyBitmap.Width - xLeft) / xScale / Bandwidth
        End If

        lblZoom.Text = TimeScale(TimeRange)
        lblRange.Text = TimeScale(RangeStart) & " - " & TimeScale(RangeEnd)

        TransparentWrite("I", 2, 2, g)

        TransparentWrite("Q", 2, MyBitmap.Height / 3 + 2, g)

        TransparentWrite("Magnitude", 2, 2 * MyBitmap.Height / 3 + 2, g)
        g.Dispose()
        ShowGraph()


        Me.Cursor = Cursors.Default
    End Sub
    Private Sub DrawDataPolar()
        Dim Count As Integer = Eyes.Length
        Dim I As Integer        'used for loops
        Dim Pos2 As Integer
        Dim X1 As Integer = 0
        Dim Y As Integer = 0
        If MyBitmap IsNot Nothing Then MyBitmap.Dispose()
        MyBitmap = New Bitmap(pnlGraph.Width, pnlGraph.Height)
        Dim g As Graphics = Graphics.FromImage(MyBitmap)
        g.FillRectangle(Brushes.Black, 0, 0, MyBitmap.Width \ 2, MyBitmap.Height)
        If Eyes.Length = 0 Then Exit Sub
        If lvLocal.SelectedItems.Count <> 1 Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        Me.Refresh()
        MaxY = 36000
        MinY = -36000

        Dim GridPen As Pen = New Pen(Color.Gray, 3)
        Dim RmsAmplitude As Integer
        Dim PointPen As Pen
        Dim RmsPen As Pen
        PointPen = New Pen(Color.Yellow)
        RmsPen = New Pen(Color.Green)
        g.DrawLine(GridPen, MyBitmap.Width \ 2 - 1, 0, MyBitmap.Width \ 2 - 1, MyBitmap.Height)
        GridPen.Width = 1
        g.DrawLine(GridPen, MyBitmap.Width \ 4 - 1, 0, MyBitmap.Width \ 4 - 1, MyBitmap.Height)

        g.DrawLine(GridPen, 0, MyBitmap.Height \ 2, MyBitmap.Width \ 2, MyBitmap.Height \ 2)
        GridPen.Dispose()
        yHeight = Math.Min(pnlGraph.ClientSize.Height, pnlGraph.ClientSize.Width / 2)
        ' CalcRMS(False) only measures: it neither changes data nor prompts.
        RmsAmplitude = Math.Sqrt(2) * CalcRMS(False)
        Pos2 = (RmsAmplitude / MaxY * yHeight) / 2

        For I = 1 To Count - 1
            X1 = pnlGraph.ClientSize.Width / 4 + (Eyes(I) / MaxY * yHeight) / 2
            Y = pnlGraph.ClientSize.Height / 2 - (Qs(I) / MaxY * yHeight) / 2
            g.DrawEllipse(PointPen, X1, Y, 1, 1)
        Next

        X1 = pnlGraph.ClientSize.Width / 4 - Pos2
        Y = pnlGraph.ClientSize.Height / 2 - Pos2
        g.DrawEllipse(RmsPen, X1, Y, Pos2 * 2, Pos2 * 2)

        PointPen.Dispose()
        RmsPen.Dispose()

        lblZoom.Text = ""
        lblRange.Text = ""

        TransparentWrite("I", 2, 6, g)
        TransparentWrite("Q", MyBitmap.Width / 2 - 20, MyBitmap.Height - 20, g)
        g.Dispose()
        ShowGraph()

        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Draws into the right half of the bitmap left by DrawDataPolar. The vertical axis is
    ''' logarithmic over four decades, from 0.01% at the bottom to 100% at the top. The horizontal
    ''' axis is labelled 0 to 10 in five steps, and the CalcCCDF(100) curve is stretched across the
    ''' full width.
    ''' </summary>
    Private Sub DrawDataCCDF()
        Dim GraphLeft As Integer = pnlGraph.Width / 2 + 46
        Dim v As Integer
        Dim H As Integer
        Dim Top As Integer = 24
        Dim Width As Integer = pnlGraph.Width / 2 - 56
        Dim Y As Integer
        Dim Offset As Integer
        Dim CurvePen As Pen
        Dim Height As Integer = pnlGraph.Height - 68
        Dim g As Graphics = Graphics.FromImage(MyBitmap)
        g.FillRectangle(Brushes.Black, MyBitmap.Width \ 2 + 2, 0, MyBitmap.Width \ 2, MyBitmap.Height)
        If Eyes.Length = 0 Then Exit Sub
        If lvLocal.SelectedItems.Count <> 1 Then Exit Sub
        Dim ccdf() As Single

        ' If the panel is too small for the grid and labels, the right half is left black.
        If Width < 40 Or Height < 40 Then Exit Sub
        Dim Txt As String
        Me.Cursor = Cursors.WaitCursor
        Me.Refresh()

        MaxY = 36000
        MinY = -36000

        Dim GridPen As Pen
        Dim Division As Integer
        Dim X1 As Integer
        Dim Y2 As Integer
        GridPen = New Pen(Color.FromArgb(64, 64, 64), 2)
        CurvePen = New Pen(Color.Yellow)
        GridPen.Width = 1

        'Draw Horizontal Grid Lines
        Dim Scale As Integer
        Offset = g.MeasureString("1", New Font("Batan", 10)).Height / 2

        For Division = 0 To 3
            For Scale = 1 To 10
                ' Each decade spans a quarter of the height, with lines at log10(1..10) within it.
                ' Scale 10 lands on the next decade line, where the label is placed: Division 0
                ' gets 0.1%, then 1%, 10% and 100%.
                Y = Top + Height - (Height * Division / 4) - (Height / 4) * Math.Log10(Scale)
                g.DrawLine(GridPen, GraphLeft + 1, Y, GraphLeft + Width - 2, Y)
            Next
            If Division = 0 Then
                Txt = "0.1%"
            Else
                Txt = (10 ^ (Division - 3)).ToString("0%")
            End If
            H = g.MeasureString(Txt, New Font("Batan", 10)).Width + 2
            TransparentWrite(Txt, GraphLeft - H, Y - Offset, g)

        Next
        'Draw Vertical Grid Lines
        For Division = 0 To 5
            v = GraphLeft + Division * Width \ 5
            g.DrawLine(GridPen, v, Top, v, Top + Height - 2)
            Txt = (2 * Division).ToString()
            v = v - g.MeasureString(Txt, New Font("Batan", 10)).Width / 2
            TransparentWrite(Txt, v, Top + Height + 2, g)
        Next
        GridPen.Color = Color.DarkGray
        g.DrawRectangle(GridPen, GraphLeft, Top, Width, Height)

        ' 100 levels, each 0.01 of log10 of the amplitude ratio above the RMS.
        ccdf = CalcCCDF(100)
        yHeight = Math.Min(pnlGraph.ClientSize.Height, pnlGraph.ClientSize.Width / 2)
        v = GraphLeft
        ' ccdf values are log10 of a percentage, from -2 (0.01%) to 2 (100%). The expression (1 -
        ' c / 2) × (Height - 2) / 2 maps 2 to Top and -2 to the bottom edge.
        H = Top + (1 - ccdf(0) / 2) * (Height - 2) / 2

        For Division = 1 To ccdf.Length - 1
            X1 = v
            Y2 = H
            ' Point Division of the curve is placed Division / (points - 1) of the way across the
            ' width.
            v = GraphLeft + ((Width - 1) * Division) / (ccdf.Length - 1)
            H = Top + (1 - ccdf(Division) / 2) * (Height - 2) / 2
            g.DrawLine(CurvePen, X1, Y2, v, H)
        Next
        CurvePen.Dispose()
        TransparentWrite("CCDF", GraphLeft, 6, g)
        Txt = "Signal Range (dB)"
        v = GraphLeft + (Width - g.MeasureString(Txt, New Font("Batan", 10)).Width) / 2
        TransparentWrite("Signal Range (dB)", v, MyBitmap.Height - 20, g)
        g.Dispose()
        ShowGraph()
        Me.Cursor = Cursors.Default

    End Sub


    ' Copies the graph bitmap to the panel at once; later repaints come from pnlGraph_Paint.
    Private Sub ShowGraph()
        Using OnScreen As Graphics = pnlGraph.CreateGraphics
            OnScreen.DrawImage(MyBitmap, 0, 0)
        End Using
    End Sub

    ''' <summary>
    ''' Draws a translucent black box (alpha 100), sized with MeasureString, behind white text at X,
    ''' Y, so labels stay readable over the traces.
    ''' </summary>
    Private Sub TransparentWrite(ByVal Text As String, ByVal X As Integer, ByVal Y As Integer, ByVal ctlGraphics As Graphics)
        'display text over a translucent box
        Dim LabelFont As New Font("Batang", 10)
        Dim Width As Integer = ctlGraphics.MeasureString(Text, LabelFont).Width
        Dim Height As Integer = ctlGraphics.MeasureString(Text, LabelFont).Height


        Dim MyBrush As System.Drawing.SolidBrush
        MyBrush = New SolidBrush(Color.FromArgb(100, 0, 0, 0))
        ctlGraphics.FillRectangle(MyBrush, X, Y, Width, Height)
        MyBrush.Dispose()
        MyBrush = New System.Drawing.SolidBrush(Color.FromArgb(255, 255, 255))
        ctlGraphics.DrawString(Text, LabelFont, MyBrush, X, Y)
        LabelFont.Dispose()
        MyBrush.Dispose()
    End Sub
    ''' <summary>
    ''' Takes microseconds. Below 1000 it shows µs, below one million ms, and otherwise seconds; for
    ''' example, 2500 gives "2.50 ms".
    ''' </summary>
    Private Function TimeScale(ByVal microsecs As Single) As String
        If microsecs < 1000 Then
            TimeScale = microsecs.ToString("#,##0.00 µs")
        ElseIf microsecs < 1000000 Then
            TimeScale = (microsecs / 1000).ToString("#,##0.00 ms")
        Else
            TimeScale = (microsecs / 1000000).ToString("#,##0.00 sec")
        End If
    End Function
#Region "Graph Mouse Events"
    Private Sub pnlGraph_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlGraph.MouseDown
        MouseX = e.X
        ScrollX = scrlSlide.Value
        MouseDwn = True
    End Sub
    Private Sub pnlGraph_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlGraph.MouseMove
        Dim NewVal As Integer
        If e.Button = Windows.Forms.MouseButtons.Left And MouseDwn Then
            ' Dragging left raises scrlSlide by the pixels moved, panning toward later samples.
            ' When the result runs past either end, the anchor moves to the current point, so
            ' reversing direction responds at once instead of first undoing the overshoot.
            NewVal = ScrollX + (MouseX - e.X)
            If NewVal > scrlSlide.Maximum Or NewVal < scrlSlide.Minimum Then
                MouseX = e.X
                ScrollX = scrlSlide.Value
            End If
            NewVal = Math.Min(NewVal, scrlSlide.Maximum)
            NewVal = Math.Max(NewVal, scrlSlide.Minimum)
            scrlSlide.Value = NewVal
        End If
    End Sub

    Private Sub pnlGraph_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlGraph.MouseUp
        MouseDwn = False
    End Sub
    ''' <summary>
    ''' Repaints stretch the last bitmap to the panel size. ShowGraph draws it unscaled when it is
    ''' created.
    ''' </summary>
    Private Sub pnlGraph_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlGraph.Paint
        If IsNothing(MyBitmap) Then Exit Sub
        e.Graphics.DrawImage(MyBitmap, 0, 0, pnlGraph.Width, pnlGraph.Height)
    End Sub
#End Region
    ''' <summary>
    ''' Relies on exactly one selected row; SetLocalFocus enables this button only then.
    ''' </summary>
    Private Sub bttnEditHeader_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bttnEditHeader.Click

        Dim PatFile As String = LocalPath & "\" & lvLocal.SelectedItems(0).Text & ".vsg"
        EditHeader(PatFile)

    End Sub

    ''' <summary>
    ''' Fills the header dialog from LocalHeader, which GetHeader loaded for the selected file; the
    ''' dialog's events can rescale or resample Eyes and Qs while it is open. On OK, the edited
    ''' fields are parsed with Val after removing thousands separators, the whole pattern is written
    ''' back to Filename, and the row's description, name, type and RMS columns are updated.
    ''' </summary>
    Private Sub EditHeader(ByVal Filename As String)


        frmEdit = New frmHeaderEdit
        frmEdit.txtName.Text = LocalHeader.Name
        frmEdit.txtDescription.Text = LocalHeader.Description
        frmEdit.txtType.Text = LocalHeader.Type
        frmEdit.txtRMSValue.Text = LocalHeader.RMSValue.ToString("#,0")
        frmEdit.txtBandwidth.Text = (LocalHeader.Bandwidth / 1000000).ToString("#,0.000 MHz")
        frmEdit.txt3dBBandwidth.Text = (LocalHeader.ThreedB / 1000000).ToString("#,0.000")
        frmEdit.txtMC1.Text = LocalHeader.mc1.ToString("#0.000")
        frmEdit.txtMC2.Text = LocalHeader.mc2.ToString("#0.000")
        frmEdit.txt3dBBandwidth.Text = LocalHeader.ThreedB.ToString("#0.000")
        frmEdit.WaveSize = Eyes.Length
        frmEdit.radioResampleSize.Checked = ResampleMode = 0
        frmEdit.radioResampleSmooth.Checked = ResampleMode = 1

        If frmEdit.ShowDialog = Windows.Forms.DialogResult.OK Then
            LocalHeader.Name = frmEdit.txtName.Text
            LocalHeader.Description = frmEdit.txtDescription.Text
            LocalHeader.Type = frmEdit.txtType.Text
            LocalHeader.RMSValue = Val(frmEdit.txtRMSValue.Text.Replace(",", ""))
            LocalHeader.ThreedB = Val(frmEdit.txt3dBBandwidth.Text.Replace(",", ""))
            LocalHeader.mc1 = Val(frmEdit.txtMC1.Text.Replace(",", ""))
            LocalHeader.mc2 = Val(frmEdit.txtMC2.Text.Replace(",", ""))
            SaveVSGFile(Filename)
            lvLocal.SelectedItems(0).SubItems(2).Text = LocalHeader.Description
            lvLocal.SelectedItems(0).SubItems(7).Text = LocalHeader.Name
            lvLocal.SelectedItems(0).SubItems(6).Text = LocalHeader.Type
            lvLocal.SelectedItems(0).SubItems(4).Text = LocalHeader.RMSValue.ToString("#,0")

            lvLocal.Focus()
        End If
        ' CInt(True) is -1 in Visual Basic, so a checked size option gives mode 0 and otherwise 1,
        ' matching the values set into the radio buttons above. This applies after Cancel too.
        ResampleMode = 1 + CInt(frmEdit.radioResampleSize.Checked)
    End Sub
    ''' <summary>
    ''' Fills the array with Value. SaveVSGFile passes 32, a space, so unused header text bytes read
    ''' back as spaces.
    ''' </summary>
    Private Sub InitByteArray(ByRef b() As Byte, ByVal Value As Byte, ByVal Length As Integer)
        ReDim b(Length - 1)
        For nInit As Integer = 0 To b.Length - 1
            b(nInit) = Value
        Next
    End Sub
    ''' <summary>
    ''' Feeds numOfBytes compressed bytes from buf through a zlib ZOutputStream that writes into a
    ''' MemoryStream, then returns that stream rewound. Throws before reading when fewer bytes
    ''' remain than requested. A read that returns 0 ends the loop early.
    ''' </summary>
    Private Function Inflate(ByVal buf As Stream, ByVal numOfBytes As Integer) As Stream

        If buf.Length - buf.Position < numOfBytes Then
            Throw New Exception("Compressed buffer length miscalculated!")
        End If

        Dim inflOut As New MemoryStream
        Dim inf As New zlib.ZOutputStream(inflOut)

        Dim buf2() As Byte = New Byte(128) {}
        Try
            Dim leftToRead As Integer = numOfBytes
            'Loop needed as specs don't say more than 1 read may occur.
            'This is the part that gets a bit time consuming for large buffers.
            Dim len As Integer = 0
            While leftToRead > 0
                len = buf.Read(buf2, 0, Math.Min(buf2.Length, leftToRead))
                If len = 0 Then Exit While
                inf.Write(buf2, 0, len)
                leftToRead -= len
            End While
        Catch e As IOException
            Throw New IOException("Could not decompress data: " & e.Message)
        End Try
        'Reset the position on this stream so that so outside code (that didn't write this part)
        'can treat it just like the original input parameter, and start reading from the start of the stream.
        inflOut.Position = 0

        Return inflOut
    End Function
    ''' <summary>
    ''' Writes a complete .vsg: the 272-byte header from LocalHeader, then every sample. An existing
    ''' file is deleted first so that CreateNew succeeds. GetHeader and the list derive the sample
    ''' count from the header Length, so it must equal four times Eyes.Length when this runs.
    ''' </summary>
    Private Sub SaveVSGFile(ByVal filename As String)
        If File.Exists(filename) Then File.Delete(filename)

        Dim thisFile As FileStream
        Dim buffer() As Byte
        Dim txtBuff() As Byte
        Dim nValue As Short
        thisFile = New FileStream(filename, FileMode.CreateNew, FileAccess.Write, FileShare.None)
        InitByteArray(buffer, 32, 272)

        ' Text fields are copied at their offsets over the space-filled buffer, so a shorter
        ' string leaves the rest of its field as spaces.
        txtBuff = System.Text.Encoding.ASCII.GetBytes(LocalHeader.Type)
        System.Buffer.BlockCopy(txtBuff, 0, buffer, 0, txtBuff.Length)
        txtBuff = System.Text.Encoding.ASCII.GetBytes(LocalHeader.Name)
        System.Buffer.BlockCopy(txtBuff, 0, buffer, 16, txtBuff.Length)
        txtBuff = System.Text.Encoding.ASCII.GetBytes(LocalHeader.Description)
        System.Buffer.BlockCopy(txtBuff, 0, buffer, 40, txtBuff.Length)
        System.Buffer.BlockCopy(BitConverter.GetBytes(LocalHeader.Bandwidth), 0, buffer, 124, 4) 'Bandwidth/sample rate
        System.Buffer.BlockCopy(BitConverter.GetBytes(LocalHeader.RMSValue), 0, buffer, 128, 4) 'RMS value
        System.Buffer.BlockCopy(BitConverter.GetBytes(LocalHeader.StartBlock), 0, buffer, 132, 4) 'Trigger position in samples
        System.Buffer.BlockCopy(BitConverter.GetBytes(LocalHeader.PatDate), 0, buffer, 136, 4) 'Pattern date
        System.Buffer.BlockCopy(BitConverter.GetBytes(LocalHeader.Length), 0, buffer, 140, 4) 'Pattern length (bytes)
        System.Buffer.BlockCopy(BitConverter.GetBytes(LocalHeader.mc1), 0, buffer, 144, 4) 'front end correction
        System.Buffer.BlockCopy(BitConverter.GetBytes(LocalHeader.mc2), 0, buffer, 148, 4) 'front end correction
        System.Buffer.BlockCopy(BitConverter.GetBytes(LocalHeader.ThreedB), 0, buffer, 152, 4) '3db bandwidth (Hz)
        thisFile.Write(buffer, 0, buffer.Length)

        For nIndex As Integer = 0 To Eyes.Length - 1
            nValue = Math.Max(Math.Min(Eyes(nIndex), 32767), -32768)
            buffer = BitConverter.GetBytes(nValue)
            thisFile.Write(buffer, 0, buffer.Length)

            nValue = Math.Max(Math.Min(Qs(nIndex), 32767), -32768)
            buffer = BitConverter.GetBytes(nValue)
            thisFile.Write(buffer, 0, buffer.Length)
        Next
        thisFile.Close()
    End Sub
    ''' <summary>
    ''' Any zoom change redraws once a pattern is loaded.
    ''' </summary>
    Private Sub scrlZoom_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles scrlZoom.ValueChanged
        If IsNothing(Eyes) Then Exit Sub
        If Eyes.Length > 0 Then
            DrawData()
        End If
    End Sub
    ''' <summary>
    ''' At zoom 100 the whole pattern fits and xLeft stays near 0, so moving the slider would not
    ''' change the picture.
    ''' </summary>
    Private Sub scrlSlide_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles scrlSlide.ValueChanged
        If IsNothing(Eyes) Then Exit Sub
        If scrlZoom.Value = 100 Then Exit Sub

        If Eyes.Length > 0 Then
            DrawData()
        End If
    End Sub
    ''' <summary>
    ''' Converts Eyes and Qs from OldRate to NewRate, both in MHz like the header's Bandwidth /
    ''' 1000000, treating the pattern as a repeating loop. It then normalises to full scale, updates
    ''' the header, adds a counter suffix to the name and offers to save. On Cancel nothing is
    ''' written here.
    ''' </summary>
    Private Sub ResamplePattern(ByVal NewRate As Single, ByVal OldRate As Single)
        Dim Ratio As Single = NewRate / OldRate
        Dim SamplePhase As Single
        Dim FilterSize As Integer
        Dim samples() As Single
        Dim samplesout() As Single
        Dim ch As Resampler.rsdata
        Dim Length As Integer 'number of output samples
        Dim Samplesused As Integer

        Dim Repeat As Integer = 0

        Dim n As Integer
        Dim ind As Integer

        Dim NumSamples As Double = Eyes.Length * Ratio
        Dim TotalSamples As Double
        Dim Protect As Integer

        ' Finds the smallest repeat count whose total output length lies within 0.1 of a whole
        ' number, so the output ends where the loop restarts. SamplePhase is TotalSamples'
        ' distance to the nearest integer. Example: 1000 samples at ratio 1.2345 give about 1234.5
        ' (phase 0.5), and two repeats give about 2469, so Repeat = 2. Mode 0 stops after one.
        Do
            Repeat = Repeat + 1
            TotalSamples = NumSamples * Repeat
            SamplePhase = 0.5 - Math.Abs(Int(TotalSamples) + 0.5 - TotalSamples)
        Loop Until SamplePhase < 0.1 Or ResampleMode = 0


        ' The output length is rounded to the nearest sample. From 2 MHz it is passed through
        ' MakeMultipleOf with 2, and from 10 MHz with 4.
        If NewRate < 2 Then
            Length = Int(TotalSamples + 0.5)
        ElseIf NewRate < 10 Then
            Length = MakeMultipleOf(2, Int(TotalSamples + 0.5))
        Else
            Length = MakeMultipleOf(4, Int(TotalSamples + 0.5))
        End If

        'end of calculation of number of output samples
        Protect = Math.Min(320, Eyes.Length / 4)
        FilterSize = 2 * Protect + Repeat * Eyes.Length
        Dim Sampler As New Resampler()
        ch = Sampler.ResampleOpen(0, Ratio, Ratio)
        Samplesused = 0

        ReDim samples(FilterSize - 1)
        ind = 0
        For n = Eyes.Length - Protect To Eyes.Length - 1
            samples(ind) = Eyes(n)
            ind = ind + 1
        Next
        For nRep As Integer = 0 To Repeat - 1

            For n = 0 To Eyes.Length - 1
                samples(ind) = Eyes(n)
                ind = ind + 1
            Next
        Next
        For n = 0 To Protect - 1
            samples(ind) = Eyes(n)
            ind = ind + 1
        Next
        ' The output buffer is sized for Ratio times the input. The first Ratio × Protect outputs
        ' come from the leading guard samples and are skipped when copying back.
        ReDim samplesout(Ratio * FilterSize - 1)
        n = Sampler.ResampleProcess(ch, Ratio, samples, samples.Length, 1, Samplesused, samplesout, samplesout.Length)
        ReDim Eyes(Length - 1)
        For n = 0 To Length - 1
            Eyes(n) = samplesout(n + CInt(Ratio * Protect))
        Next

        Sampler.ResampleClose(ch)


        ' Q gets its own resampler handle, built from the same layout as I, so both arrays end up
        ' Length long.
        ch = Sampler.ResampleOpen(0, Ratio, Ratio)
        Samplesused = 0

        ReDim samples(FilterSize - 1)
        ind = 0
        For n = Qs.Length - Protect To Qs.Length - 1
            samples(ind) = Qs(n)
            ind = ind + 1
        Next
        For nRep As Integer = 0 To Repeat - 1
            For n = 0 To Qs.Length - 1
                samples(ind) = Qs(n)
                ind = ind + 1
            Next
        Next
        For n = 0 To Protect - 1
            samples(ind) = Qs(n)
            ind = ind + 1
        Next
        ReDim samplesout(Ratio * FilterSize - 1)
        n = Sampler.ResampleProcess(ch, Ratio, samples, samples.Length, 1, Samplesused, samplesout, samplesout.Length)

        ReDim Qs(Length - 1)
        For n = 0 To Length - 1
            Qs(n) = samplesout(n + CInt(Ratio * Protect))
        Next

        Sampler.ResampleClose(ch)
        ' RescaleData(True) brings the peak to 32767 and returns the resulting RMS.
        LocalHeader.RMSValue = RescaleData(True)
        LocalHeader.Bandwidth = NewRate * 1000000
        LocalHeader.Length = 2 * Eyes.Length + 2 * Qs.Length
        LocalHeader.Description = "Resampled from : " & LocalHeader.Name
        ' A trailing "(n)" counter is increased; otherwise "(1)" is appended. A name ending in
        ' "(1)" becomes "(2)", and a "(" at position 0 is not treated as a counter.
        Dim FN As String = LocalHeader.Name
        Dim ip As Integer = FN.LastIndexOf("(")
        Dim ix As Integer
        If ip > 0 Then
            ix = Val(FN.Substring(ip + 1))
            FN = FN.Substring(0, ip + 1) & (ix + 1).ToString & ")"
        Else
            FN = FN & "(1)"
        End If
        LocalHeader.Name = FN


        Dim dlgSave As New SaveFileDialog()
        dlgSave.AddExtension = True
        dlgSave.CheckFileExists = False
        dlgSave.CheckPathExists = True
        dlgSave.DefaultExt = ".vsg"
        dlgSave.FileName = LocalHeader.Name & ".vsg"

        dlgSave.Filter = "VSG Pattern files (*.vsg)|*.vsg"
        dlgSave.FilterIndex = 1
        dlgSave.InitialDirectory = LocalPath
        dlgSave.OverwritePrompt = True
        dlgSave.Title = "Select file to save resampled data to."

        ' Saving reloads lvLocal with the new file selected, which loads that file through
        ' GetHeader. Cancel only updates the selected row's columns to match the in-memory result.
        If dlgSave.ShowDialog = Windows.Forms.DialogResult.OK Then
            SaveVSGFile(dlgSave.FileName)
            ReloadLocalList(dlgSave.FileName)
        Else
            If lvLocal.SelectedItems.Count = 1 Then
                lvLocal.SelectedItems(0).SubItems(1).Text = (LocalHeader.Length / 1024).ToString("#,##0 KB")
                lvLocal.SelectedItems(0).SubItems(2).Text = LocalHeader.Description
                lvLocal.SelectedItems(0).SubItems(7).Text = LocalHeader.Name
                lvLocal.SelectedItems(0).SubItems(4).Text = LocalHeader.RMSValue.ToString("#,0")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Connects, lists the instrument's active patterns and then the .vsg files in up to three
    ''' storage folders, and disconnects. The location column (subitem 2) holds "Active" or a
    ''' storage name, which GetRemoteFileList maps back to a folder. Application.DoEvents lets the
    ''' loading label paint during the slow transfers.
    ''' </summary>
    Private Sub ReloadRemoteList()
        'read .vsg file list from remote device, add list to remote list view
        Dim RemotePaths() As String
        Dim sPath() As String
        Dim thisItem As ListViewItem


        Me.Cursor = Cursors.WaitCursor

        lblLoading.Top = (Me.lvRemote.Height - lblLoading.Height) / 2
        lblLoading.Width = 0.9 * lvRemote.Width
        lblLoading.Left = (Me.lvRemote.Width - lblLoading.Width) / 2
        lblLoading.Visible = True
        lvRemote.Items.Clear()
        Application.DoEvents()
        If TryConnection() Then
            ' The folders and their display names share an index. The display name goes into the
            ' location column, which GetRemoteFileList matches by substring.
            RemotePaths = New String() {"/card0/usr", "/card1/usr", "/bd0/usr"}
            sPath = New String() {"Internal memory", "CompactFlash", "USB memory"}
            Dim SourceFile As String
            Dim tempPath As String
            Dim Enc As System.Text.Encoding
            Dim fileBits() As Byte
            Dim thisFile As FileInfo

            'reads active pattern list
            SourceFile = "/card0/sys/app/vsg/PAT"
            If MyConnection.FileExists(SourceFile) Then
                tempPath = Application.StartupPath & "\PAT"
                MyConnection.GetFile(tempPath, SourceFile, 0)
                If File.Exists(tempPath) Then
                    Enc = System.Text.Encoding.ASCII
                    thisFile = New FileInfo(tempPath)

                    Dim nCount As Integer
                    Dim filename As String
                    fileBits = File.ReadAllBytes(tempPath)
                    Dim nBlock As Integer = 4096
                    For nCount = 0 To (thisFile.Length - nBlock) \ 128 - 1
                        filename = zTrim(Enc.GetString(fileBits, nBlock + nCount * 128, 24))

                        thisItem = Me.lvRemote.Items.Add(filename)
                        thisItem.SubItems.Add((BitConverter.ToInt32(fileBits, nBlock + nCount * 128 + 124) / 1024).ToString("#,##0 KB")) '124=bandwidth and 128 bytes per header

                        ' Active rows carry "Active" in the location column and ActiveColor as
                        ' background; SetRemoteFocus and GetRemoteFileList test these.
                        thisItem.SubItems.Add("Active")
                        thisItem.BackColor = ActiveColor
                    Next
                End If
            End If

            For n As Integer = 0 To RemotePaths.Length - 1
                ' Checking for "/." tests that the folder exists before changing into it.
                If MyConnection.FileExists(RemotePaths(n) & "/.") Then
                    Me.lblLoading.Text = "Reading file list from: " & sPath(n)
                    Application.DoEvents()
                    MyConnection.ChangeDirectory(RemotePaths(n))
                    Dim filelist As String
                    filelist = MyConnection.GetDirectory
                    If filelist.Length > 0 Then


                        Dim fileArray() As String
                        Dim thisFileInfo() As String


                        Dim nFile As Integer, fileSize As Integer

                        ' The listing is split on line feeds. Entries starting with "." are
                        ' skipped and only lines containing " vsg " in any case are kept. The
                        ' first space-separated field becomes the name, and the fourth becomes the
                        ' size when it is numeric and more than four fields exist.
                        fileArray = filelist.Split(ChrW(10))
                        For nFile = 0 To fileArray.Length - 1

                            If fileArray(nFile).StartsWith(".") = False Then
                                If fileArray(nFile).ToLower.Contains(" vsg ") Then
                                    thisFileInfo = fileArray(nFile).Split(" ")
                                    thisItem = Me.lvRemote.Items.Add(thisFileInfo(0))
                                    thisItem.SubItems.Add("")
                                    thisItem.SubItems.Add("")
                                    If thisFileInfo.Length > 4 Then
                                        If IsNumeric(thisFileInfo(3)) Then
                                            fileSize = Val(thisFileInfo(3))
                                            thisItem.SubItems(1).Text = (fileSize / 1024).ToString("#,0 KB")
                                        End If
                                    End If
                                    thisItem.SubItems(2).Text = sPath(n)
                                End If
                            End If
                        Next
                    End If
                End If
            Next
            lblLoading.Visible = False
            DisconnectDevice()
        Else
            lblLoading.Visible = False
            MsgBox("Could not connect to remote device.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Connection failure")
        End If
        Me.Cursor = Cursors.Default

    End Sub
    Private Function CalcRMS(ByVal bScale As Boolean, Optional ByVal TargetRMS As Integer = MinRMS) As Integer
        Dim mx As Integer = 0
        Dim mq As Integer = 0
        Dim ssI As Long
        Dim ssQ As Long = 0
        Dim Max As Long = 0
        Dim rmsI As Long = 0

        For n As Integer = 0 To Eyes.Length - 1
            ssI = ssI + Eyes(n) * Eyes(n)
            ssQ = ssQ + Qs(n) * Qs(n)
            If mx < Math.Abs(Eyes(n)) Then mx = Math.Abs(Eyes(n))
            If mq < Math.Abs(Qs(n)) Then mq = Math.Abs(Qs(n))
        Next
        rmsI = Math.Sqrt((ssI + ssQ) / (Eyes.Length + Qs.Length))

        Max = Math.Max(mx, mq)
        If bScale Then
            Dim tabEyes() As Integer = Eyes.Clone
            Dim tabQs() As Integer = Qs.Clone
            Dim oldRMSvalue As Integer = rmsI
            Dim x As Single = 32767 / Max
            ' Example: peak 30000 and RMS 2000 with target 6000 give x ≈ 1.09 and y = 3, so z = 3
            ' and samples above 10922 in magnitude clip. With peak 20000 and RMS 4000, x ≈ 1.64
            ' wins and nothing clips.
            Dim y As Single = (TargetRMS) / rmsI 'multiply by this to get (approximatly) target RMS
            Dim z As Single = Math.Max(x, y)
            ssI = 0
            ssQ = 0
            For n As Integer = 0 To Eyes.Length - 1
                Eyes(n) = Math.Min(32767, z * Eyes(n))
                Eyes(n) = Math.Max(-32768, Eyes(n))
                Qs(n) = Math.Min(32767, z * Qs(n))
                Qs(n) = Math.Max(-32768, Qs(n))
                ssI = ssI + Eyes(n) * Eyes(n)
                ssQ = ssQ + Qs(n) * Qs(n)
            Next
            ' Recomputed after clamping, so it reflects the clipped values.
            rmsI = Math.Sqrt((ssI + ssQ) / (Eyes.Length + Qs.Length))
            Dim Msg As String
            Dim Result As MsgBoxResult = MsgBoxResult.Ok
            ' per is the shortfall as a fraction of the target. A result above the target gives a
            ' negative value and no prompt.
            Dim per As Single = (TargetRMS - rmsI) / (TargetRMS)
            If per > 0.05 Then
                Msg = "Warning:  The new RMS value is much less (" & per.ToString("#0.0%") & ") than the value expected." & vbNewLine & vbNewLine
                Msg = Msg & "This is an indication that many points have been clipped at the maximim/minimum values." & vbNewLine
                Msg = Msg & "The scaled pattern may be different than the original in significant ways." & vbNewLine & vbNewLine
                Msg = Msg & "Choose 'OK' to accept the rescaled (clipped) pattern." & vbNewLine
                Msg = Msg & "Choose 'Cancel' to keep the original unscaled pattern."
                Result = MsgBox(Msg, MsgBoxStyle.OkCancel + MsgBoxStyle.Question, "Save Pattern")
            End If
            ' Cancel restores the arrays from before scaling and returns the old RMS to the
            ' caller.
            If Result = MsgBoxResult.Cancel Then
                Eyes = tabEyes.Clone
                Qs = tabQs.Clone
                rmsI = oldRMSvalue
            End If
            DrawData()

        End If
        Return rmsI
    End Function

    ''' <summary>
    ''' Finds the largest magnitude in Eyes and Qs and the gain that maps it to 32767. With bScale
    ''' the data is multiplied by that gain and the RMS of the result is returned. Without it, the
    ''' data is left unchanged and the RMS it would have after scaling is returned, which
    ''' frmEdit_ScaleRMS uses as a preview.
    ''' </summary>
    Private Function RescaleData(Optional ByVal bScale As Boolean = True) As Integer
        Dim mx As Integer
        Dim szI As Single 'scaling factor
        Dim rI As Long = 0
        Dim rQ As Long = 0
        Dim rms As Long = 0


        mx = 0
        For n As Integer = 0 To Eyes.Length - 1
            ' Math.Abs(Integer.MinValue) throws OverflowException, so that value is taken as a
            ' peak of Integer.MaxValue and the search stops.
            If Eyes(n) = Integer.MinValue Then
                mx = Integer.MaxValue
                Exit For
            ElseIf mx < Math.Abs(Eyes(n)) Then
                mx = Math.Abs(Eyes(n))
            End If
        Next
        If mx < Integer.MaxValue Then
            For n As Integer = 0 To Qs.Length - 1
                If Qs(n) = Integer.MinValue Then
                    mx = Integer.MaxValue
                    Exit For
                ElseIf mx < Math.Abs(Qs(n)) Then
                    mx = Math.Abs(Qs(n))
                End If
            Next
        End If
        szI = 32767 / mx
        rI = 0
        rQ = 0
        If bScale Then
            For n As Integer = 0 To Eyes.Length - 1
                Eyes(n) = szI * Eyes(n)
                rI = rI + Eyes(n) * Eyes(n)
            Next
            For n As Integer = 0 To Qs.Length - 1
                Qs(n) = szI * Qs(n)
                rQ = rQ + Qs(n) * Qs(n)
            Next
            rms = Math.Sqrt((rI + rQ) / (Eyes.Length + Qs.Length))
        Else
            For n As Integer = 0 To Eyes.Length - 1
                rI = rI + Eyes(n) * Eyes(n)
            Next
            For n As Integer = 0 To Qs.Length - 1
                rQ = rQ + Qs(n) * Qs(n)
            Next
            ' Example: a peak of 16000 gives szI ≈ 2.05, so a current RMS of 4000 is reported as
            ' about 8192.
            rms = szI * Math.Sqrt((rI + rQ) / (Eyes.Length + Qs.Length))
        End If

        Return rms
    End Function
    ''' <summary>
    ''' Computes each sample's per-component amplitude sqrt((I² + Q²) / 2), at least 1, and its
    ''' level 100 × log10(amplitude / RMS), capped at Points - 1; an amplitude twice the RMS gives
    ''' about 30. Every bin up to that level is counted, so nAmp(k) counts samples at or above level
    ''' k, and samples below the RMS count in no bin.
    ''' </summary>
    Private Function CalcCCDF(ByVal Points As Integer) As Single()
        Dim len As Integer = Eyes.Length
        Dim nAmp(Points) As Integer 'amplitude distribution
        Dim A As Long = 0
        Dim rms As Integer = CalcRMS(False, MinRMS)

        For n As Integer = 0 To len - 1
            A = Eyes(n) * Eyes(n)
            A = Math.Max(Math.Sqrt((A + Qs(n) * Qs(n)) / 2), 1)
            Dim Ndx As Integer
            Ndx = Math.Min(100 * Math.Log10(A / rms), Points - 1)
            For nAdd As Integer = 0 To Ndx
                nAmp(nAdd) = nAmp(nAdd) + 1
            Next
        Next
        Dim ccdf(Points - 1) As Single
        For n As Integer = 0 To Points - 1
            ' Under 0.01% of samples, the level is pinned to -2, the bottom of the CCDF axis.
            ' Otherwise it is log10 of the percentage.
            If (nAmp(n) / len) < 0.0001 Then
                ccdf(n) = -2
            Else
                ccdf(n) = Math.Log10((100 * nAmp(n)) / len)
            End If
        Next
        Return ccdf
    End Function
    ''' <summary>
    ''' Returns tab-separated lines with the folder, the creation and modification times, and the
    ''' size. Sizes under 10000 bytes are shown in bytes, larger ones in KB. A null or missing path
    ''' gives an empty string.
    ''' </summary>
    Public Function FileDescription(ByVal Filename As String) As String

        Dim Description As String

        'Make sure that the file name is valid and that points to an existing file.
        Description = ""
        If Filename Is Nothing OrElse System.IO.File.Exists(Filename) = False Then
            Return ""
        End If

        Dim thisFile As New FileInfo(Filename)

        If thisFile.Exists = False Then
            FileDescription = "Unsaved file."
            Return FileDescription
        End If

        Description = "Full Path:" & vbTab & thisFile.DirectoryName & vbNewLine
        Description = Description & "Created:" & vbTab & Format(thisFile.CreationTime) & vbNewLine
        Description = Description & "Modified:" & vbTab & Format(thisFile.LastWriteTime) & vbNewLine
        If thisFile.Length < 10000 Then
            Description = Description & "Size:" & vbTab & Format(thisFile.Length, "#,##0 Bytes") & vbNewLine
        Else
            Description = Description & "Size:" & vbTab & Format(thisFile.Length / 1024, "#,##0 KB") & vbNewLine
        End If
        Return Description

    End Function
    ''' <summary>
    ''' Header text fields are fixed width and may be padded with NULs, so NULs are removed before
    ''' spaces are trimmed.
    ''' </summary>
    Private Function zTrim(ByVal s As String) As String
        Return s.Replace(ChrW(0), "").Trim
    End Function
    Private Sub lblLocal_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblLocal.Click
        lvLocal.Focus()
    End Sub
    Private Sub lblRemote_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblRemote.Click
        lvRemote.Focus()
    End Sub


    Private Sub bttnConnect_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles bttnConnect.MouseEnter
        ToolTip1.SetToolTip(bttnConnect, "Connect to remote unit: " & sCurrentIP)
    End Sub

    ''' <summary>
    ''' ReloadRemoteList opens and closes its own connection.
    ''' </summary>
    Private Sub bttnConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bttnConnect.Click
        ReloadRemoteList()
    End Sub

    ''' <summary>
    ''' In mode 0 only stored-file rows map to paths, so active entries are never removed here.
    ''' GetRemoteFileList connects and disconnects on its own before this method connects again.
    ''' </summary>
    Private Sub bttnRemoteDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bttnRemoteDelete.Click
        Dim bAlreadyConnected As Boolean
        Dim FileList() As String = GetRemoteFileList(0)
        bAlreadyConnected = TryConnection()
        If MyConnection.GetConnectionStatus Then

            For Each item As String In FileList
                If MyConnection.FileExists(item) Then
                    MyConnection.RemoveFile(item)
                End If
            Next
            If Not bAlreadyConnected Then
                DisconnectDevice()
            End If
            ReloadRemoteList()

        End If
    End Sub
    ''' <summary>
    ''' Builds paths from the selected rows' location column. Mode 0 maps USB, internal and
    ''' CompactFlash rows to /bd0/usr, /card0/usr and /card1/usr; mode 1 returns bare file names of
    ''' active rows. The array is sized for the whole selection and trimmed to the filled entries,
    ''' so a failed connection or no match gives an empty array.
    ''' </summary>
    Private Function GetRemoteFileList(ByVal Mode As Integer) As String()
        'mode 0: fullpaths to files on remote device
        'mode 1: fullpaths to active files
        Dim bAlreadyConnected As Boolean
        Dim nCount As Integer
        Dim nFile As Integer
        Dim FileList() As String = New String(lvRemote.SelectedItems.Count - 1) {}

        Dim currentFile As String
        Dim currentPath As String


        nCount = 0
        currentFile = ""
        currentPath = ""

        bAlreadyConnected = TryConnection()
        If MyConnection.GetConnectionStatus Then
            For nFile = 0 To lvRemote.SelectedItems.Count - 1
                currentFile = lvRemote.SelectedItems(nFile).Text & ".vsg"
                ' The location column text is either a storage name or "Active".
                currentPath = lvRemote.SelectedItems(nFile).SubItems(2).Text
                If currentPath.ToUpper.Contains("USB") Then
                    If Mode = 0 Then
                        FileList(nCount) = "/bd0/usr/" & currentFile
                        nCount = nCount + 1
                    End If

                ElseIf currentPath.ToUpper.Contains("INTERNAL") Then
                    If Mode = 0 Then
                        FileList(nCount) = "/card0/usr/" & currentFile
                        nCount = nCount + 1
                    End If
                ElseIf currentPath.ToUpper.Contains("COMPACT") Then
                    If Mode = 0 Then
                        FileList(nCount) = "/card1/usr/" & currentFile
                        nCount = nCount + 1
                    End If
                ElseIf currentPath.ToUpper.Contains("ACTIVE") Then
                    If Mode = 1 Then
                        FileList(nCount) = currentFile
                        nCount = nCount + 1
                    End If
                End If
            Next
            If Not bAlreadyConnected Then
                DisconnectDevice()
            End If
        End If
        ReDim Preserve FileList(nCount - 1)
        Return FileList
    End Function
    ''' <summary>
    ''' Sets ConnectionMode from the radio buttons and returns Connect2Device's result. The button
    ''' handlers treat that result as whether a link was already open and check GetConnectionStatus
    ''' for success, while ReloadRemoteList treats it as success.
    ''' </summary>
    Private Function TryConnection() As Boolean
        If radioUSB.Checked Then
            ConnectionMode = ConnectionModes.ConnectViaUSB


        Else
            ConnectionMode = ConnectionModes.ConnectViaEthernet

        End If
        Return Connect2Device(False)
    End Function

    Private Sub bttnCopy2PC_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bttnCopy2PC.Click
        Dim bAlreadyConnected As Boolean
        Dim FileList() As String = GetRemoteFileList(0)

        bAlreadyConnected = TryConnection()
        If MyConnection.GetConnectionStatus Then
            Dim SaveFilename As String = ""
            Dim DialogResult As MsgBoxResult = MsgBoxResult.Yes
            For Each item As String In FileList
                ' The local name is the part of the remote path after the last "/".
                SaveFilename = LocalPath & "\" & item.Substring(item.LastIndexOf("/") + 1)
                If MyConnection.FileExists(item) Then
                    DialogResult = MsgBoxResult.Yes
                    If File.Exists(SaveFilename) Then
                        DialogResult = MsgBox("Overwrite existing file: " & SaveFilename, MsgBoxStyle.YesNo + MsgBoxStyle.Question, "File exists")
                    End If
                    ' Any answer other than No, including the default Yes when no local file
                    ' exists, downloads the file.
                    If DialogResult <> MsgBoxResult.No Then
                        MyConnection.GetFile(SaveFilename, item, 0)
                    End If
                End If
            Next
            If Not bAlreadyConnected Then
                DisconnectDevice()
            End If
            ReloadLocalList()
        End If

    End Sub
    ''' <summary>
    ''' A NewValue of 0 means MinRMS is the target. The result goes back to the dialog through the
    ''' ByRef argument.
    ''' </summary>
    Private Sub frmEdit_CalculateRMS(ByVal bRescale As Boolean, ByRef NewValue As Integer) Handles frmEdit.CalculateRMS
        If NewValue = 0 Then
            NewValue = CalcRMS(bRescale)
        Else
            NewValue = CalcRMS(bRescale, NewValue)
        End If
    End Sub
    ''' <summary>
    ''' OldRate comes from the loaded header's Bandwidth in MHz. The dialog's mode is stored before
    ''' ResamplePattern reads it.
    ''' </summary>
    Private Sub frmEdit_ResampleData(ByVal NewRate As Single, ByVal SampleMode As Integer) Handles frmEdit.ResampleData
        Dim OldRate As Single = LocalHeader.Bandwidth / 1000000
        ResampleMode = SampleMode
        ResamplePattern(NewRate, OldRate)
    End Sub

    Private Sub txtIPAddress_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtIPAddress.KeyPress
        'Only allow digits, only 3 "." and backspace
        Dim Parts() As String
        Dim nLen As Integer
        Parts = txtIPAddress.Text.Split(".")
        nLen = Parts.Length

        ' IsNumeric on a single character accepts the digits, and Chr(8) is backspace.
        e.Handled = Not (IsNumeric(e.KeyChar) Or e.KeyChar = Chr(8) Or e.KeyChar = ".")
        ' A dot is refused once the text already splits into four parts, which means it holds
        ' three dots.
        e.Handled = e.Handled Or (e.KeyChar = "." And nLen >= 4)


    End Sub
    Private Sub txtIPAddress_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtIPAddress.LostFocus
        txtIPAddress.Text = ValidateIP(txtIPAddress.Text)
    End Sub
    ''' <summary>
    ''' Always produces four dot-separated numbers. Each numeric part is reduced Mod 256, so 300
    ''' becomes 44, and missing, empty or non-numeric parts become 0. The result is also stored in
    ''' sCurrentIP.
    ''' </summary>
    Private Function ValidateIP(ByVal Address As String) As String
        Dim AddressArray() As String = Address.Split(".")

        Dim D As Integer = 0
        Dim sOut As String = ""
        Dim d2 As String = "0"
        For nAddr As Integer = 0 To 3
            d2 = "0"
            If nAddr < AddressArray.Length Then
                If AddressArray(nAddr).Length > 0 Then
                    If IsNumeric(AddressArray(nAddr)) Then
                        D = Val(AddressArray(nAddr)) Mod 256
                        d2 = D.ToString("#0")
                    End If
                End If
            End If
            sOut = sOut & d2
            If nAddr < 3 Then sOut = sOut & "."
        Next
        sCurrentIP = sOut
        Return sOut
    End Function

    Private Sub frmEdit_ScaleRMS(ByRef NewValue As Integer) Handles frmEdit.ScaleRMS
        NewValue = RescaleData(False)
    End Sub
    ''' <summary>
    ''' scrlSlide's range equals the panel width, and DrawDataXY's xLeft formula uses that range as
    ''' the full pan span.
    ''' </summary>
    Private Sub frmPatternManager_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        scrlSlide.Maximum = pnlGraph.Width
    End Sub

    ''' <summary>
    ''' X and Y arrive in screen coordinates, so they are compared with the panel's screen
    ''' rectangle. Each wheel notch (Delta 120) changes scrlZoom by one; rolling forward lowers the
    ''' value to zoom in, clamped to the bar's range.
    ''' </summary>
    Private Sub MyFilter_MouseWheel(ByVal Delta As Short, ByVal X As Integer, ByVal Y As Integer) Handles MyFilter.MouseWheel
        Dim p As Rectangle
        p = pnlGraph.RectangleToScreen(pnlGraph.ClientRectangle)
        Dim Pos As Point
        Pos = New Point(X, Y)
        If p.Contains(Pos) Then
            pnlGraph.Focus()
            Dim ZoomNewVal As Integer
            ZoomNewVal = Math.Min(scrlZoom.Value - (Delta / 120), scrlZoom.Maximum)
            scrlZoom.Value = Math.Max(ZoomNewVal, scrlZoom.Minimum)
        End If
    End Sub

    ''' <summary>
    ''' CInt(True) is -1, so checking chkXY gives GraphMode 0 (XY) and clearing it gives 1.
    ''' </summary>
    Private Sub chkXY_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkXY.CheckedChanged
        GraphMode = 1 + CInt(chkXY.Checked)
        DrawData()
    End Sub
End Class
