''' <summary>
''' Sends the flashing commands to the bootloader through D2xxZugriff: erase, sector select, block
''' length, 8192-byte program blocks and application start. DecodeUSBData in Timer calls them in
''' that order. The erase command resets ProgLine and Aktsector, and the select command resets
''' Akt8Kblock.
''' </summary>
Module Loader
    Public Akt8Kblock As Integer = 0
    Public sSectorEraseRead As String
    Public ProgLine As Integer
    Public Aktsector As Byte

    Public Sub send_erase_commando()
        ProgLine = 0
        Aktsector = 4
        Dim sTemp As String
        sTemp = "E"
        ' Cleared because the erase reply is collected here and compared with the sSectorErase
        ' sent after "E".
        sSectorEraseRead = ""
        sTemp = sTemp + sSectorErase
        D2xxZugriff.boWrite_Data_String(sTemp)
    End Sub

    Public Sub send_selectsector_commando(ByVal sector As Byte)
        D2xxZugriff.boWrite_Data_String("S")
        Akt8Kblock = 0
        FT_Out_Buffer(0) = sector
        D2xxZugriff.Write_Data_Bytes(1)
    End Sub

    Public Sub send_progleange_commando(ByVal progleange As Integer)
        D2xxZugriff.boWrite_Data_String("C")
        Dim prog1 As Byte
        Dim prog2 As Byte
        Dim hexprog As String
        hexprog = Hex(progleange)
        ' Sends two bytes, high byte first: 8192 gives Hex "2000", so prog1 is &H20 and prog2 is
        ' &H00.
        prog1 = Convert.ToInt16(hexprog.Chars(0) & hexprog.Chars(1), 16)
        prog2 = Convert.ToInt16(hexprog.Chars(2) & hexprog.Chars(3), 16)
        FT_Out_Buffer(0) = prog1
        FT_Out_Buffer(1) = prog2
        D2xxZugriff.Write_Data_Bytes(2)
    End Sub
    Public Sub send_prog8kBlock_commando()
        D2xxZugriff.boWrite_Data_String("P")
        Dim i, s As Integer
        Dim hexind As Byte
        Dim hexhex As String
        Dim temp As String

        Dim out_index As Integer = 0
        Dim r As Integer = 0
        Do
            temp = UpdateCode(ProgLine)
            s = 0
            ' Each UpdateCode line is a hex string decoded two characters per byte; 512 lines are
            ' read, then 8192 buffer bytes are sent.
            For i = 0 To temp.Length / 2 - 1
                hexhex = temp.Chars(s) & temp.Chars(s + 1)

                s = s + 2
                hexind = Convert.ToInt16(hexhex, 16)
                FT_Out_Buffer(out_index) = hexind
                out_index += 1
            Next
            ProgLine = ProgLine + 1
            ' 4096 lines per sector is 8 blocks of 512 lines.
            FormAwFlsh.ProgressBar_Flash.Value = ProgLine / (iAnzahlSector * 4096) * 100
            r += 1
        Loop While (r <= 511)
        D2xxZugriff.Write_Data_Bytes(8192)


    End Sub
    Public Sub send_starteApplication_commando()
        D2xxZugriff.boWrite_Data_String("Q")
    End Sub
End Module
