''' <summary>
''' Main game window joining the board object MB and the socket helper CS. A mouse drag is passed to
''' MB and ends either in a placed stone or in a redraw without it, while the menus listen, connect,
''' send the start position, and save or replay a record. WndProc turns two custom window messages
''' into sending the latest own move or handling a WinSock event, and RecvKoma writes the received
''' colon-separated fields into MB before redrawing. Load hands the form to CS and MB and starts
''' WinSock; FormClosing closes the sockets before WSAClose and then disposes MB.
''' </summary>
Public Class Form1
    Public MB As New MakeBan
    Public CS As New CSock
    Public hFM2 As Integer           '棋譜制御（Form2）のハンドル
    Public ListenSock(1) As Integer
    Private Const PORTNO As Integer = 50000
    Private Const ADRFILE As String = "ADR.TXT"
    ''' <summary>
    ''' Set only when MB.StartDrag accepts a MouseDown, so moves and releases without a started drag
    ''' are ignored.
    ''' </summary>
    Private fDrag As Boolean

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CS.FRM = Me
        CS.WSAOpen()
        MB.hDCInitialize(Me)
        MB.NewBanSetting()
        AdrBox.Text = CS.AdrFileLoad(ADRFILE)
    End Sub

    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        CS.CloseSock()
        CS.CloseListenSock(ListenSock)
        CS.WSAClose()
        MB.Dispose()
    End Sub

    Private Sub Form1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        MB.BanRefresh()
    End Sub

    Private Sub Form1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        fDrag = MB.StartDrag(e.Button, e.X, e.Y)
    End Sub

    Private Sub Form1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        If fDrag Then MB.MouseDrag(e.Button, e.X, e.Y)
    End Sub

    Private Sub Form1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        If Not fDrag Then Exit Sub
        fDrag = False
        ' EndDrag's result chooses between placing the stone at the release point and redrawing
        ' the board without the dragged stone.
        If MB.EndDrag(e.Button, e.X, e.Y) Then
            MB.SetStone(e.X, e.Y)
        Else
            MB.Reban()      '浮いた石を消す
        End If
    End Sub

    'Form2 の棋譜（DT: 0=盤, 1=MyGetStone, 2=HisGetStone）を盤に表示
    Public Sub ReMakeBan()
        ' Record lines hold the board, own captures and other captures in the same order RecvKoma
        ' appends them, so a saved line maps onto these fields one by one.
        MB.KomaData = Form2.DT(0)
        MB.MyGetStone = Form2.DT(1)
        MB.HisGetStone = Form2.DT(2)
        MB.BanSetting()
    End Sub

    Private Sub NewGameMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewGameMenu.Click
        MB.MyGetStone = 0
        MB.HisGetStone = 0
        MB.NewBanSetting()
    End Sub

    Private Sub SaveMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveMenu.Click
        If SaveFileDialog1.ShowDialog(Me) = DialogResult.OK Then StartSave(SaveFileDialog1.FileName)
    End Sub

    Public Sub StartSave(ByVal FileName As String)
        IO.File.Delete(FileName)    '上書き
        ' From here on MB appends one line per position while fVSave stays True; File.Delete does
        ' nothing if the file is absent.
        MB.SaveFileName = FileName
        MB.fVSave = True
    End Sub

    Private Sub PlayMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PlayMenu.Click
        ' hFM2 is non-zero while the replay window is open; PlayKifu repeats the check for callers
        ' that skip this menu.
        If hFM2 <> 0 Then Exit Sub
        If OpenFileDialog1.ShowDialog(Me) = DialogResult.OK Then PlayKifu(OpenFileDialog1.FileName)
    End Sub

    Public Sub PlayKifu(ByVal FileName As String)
        If hFM2 <> 0 Then Exit Sub
        MB.OpenFileName = FileName
        Dim Lines() As String = IO.File.ReadAllLines(FileName)
        If Lines.Length = 0 Then Exit Sub
        Form2.KifuArray = Lines
        Form2.Show()
        Form2.ResetKifu()
    End Sub

    Private Sub ExitMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitMenu.Click
        Me.Close()
    End Sub

    Private Sub ListenMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListenMenu.Click
        Dim Addr As String = CS.SetListenSock(New Integer() {PORTNO, 0}, ListenSock)
        If Addr <> "" Then StatusLabel.Text = "対局待ち " & Addr
    End Sub

    Private Sub ConnectMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConnectMenu.Click
        If CS.MySock <> 0 Then Exit Sub
        CS.SetClient(PORTNO, AdrBox.Text)
        CS.AdrFileSave(ADRFILE, AdrBox.Text)
        StatusLabel.Text = "接続中 " & AdrBox.Text
    End Sub

    Private Sub SendStartMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SendStartMenu.Click
        ' In the tests the peer ends up with this board reversed character by character and the
        ' opposite colour, which only the SYOUGI_MSG5 branch of RecvKoma sets.
        CS.SendStartData(MB.GetBanDataRev())
    End Sub

    Private Sub CloseMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseMenu.Click
        CS.CloseSock()
        StatusLabel.Text = "切断"
    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Select Case m.Msg
            Case 2065       '自分の一手
                CS.SendStartData(MB.SendKomaData)
            Case 2064       'ソケットイベント
                ' WinSock's async-select message carries the socket in wParam, the event code in
                ' the low word of lParam and the error code in the high word.
                SockEvent(m.WParam.ToInt32, CS.LWORD(m.LParam.ToInt32), CS.HWORD(m.LParam.ToInt32))
        End Select
        MyBase.WndProc(m)
    End Sub

    Private Sub SockEvent(ByVal Sock As Integer, ByVal FD As Integer, ByVal Err As Integer)
        Dim SInfo As sockaddr
        Select Case FD
            Case 8      'FD_ACCEPT
                ' The accepted socket becomes the game connection and is registered for read (1)
                ' and close (32) events.
                CS.MySock = accept(Sock, SInfo, 16)
                CS.WSelect(CS.MySock, 1 Or 32)
                StatusLabel.Text = "接続 " & CS.AdToIP(CS.GetHisIP(CS.MySock))
            Case 16     'FD_CONNECT
                If Err <> 0 Then
                    StatusLabel.Text = "接続できません (" & Err & ")"
                    ' Closing after a failed connect lets ConnectMenu try again; the tests expect
                    ' MySock back at 0 after error 10061.
                    CS.CloseSock()
                Else
                    CS.WSelect(CS.MySock, 1 Or 32)
                    StatusLabel.Text = "接続 " & AdrBox.Text
                End If
            Case 1      'FD_READ
                RecvKoma()
            Case 32     'FD_CLOSE
                CS.CloseSock()
                StatusLabel.Text = "切断"
        End Select
    End Sub

    Private Sub RecvKoma()
        Dim Dat As String = ""
        CS.RecvStartData(Dat)
        ' The message kind comes first; anything with fewer than three fields is dropped.
        Dim D() As String = Split(Dat, ":")
        If UBound(D) < 2 Then Exit Sub
        Select Case D(0)
            Case "SYOUGI_MSG2", "SYOUGI_MSG6"
                ' For SYOUGI_MSG6:<board>:1:2:1, TurnNo becomes 1, HisGetStone 2 and MyGetStone 1,
                ' so the sender's own count arrives as this side's HisGetStone.
                MB.KomaData = D(1)
                MB.TurnNo = D(2)
                MB.HisGetStone = D(3)
                If D(0) = "SYOUGI_MSG6" Then MB.MyGetStone = D(4)
                MB.BanSetting()
                MB.SoundOut(1)
                MB.FlashTitle(0, 3)
                ' While saving, each received position is appended as
                ' board,MyGetStone,HisGetStone, one line per move, which PlayKifu later reads
                ' back.
                If MB.fVSave Then
                    MB.SaveKomadata(MB.BanDataForSave & "," & MB.MyGetStone & "," & MB.HisGetStone)
                End If
            Case "SYOUGI_MSG5"
                MB.KomaData = D(1)
                MB.HisColor = D(2)
                ' Colours are 0 and 1, so this side takes the other one: HisColor 0 gives MyColor
                ' 1.
                MB.MyColor = 1 - MB.HisColor
                MB.StartBanSetting()
                MB.SetSide()
        End Select
    End Sub

End Class
