'IGO のテスト: 実際の Form1 を Mono と Xvfb で動かし、N passed, N failed を出力する
Module Tests
    ''' <summary>
    ''' Counted by Run; the exit code is 1 when any test failed.
    ''' </summary>
    Private Passed, Failed As Integer
    ''' <summary>
    ''' The application's default Form1, shared by every test, so later tests start from the state
    ''' earlier ones leave.
    ''' </summary>
    Private F As Form1

    <STAThread()>
    Sub Main()
        F = My_Form1()
        F.Show()
        Pump(300)
        Run("1 起動すると新しい盤が開く", AddressOf StartShowsNewBoard)
        Run("2 自分の石をドラッグして置く", AddressOf DragOwnStone)
        Run("3 取った石を数える", AddressOf CaptureStones)
        Run("4 相手の石場からのドラッグ", AddressOf DragHisStone)
        Run("5 CreateBan が盤を描く", AddressOf CreateBanPaints)
        Run("6 新規対局で盤と取った石が空になる", AddressOf NewGameClears)
        Run("7 一手ごとに棋譜を記録する", AddressOf RecordMoves)
        Run("8 棋譜を再生する", AddressOf ReplayKifu)
        ' Tests 10 to 12 depend on this one: 10 and 11 use its connection between F and B, and 12
        ' needs the address B saves when connecting.
        Run("9 二つの窓が 127.0.0.1 でつながる", AddressOf ConnectTwoCopies)
        Run("10 初期配置を送る", AddressOf SendStartPosition)
        Run("11 一手が相手の盤に届き、返事が戻る", AddressOf MovesTravel)
        Run("12 接続したアドレスを次の起動で出す", AddressOf AddressRemembered)
        Run("13 CSock 文字列", AddressOf CSockText)
        Run("14 CSock 映像フレーム", AddressOf CSockVideo)
        Run("15 CSock 音声ブロック", AddressOf CSockWave)
        Run("16 CSock 音声サーバパケット", AddressOf CSockWaveServer)
        Run("17 CSock アドレスの関数", AddressOf CSockHelpers)
        If B IsNot Nothing Then B.Close()
        F.Close()       '閉じずに終わると Mono の終了処理が ToolStripTextBox で落ちる
        Console.WriteLine(Passed & " passed, " & Failed & " failed")
        Environment.Exit(If(Failed = 0, 0, 1))
    End Sub

    Private Function My_Form1() As Form1
        Return IGO.My.MyProject.Forms.Form1
    End Function

    ''' <summary>
    ''' A test fails by throwing, usually from Check; the message is printed after FAIL and the
    ''' name, and the next test still runs.
    ''' </summary>
    Private Sub Run(ByVal Name As String, ByVal Test As Action)
        Try
            Test()
            Passed += 1
            Console.WriteLine("ok   " & Name)
        Catch ex As Exception
            Failed += 1
            Console.WriteLine("FAIL " & Name & ": " & ex.Message)
        End Try
    End Sub

    Private Sub Check(ByVal Cond As Boolean, ByVal What As String)
        If Not Cond Then Throw New Exception(What)
    End Sub

    ''' <summary>
    ''' Runs the message loop for at least ms milliseconds so WinSock and window messages reach
    ''' WndProc, sleeping 5 ms between passes.
    ''' </summary>
    Private Sub Pump(ByVal ms As Integer)
        Dim Until As Date = Now.AddMilliseconds(ms)
        Do
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        Loop While Now < Until
    End Sub

    ''' <summary>
    ''' The condition is tested before each pump, so one that already holds returns at once; after 5
    ''' seconds Check throws "timed out: " with the description.
    ''' </summary>
    Private Sub WaitFor(ByVal Cond As Func(Of Boolean), ByVal What As String)
        Dim Until As Date = Now.AddSeconds(5)
        Do Until Cond()
            Check(Now < Until, "timed out: " & What)
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        Loop
    End Sub

    'マウス操作はフォームの OnMouseXxx を通す（Handles で結ばれたイベントが走る）
    Private Sub Mouse(ByVal Frm As Form, ByVal What As String, ByVal X As Integer, ByVal Y As Integer)
        ' What is MouseDown, MouseMove or MouseUp; the arguments carry the left button, one click
        ' and zero wheel delta.
        GetType(Control).GetMethod("On" & What, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic) _
            .Invoke(Frm, New Object() {New MouseEventArgs(MouseButtons.Left, 1, X, Y, 0)})
    End Sub

    Private Sub Drag(ByVal Frm As Form1, ByVal From As Point, ByVal X As Integer, ByVal Y As Integer)
        Mouse(Frm, "MouseDown", From.X, From.Y)
        Mouse(Frm, "MouseMove", (From.X + X) \ 2, (From.Y + Y) \ 2)
        Mouse(Frm, "MouseUp", X, Y)
    End Sub

    Private Function MyBox(ByVal Frm As Form1) As Point
        ' Just inside this side's tray, which MakeBan places at x 570 and y BanY.
        Return New Point(575, Frm.MB.BanY + 5)
    End Function

    ''' <summary>
    ''' Near the other side's tray at (10, 543); drops from here use HisColor.
    ''' </summary>
    Private ReadOnly HisBox As New Point(20, 550)

    '碁盤の交点 (i, j) に落とす
    Private Sub DropAt(ByVal Frm As Form1, ByVal From As Point, ByVal i As Integer, ByVal j As Integer)
        ' With BanX 60, BanY 50 and 27-pixel cells, (3, 4) is released at (141, 158).
        Drag(Frm, From, Frm.MB.BanX + i * Frm.MB.KomaBanWidth, Frm.MB.BanY + j * Frm.MB.KomaBanHeight)
    End Sub

    Private Function At(ByVal Frm As Form1, ByVal i As Integer, ByVal j As Integer) As String
        ' One character per point, row by row: (i, j) is index j × 19 + i, with "2" marking an
        ' empty point and "0" and "1" the colours.
        Return Frm.MB.BanDataForSave.Substring(j * 19 + i, 1)
    End Function

    '"i,j,c;..." の石を置いた盤にする
    Private Sub SetBoard(ByVal Frm As Form1, ByVal Stones As String)
        ' Starts from 361 empty points; "1,1,1;0,1,0" would set index 20 to "1" and index 19 to
        ' "0", and MakeBanData then rebuilds the board from KomaData.
        Dim B() As Char = New String("2"c, 361).ToCharArray
        For Each S As String In Split(Stones, ";")
            Dim P() As String = Split(S, ",")
            B(CInt(P(1)) * 19 + CInt(P(0))) = P(2)
        Next
        Frm.MB.KomaData = New String(B)
        Frm.MB.MakeBanData()
    End Sub

    Private Sub NewGame(ByVal Frm As Form1)
        Frm.NewGameMenu.PerformClick()
    End Sub

    Private Sub StartShowsNewBoard()
        Check(F.Visible AndAlso F.MB.BanForm Is F, "main window not shown with the board")
        Check(F.MB.BanDataForSave = New String("2"c, 361), "board not empty")
        Check(F.ClientSize.Width >= 602 AndAlso F.ClientSize.Height >= 575, "window too small: " & F.ClientSize.ToString)
    End Sub

    Private Sub DragOwnStone()
        NewGame(F)
        DropAt(F, MyBox(F), 3, 4)
        Check(At(F, 3, 4) = CStr(F.MB.MyColor), "stone not placed")
        Dim Msg() As String = Split(F.MB.SendKomaData, ":")
        Check(Msg(0) = "SYOUGI_MSG2" AndAlso Msg(1).Length = 361, "message: " & Msg(0))
        ' The sent board is rotated 180°: (3, 4) moves to (15, 14), index 14 × 19 + 15 = 281,
        ' where it is marked "9" instead of its colour.
        Check(Msg(1).Substring((18 - 4) * 19 + (18 - 3), 1) = "9", "9 mark not on the rotated board")
        Check(Msg(1).Replace("2", "") = "9" AndAlso Msg(2) = "1", "rotated board or turn wrong")
        Dim Before As String = F.MB.BanDataForSave
        DropAt(F, MyBox(F), 3, 4)                        '石のある点
        Drag(F, MyBox(F), 300, 580)                       '盤の外
        Check(F.MB.BanDataForSave = Before, "a stone was placed on an occupied point or off the board")
        '受け付ける範囲の端は 0 と 18 に丸まる
        Dim Area As Integer = F.MB.KomaBanWidth >> 1
        ' With Area 13 these releases fall at (47, 37) and (559, 549), the corners of DragArea.
        Drag(F, MyBox(F), F.MB.BanX - Area, F.MB.BanY - Area)
        Drag(F, MyBox(F), F.MB.BanX + F.MB.BanWidth + Area, F.MB.BanY + F.MB.BanHeight + Area)
        Check(At(F, 0, 0) = "0" AndAlso At(F, 18, 18) = "0", "edge drops not mapped to the corners")
    End Sub

    Private Sub CaptureStones()
        NewGame(F)
        '一つの石
        SetBoard(F, "1,1,1;0,1,0;2,1,0;1,0,0")
        ' (1, 2) fills the last free neighbour of the "1" stone at (1, 1).
        DropAt(F, MyBox(F), 1, 2)
        Check(At(F, 1, 1) = "2" AndAlso F.MB.MyGetStone = 1, "single stone not taken")
        '二方向から届く一つのグループは一度だけ数える
        SetBoard(F, "5,5,1;6,5,1;6,6,1;5,4,0;6,4,0;4,5,0;7,5,0;7,6,0;6,7,0")
        ' (5, 6) touches the group at both (5, 5) and (6, 6); its three stones add to the earlier
        ' 1, giving 4.
        DropAt(F, MyBox(F), 5, 6)
        Check(At(F, 5, 5) = "2" AndAlso At(F, 6, 5) = "2" AndAlso At(F, 6, 6) = "2", "group not taken")
        Check(F.MB.MyGetStone = 4, "group counted wrong: " & F.MB.MyGetStone)
        '隅の石（添字 19 は盤の外）
        SetBoard(F, "18,18,1;17,18,0")
        ' On the board, (18, 18) has only (17, 18) and (18, 17) as neighbours, so this drop takes
        ' it and the count becomes 5.
        DropAt(F, MyBox(F), 18, 17)
        Check(At(F, 18, 18) = "2" AndAlso F.MB.MyGetStone = 5, "corner stone not taken")
        '呼吸点が残れば取らない
        SetBoard(F, "10,10,1;11,10,1;9,10,0;10,9,0")
        ' (11, 9), (12, 10) and (11, 11) stay free, so nothing is taken and the count stays 5.
        DropAt(F, MyBox(F), 10, 11)
        Check(At(F, 10, 10) = "1" AndAlso F.MB.MyGetStone = 5, "a group with a liberty was taken")
    End Sub

    Private Sub DragHisStone()
        NewGame(F)
        Dim Sent As String = F.MB.SendKomaData
        SetBoard(F, "1,1,0;0,1,1;2,1,1;1,0,1")
        ' Surrounded by "1" stones, the "0" at (1, 1) is taken by the other side's drop, so only
        ' HisGetStone grows.
        DropAt(F, HisBox, 1, 2)
        Check(At(F, 1, 2) = CStr(F.MB.HisColor), "his stone not placed")
        Check(At(F, 1, 1) = "2" AndAlso F.MB.HisGetStone = 1 AndAlso F.MB.MyGetStone = 0, "his capture not counted")
        Check(F.MB.SendKomaData = Sent, "his stone was sent")
        DropAt(F, MyBox(F), 5, 5)
        Check(At(F, 5, 5) = CStr(F.MB.MyColor), "the next own drag is not MyColor")
    End Sub

    Private Function Shot(ByVal Ctl As Control) As Bitmap
        ' Copies what is on the screen, so the control must be shown and not covered when this
        ' runs.
        Dim Bmp As New Bitmap(Ctl.ClientSize.Width, Ctl.ClientSize.Height)
        Using G As Graphics = Graphics.FromImage(Bmp)
            G.CopyFromScreen(Ctl.PointToScreen(Point.Empty), Point.Empty, Bmp.Size)
        End Using
        Return Bmp
    End Function

    '盤の中ほどの横一列で黒い線を数え、升目・星・枠の色を確かめる
    Private Sub CheckBoard(ByVal Bmp As Bitmap, ByVal MB As MakeBan)
        ' Halfway between the fifth and sixth lines, y = 50 + 108 + 13 = 171 with this layout,
        ' while x runs from 57 to 549 and each change from light to dark counts one vertical line.
        Dim Y As Integer = MB.BanY + MB.KomaBanHeight * 4 + MB.KomaBanHeight \ 2
        Dim Lines As Integer, Dark As Boolean
        For X As Integer = MB.BanX - 3 To MB.BanX + MB.BanWidth + 3
            Dim D As Boolean = Bmp.GetPixel(X, Y).GetBrightness < 0.2
            If D And Not Dark Then Lines += 1
            Dark = D
        Next
        Check(Lines = 19, "lines counted: " & Lines)
        Dim Cell As Color = Bmp.GetPixel(MB.BanX + MB.KomaBanWidth \ 2, Y)
        Check(Cell.ToArgb = MB.BanColor.ToArgb, "cell colour " & Cell.ToString)
        ' (143, 133), two pixels right of and below intersection (3, 3), must be dark.
        Check(Bmp.GetPixel(MB.BanX + 3 * MB.KomaBanWidth + 2, MB.BanY + 3 * MB.KomaBanHeight + 2).GetBrightness < 0.2, "no star point")
    End Sub

    Private Sub CreateBanPaints()
        NewGame(F)
        Pump(200)
        ' The first overload draws on the main form, and the second draws into a PictureBox on a
        ' form placed at the screen origin so that its pixels can be copied.
        F.MB.CreateBan(19)
        CheckBoard(Shot(F), F.MB)
        Using Frm As New Form With {.ClientSize = New Size(620, 600), .StartPosition = FormStartPosition.Manual, .Location = New Point(0, 0)}
            Dim PB As New PictureBox With {.Dock = DockStyle.Fill}
            Frm.Controls.Add(PB)
            Frm.Show()
            Pump(300)
            F.MB.CreateBan(PB, 19)
            CheckBoard(Shot(PB), F.MB)
        End Using
        F.Activate()
    End Sub

    ''' <summary>
    ''' Shared by tests 7, 8 and 11; StartSave deletes it before each recording.
    ''' </summary>
    Private ReadOnly Kifu As String = IO.Path.Combine(IO.Path.GetTempPath(), "igo-test-kifu.txt")

    Private Sub NewGameClears()
        SetBoard(F, "1,1,1;0,1,0;2,1,0;1,0,0")
        DropAt(F, MyBox(F), 1, 2)
        F.MB.HisGetStone = 3
        Check(F.MB.MyGetStone > 0, "nothing taken before the new game")
        NewGame(F)
        Check(F.MB.BanDataForSave = New String("2"c, 361), "board not empty")
        Check(F.MB.MyGetStone = 0 AndAlso F.MB.HisGetStone = 0, "captures not reset")
    End Sub

    Private Sub RecordMoves()
        NewGame(F)
        IO.File.WriteAllText(Kifu, "an old game" & vbCrLf)
        F.StartSave(Kifu)
        DropAt(F, MyBox(F), 3, 3)
        ' The drop from HisBox is recorded too, giving the second line.
        DropAt(F, HisBox, 15, 15)
        F.MB.fVSave = False
        Dim Lines() As String = IO.File.ReadAllLines(Kifu)
        Check(Lines.Length = 2, "lines: " & Lines.Length)
        ' Each line is board,MyGetStone,HisGetStone; nothing was captured, so both counts are 0.
        Check(Lines(1) = F.MB.BanDataForSave & ",0,0", "second line is not the board with both counts")
        Dim First() As String = Split(Lines(0), ",")
        ' The first line holds only the (3, 3) stone, at index 3 × 19 + 3 = 60, in colour 0.
        Check(First(0).Replace("2", "") = "0" AndAlso First(0).Substring(3 * 19 + 3, 1) = "0", "first line is not the first move")
    End Sub

    Private Sub ReplayKifu()
        NewGame(F)
        F.StartSave(Kifu)
        DropAt(F, MyBox(F), 1, 1)
        DropAt(F, MyBox(F), 2, 2)
        ' Changed before the third drop, so only the third line carries 7 and the replay of counts
        ' is checked.
        F.MB.HisGetStone = 7
        DropAt(F, MyBox(F), 3, 3)
        F.MB.fVSave = False
        Dim Lines() As String = IO.File.ReadAllLines(Kifu)
        NewGame(F)
        F.PlayKifu(Kifu)
        Pump(200)
        Dim K As Form2 = IGO.My.MyProject.Forms.Form2
        Dim Shows = Sub(N As Integer, What As String)
                        Dim D() As String = Split(Lines(N), ",")
                        Check(K.Label1.Text = "第  " & (N + 1) & " 手/全 3 手", What & ": label " & K.Label1.Text)
                        Check(F.MB.BanDataForSave = D(0) AndAlso F.MB.MyGetStone = D(1) AndAlso F.MB.HisGetStone = D(2), What & ": board")
                    End Sub
        Check(F.hFM2 = K.Handle.ToInt32, "hFM2 not set")
        Shows(0, "open")
        ' On the first line only Button2, used here as next, is enabled.
        Check(Not K.Button1.Enabled AndAlso Not K.Button3.Enabled AndAlso K.Button2.Enabled, "buttons at move 1")
        K.Button2.PerformClick()
        Shows(1, "next")
        K.Button4.PerformClick()
        Shows(2, "last")
        Check(Not K.Button2.Enabled AndAlso Not K.Button4.Enabled, "buttons at the last move")
        K.Button1.PerformClick()
        Shows(1, "previous")
        K.Button3.PerformClick()
        Shows(0, "first")
        K.TrackBar1.Value = 2
        ' Setting Value raises no Scroll event, so OnScroll is invoked by reflection to jump to
        ' the third line.
        GetType(TrackBar).GetMethod("OnScroll", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(K.TrackBar1, New Object() {EventArgs.Empty})
        Shows(2, "slider")
        F.PlayKifu(Kifu)                '開いている間は二つ目を開かない
        Check(IGO.My.MyProject.Forms.Form2 Is K AndAlso K.Label1.Text.StartsWith("第  3 手"), "Form2 opened again")
        ' After Button5 the form is expected to have cleared hFM2 to 0, so another record can be
        ' opened.
        K.Button5.PerformClick()
        Pump(100)
        Check(F.hFM2 = 0, "hFM2 not cleared")
        F.StartSave(Kifu)               '一手だけの棋譜
        DropAt(F, MyBox(F), 4, 4)
        F.MB.fVSave = False
        F.PlayKifu(Kifu)
        K = IGO.My.MyProject.Forms.Form2
        Check(Not (K.Button1.Enabled Or K.Button2.Enabled Or K.Button3.Enabled Or K.Button4.Enabled), "buttons on a one-move record")
        K.Close()
        Pump(100)
    End Sub

    Private B As Form1      'もう一つの窓（接続する側）

    Private Function FreePort() As Integer
        ' Port 0 lets the system choose a free port, which is read and released at once, so
        ' nothing listens there afterwards.
        Dim L As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        L.Start()
        FreePort = CType(L.LocalEndpoint, Net.IPEndPoint).Port
        L.Stop()
    End Function

    Private Function NewWindow() As Form1
        ' A separate Form1 instance with its own MakeBan, CSock and WinSock start-up, unlike the
        ' default F.
        NewWindow = New Form1
        NewWindow.Show()
        Pump(200)
    End Function

    Private Sub ConnectTwoCopies()
        Dim C As Form1 = NewWindow()
        C.CS.SetClient(FreePort(), "localhost")       '名前で、誰も待っていないポートへ
        ' 10061 is WinSock's connection-refused code, delivered as the error word of FD_CONNECT.
        WaitFor(Function() C.StatusLabel.Text.StartsWith("接続できません (10061)"), "refused connect reported")
        Check(C.CS.MySock = 0, "refused socket left open")
        C.Close()
        ' Removed so that test 12 passes only if B's connect below saves the address again.
        IO.File.Delete(IO.Path.Combine(Application.StartupPath, "ADR.TXT"))
        F.ListenMenu.PerformClick()
        Check(F.StatusLabel.Text.StartsWith("対局待ち ") AndAlso F.ListenSock(0) <> 0, "not waiting: " & F.StatusLabel.Text)
        B = NewWindow()
        B.AdrBox.Text = "127.0.0.1"
        B.ConnectMenu.PerformClick()
        ' F's text comes from FD_ACCEPT with the peer IP, and B's from FD_CONNECT with
        ' AdrBox.Text.
        WaitFor(Function() F.StatusLabel.Text = "接続 127.0.0.1" AndAlso B.StatusLabel.Text = "接続 127.0.0.1", "both connected")
        Check(F.CS.MySock <> 0 AndAlso B.CS.MySock <> 0, "sockets not kept")
    End Sub

    Private Sub SendStartPosition()
        NewGame(F)
        NewGame(B)
        SetBoard(F, "3,4,0;10,2,1")
        ' The board reversed character by character is the board rotated 180°: index 79 for (3, 4)
        ' becomes 360 − 79 = 281.
        Dim Expected As String = StrReverse(F.MB.BanDataForSave)
        F.SendStartMenu.PerformClick()
        WaitFor(Function() B.MB.BanDataForSave = Expected, "start position received")
        Check(B.MB.MyColor = 1 AndAlso B.MB.HisColor = 0, "colours not taken over")
    End Sub

    Private Sub MovesTravel()
        F.StartSave(Kifu)
        ' Preset counts must reach F swapped, as HisGetStone 2 and MyGetStone 1; B's drop at (5,
        ' 6) shows on F at (13, 12).
        B.MB.MyGetStone = 2
        B.MB.HisGetStone = 1
        DropAt(B, MyBox(B), 5, 6)
        Check(B.MB.SendKomaData.StartsWith("SYOUGI_MSG6:"), "first move with MyColor 1 is not MSG6")
        WaitFor(Function() At(F, 13, 12) = "1", "move received")
        Check(F.MB.fCross AndAlso F.MB.TurnNo = 1, "cross or turn not set")
        Check(F.MB.HisGetStone = 2 AndAlso F.MB.MyGetStone = 1, "capture counts not carried")
        DropAt(F, MyBox(F), 0, 0)
        WaitFor(Function() At(B, 18, 18) = "0", "reply received")
        Check(B.MB.fCross AndAlso B.MB.TurnNo = 2 AndAlso B.MB.HisGetStone = 1, "reply's turn or count wrong")
        ' B's own stone and F's start stone, rotated from (3, 4) to (15, 14), must survive the
        ' reply.
        Check(At(B, 5, 6) = "1" AndAlso At(B, 15, 14) = "0", "B's board lost stones")
        F.MB.fVSave = False
        Check(IO.File.ReadAllLines(Kifu).Length = 2, "record does not hold both sides' moves")
    End Sub

    Private Sub AddressRemembered()
        Dim Cwd As String = CurDir()
        ChDir(IO.Path.GetTempPath())        '起動したフォルダの外から始める
        ' D must still offer the address B saved in test 9, even when started from another folder.
        Dim D As Form1 = NewWindow()
        ChDir(Cwd)
        Check(D.AdrBox.Text = "127.0.0.1", "address offered: " & D.AdrBox.Text)
        D.Close()
    End Sub

    '同期ソケットのループバック対
    Private Sub SockPair(ByRef S1 As Integer, ByRef S2 As Integer)
        Dim Adr As sockaddr
        ' AF_INET on a free loopback port; Socket(2, 1, 0) is a TCP stream socket.
        Adr.sin_family = 2
        Adr.sin_port = htons(FreePort())
        Adr.sin_addr = inet_addr("127.0.0.1")
        Adr.sin_zero = ""
        Dim L As Integer = Socket(2, 1, 0)
        Check(bind(L, Adr, 16) = 0 AndAlso listen(L, 1) = 0, "listen failed")
        S1 = Socket(2, 1, 0)
        Check(connect(S1, Adr, 16) = 0, "connect failed")
        ' The backlog holds the pending connection, so connect returns before accept; the listener
        ' is closed once the server end is taken.
        S2 = accept(L, Adr, 16)
        closesocket(L)
    End Sub

    Private Function Bytes(ByVal N As Integer, ByVal Seed As Integer) As Byte()
        Dim D(N - 1) As Byte
        For i As Integer = 0 To N - 1
            ' Values stay below 251, so never 255, and the 255 markers checked in test 14 cannot
            ' come from the data; Seed 1 gives 1, 8, 15, and so on.
            D(i) = CByte((i * 7 + Seed) Mod 251)
        Next
        Return D
    End Function

    Private Function Same(ByVal A() As Byte, ByVal AFrom As Integer, ByVal B() As Byte, ByVal N As Integer) As Boolean
        For i As Integer = 0 To N - 1
            If A(AFrom + i) <> B(i) Then Return False
        Next
        Return True
    End Function

    Private Sub CSockText()
        Dim S1, S2 As Integer
        SockPair(S1, S2)
        Dim C1 As New CSock, C2 As New CSock, R As String = ""
        ' The explicit-socket form is checked first with non-ASCII text, then the MySock form with
        ' plain text.
        C1.SendStartDataSock(S1, "SYOUGI_MSG5:碁盤:0:END")
        C2.RecvStartDataSock(S2, R)
        Check(R = "SYOUGI_MSG5:碁盤:0:END", "Sock form gave " & R.Length & " characters")
        C1.MySock = S1
        C2.MySock = S2
        C1.SendStartData("abc")
        C2.RecvStartData(R)
        Check(R = "abc", "MySock form gave " & R.Length & " characters")
        closesocket(S1)
        closesocket(S2)
    End Sub

    Private Sub CSockVideo()
        Dim S1, S2 As Integer
        SockPair(S1, S2)
        Dim C1 As New CSock, C2 As New CSock, Buf(99) As Byte
        Dim Frame() As Byte = Bytes(12, 1)
        ' A 12-byte frame with length 10: the receiver must hold the 10 data bytes followed by two
        ' 255 bytes and set FLG.
        C1.SendDCTVideoDataSock(S1, Frame, 10, 0)
        C2.RecvVideoDataSock(S2, Buf)
        Check(C2.FLG AndAlso Same(Buf, 0, Frame, 10) AndAlso Buf(10) = 255 AndAlso Buf(11) = 255, "Sock form frame")
        C1.MySock = S1
        C2.MySock = S2
        C2.FLG = False
        Frame = Bytes(22, 5)
        C1.SendDCTVideoData(Frame, 20, 0)
        C2.RecvVideoData(Buf)
        Check(C2.FLG AndAlso Same(Buf, 0, Frame, 20) AndAlso Buf(21) = 255, "MySock form frame")
        Dim U As Integer = Socket(2, 1, 0)      'つながっていないソケット: send の -1 で送るのをやめる
        C1.SendDCTVideoDataSock(U, Frame, 20, 0)
        C1.MySock = U
        C1.SendDCTVideoData(Frame, 20, 0)
        closesocket(U)
        closesocket(S1)
        closesocket(S2)
    End Sub

    Private Sub CSockWave()
        Dim S1, S2 As Integer
        SockPair(S1, S2)
        Dim C1 As New CSock, C2 As New CSock, WOut(1499) As Byte
        Dim Wave() As Byte = Bytes(1500, 3)
        C1.SendWaveDataSock(S1, Wave)
        ' Called up to ten times until FWG reports a whole 1500-byte block.
        For i As Integer = 1 To 10
            If Not C2.FWG Then C2.RecvWaveDataSock(S2, WOut)
        Next
        Check(C2.FWG AndAlso Same(WOut, 0, Wave, 1500), "Sock form block")
        C1.MySock = S1
        C2.MySock = S2
        C2.FWG = False
        Wave = Bytes(1500, 9)
        C1.SendWaveData(Wave)
        For i As Integer = 1 To 10
            If Not C2.FWG Then C2.RecvWaveData(WOut)
        Next
        Check(C2.FWG AndAlso Same(WOut, 0, Wave, 1500), "MySock form block")
        Dim U As Integer = Socket(2, 1, 0)      'つながっていないソケット
        C1.SendWaveDataSock(U, Wave)
        C1.MySock = U
        C1.SendWaveData(Wave)
        closesocket(U)
        closesocket(S1)
        closesocket(S2)
    End Sub

    Private Function RecvAll(ByVal S As Integer, ByVal N As Integer) As Byte()
        Dim Buf(N - 1) As Byte, Got As Integer
        Do While Got < N
            ' One recv on a stream socket may return fewer bytes than asked; 0 for a closed peer
            ' or -1 for an error fails the test.
            Dim R As Integer = Recv(S, Buf(Got), N - Got, 0)
            Check(R > 0, "recv failed")
            Got += R
        Loop
        Return Buf
    End Function

    Private Sub CSockWaveServer()
        Dim S1, S2 As Integer
        SockPair(S1, S2)
        Dim C1 As New CSock
        Dim Wave() As Byte = Bytes(1500, 4)
        ' Expected on the wire: the two header bytes 3 and 4, then the 1500 data bytes, 1502 in
        ' all.
        C1.SendWaveServerSock(S1, Wave, 3, 4)
        Dim P() As Byte = RecvAll(S2, 1502)
        Check(P(0) = 3 AndAlso P(1) = 4 AndAlso Same(P, 2, Wave, 1500), "Sock form packet")
        C1.MySock = S1
        C1.SendWaveServer(Wave, 200, 7)
        P = RecvAll(S2, 1502)
        Check(P(0) = 200 AndAlso P(1) = 7 AndAlso Same(P, 2, Wave, 1500), "MySock form packet")
        closesocket(S1)
        closesocket(S2)
    End Sub

    Private Sub CSockHelpers()
        Dim C As New CSock
        Check(C.AdToIP(inet_addr("10.1.2.3")) = "10.1.2.3", "AdToIP")
        Check(C.GetMyLocalIPString(inet_addr("10.1.2.3")) = "10.1.2.3", "GetMyLocalIPString")
        ' An event lParam of 10061 × 65536 + 16 splits into event 16 (FD_CONNECT) and error 10061.
        Check(C.LWORD(10061 * &H10000 + 16) = 16 AndAlso C.HWORD(10061 * &H10000 + 16) = 10061, "LWORD/HWORD of an event")
        ' LWORD sign-extends: &HFFFF gives -1, while &H7FFF stays 32767.
        Check(C.LWORD(&HFFFF) = -1 AndAlso C.LWORD(&H7FFF) = 32767, "LWORD sign")
    End Sub

End Module
