Partial Public Class MakeBan
    Implements IDisposable

    Public Sub New()
        ReDim hMemhDC(4)
        ' URDL と BanClear は添字 19 まで読むので 20×20
        ReDim Ban(19, 19)
        ReDim RevBan(19, 19)
        ReDim Ban1(19, 19)
        ReDim Ban2(19, 19)
        KomaName = New String() {"Kuroishi", "Shiroishi"}    '0=黒, 1=白
        WhiteColor = &HFFFFFF
        Alpha = 128
        BCL = CInt(BColor)
        BanColor = ColorTranslator.FromWin32(BCL)
        SetKomaoto()
    End Sub

    '碁盤・石場・ドラッグエリアの大きさ
    Private Sub GetBanSize()
        KomaWidth = 32
        KomaHeight = 32
        KomaBanWidth = 27
        KomaBanHeight = 27
        BanX = 60
        BanY = 50
        ' With these values BanWidth and BanHeight are 27 × 18 = 486, and adding half a cell (27
        ' >> 1 = 13) on each side makes DragArea run from (47, 37) to (559, 549).
        BanWidth = KomaBanWidth * 18
        BanHeight = KomaBanHeight * 18
        MyIshiba = New Size(570, BanY)
        HisIshiba = New Size(10, 543)
        ' 盤の外側半マスまで受けて 0～18 に丸める（EndDrag）
        DragArea = New Rectangle(BanX - (KomaBanWidth >> 1), BanY - (KomaBanHeight >> 1),
                                  BanWidth + (KomaBanWidth >> 1) * 2, BanHeight + (KomaBanHeight >> 1) * 2)
    End Sub

    ''' <summary>
    ''' Form1 calls this on closing, after the sockets and WinSock are shut down.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        SoundClose()
    End Sub

End Class
