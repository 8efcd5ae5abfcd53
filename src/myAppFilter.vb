Option Explicit On
Option Strict On
Imports System.Windows.Forms
Imports Microsoft.VisualBasic

''' <summary>
''' Application level message filter.
''' </summary>
''' <remarks></remarks>
Public Class MyAppFilter
    Implements IMessageFilter

    ''' <summary>
    ''' Raised once for every WM_MOUSEWHEEL the application receives, before the target control gets
    ''' it.
    ''' </summary>
    Public Event MouseWheel(ByVal Delta As Short, ByVal X As Integer, ByVal Y As Integer)

    ' Mouse events.
    Private Const WM_MOUSEWHEEL As Integer = &H20A

    ''' <summary>
    ''' This function will filter the messages. 
    ''' For instance we will try to just handle the mouse wheel event.
    ''' </summary>
    ''' <param name="m"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function PreFilterMessage(ByRef m As System.Windows.Forms.Message) As Boolean Implements System.Windows.Forms.IMessageFilter.PreFilterMessage
        ' No Return is reached, so the function yields False and the message is still dispatched
        ' normally.
        If (m.Msg = MyAppFilter.WM_MOUSEWHEEL) Then
            'Extract the data from the WParam and LParam values

            Dim Delta As Short = CShort(m.WParam.ToInt64() << 32 >> 48)
            ' Delta is the signed high word of WParam's low 32 bits, negative when the wheel turns
            ' toward the user. X is the signed low word and Y the signed high word of LParam.
            Dim X As Integer = CInt(m.LParam.ToInt64() << 48 >> 48)
            Dim Y As Integer = CInt(m.LParam.ToInt64() << 32 >> 48)

            RaiseEvent MouseWheel(Delta, X, Y)
        End If
    End Function
End Class
