''' <summary>
''' Finds a USB device by its description string through the D2XX driver, opens it into the shared
''' FT_Handle and then sets its baud rate, writes strings or bytes, and reads whatever is waiting in
''' the receive queue into sRXString. boOPENGeraet has to succeed first, because every other
''' function passes FT_Handle to the driver. Get_USB_Device_Queue_Status leaves the waiting byte
''' count in the shared FT_RxQ_Bytes, and Read_Data_String relies on that value. Every function
''' except boOPENGeraet handles a driver error the same way: it stops FormAwFlsh.MainTimer, closes
''' that form and returns a failure code.
''' </summary>
Module D2xxZugriff
    ''' <summary>
    ''' Replaced on each read that finds data, sized to exactly the number of bytes that were
    ''' queued.
    ''' </summary>
    Public sRXString As String 'wird durch boRead_Data_String mit Daten gefüllt
    'Functions to open the USB connection to the device
    Function boOPENGeraet(ByVal Desc As String) As Integer
        Dim ftStatus As D2XX_mod.FT_STATUS
        Dim OUSBAnzahl As Integer = 0
        ' Passed as the second driver argument only while counting devices.
        Const RawDevicename As Integer = 0
        ' A 64-character buffer that the driver fills in with each device's description.
        Dim Devicename As String = Space(64)
        Dim x As Integer
        Dim AWBeanfundenCount As Integer = 0
        'Check for devices
        ftStatus = D2XX_mod.FT_ListDevices(OUSBAnzahl, RawDevicename, D2XX_mod.FT_LIST_NUMBER_ONLY)
        ' A failed count shows a message and returns -1.
        If (ftStatus = D2XX_mod.FT_STATUS.FT_OK) Then
            'List found devices and look if there is a FT_FLASH
            For x = 0 To OUSBAnzahl - 1
                ftStatus = D2XX_mod.FT_GetDeviceString(x, Devicename, D2XX_mod.FT_LIST_BY_INDEX Or D2XX_mod.FT_OPEN_BY_DESCRIPTION)
                If (ftStatus = D2XX_mod.FT_STATUS.FT_OK) Then
                    ' The driver returns a NUL-terminated description, so only the text before the
                    ' first Chr(0) is compared with Desc.
                    If (Devicename.Split(Chr(0))(0) = Desc) Then
                        AWBeanfundenCount = AWBeanfundenCount + 1
                    End If
                Else
                    'Fehler
                    MsgBox("Error 2 " + Desc, MsgBoxStyle.Critical)
                    boOPENGeraet = -1
                    Exit Function
                End If
            Next x
            ' With two or more matches only a warning is shown, nothing is opened, and the
            ' function returns its default 0. One match opens the device and returns 1. No match
            ' returns -1 without any message.
            If AWBeanfundenCount > 1 Then
                MsgBox("Mehr als einen " + Desc + " gefunden ?", MsgBoxStyle.Exclamation)
            ElseIf AWBeanfundenCount = 0 Then
                boOPENGeraet = -1 : Exit Function
            Else
                'Open
                ftStatus = D2XX_mod.FT_OpenEx(Desc, D2XX_mod.FT_OPEN_BY_DESCRIPTION, D2XX_mod.FT_Handle)
                ' Opening by description stores the handle in the shared FT_Handle that all later
                ' calls use.
                If (ftStatus = D2XX_mod.FT_STATUS.FT_OK) Then
                    boOPENGeraet = 1
                Else
                    MsgBox("Error 3 " + Desc, MsgBoxStyle.Critical)
                    boOPENGeraet = -1
                    Exit Function
                End If
            End If
        Else
            MsgBox("Fehler 1 " + Desc, MsgBoxStyle.Critical)
            boOPENGeraet = -1
            Exit Function
        End If
    End Function

    ''' <summary>
    ''' There is no As clause, so the result is an Object holding 1 or -1.
    ''' </summary>
    Function boSetBaudRate(ByVal Baudrate As Integer)
        Dim ftStatus As FT_STATUS
        ftStatus = FT_SetBaudRate(FT_Handle, Baudrate)
        If (ftStatus = FT_STATUS.FT_OK) Then
            boSetBaudRate = 1
        Else
            FormAwFlsh.MainTimer.Enabled = False
            FormAwFlsh.Close()
            boSetBaudRate = -1
            Exit Function
        End If
    End Function

    Function boWrite_Data_String(ByVal StringData As String) As Integer
        Dim ftStatus As FT_STATUS 'An status value 
        Dim Write_Count As Integer
        Dim BytesWritten As Integer

        ' Len counts characters, and that count is the number requested. BytesWritten is never
        ' checked, so a short write still returns 1.
        Write_Count = Len(StringData)
        'Write characters at customer defined speed.
        ftStatus = FT_Write_String(FT_Handle, StringData, Write_Count, BytesWritten)

        If (ftStatus = FT_STATUS.FT_OK) Then
            boWrite_Data_String = 1
        Else
            FormAwFlsh.MainTimer.Enabled = False
            FormAwFlsh.Close()
            boWrite_Data_String = -1
            Exit Function
        End If
    End Function

    Public Function Get_USB_Device_Queue_Status() As Integer
        Dim ftStatus As FT_STATUS
        ' Also refreshes the shared FT_RxQ_Bytes, which Read_Data_String uses next.
        ftStatus = FT_GetQueueStatus(FT_Handle, FT_RxQ_Bytes)
        If (ftStatus = FT_STATUS.FT_OK) Then
            Get_USB_Device_Queue_Status = FT_RxQ_Bytes
        Else
            FormAwFlsh.MainTimer.Enabled = False
            FormAwFlsh.Close()
            Get_USB_Device_Queue_Status = 0
            Exit Function
        End If
    End Function

    Public Function Read_Data_String() As Integer
        Dim ftStatus As FT_STATUS
        Dim BytesReturned As Integer

        Read_Data_String = 0

        ' This call updates FT_RxQ_Bytes, so the buffer is sized afterwards. For example, with 12
        ' bytes waiting, sRXString becomes 12 spaces, 12 bytes are read, and the function returns
        ' 12.
        If Get_USB_Device_Queue_Status() > 0 Then
            ' Initialise the data store
            sRXString = Space(FT_RxQ_Bytes)

            ' Now that we have the amount of data we want available, read it into the buffer
            ' The value in FT_RxQ_Bytes SHOULD be the total number of bytes that we want, 
            ' but you may want to check it as in Ex_Flash
            ftStatus = FT_Read_String(FT_Handle, sRXString, FT_RxQ_Bytes, BytesReturned)

            If (ftStatus = FT_STATUS.FT_OK) Then
                ' Returns the queued count, not BytesReturned.
                Read_Data_String = FT_RxQ_Bytes
            Else
                FormAwFlsh.MainTimer.Enabled = False
                FormAwFlsh.Close()
                Read_Data_String = 0
                Exit Function
            End If
        End If
    End Function

    ''' <summary>
    ''' Sends the first Write_Count bytes of the shared FT_Out_Buffer starting at index 0, so the
    ''' caller must fill it first. The function returns 1 or 0, not -1.
    ''' </summary>
    Public Function Write_Data_Bytes(ByVal Write_Count As Integer) As Integer
        Dim ftStatus As FT_STATUS
        Dim BytesWritten As Integer

        'Also moegliche Byte-weise per Write_Bytes
        ftStatus = FT_Write_Bytes(FT_Handle, FT_Out_Buffer(0), Write_Count, BytesWritten)
        If (ftStatus = FT_STATUS.FT_OK) Then
            Write_Data_Bytes = 1
        Else
            FormAwFlsh.MainTimer.Enabled = False
            FormAwFlsh.Close()
            Write_Data_Bytes = 0
            Exit Function
        End If

    End Function

End Module
