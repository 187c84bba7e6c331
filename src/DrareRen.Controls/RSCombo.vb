' Combo box that stores the wParam of each key message it processes in a public field and drops
' window messages numbered 257 instead of passing them on.
Option Explicit On

Imports System.Windows.Forms

<System.ComponentModel.ToolboxItem(False)> _
Public Class RSCombo
    Inherits ComboBox

    Public PreProcessKey As Integer

    Protected Overrides Function ProcessKeyMessage(ByRef m As System.Windows.Forms.Message) As Boolean
        ' Set before the base call, so the field keeps this value even if base processing fails.
        PreProcessKey = m.WParam.ToInt32()
        Return MyBase.ProcessKeyMessage(m)
    End Function

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' The empty branch stops these messages from reaching the base window procedure.
        If m.Msg = 257 Then
        Else
            MyBase.WndProc(m)
        End If
    End Sub

End Class
