''' <summary>
''' Stand-in for the FTDI D2XX driver (FTD2XX.DLL) and the DGA unit on its cable, neither of which
''' can be had here. It holds only the members that the program calls: one cable with one unit
''' that answers each request at once, the whole answer ready for the next read. Settings come
''' from the environment: DGA_CABLE (cable description, "DGA"), DGA_APP (application version,
''' "2.30"; "x..." runs only the bootloader), DGA_SERIAL ("0012160313"), DGA_TYPE (application
''' type, "Fxx LORSATO    ") and DGA_FLASH (file that gets the whole flash when "Q" starts the
''' application). Each request is written as one line to standard output.
''' </summary>
Module D2XX_mod
    Public Enum FT_STATUS
        FT_OK = 0
        FT_DEVICE_NOT_OPENED = 1
    End Enum

    Public Const FT_LIST_NUMBER_ONLY As Integer = 1
    Public Const FT_LIST_BY_INDEX As Integer = 2
    Public Const FT_OPEN_BY_DESCRIPTION As Integer = 4

    Public FT_Handle As Integer
    Public FT_RxQ_Bytes As Integer
    Public FT_Out_Buffer(8191) As Byte

    Private boOpen As Boolean
    Private boBootloader As Boolean
    Private sAppVersion, sSerial, sType, sFlashFile As String
    Private abFlash(12 * 65536 - 1) As Byte
    Private sReceived As String = ""
    Private sAnswer As String = ""
    Private iSector, iBlocks, iBlockLength As Integer

    Private Function Setting(ByVal sName As String, ByVal sDefault As String) As String
        Dim sValue As String = Environment.GetEnvironmentVariable(sName)
        If String.IsNullOrEmpty(sValue) Then Return sDefault
        Return sValue
    End Function

    Public Function FT_ListDevices(ByRef iCount As Integer, ByVal iBuffer As Integer, ByVal iFlags As Integer) As FT_STATUS
        iCount = 1
        Return FT_STATUS.FT_OK
    End Function

    ''' <summary>Writes the description and its ending Chr(0) into the caller's buffer, which keeps its length; one too short is overrun.</summary>
    Public Function FT_GetDeviceString(ByVal iIndex As Integer, ByRef sBuffer As String, ByVal iFlags As Integer) As FT_STATUS
        Dim sDescription As String = Setting("DGA_CABLE", "DGA")
        If sDescription.Length > sBuffer.Length Then Throw New AccessViolationException("The description overruns the buffer.")
        sBuffer = (sDescription & ChrW(0)).PadRight(sBuffer.Length).Substring(0, sBuffer.Length)
        Return FT_STATUS.FT_OK
    End Function

    ''' <summary>Opens the cable by its description and plugs in a fresh unit with erased flash.</summary>
    Public Function FT_OpenEx(ByVal sDescription As String, ByVal iFlags As Integer, ByRef iHandle As Integer) As FT_STATUS
        If iFlags <> FT_OPEN_BY_DESCRIPTION Or sDescription <> Setting("DGA_CABLE", "DGA") Then Return FT_STATUS.FT_DEVICE_NOT_OPENED
        sAppVersion = Setting("DGA_APP", "2.30")
        sSerial = Setting("DGA_SERIAL", "0012160313")
        sType = Setting("DGA_TYPE", "Fxx LORSATO    ")
        sFlashFile = Setting("DGA_FLASH", "")
        Bootloader("E"c, "111111111111")
        boOpen = True
        boBootloader = False
        sReceived = ""
        sAnswer = ""
        iHandle = 1
        Return FT_STATUS.FT_OK
    End Function

    Public Function FT_SetBaudRate(ByVal iHandle As Integer, ByVal iBaudRate As Integer) As FT_STATUS
        Return If(boOpen, FT_STATUS.FT_OK, FT_STATUS.FT_DEVICE_NOT_OPENED)
    End Function

    Public Function FT_Write_String(ByVal iHandle As Integer, ByVal sData As String, ByVal iCount As Integer, ByRef iWritten As Integer) As FT_STATUS
        If Not boOpen Then Return FT_STATUS.FT_DEVICE_NOT_OPENED
        iWritten = iCount
        Receive(sData.Substring(0, iCount))
        Return FT_STATUS.FT_OK
    End Function

    ''' <summary>Sends iCount bytes from the start of FT_Out_Buffer, whose first byte the caller hands in.</summary>
    Public Function FT_Write_Bytes(ByVal iHandle As Integer, ByRef bFirst As Byte, ByVal iCount As Integer, ByRef iWritten As Integer) As FT_STATUS
        If Not boOpen Then Return FT_STATUS.FT_DEVICE_NOT_OPENED
        Dim sb As New System.Text.StringBuilder(iCount)
        For i As Integer = 0 To iCount - 1
            sb.Append(ChrW(FT_Out_Buffer(i)))
        Next
        iWritten = iCount
        Receive(sb.ToString)
        Return FT_STATUS.FT_OK
    End Function

    Public Function FT_GetQueueStatus(ByVal iHandle As Integer, ByRef iRxBytes As Integer) As FT_STATUS
        If Not boOpen Then Return FT_STATUS.FT_DEVICE_NOT_OPENED
        iRxBytes = sAnswer.Length
        Return FT_STATUS.FT_OK
    End Function

    Public Function FT_Read_String(ByVal iHandle As Integer, ByRef sBuffer As String, ByVal iCount As Integer, ByRef iReturned As Integer) As FT_STATUS
        If Not boOpen Then Return FT_STATUS.FT_DEVICE_NOT_OPENED
        iReturned = Math.Min(iCount, sAnswer.Length)
        sBuffer = sAnswer.Substring(0, iReturned)
        sAnswer = sAnswer.Substring(iReturned)
        Return FT_STATUS.FT_OK
    End Function

    Public Function FT_Close(ByVal iHandle As Integer) As FT_STATUS
        boOpen = False
        Return FT_STATUS.FT_OK
    End Function

    ''' <summary>The unit takes each whole request from what has come in and answers it.</summary>
    Private Sub Receive(ByVal sData As String)
        sReceived = sReceived & sData
        Dim iLength As Integer
        Do While sReceived.Length > 0
            Dim sReply As String = Nothing
            Dim c As Char = sReceived.Chars(0)
            If c = ChrW(1) Then
                iLength = sReceived.IndexOf(ChrW(3)) + 1
                If iLength = 0 Then Exit Do
                sReply = Framed(sReceived.Substring(1, iLength - 2))
            ElseIf Not boBootloader Then
                iLength = 1
            ElseIf sReceived.StartsWith("BLS") Then
                iLength = 3
                sReply = "BS"
            ElseIf c = "E"c Or c = "S"c Or c = "C"c Or c = "P"c Then
                iLength = If(c = "E"c, 13, If(c = "S"c, 2, If(c = "C"c, 3, 1 + iBlockLength)))
                If sReceived.Length < iLength Then Exit Do
                sReply = Bootloader(c, sReceived.Substring(1, iLength - 1))
            ElseIf c = "Q"c Then
                iLength = 1
                boBootloader = False
                If sFlashFile <> "" Then IO.File.WriteAllBytes(sFlashFile, abFlash)
            ElseIf "BL".StartsWith(sReceived) Then
                Exit Do
            Else
                iLength = 1
            End If
            Dim sRequest As String = sReceived.Substring(0, iLength)
            sReceived = sReceived.Substring(iLength)
            If c = "P"c And boBootloader Then sRequest = "P " & iBlockLength & " bytes"
            Console.WriteLine("DGA unit: " & Printable(sRequest) & " -> " & If(sReply Is Nothing, "(no answer)", Printable(sReply)))
            If sReply IsNot Nothing Then sAnswer = sAnswer & sReply
        Loop
    End Sub

    Private Function Printable(ByVal s As String) As String
        Return New String(s.Where(Function(c) Not Char.IsControl(c)).ToArray())
    End Function

    Private Function Framed(ByVal sCode As String) As String
        Dim sReply As String
        Select Case sCode
            Case "3001"
                boBootloader = True
                Return "DGA"
            Case "3002" : sReply = sSerial
            Case "3003" : sReply = "D1.2"
            Case "3004" : sReply = sType
            Case "3005" : sReply = sAppVersion
            Case "30090" : sReply = "Q"
            Case Else
                If Not sCode.StartsWith("3009") Then Return Nothing
                sReply = "1"
        End Select
        Return ChrW(1) & sReply & ChrW(3)
    End Function

    Private Function Bootloader(ByVal c As Char, ByVal sArgs As String) As String
        Select Case c
            Case "E"c
                For i As Integer = 0 To abFlash.Length - 1
                    If sArgs.Chars(i \ 65536) = "1"c Then abFlash(i) = &HFF
                Next
                Return sArgs
            Case "S"c
                iSector = AscW(sArgs.Chars(0))
                iBlocks = 0
                Return "S" & sArgs
            Case "C"c
                iBlockLength = AscW(sArgs.Chars(0)) * 256 + AscW(sArgs.Chars(1))
                Return "C" & sArgs
            Case Else
                For i As Integer = 0 To iBlockLength - 1
                    abFlash(iSector * 65536 + iBlocks * iBlockLength + i) = CByte(AscW(sArgs.Chars(i)) And &HFF)
                Next
                iBlocks = iBlocks + 1
                Return "1"
        End Select
    End Function
End Module
