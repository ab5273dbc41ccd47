' Draws and plays a 19-by-19 Go board on a Windows form through GDI calls. The position is kept as
' one character per point in Ban: "0" and "1" are the two stone colours, "2" is empty, and "9"
' marks the opponent's last move in received data. hDCInitialize must run first: it takes the
' window DC and builds five memory DCs, where hMemhDC(2) is the base board, hMemhDC(0) the board
' with stones that Reban copies to the window, hMemhDC(1) a scratch frame, and hMemhDC(3) a strip
' of stone images. A move runs through StartDrag, MouseDrag, EndDrag and SetStone, which snaps the
' drop to an intersection, draws the stone, removes captured groups through SenseBan's depth-first
' search, and builds SendKomaData with the board turned 180 degrees. Loaded or received positions
' arrive as the 361-character KomaData string and go through MakeBanData and SetBanStone, which
' repaint every stone over the base board.
Partial Public Class MakeBan

    ''' <summary>
    ''' Number of stone bitmaps LoadSideGoIshi loads; image i goes to strip slot i + 1 of
    ''' hMemhDC(3).
    ''' </summary>
    Private Const KomaNum As Integer = 2
    ''' <summary>
    ''' DragKoma fills the floating stone's background with this colour, and the blended corner
    ''' pixel then becomes the TransparentBlt key.
    ''' </summary>
    Private Const BColor As UInt32 = &H63AAD6      'バックカラー

    Public BanX As Integer
    Public BanY As Integer

    Public BanColor As Color        '碁盤の色
    ''' <summary>
    ''' Holds 361 characters row by row: character j * 19 + i + 1 (counted from 1) is point (i, j),
    ''' so Ban(3, 1) is character 23.
    ''' </summary>
    Public KomaData As String       '碁石データ
    Public KomaWidth As Integer 'コマの幅
    Public KomaHeight As Integer    'コマの高さ
    Public KomaBanWidth As Integer  'コマ盤の幅
    Public KomaBanHeight As Integer 'コマ盤の高さ
    Public BanWidth As Integer      '碁盤の幅
    Public BanHeight As Integer     '碁盤の高さ

    Public fTurn As Boolean     '先手・後手判断フラグ
    Public fVSave As Boolean    '１手ごとの保存フラグ
    Public hDC As Integer
    Public BanForm As Form
    Public SenteGote As String 'イシバの先手後手（0=先手）
    Public TurnNo As Integer   'ターンNo
    Public fGameStart As Boolean    'ゲームスタートフラグ
    Public MyTurn As Boolean
    Public SendKomaData As String 'リモート対局のため、相手へ送る碁石データ

    Public SaveFileName As String   '保存ファイル名
    Public OpenFileName As String   '開くファイル名

    ''' <summary>
    ''' Grid position of the point that arrived as "9"; DrawCross marks it while fCross is True.
    ''' </summary>
    Private NewSet As WIN32API.POINTAPI 'ひとつまえのセットイシ
    Private FWidth As Integer   'ウィンドウの幅
    Private FHeight As Integer  'ウィンドウの高さ
    Private hWnd As Integer     'ウィンドウハンドル
    ''' <summary>
    ''' Slot 0 of the hMemhDC(3) strip is scratch for the floating stone, and slots 1 and 2 hold
    ''' colours 0 and 1, so colour c is read at x = (c + 1) * KomaWidth.
    ''' </summary>
    Private hMemhDC() As Integer    'バックグラウンドの描画コンテクスト
    Private WhiteColor As UInt32
    Private Alpha As Integer    '透過率(0～255)
    Private BCL As Integer  'バックカラー

    Public KomaName() As String 'コマ画像のファイル名
    '自分・相手のカラー番号（先手）
    Public MyColor As Integer
    Public HisColor As Integer
    Public MyOnly As Boolean    '自分の石のみドラッグ

    Public fCross As Boolean    'セットイシの＋マーク

    ''' <summary>
    ''' Indexed (column, row). The values are strings compared with numbers through VB's implicit
    ''' conversion, so Ban(i, j) = 2 is true for "2".
    ''' </summary>
    Private Ban(,) As String
    Private RevBan(,) As String  '反転盤
    ''' <summary>
    ''' Marks the stones of the group currently being walked by SenseRound.
    ''' </summary>
    Private Ban1(,) As Integer  '開放判定用
    ''' <summary>
    ''' Union of all groups found without a liberty for the current move; GetStone removes these
    ''' points.
    ''' </summary>
    Private Ban2(,) As Integer  'セット石データ（検査用ワーク）

    ''' <summary>
    ''' Four digit pairs, each read as digit - 1 into a column offset and a row offset: "10" gives
    ''' (0, -1), "21" gives (1, 0), "12" gives (0, 1) and "01" gives (-1, 0), which are up, right,
    ''' down and left.
    ''' </summary>
    Private Const ULRD As String = "10211201"
    ''' <summary>
    ''' Vertical offset in pixels between the upper and lower pairs of side stones.
    ''' </summary>
    Private Const BanCenter As Integer = 250
    ''' <summary>
    ''' Stores a point in a Size: Width is x and Height is y.
    ''' </summary>
    Private MyIshiba As Size        '自分の石場
    Private HisIshiba As Size       '相手の石場
    Private DragArea As Rectangle  'ドラッグエリア
    Private HisDragFlag As Boolean  '相手のコマドラッグフラグ
    Private fBanCreated As Boolean
    Private fNoSound As Boolean
    Public MyGetStone As Integer    '自分の取った石数
    Public HisGetStone As Integer   '相手の取った石数
    ''' <summary>
    ''' Stones taken by the latest SenseBan call; 0 when it took none.
    ''' </summary>
    Private GetS As Integer

    ''' <summary>
    ''' Must run before any other drawing, because every other method draws through hDC and hMemhDC.
    ''' The buffers are sized from FRM's size and from KomaWidth and KomaHeight as they stand after
    ''' GetBanSize.
    ''' </summary>
    Public Sub hDCInitialize(ByVal FRM As Form)
        BanForm = FRM
        hWnd = FRM.Handle.ToInt32
        FWidth = FRM.Width
        FHeight = FRM.Height
        hDC = WIN32API.GetDC(hWnd)
        GetBanSize()

        For i As Integer = 0 To 2
            CreateBackBan(FRM.Width, FRM.Height, hMemhDC(i))
        Next i
        ' The strip is three stones wide: one scratch slot plus one slot for each colour.
        CreateBackBan(KomaWidth * 3, KomaHeight, hMemhDC(3))
        '(hMemhDCのバックグラウンド変更)
        CreateBackBan(KomaWidth, KomaHeight, hMemhDC(4))
    End Sub

    'コマ盤生成
    Public Overridable Sub CreateBan(ByVal LNumber As Integer)

        Dim G As Graphics = BanForm.CreateGraphics()
        Dim W As Integer
        Dim H As Integer

        Dim Pn As New Pen(Color.Black, 2)
        Dim Bs As New SolidBrush(BanColor)

        G.FillRectangle(Bs, BanX, BanY, BanWidth, BanHeight)
        'ラインを描く
        For W = 1 To LNumber - 2
            G.DrawLine(Pens.Black, BanX, BanY + W * KomaBanHeight, BanX + BanWidth, BanY + W * KomaBanHeight)
            G.DrawLine(Pens.Black, BanX + W * KomaBanWidth, BanY, BanX + W * KomaBanWidth, BanY + BanHeight)
        Next W

        'くろぽちを描く
        For W = 3 To 15 Step 6
            For H = 3 To 15 Step 6
                G.FillEllipse(Brushes.Black, BanX + W * KomaBanWidth - 4, BanY + H * KomaBanHeight - 4, 8, 8)
            Next H
        Next W

        '枠をつける
        G.DrawRectangle(Pn, BanX, BanY, BanWidth, BanHeight)
        G.Dispose() : Pn.Dispose() : Bs.Dispose()

        LoadSideGoIshi()

    End Sub

    'コマ盤生成
    Public Sub CreateBan(ByVal PB As PictureBox, ByVal LNumber As Integer)

        ' Same drawing as the form version, but onto PB, so BanX and BanY are taken relative to
        ' the picture box.
        Dim G As Graphics = PB.CreateGraphics()
        Dim W As Integer
        Dim H As Integer

        Dim Pn As New Pen(Color.Black, 2)
        Dim Bs As New SolidBrush(BanColor)

        G.FillRectangle(Bs, BanX, BanY, BanWidth, BanHeight)
        'ラインを描く
        For W = 1 To LNumber - 2
            G.DrawLine(Pens.Black, BanX, BanY + W * KomaBanHeight, BanX + BanWidth, BanY + W * KomaBanHeight)
            G.DrawLine(Pens.Black, BanX + W * KomaBanWidth, BanY, BanX + W * KomaBanWidth, BanY + BanHeight)
        Next W

        'くろぽちを描く
        For W = 3 To 15 Step 6
            For H = 3 To 15 Step 6
                G.FillEllipse(Brushes.Black, BanX + W * KomaBanWidth - 4, BanY + H * KomaBanHeight - 4, 8, 8)
            Next H
        Next W

        '枠をつける
        G.DrawRectangle(Pn, BanX, BanY, BanWidth, BanHeight)
        G.Dispose() : Pn.Dispose() : Bs.Dispose()

        LoadSideGoIshi()

    End Sub

    '碁盤の初期化
    Public Sub InitIKoma()
        ' "2" is the empty marker, so this clears all 361 points; MakeBanData must run afterwards
        ' for Ban to follow.
        KomaData = New String("2"c, 361)    '碁石初期化
    End Sub

    Private Sub BlackEn(ByVal TargetDC As Integer, ByVal x As Integer, ByVal y As Integer, ByVal R As Integer)

        Dim hBrush As Integer
        Dim hPen As Integer

        ' Draws a filled circle of radius R centred at (x, y); R = 4 gives the 8-pixel star-point
        ' dot.
        hBrush = WIN32API.CreateSolidBrush(0) ' 塗りつぶされた内部の色を指定(黒)
        hPen = WIN32API.CreatePen(0, 1, 0)    ' ペンを指定(色は黒、太さは1ピクセル)

        WIN32API.SelectObject(TargetDC, hPen)     ' デバイスコンテキストにペンオブジェクトと内部オブジェクトを選択
        WIN32API.SelectObject(TargetDC, hBrush)

        '楕円を描く
        WIN32API.Ellipse(TargetDC, x - R, y - R, x + R, y + R)

        WIN32API.DeleteObject(hPen)
        WIN32API.DeleteObject(hBrush)

    End Sub

    Private Sub CreateIgoBan(ByVal TargetDC As Integer)      'バックグラウンドで作成

        Dim i As Integer
        Dim j As Integer
        Dim hBrush As Integer
        Dim hPen As Integer
        Dim T As WIN32API.POINTAPI

        ' Box always clears hMemhDC(0) rather than TargetDC; BanRefresh passes hMemhDC(0), so both
        ' name the same buffer there.
        Box(hMemhDC(0), 0, 0, FWidth, FHeight, WhiteColor, WhiteColor, 1)
        hBrush = WIN32API.CreateSolidBrush(BCL)         '塗りつぶされた内部の色を指定
        hPen = WIN32API.CreatePen(0, 2, 0)              'ペンを指定

        WIN32API.SelectObject(TargetDC, hPen)               'デバイスコンテキストにペンオブジェクトと内部オブジェクトを選択
        WIN32API.SelectObject(TargetDC, hBrush)

        WIN32API.Rectangle(TargetDC, BanX, BanY, BanX + BanWidth, BanY + BanHeight)  '四角形を描く
        hPen = WIN32API.CreatePen(0, 1, 0)      'ペンを指定
        WIN32API.DeleteObject(WIN32API.SelectObject(TargetDC, hPen))  'デバイスコンテキストにペンオブジェクトを選択し、外れた太いペンを解放

        '碁盤外枠内ライン作成
        For i = 1 To 17
            'コマ盤を区切る線を描く(縦線)
            WIN32API.MoveToEx(TargetDC, BanX + i * KomaBanWidth, BanY, T)
            WIN32API.LineTo(TargetDC, BanX + i * KomaBanWidth, BanY + BanHeight)
            '(横線)
            WIN32API.MoveToEx(TargetDC, BanX, BanY + i * KomaBanHeight, T)
            WIN32API.LineTo(TargetDC, BanX + BanWidth, BanY + i * KomaBanHeight)
        Next i

        WIN32API.DeleteObject(hPen)     '使い終わったペンを解放
        WIN32API.DeleteObject(hBrush)   '使い終わったブラシを解放

        For i = 3 To 15 Step 6  'くろぽちを描く
            For j = 3 To 15 Step 6
                '描画処理　BanX + i * Width, BanY + j * Height　に
                BlackEn(TargetDC, BanX + i * KomaBanWidth, BanY + j * KomaBanHeight, 4)
            Next j
        Next i

        ' The stones are loaded first so the four side copies read filled strip slots. The upper
        ' pair shows MyColor at MyIshiba and HisColor at HisIshiba; the lower pair, BanCenter
        ' pixels down, swaps the colours.
        LoadSideGoIshi()    'サイドにコマを表示
        WIN32API.BitBlt(hMemhDC(0), MyIshiba.Width, MyIshiba.Height, KomaWidth + 1, KomaHeight + 1, hMemhDC(3), (MyColor + 1) * KomaWidth, 0, SRCCOPY)
        WIN32API.BitBlt(hMemhDC(0), HisIshiba.Width, HisIshiba.Height, KomaWidth + 1, KomaHeight + 1, hMemhDC(3), (HisColor + 1) * KomaWidth, 0, SRCCOPY)
        WIN32API.BitBlt(hMemhDC(0), MyIshiba.Width, MyIshiba.Height + BanCenter, KomaWidth + 1, KomaHeight + 1, hMemhDC(3), (HisColor + 1) * KomaWidth, 0, SRCCOPY)
        WIN32API.BitBlt(hMemhDC(0), HisIshiba.Width, MyIshiba.Height + BanCenter, KomaWidth + 1, KomaHeight + 1, hMemhDC(3), (MyColor + 1) * KomaWidth, 0, SRCCOPY)

        ' hMemhDC(2) keeps this stone-free board as the base that SetBanStone and StartBanStone
        ' repaint from.
        WIN32API.BitBlt(hMemhDC(1), 0, 0, FWidth, FHeight, hMemhDC(0), 0, 0, SRCCOPY)         'Refresh用
        WIN32API.BitBlt(hMemhDC(2), 0, 0, FWidth, FHeight, hMemhDC(0), 0, 0, SRCCOPY)         'Refresh用

    End Sub

    Private Sub Box(ByVal TargetDC As Integer, ByVal X1 As Integer, ByVal Y1 As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal PColor As Integer, ByVal FillColor As Integer, ByVal Psize As Integer)
        Dim hBrush As Integer
        Dim hPen As Integer

        ' Rectangle's right and bottom edges are X1 + Width and Y1 + Height.
        hBrush = WIN32API.CreateSolidBrush(FillColor)   '塗りつぶされた内部の色を指定
        hPen = WIN32API.CreatePen(0, Psize, PColor)      'ペンを指定

        WIN32API.SelectObject(TargetDC, hPen)      'デバイスコンテキストにペンオブジェクトと内部オブジェクトを選択
        WIN32API.SelectObject(TargetDC, hBrush)

        WIN32API.Rectangle(TargetDC, X1, Y1, X1 + Width, Y1 + Height)    '四角形を描く

        WIN32API.DeleteObject(hPen)      '使い終わったペンを解放
        WIN32API.DeleteObject(hBrush)      '使い終わったブラシを解放

    End Sub

    '(バックグラウンド作成メソッド)
    Private Sub CreateBackBan(ByVal Width As Integer, ByVal Height As Integer, ByRef MemhDC As Integer)
        Dim hBit As Integer

        ' The new DC handle goes back through ByRef into the caller's hMemhDC slot. The compatible
        ' bitmap gives it a Width-by-Height surface in the window DC's format.
        MemhDC = WIN32API.CreateCompatibleDC(hDC)

        hBit = WIN32API.CreateCompatibleBitmap(hDC, Width, Height)
        WIN32API.SelectObject(MemhDC, hBit)
        WIN32API.DeleteObject(hBit)

    End Sub

    '盤のリフレッシュ
    Public Sub BanRefresh()

        ' When fBanCreated is False the back buffers are not built yet. NewBanSetting and SetGoishi
        ' set it False to force a full rebuild.
        If fBanCreated = True Then
            Reban()     'バックから元に戻す
            If fCross Then
                DrawCross(hDC, NewSet.X, NewSet.Y)
            End If
        Else
            fBanCreated = True
            CreateIgoBan(hMemhDC(0))        'バックグラウンドで作成
            BanForm.Refresh()
        End If

    End Sub

    'イシバ生成
    Private Sub SetIgoBan()

        ' Builds the picture on the window itself and then copies the window into hMemhDC(0) and
        ' hMemhDC(2), the opposite direction to CreateIgoBan.
        CreateBan(19)

        WIN32API.BitBlt(hDC, MyIshiba.Width, MyIshiba.Height, KomaWidth + 1, KomaHeight + 1, hMemhDC(3), (MyColor + 1) * KomaWidth, 0, SRCCOPY)
        WIN32API.BitBlt(hDC, HisIshiba.Width, HisIshiba.Height, KomaWidth + 1, KomaHeight + 1, hMemhDC(3), (HisColor + 1) * KomaWidth, 0, SRCCOPY)
        WIN32API.BitBlt(hDC, MyIshiba.Width, MyIshiba.Height + BanCenter, KomaWidth + 1, KomaHeight + 1, hMemhDC(3), (HisColor + 1) * KomaWidth, 0, SRCCOPY)
        WIN32API.BitBlt(hDC, HisIshiba.Width, MyIshiba.Height + BanCenter, KomaWidth + 1, KomaHeight + 1, hMemhDC(3), (MyColor + 1) * KomaWidth, 0, SRCCOPY)

        'Refresh用
        WIN32API.BitBlt(hMemhDC(0), 0, 0, FWidth, FHeight, hDC, 0, 0, SRCCOPY)
        WIN32API.BitBlt(hMemhDC(2), 0, 0, FWidth, FHeight, hDC, 0, 0, SRCCOPY)

    End Sub

    '(サイドコマのバックグラウンド変更)
    Public Sub SetSide()
        Dim i As Integer
        For i = 0 To 2

            ' Redraws the side stones in all three form-sized buffers, so the current MyColor and
            ' HisColor show whichever buffer is copied next.
            WIN32API.BitBlt(hMemhDC(i), MyIshiba.Width, MyIshiba.Height, KomaWidth + 1, KomaHeight + 1, hMemhDC(3), (MyColor + 1) * KomaWidth, 0, SRCCOPY)
            WIN32API.BitBlt(hMemhDC(i), HisIshiba.Width, HisIshiba.Height, KomaWidth + 1, KomaHeight + 1, hMemhDC(3), (HisColor + 1) * KomaWidth, 0, SRCCOPY)
            WIN32API.BitBlt(hMemhDC(i), MyIshiba.Width, MyIshiba.Height + BanCenter, KomaWidth + 1, KomaHeight + 1, hMemhDC(3), (HisColor + 1) * KomaWidth, 0, SRCCOPY)
            WIN32API.BitBlt(hMemhDC(i), HisIshiba.Width, MyIshiba.Height + BanCenter, KomaWidth + 1, KomaHeight + 1, hMemhDC(3), (MyColor + 1) * KomaWidth, 0, SRCCOPY)

        Next
        Reban()    'バックから元に戻す
    End Sub

    Private Sub SetMochikoma()
        ' Str puts a leading space before positive numbers, so 3 becomes " 3", which is two
        ' characters long.
        WIN32API.TextOut(hMemhDC(0), MyIshiba.Width, MyIshiba.Height + BanCenter + KomaBanHeight, Str(MyGetStone), Len(Str(MyGetStone)))
        WIN32API.TextOut(hMemhDC(0), HisIshiba.Width, MyIshiba.Height + BanCenter + KomaBanHeight, Str(HisGetStone), Len(Str(HisGetStone)))
    End Sub

    Private Sub LoadSideGoIshi()    'サイドにコマをつける（bitmap)

        Dim i As Integer
        Dim hBit As Integer, hOld As Integer

        For i = 0 To KomaNum - 1
            ' Flag 16 is LR_LOADFROMFILE, so KomaName(i) & ".bmp" is read as a file path. The old
            ' bitmap is put back into hMemhDC(4) before DeleteObject, so the loaded bitmap is no
            ' longer selected when it is freed.
            hBit = WIN32API.LoadImage(0, KomaName(i) & ".bmp", 0, 0, 0, 16)
            hOld = WIN32API.SelectObject(hMemhDC(4), hBit)
            WIN32API.BitBlt(hMemhDC(3), (i + 1) * KomaWidth, 0, KomaWidth, KomaHeight, hMemhDC(4), 0, 0, SRCCOPY)
            WIN32API.SelectObject(hMemhDC(4), hOld)
            WIN32API.DeleteObject(hBit)
        Next

    End Sub

    Public Function StartDrag(ByVal LRMouse As Integer, ByVal X As Integer, ByVal Y As Integer) As Integer

        Dim ACF As Integer
        Dim W As Boolean

        ' Shifting by 21 (&H15) keeps bit 21 and above, so any value below 2^21 gives 0. For
        ' example, 2^20 gives 0 and 2^21 gives 1. Only ACF 0 can start a drag.
        ACF = (LRMouse >> &H15)     'LRを分離
        If ACF = 0 Then
            ' The own stone's top edge is tested against BanY, not against MyIshiba.Height.
            If X >= MyIshiba.Width And X <= MyIshiba.Width + KomaWidth And Y >= BanY And Y < BanY + KomaHeight Then 'ドラッグするGoIshiを選択
                W = True
            End If
            ' This test comes after the own-stone test, so a point inside both areas leaves
            ' HisDragFlag set.
            If X >= HisIshiba.Width And X <= HisIshiba.Width + KomaWidth And Y >= HisIshiba.Height And Y <= HisIshiba.Height + KomaHeight Then       'Hisコマハンドリング
                W = True
                ' HisDragFlag sends MouseDrag and SetStone to HisColor until the drop.
                HisDragFlag = True
            End If
        End If

        ' W is Boolean but the function returns Integer, so a hit comes back as -1 and a miss as
        ' 0.
        Return W

    End Function

    Public Function EndDrag(ByVal LRMouse As Integer, ByVal X As Integer, ByVal Y As Integer) As Integer

        Dim ACF As Integer
        Dim W As Boolean

        ' Uses the same button test as StartDrag; only a drop inside DragArea with ACF 0 succeeds,
        ' returned as -1.
        ACF = (LRMouse >> &H15)
        If ACF = 0 Then
            If X >= DragArea.Left And X <= DragArea.Right And Y >= DragArea.Top And Y <= DragArea.Bottom Then
                W = True
            End If
        End If
        ' On a miss HisDragFlag is cleared here, so a rejected opponent drag does not carry into
        ' the next drag. On a hit it stays set for SetStone, which clears it.
        If W = False Then
            HisDragFlag = False
        End If

        Return W

    End Function

    Private Sub DrawCross(ByVal TargetDC As Integer, ByVal x As Integer, ByVal y As Integer)

        Dim hPen As Integer
        Dim X1, Y1 As Integer
        Dim T As WIN32API.POINTAPI

        ' x and y are grid indices. Each arm of the cross is 10 pixels long and centred on the
        ' intersection.
        hPen = WIN32API.CreatePen(0, 3, 65535)  'ペンを指定
        WIN32API.SelectObject(TargetDC, hPen)        'デバイスコンテキストにペンオブジェクトを選択
        X1 = BanX + KomaBanWidth * x - 5
        Y1 = BanY + KomaBanHeight * y

        WIN32API.MoveToEx(TargetDC, X1, Y1, T)
        WIN32API.LineTo(TargetDC, X1 + 10, Y1)
        X1 = BanX + KomaBanWidth * x
        Y1 = BanY + KomaBanHeight * y - 5
        WIN32API.MoveToEx(TargetDC, X1, Y1, T)
        WIN32API.LineTo(TargetDC, X1, Y1 + 10)

        WIN32API.DeleteObject(hPen) '使い終わったペンを解放
    End Sub

    Public Sub Reban()
        ' Copies the whole back picture, so anything drawn only on the window, such as the cross
        ' or GDI+ drawing, is overwritten and must be drawn again after this.
        WIN32API.BitBlt(hDC, 0, 0, FWidth, FHeight, hMemhDC(0), 0, 0, SRCCOPY)
        ' The counts are written into hMemhDC(0) after the copy, so the window shows them on the
        ' following Reban.
        SetMochikoma()
    End Sub

    'マウスドラッグ
    Public Sub MouseDrag(ByVal LRMouse As Integer, ByVal X As Integer, ByVal Y As Integer)

        Dim ACF As Integer

        ACF = (LRMouse >> &H15)     'LRを分離
        ' The colour follows the HisDragFlag set by StartDrag; ACF is tested as in StartDrag.
        If HisDragFlag Then         '相手のコマのドラッグ
            If ACF = 0 Then
                DragKoma(X, Y, HisColor)
            End If
        Else
            If ACF = 0 Then         '自分のコマのドラッグ（左ボタン）
                DragKoma(X, Y, MyColor)
            End If
        End If

    End Sub

    'DragGoIshi
    Private Sub DragKoma(ByVal X As Integer, ByVal Y As Integer, ByVal MyOrHis As Integer)
        Dim C As UInt32

        ' Starting each frame from a fresh copy of hMemhDC(0) erases the stone drawn at the
        ' previous mouse position.
        WIN32API.BitBlt(hMemhDC(1), 0, 0, FWidth, FHeight, hMemhDC(0), 0, 0, SRCCOPY) 'バックから元に戻す

        Box(hMemhDC(3), 0, 0, KomaWidth, KomaHeight, BColor, BColor, 1)        'ういた GoIshi背景地作成
        ' Blends the stone from its strip slot over the BColor fill in slot 0 with Alpha, giving a
        ' see-through stone.
        WIN32API.AlphaBlend(hMemhDC(3), 0, 0, KomaWidth, KomaHeight, hMemhDC(3), (MyOrHis + 1) * KomaWidth, 0, KomaWidth, KomaHeight, Alpha)

        C = WIN32API.GetPixel(hMemhDC(3), 0, 0)     ' TransparentBlt用（関数内部で32bit値を期待しているため）
        ' The stone is centred on the cursor: with KomaWidth 30 and X 100, its left edge is 100 -
        ' 15 = 85.
        WIN32API.TransparentBlt(hMemhDC(1), X - (KomaWidth >> 1), Y - (KomaHeight >> 1), KomaWidth, KomaHeight, hMemhDC(3), 0, 0, KomaWidth, KomaHeight, C)

        WIN32API.BitBlt(hDC, 0, 0, FWidth, FHeight, hMemhDC(1), 0, 0, SRCCOPY)

    End Sub

    Public Sub SetStone(ByVal X As Integer, ByVal Y As Integer)

        Dim XY As WIN32API.POINTAPI

        If HisDragFlag Then
            If GetTableXY(X, Y, XY, HisColor) Then  '碁盤Xy取得
                ' GetTableXY has already written the colour into Ban, so PutKoma only has to draw
                ' it. In this opponent branch nothing is sent and TurnNo does not change.
                PutKoma(XY, HisColor)
                SoundOut(0)
                ' HisColor is passed to a String parameter, so 1 arrives as "1".
                If SenseBan(XY, HisColor) Then        'アタリ検査
                    SetBanStone()
                    HisGetStone += GetS
                End If
            End If
            HisDragFlag = False
        Else
            If GetTableXY(X, Y, XY, MyColor) Then  '碁盤Xy取得
                PutKoma(XY, MyColor)
                SoundOut(0)
                If SenseBan(XY, MyColor) Then        'アタリ検査
                    ' SetBanStone repaints from hMemhDC(2) using Ban, so the stones GetStone
                    ' removed from Ban disappear from the picture.
                    SetBanStone()
                    MyGetStone += GetS
                End If
                ' Built after the capture, so the data sent already lacks the removed stones.
                MakeKomaDataRev(XY)
                ' PostMessage queues 2065 to the form's own window, so the form handles it after
                ' this method returns.
                WIN32API.PostMessage(BanForm.Handle.ToInt32, 2065, 0, 0)
            End If
        End If

        Reban()
        If fVSave Then
            ' Each move appends one line: the 361 points followed by the two counts, for example
            ' "...,3,2".
            SaveKomadata(BanDataForSave & "," & MyGetStone & "," & HisGetStone)
        End If
        ' GetS holds the count from the most recent SenseBan call.
        If GetS > 0 Then
            BanForm.Refresh()
        End If

    End Sub

    Private Sub PutKoma(ByVal TableXY As WIN32API.POINTAPI, ByVal MyOrHis As Integer) '
        Dim X1 As Integer
        Dim Y1 As Integer

        ' Gives the pixel position of the grid point: with BanX 10, KomaBanWidth 20 and X 3, X1 is
        ' 70.
        X1 = BanX + KomaBanWidth * TableXY.X
        Y1 = BanY + KomaBanHeight * TableXY.Y

        WIN32API.BitBlt(hMemhDC(1), 0, 0, FWidth, FHeight, hMemhDC(0), 0, 0, SRCCOPY)
        ' Pixels of WhiteColor in the stone image are skipped, so the board shows through them.
        WIN32API.TransparentBlt(hMemhDC(1), X1 - (KomaWidth >> 1), Y1 - (KomaHeight >> 1), KomaWidth, KomaHeight, hMemhDC(3), (MyOrHis + 1) * KomaWidth, 0, KomaWidth, KomaHeight, WhiteColor)
        ' Copying back makes the stone part of hMemhDC(0), so Reban and later DragKoma frames keep
        ' it.
        WIN32API.BitBlt(hMemhDC(0), 0, 0, FWidth, FHeight, hMemhDC(1), 0, 0, SRCCOPY)

    End Sub

    Private Function GetTableXY(ByVal PX As Integer, ByVal PY As Integer, ByRef TN As WIN32API.POINTAPI, ByVal MyOrHis As Integer) As Boolean
        Dim fEmpty As Boolean

        ' Adding half a cell before the integer division rounds to the nearest line. With BanX 10,
        ' KomaBanWidth 20 and PX 47, (47 + 10 - 10) \ 20 = 2, which is the line at x = 50.
        TN.X = (PX + (KomaBanWidth >> 1) - BanX) \ KomaBanWidth
        TN.Y = (PY + (KomaBanHeight >> 1) - BanY) \ KomaBanHeight
        '置く場所にコマがないか？
        If Ban(TN.X, TN.Y) = 2 Then
            fEmpty = True
            Ban(TN.X, TN.Y) = MyOrHis
        End If
        Return fEmpty
    End Function

    Public Sub NewBanSetting()
        ' Clears the position, gives this side colour 0 and the opponent colour 1, and makes
        ' BanRefresh rebuild the back buffers.
        InitIKoma()
        MakeBanData()
        SenteGote = ""
        MyColor = 0
        HisColor = 1
        fBanCreated = False
        TurnNo = 0
        fCross = False
        BanRefresh()
    End Sub

    Public Sub SetGoishi(ByVal Num As Integer)

        ' Reloads Ban from KomaData and makes BanRefresh rebuild the back buffers.
        MakeBanData()
        fBanCreated = False
        fCross = False
        BanRefresh()

    End Sub

    Public Sub StartBanSetting()
        ' KomaData must already hold the starting position. StartBanStone draws it over hMemhDC(2)
        ' without copying it to the window.
        MakeBanData()
        StartBanStone()
        ' hMemhDC(2) now holds the starting stones as well, so later SetBanStone redraws begin
        ' from this position.
        WIN32API.BitBlt(hMemhDC(1), 0, 0, FWidth, FHeight, hMemhDC(0), 0, 0, SRCCOPY) 'Refresh用
        WIN32API.BitBlt(hMemhDC(2), 0, 0, FWidth, FHeight, hMemhDC(0), 0, 0, SRCCOPY) 'Refresh用
        Reban()

        SenteGote = ""
        TurnNo = 0
        fCross = False
        BanRefresh()
    End Sub

    Public Sub BanSetting()
        ' KomaData may carry a "9" for the opponent's last move; SetBanStone turns it into
        ' HisColor and repaints every stone.
        MakeBanData()
        SetBanStone()
        BanForm.Refresh()           'バックグラウンドをUpdateする
        ' The cross is drawn after Refresh has repainted the form at once, so it lies on top of
        ' the repainted window.
        If fCross Then
            DrawCross(hDC, NewSet.X, NewSet.Y)
        End If

    End Sub

    Public Sub MakeBanData()
        Dim Wkn As Integer
        Dim i As Integer
        Dim j As Integer

        'データから碁盤作成
        Wkn = 0
        ' Rows are the outer loop and columns the inner one, with Mid counting from 1, matching
        ' the KomaData layout.
        For j = 0 To 18
            For i = 0 To 18
                Wkn += 1
                Ban(i, j) = Mid(KomaData, Wkn, 1)
            Next
        Next

    End Sub

    Private Sub MakeKomaData()
        Dim i As Integer
        Dim j As Integer

        ' The inverse of MakeBanData, in the same row-by-row order.
        KomaData = ""
        For j = 0 To 18
            For i = 0 To 18
                KomaData &= Ban(i, j)
            Next
        Next

    End Sub

    Public Function BanDataForSave() As String
        Dim i As Integer
        Dim j As Integer
        Dim WK As String

        ' Builds the same string as MakeKomaData but returns it without changing KomaData.
        WK = ""
        For j = 0 To 18
            For i = 0 To 18
                WK &= Ban(i, j)
            Next
        Next
        Return WK

    End Function

    '逆さ碁盤データ
    Private Sub MakeKomaDataRev(ByVal XY As WIN32API.POINTAPI)

        ' Builds the board turned 180 degrees by reading rows and columns from 18 down to 0, so
        ' the opponent sees it from their own side. The point just played is sent as 9;
        ' SetBanStone on the receiving side turns it into HisColor and marks it with the cross.
        Dim PKD As String
        Dim X As Integer
        Dim Y As Integer
        SendKomaData = ""
        ' Point (x, y) lands at string position (18 - y) * 19 + (18 - x), counted from 0.
        ' MakeBanData on the other side reads that position as (18 - x, 18 - y), so a move at (3,
        ' 15) goes out at position 72 and arrives as (15, 3).
        For Y = 18 To 0 Step -1
            For X = 18 To 0 Step -1
                PKD = Ban(X, Y)
                If X = XY.X And Y = XY.Y Then
                    PKD = "9"        '相手セットイシ
                End If
                SendKomaData &= PKD
            Next
        Next
        ' TurnNo is advanced before it is written into the message, so the first send carries 1.
        TurnNo += 1
        If TurnNo = 1 And MyColor = 1 Then
            ' Only the first move played with MyColor 1 uses MSG6, which also carries HisGetStone.
            ' The usual form for turn 3 with 2 stones taken is SYOUGI_MSG2:<361 points>:3:2:END.
            ' Trim drops the leading space that Str puts before positive numbers.
            SendKomaData = "SYOUGI_MSG6:" & SendKomaData & ":" & Trim(Str(TurnNo)) & ":" & Trim(Str(MyGetStone)) & ":" & Trim(Str(HisGetStone)) & ":END"
        Else
            SendKomaData = "SYOUGI_MSG2:" & SendKomaData & ":" & Trim(Str(TurnNo)) & ":" & Trim(Str(MyGetStone)) & ":END"
        End If
    End Sub

    Public Function GetBanDataRev() As String

        ' Builds the same 180-degree string without a "9" marker and follows it with MyColor. It
        ' also advances TurnNo, so the next MakeKomaDataRev sends a higher number.
        Dim X As Integer
        Dim Y As Integer
        SendKomaData = ""
        For Y = 18 To 0 Step -1
            For X = 18 To 0 Step -1
                SendKomaData &= Ban(X, Y)
            Next
        Next
        TurnNo += 1
        Return "SYOUGI_MSG5:" & SendKomaData & ":" & Trim(Str(MyColor)) & ":END"

    End Function

    Public Sub SetBanStone() 'GoIshi配置
        Dim i As Integer
        Dim j As Integer
        Dim XY As WIN32API.POINTAPI
        ' Starting from hMemhDC(2) drops stones taken since the last draw. Clearing fCross first
        ' means the cross stays only if the data holds a "9".
        fCross = False
        WIN32API.BitBlt(hMemhDC(0), 0, 0, FWidth, FHeight, hMemhDC(2), 0, 0, SRCCOPY)

        For j = 0 To 18
            For i = 0 To 18
                XY.X = i : XY.Y = j
                If Ban(i, j) <> 2 Then
                    If Ban(i, j) = 9 Then
                        NewSet.X = i
                        NewSet.Y = j
                        ' Ban keeps HisColor from here on, so a second call finds no 9 and leaves
                        ' fCross False.
                        Ban(i, j) = HisColor    '相手のコマに置き換え
                        fCross = True
                    End If
                    PutKoma(XY, Ban(i, j))
                End If
            Next i
        Next j

        Reban()
    End Sub

    Public Sub StartBanStone()

        Dim i As Integer
        Dim j As Integer
        Dim XY As WIN32API.POINTAPI

        ' Does the same as SetBanStone but leaves the result in hMemhDC(0) without copying it to
        ' the window.
        fCross = False
        WIN32API.BitBlt(hMemhDC(0), 0, 0, FWidth, FHeight, hMemhDC(2), 0, 0, SRCCOPY)

        For j = 0 To 18
            For i = 0 To 18
                XY.X = i : XY.Y = j
                If Ban(i, j) <> 2 Then
                    If Ban(i, j) = 9 Then
                        NewSet.X = i
                        NewSet.Y = j

                        Ban(i, j) = HisColor    '相手のコマに置き換え
                        fCross = True
                    End If
                    PutKoma(XY, Ban(i, j))
                End If
            Next i
        Next j

    End Sub

    'ムーブデータ
    Public Sub SaveKomadata(ByVal Dat As String)
        ' File number 1 is opened and closed on every call, so each line is written out before the
        ' call returns. Print adds no line end of its own, which is why vbCrLf is appended.
        FileOpen(1, SaveFileName, OpenMode.Append)     '保存ふぁいるをオープン
        Print(1, Dat & vbCrLf)
        FileClose(1)      'ファイルクローズ
    End Sub

    Public Sub FlashTitle(ByVal FlashTime As Integer, ByVal Count As Integer)
        Dim FW As WIN32API.FLASHWINFO

        ' Len of the structure gives its byte size for cbSize. dwFlags 3 is FLASHW_CAPTION (1)
        ' plus FLASHW_TRAY (2), uCount is the number of flashes, and dwTimeout is the time between
        ' them in milliseconds.
        FW.cbSize = Len(FW)
        FW.dwFlags = 3
        FW.hWnd = BanForm.Handle.ToInt32
        FW.uCount = Count
        FW.dwTimeout = FlashTime
        WIN32API.FlashWindowEx(FW)
    End Sub

    Private Sub SetKomaoto()
        On Error GoTo L0
        ' Opens the two wave files under the aliases koma and recv that SoundOut plays, so this
        ' must run before SoundOut. The file names are relative.
        WIN32API.mciSendString("Open Go.wav alias koma", "", 0, 0)
        WIN32API.mciSendString("Open RECV.wav alias recv", "", 0, 0)
        Exit Sub
' After an error, SoundOut and SoundClose do nothing.
L0:     fNoSound = True
    End Sub

    Private Sub SoundClose()
        If fNoSound = False Then
            WIN32API.mciSendString("close all", "", 0, 0)
        End If
    End Sub

    Public Sub SoundOut(ByVal Num As Integer)
        Dim St As String

        ' Num 0 plays koma, which SetStone uses for every placed stone; 1 plays recv; any other
        ' value does nothing. "from 0" restarts the sound from its beginning, and St is a
        ' 256-character buffer for the status reply.
        St = Space(256)
        If fNoSound Then Exit Sub
        Select Case Num
            Case 0
                WIN32API.mciSendString("Play koma from 0", "", 0, 0)
                WIN32API.mciSendString("Status koma mode", St, 256, 0)
            Case 1
                WIN32API.mciSendString("Play recv from 0", "", 0, 0)
                WIN32API.mciSendString("Status recv mode", St, 256, 0)
        End Select
    End Sub

    'アタリ＆イシの検査＆取る
    Private Function SenseBan(ByVal XY As WIN32API.POINTAPI, ByVal MyStone As String) As Boolean

        ' MyStone arrives as 0 or 1 converted to text. Each opponent group touching XY is walked
        ' on its own, with Ban1 cleared between directions. Groups without a liberty are merged
        ' into Ban2 with Or, so a group reached from two sides is counted once. GetS stays 0 when
        ' nothing is taken.
        Dim i As Integer
        Dim Chk As Integer
        Dim TKo As Boolean
        Dim ChkStone As String
        Dim Chk1 As String

        GetS = 0
        BanClear(2)
        ' Any MyStone other than "0" is treated as colour 1, so the stones checked are "0".
        If MyStone = "0" Then
            ChkStone = "1"
        Else
            ChkStone = "0"
        End If
        ' RoundCheck lists the directions of adjacent opponent stones as digits, for example "26"
        ' for one above and one to the right. An empty result means nothing can be taken.
        Chk1 = RoundCheck(XY, ChkStone)

        If Chk1 = "" Then
            Return False
        End If

        '隣接していたら
        For i = 1 To Len(Chk1)
            ' Each digit names one starting neighbour for SenseRound.
            Chk = Val(Mid(Chk1, i, 1))
            If SenseRound(XY, Chk, ChkStone) Then
                BanBlend()      '開放検査データブレンド
                TKo = True
            End If
            ' Ban1 is cleared after every direction, captured or not, so one walk's marks never
            ' block the next walk.
            BanClear(1)
        Next
        If TKo Then
            GetS = GetStone()
            Return True
        Else
            Return False
        End If

    End Function

    'イシ検査
    Private Function GetStone() As Integer
        ' This local GetS hides the field; SenseBan stores the returned count in the field.
        Dim GetS As Integer

        For j As Integer = 0 To 18
            For i As Integer = 0 To 18
                ' Taken stones become empty points in Ban only; the picture follows when
                ' SetBanStone redraws from Ban.
                If Ban2(i, j) = 1 Then
                    Ban(i, j) = "2"
                    GetS += 1
                End If
            Next
        Next

        Return GetS
    End Function

    '開放Log検査データブレンド
    Private Sub BanBlend()
        For j As Integer = 0 To 18
            For i As Integer = 0 To 18
                ' Or keeps a point marked when either map marks it, so Ban2 becomes the union of
                ' all groups found so far.
                Ban2(i, j) = Ban2(i, j) Or Ban1(i, j)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Walks depth-first over the HisStone stones joined to the neighbour in direction Chk, marking
    ''' each one in Ban1 and keeping the path in SS. Returns True only when no unvisited stone is
    ''' left and no empty point was met, so the Ban1 marks are the stones to take.
    ''' </summary>
    Private Function SenseRound(ByVal XY As WIN32API.POINTAPI, ByVal Chk As Integer, ByVal HisStone As String) As Boolean

        Dim X As Integer
        Dim Y As Integer
        Dim X1 As Integer
        Dim Y1 As Integer
        Dim RC As String
        Dim RCN As Integer
        Dim SS(100) As WIN32API.POINTAPI
        Dim fKai As Boolean

        ' Chk uses 2 for up, 4 for left, 6 for right and 8 for down, as produced by RoundCheck.
        Select Case Chk
            Case 2 : X = XY.X : Y = XY.Y - 1
            Case 4 : X = XY.X - 1 : Y = XY.Y
            Case 6 : X = XY.X + 1 : Y = XY.Y
            Case 8 : X = XY.X : Y = XY.Y + 1
        End Select

        ' The start stone is the bottom of the stack SS, and X1, Y1 remember it for the end test
        ' at L0.
        Ban1(X, Y) = 1
        SS(0).X = X : SS(0).Y = Y
        X1 = X
        Y1 = Y
        '探索アルゴリズム
        RCN = 0
        Do
            ' URDL returns "QUIT" when the current stone touches an empty point. That ends the
            ' walk with fKai False: the group has a liberty and stays on the board.
            RC = URDL(X, Y, HisStone)
            If RC = "QUIT" Then Exit Do         '１ついけば終り
            ' Steps to the first unvisited neighbour of the same colour, trying up, right, down
            ' and left in that order.
            If InStr(1, RC, "2") > 0 AndAlso Ban1(X, Y - 1) = 0 Then       '上
                Y -= 1
            ElseIf InStr(1, RC, "6") > 0 AndAlso Ban1(X + 1, Y) = 0 Then     '右
                X += 1
            ElseIf InStr(1, RC, "8") > 0 AndAlso Ban1(X, Y + 1) = 0 Then     '下
                Y += 1
            ElseIf InStr(1, RC, "4") > 0 AndAlso Ban1(X - 1, Y) = 0 Then     '左
                X -= 1
            Else
                ' With no way forward, entries are popped from SS until BackBan finds a stone with
                ' an unvisited neighbour. RCN below 0 means the whole group has been visited; X
                ' and Y then hold SS(0), the start, so the test at L0 sets fKai. A lone start
                ' stone goes from RCN 0 to -1 directly.
                Do      'バック
                    RCN -= 1
                    If RCN < 0 Then GoTo L0
                    X = SS(RCN).X
                    Y = SS(RCN).Y
                    RC = BackBan(X, Y, HisStone)
                Loop While RC = ""
                ' The main loop runs URDL again on the popped stone and then takes the step
                ' BackBan found.
                Continue Do
            End If
            ' SS(RCN) is always the current stone; a forward step pushes it and marks it visited.
            RCN += 1    '座標セット
            SS(RCN).X = X
            SS(RCN).Y = Y
            Ban1(X, Y) = 1
' Forward steps cannot land on the start because it is marked in Ban1, so only the GoTo reaches
' the start here.
L0:         If X1 = X And Y1 = Y Then
                fKai = True
                Exit Do
            End If
        Loop

        Return fKai

    End Function

    Private Function BackBan(ByVal X1 As Integer, ByVal Y1 As Integer, ByVal HisStone As String) As String
        Dim RC As String
        Dim i As Integer
        Dim X As Integer
        Dim Y As Integer

        BackBan = ""
        ' Returns the direction digit of the first same-colour neighbour not yet in Ban1, or ""
        ' when all of them are visited.
        RC = URDL(X1, Y1, HisStone)
        For i = 1 To Len(RC)
            X = 0 : Y = 0
            Select Case Mid(RC, i, 1)
                Case "2" : Y = -1 : BackBan = "2"
                Case "4" : X = -1 : BackBan = "4"
                Case "6" : X = 1 : BackBan = "6"
                Case "8" : Y = 1 : BackBan = "8"
            End Select
            ' For a character that is not a digit, X and Y stay 0, so the test looks at the stone
            ' itself, which is marked, and the loop moves on.
            If Ban1(X1 + X, Y1 + Y) = 0 Then Return BackBan
        Next
        Return ""
    End Function

    '碁盤検査
    Private Function URDL(ByVal XX As Integer, ByVal YY As Integer, ByVal HisStone As String)
        Dim X As Integer
        Dim Y As Integer
        Dim i As Integer
        Dim J As Integer
        Dim RC As String
        Dim W1 As WIN32API.POINTAPI

        ' Returns the digits of neighbours holding HisStone in the order up, right, down, left. As
        ' soon as any neighbour is empty it returns "QUIT", which replaces any digits gathered
        ' before.
        RC = ""
        W1.X = XX : W1.Y = YY
        For i = 1 To 8 Step 2   '
            ' Here Y is the column offset added to W1.X and X is the row offset added to W1.Y, so
            ' J is the column and K the row.
            Y = Val(Mid(ULRD, i, 1)) - 1
            X = Val(Mid(ULRD, i + 1, 1)) - 1
            J = W1.X + Y
            Dim K As Integer = W1.Y + X
            '境界決め
            If J >= 0 And K >= 0 And (X Or Y) <> 0 Then
                If Ban(J, K) = HisStone Then
                    ' Maps the offsets to direction digits: column +1 and row 0 gives 1 + 2 + 3 =
                    ' 6 (right), and column 0 and row -1 gives 0 + 2 + 0 = 2 (up).
                    RC &= Trim(Str(Y + 2 + (X + 1) * 3))
                ElseIf Ban(J, K) = "2" Then
                    RC = "QUIT"
                    Exit For
                End If
            End If
        Next
        Return RC
    End Function

    Private Function RoundCheck(ByVal XY As WIN32API.POINTAPI, ByVal HisStone As String) As String
        Dim X As Integer
        Dim Y As Integer
        Dim i As Integer
        Dim J As Integer
        Dim RC As String
        RoundCheck = ""
        RC = ""
        ' Walks the same four neighbours as URDL, but empty points do not stop it; it only lists
        ' the digits of neighbours holding HisStone.
        For i = 1 To 8 Step 2   '
            Y = Val(Mid(ULRD, i, 1)) - 1
            X = Val(Mid(ULRD, i + 1, 1)) - 1
            J = XY.X + Y
            Dim K As Integer = XY.Y + X
            '境界決め
            If J >= 0 And K >= 0 And (X Or Y) <> 0 Then
                If Ban(J, K) = HisStone Then
                    RC &= Trim(Str(Y + 2 + (X + 1) * 3))
                End If
            End If
        Next
        Return RC
    End Function

    'Ban2クリアー
    Private Sub BanClear(ByVal x As Integer)
        ' x = 1 clears Ban1, x = 2 clears both Ban1 and Ban2, and 0 or below clears nothing. Both
        ' indices run from 0 to 19.
        For j As Integer = 0 To 19
            For i As Integer = 0 To 19
                If x > 0 Then
                    Ban1(i, j) = 0
                End If
                If x > 1 Then
                    Ban2(i, j) = 0
                End If
            Next
        Next

    End Sub

End Class
