''' <summary>
''' Collects strings read from the device and decodes them, one per call, through a state machine
''' held in module variables. GetUSBData queues each non-empty read, and DecodeUSBData dequeues one
''' and acts on it by DecodePhase. Phase 0 is an info exchange whose sub-step is infoNr, with
''' sInfoString gathering reply fragments until the expected length arrives. Depending on the c_app
''' options it can check the serial or application type, or write configuration items, before moving
''' on. Phases 1 to 6 start the bootloader, erase, select a sector, send the length and program
''' blocks, then advance sectors until the application is started.
''' </summary>
Module Timer
    ''' <summary>
    ''' The number is the queue's starting capacity; the queue holds whole received strings in
    ''' arrival order.
    ''' </summary>
    Public EmpfangsQueue As New Queue(500)
    ''' <summary>
    ''' 0 is the info exchange and 1 to 6 are flashing steps; 8, set after an ECU type reset, has no
    ''' case, so later data is dequeued and ignored.
    ''' </summary>
    Public DecodePhase As Integer = 0
    Public infoNr As Integer = 0
    Public iThisAppVersion As Integer
    Public sThisAppVersion As String
    Public bootloaderrun As Boolean
    ''' <summary>
    ''' Reply fragments build up here until a step sees its expected length; each step clears it
    ''' before sending its next request.
    ''' </summary>
    Public sInfoString As String = ""
  
    ''' <summary>
    ''' Sectors 5 to 10 each have a flag, set once phase 6 has checked that sector, so each is
    ''' selected or skipped at most once.
    ''' </summary>
    Public boBlash_S4_programmed = True
    Public boBlash_S5_programmed = False
    Public boBlash_S6_programmed = False
    Public boBlash_S7_programmed = False
    Public boBlash_S8_programmed = False
    Public boBlash_S9_programmed = False
    Public boBlash_S10_programmed = False
    Public Sub GetUSBData()
        If D2xxZugriff.Read_Data_String() > 0 Then
            EmpfangsQueue.Enqueue(D2xxZugriff.sRXString)
        End If
    End Sub
    Public Sub DecodeUSBData()
        Dim sData As String
        ' Handles at most one queued string per call and does nothing on an empty queue.
        If EmpfangsQueue.Count > 0 Then
            sData = CStr(EmpfangsQueue.Dequeue)
            Select Case DecodePhase
                Case 0 ' app info
                    ' A reply may arrive in pieces, so a step that sees too few characters exits
                    ' and waits for the next fragment to append.
                    sInfoString = sInfoString & sData
                    Select Case infoNr
                        Case 0
                            If sInfoString.Length <> 6 Then Exit Sub
                            If sInfoString.Substring(1, 1) <> "D" Then

                            Else
                                ' Character 0 of each reply is skipped; the four characters after
                                ' it are shown. Requests are framed by Chr(1) and Chr(3).
                                FormAwFlsh.BLVersion.Text = "BL: " & sInfoString.Substring(1, 4)
                                infoNr = 1
                                sInfoString = ""
                                D2xxZugriff.boWrite_Data_String(Chr(1) & "3005" & Chr(3))
                            End If
                        Case 1
                            If sInfoString.Length <> 6 Then Exit Sub
                            If (sInfoString.Chars(1) <> "x") Then
                                ' Characters 1 and 3 make the version: for "2" and "5" at those
                                ' places, sThisAppVersion is "25" and iThisAppVersion 25.
                                sThisAppVersion = sInfoString.Chars(1) & sInfoString.Chars(3)

                                iThisAppVersion = Int(sThisAppVersion)
                                bootloaderrun = False
                            Else
                                ' An "x" at character 1 sets bootloaderrun, which later skips the
                                ' serial and type checks and relaxes the serial length test.
                                bootloaderrun = True
                            End If
                            FormAwFlsh.AppVersion.Text = "App: " & sInfoString.Substring(1, 4)
                            infoNr = 2
                            sInfoString = ""
                            D2xxZugriff.boWrite_Data_String(Chr(1) & "3002" & Chr(3))
                        Case 2
                            ' Accepts 12 or 15 characters, or any length when bootloaderrun is
                            ' set.
                            If Not (sInfoString.Length = 12 Or sInfoString.Length = 15 Or bootloaderrun = True) Then Exit Sub
                            ' Mid is 1-based, so this takes the same ten characters as
                            ' Substring(1, 10).
                            Dim sSN As String = Mid(sInfoString, 2, 10)
                            ' The serial must equal one of three configured values. The ElseIf
                            ' order gives ECU reset priority over the M3M4 options, and those
                            ' priority over the exhaust flap update. If none is set, flashing
                            ' starts at phase 1.
                            If c_app.boCheckSN = True And bootloaderrun = False Then
                                If (sSN = c_app.sCheckSN0 Or sSN = c_app.sCheckSN1 Or sSN = c_app.sCheckSN2) Then
                                    FormAwFlsh.SerienNr.Text = "SN: " & sInfoString.Substring(1, 10)
                                    sInfoString = ""
                                    If c_app.boECURuecksetzer = True Then
                                        infoNr = 5
                                        D2xxZugriff.boWrite_Data_String(Chr(1) & "30090" & Chr(3))
                                    ElseIf c_app.boM3M4UpdateV23ExhaustFlap = True Or c_app.boM3M4Upgrade = True Then
                                        infoNr = 15
                                        D2xxZugriff.boWrite_Data_String(Chr(1) & "30090" & Chr(3))
                                    ElseIf c_app.boExhaustFlapUpdate = True Then
                                        infoNr = 16
                                        D2xxZugriff.boWrite_Data_String(Chr(1) & "30090" & Chr(3))
                                    Else
                                        D2xxZugriff.boWrite_Data_String(Chr(1) & "3001" & Chr(3))
                                        DecodePhase = 1
                                    End If
                                Else
                                    ' Nothing is sent on a mismatch, so the exchange goes no
                                    ' further.
                                    FormAwFlsh.Meldung.Text = " Try to update worng Serial Number !"
                                End If
                            ElseIf c_app.boCheckAppTyp = True Then
                                ' A running bootloader goes straight to flashing. Otherwise Label1
                                ' reading "xxxx" chooses the infoNr 4 check and any other text
                                ' chooses the infoNr 3 check.
                                If bootloaderrun = True Then
                                    sInfoString = ""
                                    D2xxZugriff.boWrite_Data_String(Chr(1) & "3001" & Chr(3))
                                    DecodePhase = 1
                                Else
                                    If FormAwFlsh.Label1.Text = "xxxx" Then
                                        sInfoString = ""
                                        infoNr = 4
                                        D2xxZugriff.boWrite_Data_String(Chr(1) & "3026" & Chr(3))
                                    Else
                                        sInfoString = ""
                                        infoNr = 3
                                        D2xxZugriff.boWrite_Data_String(Chr(1) & "3004" & Chr(3))
                                    End If
                                End If
                            ElseIf bootloaderrun = False Then
                                FormAwFlsh.SerienNr.Text = "SN: " & sInfoString.Substring(1, 10)
                                sInfoString = ""
                            Else
                                ' With no checks configured and the bootloader running, flashing
                                ' starts directly.
                                sInfoString = ""
                                D2xxZugriff.boWrite_Data_String(Chr(1) & "3001" & Chr(3))
                                DecodePhase = 1
                            End If
                        Case 3
                            Dim sType As String
                            ' With the N54 option the type is 9 characters from index 2, which
                            ' needs at least 11 characters. Otherwise it is 15 characters from
                            ' index 1, which needs 16.
                            If c_app.boALPINA_N54_Update = True Then
                                If sInfoString.Length < 11 Then Exit Sub
                                sType = sInfoString.Substring(2, 9)
                            Else
                                If sInfoString.Length < 16 Then Exit Sub
                                sType = sInfoString.Substring(1, 15)
                            End If

                            ' Flashing goes on only when the type equals c_app.sApptype.
                            If sType = c_app.sApptype Then
                                sInfoString = ""
                                D2xxZugriff.boWrite_Data_String(Chr(1) & "3001" & Chr(3))
                                DecodePhase = 1
                            Else
                                FormAwFlsh.Meldung.Text = " Try to update worng Appication !"
                            End If
                        Case 4
                            If sInfoString.Length < 6 Then Exit Sub
                            ' Characters 1 to 5 are compared with a fixed literal, not with
                            ' c_app.sApptype.
                            Dim sType As String = sInfoString.Substring(1, 5)
                            If sType = "F1EA0" Then
                                sInfoString = ""
                                D2xxZugriff.boWrite_Data_String(Chr(1) & "3001" & Chr(3))
                                DecodePhase = 1
                            Else
                                FormAwFlsh.Meldung.Text = " Try to update worng Appication !"
                            End If
                        Case 5 ' reset ecu type
                            Dim erg As String
                            ' Steps 5 and 6 each wait for a 3-character reply and read its middle
                            ' character; any other value leaves the step unchanged.
                            If sInfoString.Length <> 3 Then Exit Sub
                            erg = sInfoString.Substring(1, 1)
                            If erg = "Q" Then
                                sInfoString = ""
                                infoNr = 6
                                D2xxZugriff.boWrite_Data_String(Chr(1) & "300911" & Chr(3))
                            End If
                        Case 6
                            Dim erg As String
                            If sInfoString.Length <> 3 Then Exit Sub
                            erg = sInfoString.Substring(1, 1)
                            If erg = "1" Then
                                ' Phase 8 ends decoding without flashing; infoNr keeps its value
                                ' 6.
                                DecodePhase = 8
                                sInfoString = ""
                                infoNr = 6
                                FormAwFlsh.Meldung.Text = " ECU Type erfolgreich rückgesetzt!"
                            End If
                        Case 10
                            ' Steps 10 to 13 form a chain: a "Q" or "1" at character 1 sends the
                            ' next framed command and advances infoNr by one.
                            Dim erg As String
                            If sInfoString.Length <> 3 Then Exit Sub
                            erg = sInfoString.Substring(1, 1)
                            If erg = "Q" Then
                                sInfoString = ""
                                D2xxZugriff.boWrite_Data_String(Chr(1) & "300911" & Chr(3))
                                infoNr = 11
                            End If
                        Case 11
                            Dim erg As String
                            If sInfoString.Length <> 3 Then Exit Sub
                            erg = sInfoString.Substring(1, 1)
                            If erg = "1" Then
                                sInfoString = ""
                                D2xxZugriff.boWrite_Data_String(Chr(1) & "300912" & Chr(3))
                                infoNr = 12
                            End If
                        Case 12
                            Dim erg As String
                            If sInfoString.Length <> 3 Then Exit Sub
                            erg = sInfoString.Substring(1, 1)
                            If erg = "1" Then
                                sInfoString = ""
                                D2xxZugriff.boWrite_Data_String(Chr(1) & "300913" & Chr(3))
                                infoNr = 13
                            End If
                        Case 13
                            Dim erg As String
                            If sInfoString.Length <> 3 Then Exit Sub
                            erg = sInfoString.Substring(1, 1)
                            If erg = "1" Then
                                sInfoString = ""
                                Dim tmpSn As String
                                tmpSn = "0000000288DGA"
                                ' Fields in this command are separated by Chr(0).
                                D2xxZugriff.boWrite_Data_String(Chr(1) + "3009220000" + Chr(0) + "13" + Chr(0) + tmpSn + Chr(3))
                                infoNr = 14
                            End If
                        Case 15
                            Dim erg As String
                            If sInfoString.Length <> 3 Then Exit Sub
                            erg = sInfoString.Substring(1, 1)
                            If erg = "Q" Then
                                ' This writes the value "3" to item 0032. Only the V23 option goes
                                ' on to the 0033 write; boM3M4Upgrade alone waits for the final
                                ' acknowledgement.
                                D2xxZugriff.boWrite_Data_String(Chr(1) & "300922" & "0032" & Chr(0) & "0001" & Chr(0) & "3" & Chr(3))
                                ' infoNr 16 here expects the "1" acknowledgement of this write; 18
                                ' waits for the last acknowledgement.
                                If c_app.boM3M4UpdateV23ExhaustFlap = True Then
                                    infoNr = 16
                                Else
                                    infoNr = 18
                                End If
                                sInfoString = ""
                            End If
                        Case 16
                            Dim erg As String
                            If sInfoString.Length <> 3 Then Exit Sub
                            erg = sInfoString.Substring(1, 1)
                            ' Step 16 is reached two ways. From step 15 with the V23 option it
                            ' expects "1" for the previous write. Straight from the serial step
                            ' with boExhaustFlapUpdate it expects "Q", the reply to the request
                            ' sent there.
                            If (erg = "1" And c_app.boM3M4UpdateV23ExhaustFlap = True) Or (erg = "Q" And c_app.boExhaustFlapUpdate = True) Then
                                sInfoString = ""
                                D2xxZugriff.boWrite_Data_String(Chr(1) & "300922" & "0033" & Chr(0) & "0001" & Chr(0) & "U" & Chr(3))
                                ' boNo14MileScreen adds one more write at step 17 before the final
                                ' acknowledgement; otherwise the flow goes to 18.
                                If c_app.boNo14MileScreen = True Then
                                    infoNr = 17
                                Else
                                    infoNr = 18
                                End If
                            End If
                        Case 17
                            Dim erg As String
                            If sInfoString.Length <> 3 Then Exit Sub
                            erg = sInfoString.Substring(1, 1)
                            If erg = "1" Then
                                sInfoString = ""
                                D2xxZugriff.boWrite_Data_String(Chr(1) & "300922" & "0034" & Chr(0) & "0001" & Chr(0) & "3" & Chr(3))
                                infoNr = 18
                            End If
                        Case 18
                            ' Same 3-character test as the other steps, written as a nested If; a
                            ' "1" starts flashing.
                            If sInfoString.Length = 3 Then
                                Dim erg As String
                                erg = sInfoString.Substring(1, 1)
                                If erg = "1" Then
                                    sInfoString = ""
                                    D2xxZugriff.boWrite_Data_String(Chr(1) & "3001" & Chr(3))
                                    DecodePhase = 1
                                End If
                            End If
                    End Select
                Case 1 ' Bootloader starten
                    ' Unlike phase 0, each later phase compares single dequeued strings and does
                    ' not accumulate them (except the erase reply), so the reply must arrive as
                    ' exactly "DGA".
                    If sData = "DGA" Then
                        D2xxZugriff.boWrite_Data_String("BLS")
                        DecodePhase = 2
                    End If
                Case 2 ' bootloader starten
                    If sData = "BS" Then
                        FormAwFlsh.Meldung.Text = " Boot Loader connected"
                        ' The phase is set before the erase is sent, so its reply is decoded by
                        ' phase 3.
                        DecodePhase = 3
                        send_erase_commando()
                    End If
                Case 3 ' flash löschen
                    ' The erase reply is gathered to 12 characters and must equal sSectorErase
                    ' exactly; otherwise the phase stays at 3.
                    sSectorEraseRead = sSectorEraseRead & sData
                    If sSectorEraseRead.Length = 12 Then
                        FormAwFlsh.Meldung.Text = "Update start."
                        If sSectorEraseRead = sSectorErase Then
                            ' Aktsector was set to 4 by send_erase_commando.
                            send_selectsector_commando(Aktsector)
                            DecodePhase = 4
                        End If
                    End If
                Case 4 ' sector selected
                    Dim selectedsector As Byte
                    If sData.Length <> 2 Then Exit Sub
                    ' Convert.ToByte on a Char gives its character code, so a reply whose second
                    ' character is Chr(4) confirms sector 4.
                    selectedsector = Convert.ToByte(sData.Chars(1))
                    If selectedsector = Aktsector Then
                        send_progleange_commando(8192)
                        DecodePhase = 5
                    End If
                Case 5
                    Dim ret As Integer
                    If sData.Length <> 3 Then Exit Sub
                    Dim lengthbyte As Byte
                    Dim b1, b2 As String
                    ' Each reply character's code becomes two hex digits: Chr(&H20) and Chr(0)
                    ' give "20" and "00", so ret is &H2000 = 8192. Without the padding, Chr(0)
                    ' gives "0", the string becomes "200" and ret is 512.
                    lengthbyte = Convert.ToByte(sData.Chars(1))
                    b1 = Hex(lengthbyte)
                    If b1.Length = 1 Then
                        b1 = "0" & b1
                    End If
                    lengthbyte = Convert.ToByte(sData.Chars(2))
                    b2 = Hex(lengthbyte)
                    If b2.Length = 1 Then
                        b2 = "0" & b2
                    End If
                    ret = Convert.ToInt16(b1 + b2, 16)
                    If ret = 8192 Then
                        ' The first block is sent here, so Akt8Kblock is 1 when phase 6 begins.
                        send_prog8kBlock_commando()
                        Akt8Kblock = Akt8Kblock + 1
                        DecodePhase = 6
                    End If
                Case 6
                    If sData = "1" Then
                        ' Each "1" acknowledgement sends another block until 8 blocks, 65536
                        ' bytes, fill the sector.
                        If Akt8Kblock < 8 Then
                            send_prog8kBlock_commando()
                            Akt8Kblock = Akt8Kblock + 1
                        Else
                            ' Each flag block below handles one sector from 5 to 10. If the sector
                            ' is flagged in c_flash and is the current one, it is selected and
                            ' phase 4 resumes; otherwise Aktsector steps past it. With no sector
                            ' flagged, Aktsector goes from 5 up to 11.
                            Aktsector = Aktsector + 1
                            If boBlash_S5_programmed = False Then ' if Blash E sector isnt flashed toflash it
                                boBlash_S5_programmed = True
                                If c_flash.boBlash_S5 = True And Aktsector = 5 Then
                                    send_selectsector_commando(Aktsector)
                                    DecodePhase = 4
                                    Exit Sub
                                Else
                                    Aktsector = Aktsector + 1
                                End If
                            End If
                            If boBlash_S6_programmed = False Then ' if Blash D sector isnt flashed toflash it
                                boBlash_S6_programmed = True
                                If c_flash.boBlash_S6 = True And Aktsector = 6 Then
                                    send_selectsector_commando(Aktsector)
                                    DecodePhase = 4
                                    Exit Sub
                                Else
                                    Aktsector = Aktsector + 1
                                End If
                            End If
                            If boBlash_S7_programmed = False Then ' if Blash C sector isnt flashed toflash it
                                boBlash_S7_programmed = True
                                If c_flash.boBlash_S7 = True And Aktsector = 7 Then
                                    send_selectsector_commando(Aktsector)
                                    DecodePhase = 4
                                    Exit Sub
                                Else
                                    Aktsector = Aktsector + 1
                                End If
                            End If
                            If boBlash_S8_programmed = False Then ' if Blash B sector isnt flashed toflash it
                                boBlash_S8_programmed = True
                                If c_flash.boBlash_S8 = True And Aktsector = 8 Then
                                    send_selectsector_commando(Aktsector)
                                    DecodePhase = 4
                                    Exit Sub
                                Else
                                    Aktsector = Aktsector + 1
                                End If
                            End If
                            If boBlash_S9_programmed = False Then
                                boBlash_S9_programmed = True
                                If c_flash.boBlash_S9 = True And Aktsector = 9 Then
                                    send_selectsector_commando(Aktsector)
                                    DecodePhase = 4
                                    Exit Sub
                                Else
                                    Aktsector = Aktsector + 1
                                End If
                            End If
                            If boBlash_S10_programmed = False Then
                                boBlash_S10_programmed = True
                                If c_flash.boBlash_S10 = True And Aktsector = 10 Then
                                    send_selectsector_commando(Aktsector)
                                    DecodePhase = 4
                                    Exit Sub
                                Else
                                    Aktsector = Aktsector + 1
                                End If
                            End If
                            ' Only once Aktsector reaches 11 does it start the application, stop
                            ' MainTimer and close the device handle.
                            If Aktsector = 11 Then
                                send_starteApplication_commando()
                                FormAwFlsh.Meldung.Text = "Update finished."
                                FormAwFlsh.MainTimer.Enabled = False
                                D2XX_mod.FT_Close(FT_Handle)
                            End If
                        End If
                    End If
               
            End Select

        End If
    End Sub
   
End Module
