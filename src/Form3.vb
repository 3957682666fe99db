''' <summary>
''' Loads the eight low bits of the shared byte ClsData.MoniBit into the unit 1 check boxes when the
''' form opens, and writes the boxes back into that byte when it closes.
''' </summary>
Public Class Form3

    '//ユニット1 のモニタビット (bit 0 = チャンネル1)
    Private Function MoniBox() As CheckBox()
        Return {CBMoni00, CbMoni01, CbMoni02, CbMoni03, CbMoni04, CbMoni05, CbMoni06, CbMoni07}
    End Function

    Private Sub Form3_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim cb() As CheckBox = MoniBox()
        For i As Integer = 0 To 7
            ' For example, MoniBit = 5 (binary 101) checks boxes 0 and 2.
            cb(i).Checked = (ClsData.MoniBit And (1 << i)) <> 0
        Next
        'ユニット2～8 は値なし
        For Each gb As GroupBox In {GroupBox1, GroupBox2, GroupBox3, GroupBox4, GroupBox5, GroupBox6, GroupBox7}
            gb.Enabled = False
        Next
    End Sub

    Private Sub Form3_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Dim cb() As CheckBox = MoniBox()
        Dim bit As Byte = 0
        For i As Integer = 0 To 7
            ' The byte starts at zero, so unchecked boxes clear their bit.
            If cb(i).Checked Then bit = bit Or (1 << i)
        Next
        ClsData.MoniBit = bit
    End Sub

End Class
