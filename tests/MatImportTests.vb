Imports ICSharpCode.SharpZipLib.Zip.Compression.Streams

''' <summary>Import of MATLAB v5 files, each variable in one compressed element unless a test says otherwise.</summary>
Public Class MatImportTests
    Private ReadOnly Local As String = NewFolder()
    ''' <summary>
    ''' A test sets this to False to write the matrix without the compressed wrapper.
    ''' </summary>
    Private Compressed As Boolean = True

    ''' <summary>
    ''' Builds one file element: a 4-byte type, a 4-byte length of the unpadded data, the data, then
    ''' zeros up to a multiple of 8; the name "signal" gives 8 + 6 = 14 bytes, padded to 16.
    ''' </summary>
    Private Shared Function Element(ByVal Type As Integer, ByVal Data() As Byte) As Byte()
        Dim Bytes As New List(Of Byte)(BitConverter.GetBytes(Type))
        Bytes.AddRange(BitConverter.GetBytes(Data.Length))
        Bytes.AddRange(Data)
        While Bytes.Count Mod 8 <> 0
            Bytes.Add(0)
        End While
        Return Bytes.ToArray()
    End Function

    ''' <summary>
    ''' Each value becomes the 8 bytes that BitConverter gives for a Double.
    ''' </summary>
    Private Shared Function Doubles(ByVal Count As Integer, ByVal Value As Func(Of Integer, Double)) As Byte()
        Return Enumerable.Range(0, Count).SelectMany(Function(n) BitConverter.GetBytes(Value(n))).ToArray()
    End Function

    ''' <summary>A .mat file of one variable: its class, flags, dimensions, name and data parts.</summary>
    Private Function MatFile(ByVal Name As String, ByVal Klass As Byte, ByVal Flags As Byte, ByVal Rows As Integer, ByVal Cols As Integer,
                             ByVal DataType As Integer, ParamArray Parts()() As Byte) As String
        ' The matrix holds, in order, a flags element with the class and flag bytes, the row and
        ' column counts, the name, and then each data part; the first part is the real part and
        ' the second the imaginary part.
        Dim Matrix As New List(Of Byte)(Element(6, {Klass, Flags, 0, 0, 0, 0, 0, 0}))
        Matrix.AddRange(Element(5, BitConverter.GetBytes(Rows).Concat(BitConverter.GetBytes(Cols)).ToArray()))
        Matrix.AddRange(Element(1, Text.Encoding.ASCII.GetBytes(Name)))
        For Each Part As Byte() In Parts
            Matrix.AddRange(Element(DataType, Part))
        Next
        ' Type 14 wraps the whole matrix; when Compressed is set, the result is deflated and
        ' wrapped again as type 15.
        Dim Whole() As Byte = Element(14, Matrix.ToArray())
        Dim Packed As New MemoryStream()
        Using Deflater As New DeflaterOutputStream(Packed)
            Deflater.Write(Whole, 0, Whole.Length)
        End Using
        Dim Header() As Byte = Text.Encoding.ASCII.GetBytes("MATLAB 5.0 MAT-file".PadRight(116) & New String(ChrW(0), 8))
        Dim FileName As String = Path.Combine(Local, Name & ".mat")
        File.WriteAllBytes(FileName, Header.Concat({0, 1, 73, 77}).Concat(If(Compressed, Element(15, Packed.ToArray()), Whole)).ToArray())
        Return FileName
    End Function

    Private Shared Function Rates(ByVal ImportRate As String, ByVal OutputRate As Integer) As Action(Of Form)
        ' Types the import rate, picks the output rate and confirms.
        Return Fill(Of frmMATImport)(Sub(f)
                                         f.txtImportSampeRate.Text = ImportRate
                                         f.cmboSampleRate.SelectedIndex = OutputRate
                                         f.bttnOk.PerformClick()
                                     End Sub)
    End Function

    <Fact>
    Public Sub ImportsAComplexColumnVectorResampledToTheOutputRate()
        ' Flags 8 marks the variable as complex, shown below as Complex True; 200 values at 12.5
        ' MHz halve to 100 samples at 6.25 MHz, which is 400 bytes.
        Dim Mat As String = MatFile("signal", 6, 8, 200, 1, 9, Doubles(200, Function(n) 0.8 * Math.Cos(n / 3)), Doubles(200, Function(n) 0.8 * Math.Sin(n / 3)))
        Dim Saved As String = Path.Combine(Local, "Saved.vsg")
        Dim Main As frmPatternManager = Start(Local)
        Answering(AddressOf Main.bttnImport.PerformClick, Choose(Mat), Rates("12.5", 1), Choose(Saved))
        ' Seen(1) is the message that describes the variable.
        Assert.Contains("Variable:" & vbTab & "signal", Seen(1))
        Assert.Contains("Complex:" & vbTab & "True", Seen(1))
        Assert.Contains("Dimensions:" & vbTab & "200 × 1", Seen(1))
        Assert.Contains("Data type:" & vbTab & "64-bit Float", Seen(1))
        ' The saved pattern takes the variable's name followed by (1).
        Assert.Equal("signal(1)", HeaderText(Saved, 16, 24))
        AssertSaved(Main, Saved, 6250000, 400)
        Main.Close()
    End Sub

    <Fact>
    Public Sub RefusesACharArrayAndAnUncompressedVariable()
        Dim Mat As String = MatFile("letters", 4, 0, 1, 12, 16, Text.Encoding.ASCII.GetBytes("not a signal"))
        Dim Main As frmPatternManager = Start(Local)
        ' A char array with data type 16 is refused with a message, which Ok answers.
        Answering(AddressOf Main.bttnImport.PerformClick, Choose(Mat), Ok)
        Assert.Contains("Unsupported data format (datatype = 16)", Seen(1))
        Compressed = False
        ' Uncompressed, the top element is type 14, which the import names in its refusal.
        Mat = MatFile("plain", 6, 0, 20, 1, 9, Doubles(20, Function(n) n), Doubles(20, Function(n) -n))
        Answering(AddressOf Main.bttnImport.PerformClick, Choose(Mat), Ok)
        Assert.Contains("Unsupported data format (datatype = 14)", Seen(1))
        ' Neither file is saved or listed.
        Assert.Empty(Main.lvLocal.Items)
        Main.Close()
    End Sub
End Class
