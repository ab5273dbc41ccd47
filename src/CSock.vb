' Carries video frames, fixed-size audio blocks and a short text message over TCP using raw
' WinSock calls, with socket events posted to the window of FRM as message 2064. WSAOpen has to
' succeed before any socket is created; SetClient calls it when it has not. Methods without a
' socket argument use the client socket MySock, while the …Sock variants work on whatever handle
' they are given. Incoming video and audio are gathered in static buffers over several calls, and
' a finished frame or block is signalled by setting FLG or FWG for the caller to poll.
Imports System.Net
Imports IGO.WIN32API
Imports IGO.WinSock

Public Class CSock
    Public MySock As Integer
    Public MyWSock As Integer
    Public MyVSock As Integer
    Public FWG As Boolean
    Public FLG As Boolean
    Public SERVER As String
    Public FRM As Form
    ''' <summary>
    ''' Audio blocks are always BufPress + 1 bytes, 1500 by default; static buffers sized from it
    ''' keep the size they had on their first call.
    ''' </summary>
    Public BufPress As Integer = 1499
    ''' <summary>
    ''' Upper bound for one reassembled video frame, end marker included, and for a start-data
    ''' message.
    ''' </summary>
    Public Const RECVSIZE As Integer = 5000
    Public ServerFlag As Boolean
    Public fSend As Boolean
    Public fConnect As Boolean
    Private KWSAD As WSADataType
    Private fWsa As Boolean
    Private fServer As Boolean
    Public Sub WSAOpen()
        Dim Ret As Integer
        ' &H101 asks for WinSock 1.1. On failure fWsa stays False, so WSAClose will not call
        ' WSACleanup.
        Ret = WSAStartup(&H101, KWSAD)
        If Ret <> 0 Then
            MsgBox("初期化失敗")
            Exit Sub
        End If
        fWsa = True
    End Sub
    Public Sub WSAClose()
        If fWsa Then
            WSACleanup()
            fWsa = False
        End If
    End Sub
    Public Sub SClose(ByRef Sock As Integer)
        ' Zero marks "no socket" throughout this class; because Sock is ByRef, the caller's
        ' variable is reset to that value.
        If Sock = 0 Then Exit Sub
        ShutDown(Sock, 2)
        closesocket(Sock)
        Sock = 0
    End Sub
    Public Function SetListenSock(ByVal PORT() As Integer, ByVal ListenSock() As Integer) As String
        Dim i As Integer, PORTINFO As sockaddr, Ret As Integer, Addr As String

        ' Only the first successful call opens listeners. Later calls return "" and leave ListenSock
        ' untouched.
        If fServer = True Then
            SetListenSock = ""
            Exit Function
        End If
        fServer = True
        SERVER = Dns.GetHostName
        ' Listeners bind to the first address the local host name resolves to, and this same text
        ' is returned to the caller.
        Addr = Dns.GetHostEntry(SERVER).AddressList(0).ToString

        ' PORT is read up to its first 0 entry, and ListenSock needs at least as many slots. When
        ' bind or listen fails, sockets already opened for earlier ports are closed as well.
        For i = 0 To UBound(PORT)
            If PORT(i) = 0 Then
                Exit For
            End If
            ListenSock(i) = Socket(2, 1, 0)
            ' 8 is FD_ACCEPT, so the form is told when a client connects. WSAAsyncSelect also
            ' makes the socket non-blocking.
            WSAAsyncSelect(ListenSock(i), FRM.Handle.ToInt32, 2064, 8)
            ' Family 2 is AF_INET, and the 16 passed to bind is the size of this sockaddr.
            PORTINFO.sin_family = 2
            PORTINFO.sin_port = htons(PORT(i))
            PORTINFO.sin_addr = inet_addr(Addr)
            PORTINFO.sin_zero = StrDup(8, vbNullChar)
            Ret = bind(ListenSock(i), PORTINFO, 16)
            If Ret = -1 Then
                MsgBox("BINDできません。")
                closesocket(ListenSock(i))
                ListenSock(i) = 0
                ' The array is passed ByVal but still shares its elements with the caller, so the
                ' caller's handles for earlier ports are closed and zeroed too.
                CloseListenSock(ListenSock)
                fServer = False
                SetListenSock = ""
                Exit Function
            End If
            Ret = listen(ListenSock(i), 0)
            If Ret = -1 Then
                MsgBox("リスン失敗")
                closesocket(ListenSock(i))
                ListenSock(i) = 0
                CloseListenSock(ListenSock)
                fServer = False
                SetListenSock = ""
                Exit Function
            End If
        Next i

        ' Reached only when every port up to the first 0 entry is listening.
        ServerFlag = True
        SetListenSock = Addr
    End Function

    '-----------------------------------------------------------------------
    'サーバ側リッスンソケットをクローズ
    '-----------------------------------------------------------------------
    Public Sub CloseListenSock(ByVal ListenSock() As Integer)
        Dim i As Long

        ' Zero entries are skipped, so a partly filled array from a failed SetListenSock is
        ' handled.
        For i = 0 To UBound(ListenSock)
            If ListenSock(i) <> 0 Then
                ShutDown(ListenSock(i), 2)
                closesocket(ListenSock(i))
                ListenSock(i) = 0
            End If
        Next i

    End Sub

    Public Sub SetClient(ByVal PORTNUMBER As Integer, ByVal ServerAddress As String)
        Dim ServerAdd As Integer
        Dim ClientSock As sockaddr

        If fWsa = False Then
            WSAOpen()
        End If
        MySock = Socket(2, 1, 0)
        ' 16 is FD_CONNECT. The socket is now non-blocking, so connect below returns at once and
        ' the outcome arrives later as message 2064 on the form.
        WSAAsyncSelect(MySock, FRM.Handle.ToInt32, 2064, 16)

        ' Yields the server address in network byte order, or -1 when the name cannot be resolved.
        ServerAdd = GetHostByNameAlias(ServerAddress)
        ClientSock.sin_family = 2
        ClientSock.sin_port = htons(PORTNUMBER)
        ClientSock.sin_addr = ServerAdd
        ClientSock.sin_zero = StrDup(8, "0")
        connect(MySock, ClientSock, 16)

    End Sub
    ''' <summary>
    ''' Each call replaces the event mask set earlier on the socket, so all wanted FD_ flags must be
    ''' combined in FD_Command.
    ''' </summary>
    Public Sub WSelect(ByVal Sock As Integer, ByVal FD_Command As Integer)
        WSAAsyncSelect(Sock, FRM.Handle.ToInt32, 2064, FD_Command)
    End Sub
    Private Function GetMyLocalIPAddress(ByVal PCName As String) As Integer

        Dim hostent As HOSTENT
        Dim dwIPAddr As Integer
        Dim ptrHostent As Integer, ptrIPAddr As Integer

        ptrHostent = gethostbyname(PCName)

        If ptrHostent <> 0 Then
            ' Copies the HOSTENT the pointer refers to. h_addr_list points to an array of address
            ' pointers: the first pointer is read, then h_length bytes from that address.
            CopyMemory(hostent.h_name, ptrHostent, Len(hostent))
            CopyMemory(ptrIPAddr, hostent.h_addr_list, 4)
            CopyMemory(dwIPAddr, ptrIPAddr, hostent.h_length)
            GetMyLocalIPAddress = dwIPAddr
        Else
            GetMyLocalIPAddress = -1
        End If

    End Function
    ''' <summary>
    ''' Returns the peer's IPv4 address as an Integer in network byte order; AdToIP turns it into
    ''' text.
    ''' </summary>
    Public Function GetHisIP(ByVal Sock As Integer) As Integer
        Dim SInfo As sockaddr

        getpeername(Sock, SInfo, 16)
        GetHisIP = SInfo.sin_addr

    End Function

    Public Sub CloseSock()
        If MySock <> 0 Then
            ShutDown(MySock, 2)
            closesocket(MySock)
            MySock = 0
        End If
    End Sub
    ''' <summary>
    ''' Appends the end marker 255, 255, so Dat needs at least DataSize + 2 elements. For example,
    ''' DataSize 3000 sends 3002 bytes.
    ''' </summary>
    Public Sub SendDCTVideoDataSock(ByVal Sock As Integer, ByVal Dat() As Byte, ByVal DataSize As Integer, ByVal Num As Integer)

        Dim SendSize As Integer
        Dim SendByte As Integer, ret As Integer

        Dat(DataSize) = 255 : Dat(DataSize + 1) = 255
        SendSize = DataSize + 2
        ' send may accept fewer bytes than asked, so the loop sends the rest starting at SendByte;
        ' a send error (-1) ends it.
        Do
            ret = send(Sock, Dat(SendByte), SendSize, 0)
            If ret = -1 Then Exit Do
            SendByte = SendByte + ret
            SendSize = SendSize - ret
        Loop While SendSize <> 0
    End Sub
    Public Sub SendDCTVideoData(ByVal Dat() As Byte, ByVal DataSize As Integer, ByVal Num As Integer)

        Dim SendSize As Integer
        Dim SendByte As Integer, ret As Integer

        Dat(DataSize) = 255 : Dat(DataSize + 1) = 255
        SendSize = DataSize + 2
        Do
            ret = send(MySock, Dat(SendByte), SendSize, 0)
            If ret = -1 Then Exit Do
            SendByte = SendByte + ret
            SendSize = SendSize - ret
        Loop While SendSize <> 0

    End Sub
    ''' <summary>
    ''' Gathers one video frame until a read ends with the two 255 bytes. For example, reads of
    ''' 1460, 1460 and 82 bytes give Index 1460, 2920 and 3002; the last read ends in the marker, so
    ''' 3002 bytes are copied. The partial frame belongs to the CSock instance, not to the socket.
    ''' </summary>
    Public Sub RecvVideoDataSock(ByVal Sock As Integer, ByVal Data() As Byte)
        Static STData(RECVSIZE) As Byte
        Static Index As Integer
        Dim ret As Integer

        ' Asks only for the space still free, so the next read cannot run past STData.
        ret = Recv(Sock, STData(Index), RECVSIZE - Index, 0)
        If ret <= 0 Then Exit Sub
        Index = Index + ret
        ' At least two bytes are needed before the marker can be tested.
        If Index < 2 Then Exit Sub

        If (STData(Index - 2) = 255) And (STData(Index - 1) = 255) Then

            If Data IsNot Nothing AndAlso Index <= Data.Length Then
                CopyMemory(Data(0), STData(0), Index)
                Me.FLG = True
            End If
            Index = 0

        ElseIf Index >= RECVSIZE Then
            Index = 0
        End If
    End Sub
    Public Sub RecvVideoData(ByVal Data() As Byte)
        Static STData(RECVSIZE) As Byte
        Static Index As Integer
        Dim ret As Integer

        ret = Recv(MySock, STData(Index), RECVSIZE - Index, 0)
        If ret <= 0 Then Exit Sub
        Index = Index + ret
        If Index < 2 Then Exit Sub

        If (STData(Index - 2) = 255) And (STData(Index - 1) = 255) Then

            If Data IsNot Nothing AndAlso Index <= Data.Length Then
                CopyMemory(Data(0), STData(0), Index)
                Me.FLG = True
            End If
            Index = 0

        ElseIf Index >= RECVSIZE Then
            Index = 0
        End If
    End Sub
    ''' <summary>
    ''' Copies the first BufPress + 1 bytes of Data, which must be at least that long, and sends
    ''' them with the same partial-send loop. No marker is added; the receiver counts bytes instead.
    ''' </summary>
    Public Sub SendWaveDataSock(ByVal Sock As Integer, ByVal Data() As Byte)

        Dim SendByte As Integer, len As Integer, sendlen As Integer
        Dim STData(BufPress) As Byte

        len = BufPress + 1
        CopyMemory(STData(0), Data(0), len)

        Do
            sendlen = send(Sock, STData(SendByte), len, 0)
            If sendlen = -1 Then Exit Do
            SendByte = SendByte + sendlen
            len = len - sendlen
        Loop While len <> 0

    End Sub
    Public Sub SendWaveData(ByVal Data() As Byte)

        Dim SendByte As Integer, len As Integer, sendlen As Integer
        Dim STData(BufPress) As Byte

        len = BufPress + 1
        CopyMemory(STData(0), Data(0), len)

        Do
            sendlen = send(MySock, STData(SendByte), len, 0)
            If sendlen = -1 Then Exit Do
            SendByte = SendByte + sendlen
            len = len - sendlen
        Loop While len <> 0

    End Sub
    Public Sub RecvWaveDataSock(ByVal Sock As Integer, ByVal WOut() As Byte)

        Static STData(BufPress) As Byte
        Static Index As Integer
        Dim ret As Integer

        On Error GoTo err_recv
        ' Never asks for more than the rest of the current block, so one read cannot take bytes of
        ' the next block.
        ret = Recv(Sock, STData(Index), BufPress - Index + 1, 0)
        If ret <= 0 Then Exit Sub
        Index = Index + ret

        ' Index passes BufPress only when the block is complete. For example, reads of 1000 and
        ' 500 bytes reach 1500 > 1499, so 1500 bytes go to WOut and FWG is set. Any exception in
        ' this method ends it quietly.
        If Index > BufPress Then
            Index = 0
            Me.FWG = True
            CopyMemory(WOut(0), STData(0), BufPress + 1)
        End If
err_recv:
    End Sub
    Public Sub RecvWaveData(ByVal WOut() As Byte)

        Static STData(BufPress) As Byte
        Static Index As Integer
        Dim ret As Integer

        On Error GoTo err_recv
        ret = Recv(MySock, STData(Index), BufPress - Index + 1, 0)
        If ret <= 0 Then Exit Sub
        Index = Index + ret

        If Index > BufPress Then
            Index = 0
            Me.FWG = True
            CopyMemory(WOut(0), STData(0), BufPress + 1)
        End If
err_recv:
    End Sub


    ''' <summary>
    ''' Sends a 2-byte header, Num then WaveNum, followed by BufPress + 1 audio bytes: 1502 bytes in
    ''' one send call. CByte throws when either value is outside 0..255.
    ''' </summary>
    Public Sub SendWaveServerSock(ByVal Sock As Integer, ByVal Data() As Byte, ByVal Num As Integer, ByVal WaveNum As Integer)

        Dim len As Integer
        Dim STData(BufPress + 2) As Byte

        len = BufPress + 2 + 1
        CopyMemory(STData(2), Data(0), len - 2)
        STData(0) = CByte(Num)
        STData(1) = CByte(WaveNum)

        send(Sock, STData(0), len, 0)

    End Sub
    Public Sub SendWaveServer(ByVal Data() As Byte, ByVal Num As Integer, ByVal WaveNum As Integer)

        Dim len As Integer
        Dim STData(BufPress + 2) As Byte

        len = BufPress + 2 + 1
        CopyMemory(STData(2), Data(0), len - 2)
        STData(0) = CByte(Num)
        STData(1) = CByte(WaveNum)

        send(MySock, STData(0), len, 0)

    End Sub
    ''' <summary>
    ''' Encodes each UTF-16 character as two bytes, low byte first: "AB" becomes 41 00 42 00. buf
    ''' holds RECVSIZE + 1 bytes, room for 2500 characters.
    ''' </summary>
    Public Sub SendStartDataSock(ByVal Sock As Integer, ByVal SendData As String)

        Dim Data As Integer, i As Integer, j As Integer, buf(RECVSIZE) As Byte

        j = 0
        For i = 1 To Len(SendData)

            Data = AscW(Mid$(SendData, i, 1))
            ' AscW is negative for characters from &H8000 up. Adding 65536 brings the value into
            ' 0..65535, so Data \ 256 fits in a byte; for example, -223 becomes 65313, which gives
            ' low &H21 and high &HFF.
            If Data < 0 Then Data = Data + 65536
            buf(j) = CByte(Data And &HFF)
            j = j + 1
            buf(j) = CByte(Data \ 256)
            j = j + 1

        Next

        send(Sock, buf(0), Len(SendData) * 2, 0)

    End Sub
    Public Sub SendStartData(ByVal SendData As String)

        Dim Data As Integer, i As Integer, j As Integer, buf(RECVSIZE) As Byte

        ' Nothing is sent when no client socket is open.
        If MySock = 0 Then Exit Sub
        j = 0
        For i = 1 To Len(SendData)

            Data = AscW(Mid$(SendData, i, 1))
            If Data < 0 Then Data = Data + 65536
            buf(j) = CByte(Data And &HFF)
            j = j + 1
            buf(j) = CByte(Data \ 256)
            j = j + 1

        Next

        send(MySock, buf(0), Len(SendData) * 2, 0)

    End Sub
    ''' <summary>
    ''' Decodes whatever a single recv returns, taking byte pairs as low, high. An odd trailing byte
    ''' is ignored, and a 0 or -1 result leaves RecvData empty.
    ''' </summary>
    Public Sub RecvStartDataSock(ByVal Sock As Integer, ByRef RecvData As String)

        Dim recvbuf(RECVSIZE) As Byte
        Dim Data As Integer, sbuf As Integer, i As Integer, ret As Integer

        On Error GoTo err_recv

        RecvData = ""
        ret = Recv(Sock, recvbuf(0), RECVSIZE - 1, 0)


        For i = 1 To ret - 1 Step 2

            Data = recvbuf(i)
            sbuf = recvbuf(i - 1)
            ' Rebuilds the code unit as high * 256 + low; for example, bytes 41 00 give 65, "A".
            Data = Data * 256 + sbuf
            RecvData = RecvData & ChrW(Data)
        Next

        Exit Sub
err_recv:

    End Sub
    ''' <summary>
    ''' Returns -1 when recv fails. Otherwise it returns the default 0, even after an exception.
    ''' </summary>
    Public Function RecvStartData(ByRef RecvData As String) As Integer

        Dim recvbuf(RECVSIZE) As Byte
        Dim Data As Integer, sbuf As Integer, i As Integer, ret As Integer

        On Error GoTo err_recv

        RecvData = ""
        ret = Recv(MySock, recvbuf(0), RECVSIZE - 1, 0)

        If ret = -1 Then
            Return -1
        End If
        For i = 1 To ret - 1 Step 2

            Data = recvbuf(i)
            sbuf = recvbuf(i - 1)
            Data = Data * 256 + sbuf
            RecvData = RecvData & ChrW(Data)
        Next

        Exit Function
err_recv:

        Exit Function

    End Function
    Public Function AdToIP(ByVal IPaddress As Integer) As String
        Dim Tmp, HexStr As String, m As String, i As Integer

        Tmp = ""
        m = ""
        HexStr = Right("00000000" & Hex(IPaddress), 8)

        For i = 4 To 1 Step -1
            If i < 4 Then m = "."
            Tmp = Tmp & m & Trim(Str(Val("&H" & Mid$(HexStr, (i - 1) * 2 + 1, 2))))
        Next i

        AdToIP = Tmp

    End Function

    ''' <summary>
    ''' Returns the low 16 bits as a signed value. For example, &amp;H0001FFFF gives &amp;HFFFF,
    ''' which is above &amp;H7FFF, so the result is -1, while &amp;H00050003 gives 3.
    ''' </summary>
    Public Function LWORD(ByVal integerValue As Integer) As Integer
        If (integerValue And &HFFFF&) > &H7FFF Then
            LWORD = CInt((integerValue And &HFFFF&) - &H10000)
        Else
            LWORD = CInt(integerValue And &HFFFF&)
        End If
    End Function

    ''' <summary>
    ''' Returns the upper 16 bits; for example, &amp;H00050003 gives 5.
    ''' </summary>
    Public Function HWORD(ByVal integerValue As Integer) As Integer
        HWORD = (integerValue And &HFFFF0000) \ &H10000
    End Function
    ''' <summary>
    ''' Reads the first line of the named file in the program's startup folder. On any error the
    ''' file is closed and Nothing is returned.
    ''' </summary>
    Public Function AdrFileLoad(ByVal FNAME As String) As String
        On Error GoTo err_load
        FileOpen(1, Application.StartupPath & "\" & FNAME, OpenMode.Input)
        AdrFileLoad = LineInput(1)
        FileClose(1)
        Exit Function
err_load:
        FileClose(1)
    End Function
    ''' <summary>
    ''' Overwrites the file with Adr; AdrFileLoad reads it back.
    ''' </summary>
    Public Sub AdrFileSave(ByVal FNAME As String, ByVal Adr As String)

        FileOpen(1, Application.StartupPath & "\" & FNAME, OpenMode.Output)
        Print(1, Adr)
        FileClose(1)

    End Sub
    Private Function GetHostByNameAlias(ByVal strHostName As String) As Integer

        Dim lngAddr As Integer, ptrHostent As Integer, ptrIPAddr As Integer
        Dim hostent As HOSTENT

        lngAddr = inet_addr(strHostName)
        ' inet_addr gives INADDR_NONE (-1) for text that is not a dotted address, such as a host name.
        If lngAddr = -1 Then
            ptrHostent = gethostbyname(strHostName)
            '戻り値が空でなければ、構造体にコピー
            If ptrHostent <> 0 Then
                CopyMemory(hostent.h_name, ptrHostent, Len(hostent))
                CopyMemory(ptrIPAddr, hostent.h_addr_list, 4)
                CopyMemory(lngAddr, ptrIPAddr, hostent.h_length)
            Else
                lngAddr = -1
            End If
        End If
        GetHostByNameAlias = lngAddr

    End Function
    Public Function GetMyLocalIPString(ByVal IP As Integer) As String
        Dim HexStr, Str1, Str2 As String, i As Integer

        HexStr = ""
        Str1 = ""
        Str2 = ""

        HexStr = Right("0000" & Hex$(IP), 8)
        For i = 4 To 1 Step -1
            Str2 = Str(Val("&h" + Mid$(HexStr, (i - 1) * 2 + 1, 2)))
            ' Str puts a leading space before non-negative numbers, which this strips.
            Str2 = Right$(Str2, Len(Str2) - 1)

            Str1 = Str1 & Str2 & "."
        Next
        ' Removes the dot left after the fourth number.
        GetMyLocalIPString = Left$(Str1, Len(Str1) - 1)
    End Function
End Class
