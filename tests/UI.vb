Imports System.Reflection
Imports Microsoft.Win32

''' <summary>
''' What the tests share: folders of their own, .vsg files, the main window made and shown as
''' My.Application shows it, and answers for the dialogs that a job opens.
''' </summary>
Module UI
    Public Function NewFolder() As String
        Dim Folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(Folder)
        Return Folder
    End Function

    ''' <summary>A .vsg file: the 272-byte header, then 16-bit I/Q pairs of two sine waves.</summary>
    Public Sub WriteVsg(ByVal FileName As String, ByVal Name As String, ByVal Description As String, ByVal Samples As Integer,
                        Optional ByVal Bandwidth As Integer = 6250000, Optional ByVal PatDate As Integer = 12152026, Optional ByVal Rms As Integer = 6000)
        Dim Bytes(272 + 4 * Samples - 1) As Byte
        For n As Integer = 0 To 271
            Bytes(n) = 32
        Next
        Text.Encoding.ASCII.GetBytes("ANRSIG V1.00").CopyTo(Bytes, 0)
        Text.Encoding.ASCII.GetBytes(Name).CopyTo(Bytes, 16)
        Text.Encoding.ASCII.GetBytes(Description).CopyTo(Bytes, 40)
        Dim Fields() As Integer = {Bandwidth, Rms, 0, PatDate, 4 * Samples}
        For n As Integer = 0 To Fields.Length - 1
            BitConverter.GetBytes(Fields(n)).CopyTo(Bytes, 124 + 4 * n)
        Next
        For n As Integer = 0 To Samples - 1
            BitConverter.GetBytes(CShort(8000 * Math.Cos(n / 7))).CopyTo(Bytes, 272 + 4 * n)
            BitConverter.GetBytes(CShort(8000 * Math.Sin(n / 5))).CopyTo(Bytes, 274 + 4 * n)
        Next
        File.WriteAllBytes(FileName, Bytes)
    End Sub

    Public Function HeaderInt(ByVal FileName As String, ByVal Offset As Integer) As Integer
        Return BitConverter.ToInt32(File.ReadAllBytes(FileName), Offset)
    End Function

    Public Function HeaderText(ByVal FileName As String, ByVal Offset As Integer, ByVal Length As Integer) As String
        Return Text.Encoding.ASCII.GetString(File.ReadAllBytes(FileName), Offset, Length).Trim()
    End Function

    ''' <summary>
    ''' The main window made and shown as the program starts it, on the given pattern folder, or on
    ''' the one kept from the last start.
    ''' </summary>
    Public Function Start(Optional ByVal PatternFolder As String = Nothing) As frmPatternManager
        If PatternFolder IsNot Nothing Then
            Using Key As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\CYRIREX\CurrentApp")
                Key.SetValue("PatternFolder", PatternFolder)
            End Using
        End If
        Dim Main As New frmPatternManager()
        Main.Show()
        Application.DoEvents()
        Return Main
    End Function

    ''' <summary>A pattern that a job saved: its sample rate, its sample bytes, and its row.</summary>
    Public Sub AssertSaved(ByVal Main As frmPatternManager, ByVal Saved As String, ByVal Bandwidth As Integer, ByVal DataBytes As Integer)
        Assert.Equal(Bandwidth, HeaderInt(Saved, 124))
        Assert.Equal(DataBytes, HeaderInt(Saved, 140))
        Assert.Equal(272L + DataBytes, New FileInfo(Saved).Length)
        Assert.Contains(Path.GetFileNameWithoutExtension(Saved), Rows(Main.lvLocal).Select(Function(r) r.Split("|"c)(0)))
    End Sub

    Public Function Rows(ByVal List As ListView) As String()
        Return List.Items.Cast(Of ListViewItem).Select(Function(i) String.Join("|", i.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text))).ToArray()
    End Function

    ''' <summary>Calls a control's protected On... method, as its window does on a click or a key.</summary>
    Public Sub Raise(ByVal Target As Control, ByVal Name As String, ByVal Args As EventArgs)
        Target.GetType().GetMethod(Name, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Target, {Args})
        Application.DoEvents()
    End Sub

    Public Sub SelectRows(ByVal List As ListView, ParamArray Names() As String)
        List.SelectedItems.Clear()
        For Each Item As ListViewItem In List.Items
            If Names.Contains(Item.Text) Then Item.Selected = True
        Next
        Application.DoEvents()
    End Sub

    ''' <summary>The text of each dialog answered by the last call of Answering, in order.</summary>
    Public Seen As New List(Of String)

    ''' <summary>
    ''' Runs Work; each modal dialog that opens meanwhile is given the next answer, and one left
    ''' over is cancelled. Every answer must be used.
    ''' </summary>
    Public Sub Answering(ByVal Work As Action, ParamArray Answers() As Action(Of Form))
        Dim Pending As New Queue(Of Action(Of Form))(Answers)
        Dim Handled As New List(Of Form)
        Seen = New List(Of String)
        Dim Ticker As New Timer With {.Interval = 100}
        AddHandler Ticker.Tick,
            Sub()
                For Each Dialog As Form In Application.OpenForms.Cast(Of Form).ToArray()
                    If Dialog.Modal AndAlso Dialog.Visible AndAlso Not Handled.Contains(Dialog) Then
                        Handled.Add(Dialog)
                        Seen.Add(TextOf(Dialog))
                        Dim Answer As Action(Of Form) = If(Pending.Count > 0, Pending.Dequeue(), Sub(f) f.DialogResult = DialogResult.Cancel)
                        Dialog.BeginInvoke(Answer, Dialog)
                    End If
                Next
            End Sub
        Ticker.Start()
        Try
            Work()
        Finally
            Ticker.Dispose()
            ' Disposed here, not left to a finalizer that may run after Mono's GDI+ has shut down.
            Handled.ForEach(Sub(f) f.Dispose())
        End Try
        Assert.Empty(Pending)
    End Sub

    Public ReadOnly Ok As Action(Of Form) = Sub(f) f.DialogResult = DialogResult.OK
    Public ReadOnly Cancel As Action(Of Form) = Sub(f) f.DialogResult = DialogResult.Cancel
    Public ReadOnly No As Action(Of Form) = Sub(f) f.DialogResult = DialogResult.No

    ''' <summary>Answers an open or save file dialog with a path, as typed into its name box.</summary>
    Public Function Choose(ByVal FileName As String) As Action(Of Form)
        Return Sub(f)
                   Dim Controls As List(Of Control) = AllControls(f)
                   Controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = FileName
                   Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "Open" OrElse b.Text.Replace("&", "") = "Save").PerformClick()
               End Sub
    End Function

    ''' <summary>An answer that works on a dialog of the program as its own type.</summary>
    Public Function Fill(Of T As Form)(ByVal Work As Action(Of T)) As Action(Of Form)
        Return Sub(f) Work(DirectCast(f, T))
    End Function

    Private Function AllControls(ByVal Parent As Control) As List(Of Control)
        Dim Found As New List(Of Control)
        For Each Child As Control In Parent.Controls
            Found.Add(Child)
            Found.AddRange(AllControls(Child))
        Next
        Return Found
    End Function

    ''' <summary>A dialog's title, its controls' texts and the texts it keeps, as a message box does.</summary>
    Private Function TextOf(ByVal Dialog As Form) As String
        Dim Texts As New List(Of String) From {Dialog.Text}
        Texts.AddRange(AllControls(Dialog).Select(Function(c) c.Text))
        Dim Kind As Type = Dialog.GetType()
        While Kind IsNot GetType(Form)
            For Each Field As FieldInfo In Kind.GetFields(BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly)
                If Field.FieldType Is GetType(String) Then Texts.Add(CStr(Field.GetValue(Dialog)))
            Next
            Kind = Kind.BaseType
        End While
        Return String.Join(vbLf, Texts)
    End Function
End Module
