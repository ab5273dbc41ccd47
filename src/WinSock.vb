'WinSock の宣言
Public Module WinSock

    ''' <summary>
    ''' Filled by WSAStartup; the two strings are fixed buffers of 257 and 129 characters, one more
    ''' than the longest text each can hold.
    ''' </summary>
    Public Structure WSADataType
        Public wVersion As Short
        Public wHighVersion As Short
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=257)> Public szDescription As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=129)> Public szSystemStatus As String
        Public iMaxSockets As Short
        Public iMaxUdpDg As Short
        Public lpVendorInfo As Integer
    End Structure

    ''' <summary>
    ''' IPv4 address for bind, connect, accept and getpeername: family 2, port from htons, address
    ''' from inet_addr, then eight padding characters; callers pass 16 as its length.
    ''' </summary>
    Public Structure sockaddr
        Public sin_family As Short
        Public sin_port As Short
        Public sin_addr As Integer
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=8)> Public sin_zero As String
    End Structure

    Public Declare Function WSAStartup Lib "wsock32" (ByVal wVR As Integer, ByRef lpWSAD As WSADataType) As Integer
    Public Declare Function WSACleanup Lib "wsock32" () As Integer
    ''' <summary>
    ''' Puts the socket in non-blocking mode and posts wMsg to hwnd for each event in the lEvent
    ''' mask, such as 1 Or 32 for read and close.
    ''' </summary>
    Public Declare Function WSAAsyncSelect Lib "wsock32" (ByVal s As Integer, ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal lEvent As Integer) As Integer
    Public Declare Function Socket Lib "wsock32" Alias "socket" (ByVal af As Integer, ByVal s_type As Integer, ByVal protocol As Integer) As Integer
    Public Declare Function htons Lib "wsock32" (ByVal hostshort As Integer) As Short
    Public Declare Function inet_addr Lib "wsock32" (ByVal cp As String) As Integer
    Public Declare Function bind Lib "wsock32" (ByVal s As Integer, ByRef addr As sockaddr, ByVal namelen As Integer) As Integer
    Public Declare Function listen Lib "wsock32" (ByVal s As Integer, ByVal backlog As Integer) As Integer
    Public Declare Function connect Lib "wsock32" (ByVal s As Integer, ByRef name As sockaddr, ByVal namelen As Integer) As Integer
    ''' <summary>
    ''' addrlen is ByRef, so a literal 16 is passed through a temporary copy.
    ''' </summary>
    Public Declare Function accept Lib "wsock32" (ByVal s As Integer, ByRef addr As sockaddr, ByRef addrlen As Integer) As Integer
    Public Declare Function ShutDown Lib "wsock32" Alias "shutdown" (ByVal s As Integer, ByVal how As Integer) As Integer
    Public Declare Function closesocket Lib "wsock32" (ByVal s As Integer) As Integer
    ''' <summary>
    ''' Returns a pointer to a HOSTENT, or 0 when the name cannot be resolved.
    ''' </summary>
    Public Declare Function gethostbyname Lib "wsock32" (ByVal host_name As String) As Integer
    Public Declare Function getpeername Lib "wsock32" (ByVal s As Integer, ByRef sName As sockaddr, ByRef namelen As Integer) As Integer
    ''' <summary>
    ''' buf is the first byte of an array passed ByRef; the result is the byte count, 0 from recv
    ''' when the peer has closed, or -1 on error.
    ''' </summary>
    Public Declare Function send Lib "wsock32" (ByVal s As Integer, ByRef buf As Byte, ByVal buflen As Integer, ByVal flags As Integer) As Integer
    Public Declare Function Recv Lib "wsock32" Alias "recv" (ByVal s As Integer, ByRef buf As Byte, ByVal buflen As Integer, ByVal flags As Integer) As Integer

End Module
