''' <summary>
''' Finds a USB device by trying four names in turn at 256000 baud, fills the window's labels and
''' title from shared flags and the application type, and then polls the device for replies. The
''' constructor runs InitCode, reads version info unless boALPINA_N54_Update is set, adjusts labels
''' and inputs, and calls OpenFSL100. If a device opens and boUpdateLereDGA is false, it sets
''' DecodePhase to 0, sends a command and starts MainTimer. Each tick reads USB data and then
''' decodes it, and the buttons send further framed commands that the timer picks up. Disposing the
''' form closes FT_Handle.
''' </summary>
Public Class FormAwFlsh

    Public ApplicationTyp As String
    Public BootLoader As String
    Public SerienNummer As String
    ''' <summary>
    ''' OpenFSL100 tries these four names in order, 1 to 4, and stops at the first one that opens.
    ''' </summary>
    Public Devicename1 As String = "E90"
    Public Devicename2 As String = "E82"
    Public Devicename3 As String = "DGA"
    Public Devicename4 As String = "MD1"


    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()


        InitCode()


        If boALPINA_N54_Update = False Then
            getAppInfo()        'hole SW-Versions info
        End If


        ' Outside Lere DGA update mode, the update button and the serial and number inputs stay
        ' hidden.
        If boUpdateLereDGA = False Then     'Update Lere DGA-Gerät
            Button_Update.Visible = False
            Label_SN.Visible = False
            Label_LorsatoNr.Visible = False

            TextBoxSN.Visible = False
            TextBox_AwrNr.Visible = False
            Label3.Visible = False
            Label4.Visible = False

        End If


        If boALPINA_N54_Update = False Then         'kein Update für Alpina B3 GT3 Motorkennung ?
            Dim sTextLine1 As String

            ' sAppTyp must hold at least 11 characters, otherwise Substring throws.
            Dim sAppTextMessage As String = sAppTyp.Substring(0, 11)

            ' The first 11 characters of sAppTyp choose the layout, so for example "Fxx LORSATO
            ' Pro" gets the Fxx layout.
            If sAppTextMessage = "Fxx LORSATO" Then

                If boPro Then
                    Label1.Text = "Fxx M3/4 Version"
                Else
                    Label1.Text = "NORMAL"
                End If

                Label_DKG.Text = "EXFCTR:"
                If boDGK Then
                    Label2.Text = "active"
                Else
                    Label2.Text = "-"
                End If

                Label_ExtKit.Visible = False

                Label3.Visible = False
                Label4.Visible = False

                Label_DPF.Visible = False

                sTextLine1 = sAppTyp & " V" & sAktAppVersion

                Text = sTextLine1
            Else
                If boPro Then
                    Label1.Text = "PRO"
                Else
                    Label1.Text = "BASIC"
                End If
                ' The title joins the type, edition and version, so type "X", edition PRO and
                ' version "1.2" give "X PRO V1.2".
                sTextLine1 = sAppTyp & " " & Label1.Text & " V" & sAktAppVersion
                Text = sTextLine1

                If boDGK Then
                    Label2.Text = "DKG active"
                Else
                    Label2.Text = "---"
                End If


                If boExtKit Then
                    Label3.Text = "Ext.Kit Type: " & boExtKit.ToString
                Else
                    Label3.Text = "---"
                End If

                If boDPF Then
                    Label4.Text = "DPF active"
                Else
                    Label4.Text = "---"
                End If

            End If

            Label5.Text = sCS
            Label6.Text = sAktAppVersion
        Else
            Label_ExtKit.Visible = False
            Label1.Visible = False
            Label2.Visible = False
            Label3.Visible = False
            Label4.Visible = False
            Label_DPF.Visible = False
            GroupBox1.Visible = False

            Me.Text = "Alpina B3GT3 V2.0"

        End If

        ' Only a return of 1 counts as found. A baud-rate failure returns -1, and when no name
        ' opens the function ends without a Return and gives 0, the Integer default, so both cases
        ' show the message.
        If OpenFSL100() = 1 Then                       'FSL100 Kabel zu finden ?
            BLVersion.Text = "DGA found."

            If boUpdateLereDGA = False Then     'Update Lese DGA-Gerät
                DecodePhase = 0                 'Lese Decodierphase
                ' Each command is ASCII text framed by Chr(1) before it and Chr(3) after it, and
                ' the reply is read later by MainTimer rather than here.
                boWrite_Data_String(Chr(1) & "3003" & Chr(3))
                MainTimer.Enabled = True        'Timer zum Lesen des Inputs
            End If

            If boECURuecksetzer = True Then
                MainTimer.Interval = 1          'nicht die 50ms der Windows, sondern 1ms
                Label1.Visible = False
                Label2.Visible = False
                Label_DKG.Visible = False
                Label_Typ.Visible = False
            End If


        Else
            MsgBox("no DGA found !?", vbExclamation)
        End If
    End Sub


    ''' <summary>
    ''' Returns 1 when a device opens and its baud rate is set, and -1 when one opens but setting
    ''' the baud rate fails. A later name is tried only if the earlier one fails to open.
    ''' </summary>
    Private Function OpenFSL100() As Integer

        If boOPENGeraet(Devicename1) = 1 Then
            If boSetBaudRate(256000) = 1 Then
                Return 1
            Else
                Return -1
            End If
        Else                                                        'erstmal neuen Namen prüfen
            If boOPENGeraet(Devicename2) = 1 Then
                If boSetBaudRate(256000) = 1 Then
                    Return 1
                Else
                    Return -1
                End If
            Else
                If boOPENGeraet(Devicename3) = 1 Then
                    If boSetBaudRate(256000) = 1 Then
                        Return 1
                    Else
                        Return -1
                    End If
                Else
                    If boOPENGeraet(Devicename4) = 1 Then
                        If boSetBaudRate(256000) = 1 Then
                            Return 1
                        Else
                            Return -1
                        End If

                    End If

                End If
            End If
        End If

    End Function

    'Device schliessen
    Private Sub FormFSL100_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        FT_Close(FT_Handle)
    End Sub

    Private Sub MainTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainTimer.Tick
        ' Reading comes before decoding, so DecodeUSBData works on the data gathered in the same
        ' tick.
        GetUSBData()
        DecodeUSBData()

    End Sub

    Private Sub Button_Update_Click(sender As Object, e As EventArgs) Handles Button_Update.Click

        ' DecodePhase is reset to 1 before sending, so the decoder reads the reply from that
        ' phase. The other branch leaves DecodePhase as it is.
        If boUpdateLereDGA = True Then      'Update Lese DGA (3001) 3001 SNR WNR
            DecodePhase = 1                 'Setze Lese Decodierphase zurück "1" (aktueller Ablauf neu laden, nächste Phase "1")
            boWrite_Data_String(Chr(1) & "3001" & Chr(3))
        Else
            boWrite_Data_String(Chr(1) & "3003" & Chr(3))
        End If

        MainTimer.Enabled = True        'Timer zum Lesen des Inputs

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' sInfoString is cleared and the timer started before the request, so the reply builds up
        ' from empty. infoNr is set to 10 only after the write.
        sInfoString = ""
        MainTimer.Enabled = True        'Timer zum Lesen des Inputs
        boWrite_Data_String(Chr(1) & "30090" & Chr(3))
        infoNr = 10
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ' MainTimer is not enabled here, so the reply is only read if the timer is already
        ' running.
        boWrite_Data_String(Chr(1) & "3001" & Chr(3))
        sInfoString = ""
    End Sub
End Class
