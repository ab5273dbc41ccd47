''' <summary>
''' Steps through the entries of KifuArray, each a comma-separated string, so Form1 can redraw them
''' one by one. The buttons, the trackbar and ResetKifu all go through ShowNowBan, which keeps T,
''' the trackbar, the label and the button states in step. ShowNowBan then splits entry T into DT
''' and calls Form1.ReMakeBan. Form1.hFM2 holds this form's window handle while it is open and is
''' set back to 0 on closing. KifuArray must be assigned before Load runs.
''' </summary>
Public Class Form2
    Public KifuArray() As String
    Public DT() As String
    Public MaxT As Integer
    Dim T As Integer = 0

    Private Sub Form2_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Each activation re-splits the current entry and calls ReMakeBan again, without moving T.
        DT = Split(KifuArray(T), ",")
        Form1.ReMakeBan()
    End Sub

    Private Sub Form2_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Form1.hFM2 = 0
    End Sub

    Private Sub Form2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Button1.Enabled = False
        ' MaxT is the entry count, e.g. five entries give UBound 4, MaxT 5 and a trackbar range of
        ' 0 to 4.
        MaxT = UBound(KifuArray) + 1
        TrackBar1.Maximum = UBound(KifuArray)
        LabelSet(T)

        Form1.hFM2 = Me.Handle
    End Sub
    Private Sub LabelSet(ByVal Num As Integer)
        ' T is zero-based, so T = 0 is shown as move 1.
        Label1.Text = "第  " & Trim(Str(Num + 1)) & " 手/全 " & MaxT & " 手"
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' There is no bounds check here; ShowNowBan disables Button2 at the last index.
        ShowNowBan(T + 1)
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ShowNowBan(T - 1)
    End Sub
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ShowNowBan(0)
    End Sub
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ShowNowBan(UBound(KifuArray))
    End Sub
    Public Sub ResetKifu()
        ShowNowBan(0)
    End Sub
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Me.Close()
    End Sub

    Private Sub TrackBar1_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles TrackBar1.Scroll
        ShowNowBan(TrackBar1.Value)
        Application.DoEvents()
    End Sub

    Private Sub ShowNowBan(ByVal Num As Integer)
        T = Num
        TrackBar1.Value = T
        LabelSet(T)
        DT = Split(KifuArray(T), ",")
        Form1.ReMakeBan()

        ' The last index is tested first, so a single entry (UBound 0) disables all four buttons.
        If T = UBound(KifuArray) Then
            Button1.Enabled = T > 0
            Button2.Enabled = False
            Button3.Enabled = T > 0
            Button4.Enabled = False
        ElseIf T = 0 Then
            Button1.Enabled = False
            Button2.Enabled = True
            Button3.Enabled = False
            Button4.Enabled = True
        Else
            Button1.Enabled = True
            Button2.Enabled = True
            Button3.Enabled = True
            Button4.Enabled = True
        End If

    End Sub

End Class
