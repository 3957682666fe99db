''' <summary>
''' Stand-in for the COM object WScript.Shell, which is not here: CreateObject("WScript.Shell")
''' finds this class by its ProgId. Only Popup, as Form1.MessageBoxTimer calls it.
''' </summary>
<System.Runtime.InteropServices.ProgId("WScript.Shell")>
Public Class WScriptShell

    ''' <summary>
    ''' Shows the text with an OK button and closes itself after the seconds (0: no time limit).
    ''' Returns 1 for OK, -1 when it timed out.
    ''' </summary>
    Public Function Popup(text As String, seconds As Integer, title As String, type As Integer) As Integer
        Dim ret As Integer = 1
        Using frm As New Form, lb As New Label, bt As New Button, tm As New Timer
            frm.Text = title
            frm.FormBorderStyle = FormBorderStyle.FixedDialog
            frm.StartPosition = FormStartPosition.CenterScreen
            frm.ClientSize = New Size(320, 100)
            lb.Text = text
            lb.SetBounds(12, 12, 296, 44)
            bt.Text = "OK"
            bt.SetBounds(122, 64, 76, 26)
            bt.DialogResult = DialogResult.OK
            frm.Controls.AddRange({lb, bt})
            frm.AcceptButton = bt
            If seconds > 0 Then
                tm.Interval = seconds * 1000
                AddHandler tm.Tick, Sub()
                                        ret = -1
                                        frm.Close()
                                    End Sub
                tm.Start()
            End If
            frm.ShowDialog()
        End Using
        Return ret
    End Function

End Class
