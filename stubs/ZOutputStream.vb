' Stand-in for the zlib library's ZOutputStream, which is not served here: only the constructor
' and Write that the MATLAB import calls. The inflating is handed on to SharpZipLib's Inflater.
Imports System.IO
Imports ICSharpCode.SharpZipLib.Zip.Compression

Namespace zlib

    Public Class ZOutputStream
        Private ReadOnly Output As Stream
        Private ReadOnly Inflater As New Inflater()

        Public Sub New(ByVal Output As Stream)
            Me.Output = Output
        End Sub

        ' Inflates the given compressed bytes and writes what they give to the output at once.
        Public Sub Write(ByVal Buffer() As Byte, ByVal Offset As Integer, ByVal Count As Integer)
            Inflater.SetInput(Buffer, Offset, Count)
            Dim Inflated(4095) As Byte
            Dim Made As Integer
            Do
                Made = Inflater.Inflate(Inflated)
                Output.Write(Inflated, 0, Made)
            Loop While Made > 0
        End Sub
    End Class

End Namespace
