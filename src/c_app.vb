''' <summary>
''' Liest die Bytes, welche die Version, die möglich "Features" und
''' weitere Konstanten enthalten, ums daraus, die benötigten
''' Werte zu extrahieren und bereit zu stellen
''' </summary>
Public Module c_app
    ''' <summary>
    ''' Akt AppVersion
    ''' </summary>
    Public iAktAppVersion As Integer
    ''' <summary>
    ''' Akt AppVersion
    ''' </summary>
    Public sAktAppVersion As String
    ''' <summary>
    ''' Akt AppVersion
    ''' </summary>
    Public sAktAppVersion2 As String
    ''' <summary>
    ''' Ist DGK = True, sonst = False
    ''' </summary>
    Public boDGK As Boolean
    ''' <summary>
    ''' Ist ExtKit = True, sonst = False
    ''' </summary>
    Public boExtKit As Boolean
    ''' <summary>
    ''' Ist Pro = True, sonst = False
    ''' </summary>
    Public boPro As Boolean
    ''' <summary>
    ''' Ist DPF = True, sonst = False
    ''' </summary>
    Public boDPF As Boolean
    ''' <summary>
    ''' Enthält die AppTyp-Kennung
    ''' </summary>
    Public sAppTyp As String
    ''' <summary>
    ''' Enthält die CheckSum für den aktuellen Code
    ''' </summary>
    Public sCS As String
    '######################################################################
    '######################################################################
    ' <summary>
    ' Enthält ein Code-Feature ein zusätzliches Feature
    ' </summary>
    Public boALPINA_N54_Update = False
    Public boM3M4UpdateV23ExhaustFlap = False
    Public boNo14MileScreen = False
    Public boExhaustFlapUpdate = False
    Public boM3M4Upgrade = False
    Public boECURuecksetzer = False
    Public boUpdateLereDGA = False
    Public boCheckSN = False
    Public sCheckSN0 = "0012160313"
    Public sCheckSN1 = ""
    Public sCheckSN2 = ""
    Public boCheckAppTyp = True
    Public sApptype = "Fxx LORSATO    "

    ''' <summary>
    ''' Liest die Bytes, welche die Version, die möglich "Features" und
    ''' weitere Konstanten enthalten ums daraus, die benötigten
    ''' Werte zu extrahieren und bereit zu stellen
    ''' </summary>
    Public Sub getAppInfo()

        Dim s1 As String
        Dim s0 As String
        Dim s2 As String
        Dim i As Integer
        Dim j As Integer

#Region "read Values"
        'nimmt die Werte aus dem Update-Speicher $A000
        s0 = UpdateCode(8190)
        ' Both entries must hold at least 32 hex digits, or Chars throws. A Nothing entry fails
        ' before any flag is set, so the flags keep their values from the previous call.
        s1 = UpdateCode(8191)
        'bestimmt Pro-Software
        s2 = s0.Chars(23)
        ' Only the exact digit 1 sets a flag. Any other character clears it, so each call
        ' overwrites all four flags.
        If s2 = "1" Then  'Pro-Software
            boPro = True
        Else
            boPro = False
        End If
        'bestimmt DGK-Software
        s2 = s0.Chars(25)
        If s2 = "1" Then  'DGK-Software
            boDGK = True
        Else
            boDGK = False
        End If
        'bestimmt DPF-Software
        s2 = s0.Chars(27)
        If s2 = "1" Then  'DPF-Software
            boDPF = True
        Else
            boDPF = False
        End If
        'bestimmt ExtKit-Software
        s2 = s0.Chars(29)
        If s2 = "1" Then  'verlängerte (Schalt- und Geschwindigkeits-) Kalibrierung (31,7m/51,6m)?
            boExtKit = True
        Else
            boExtKit = False
        End If
        'CheckSum
        s2 = s1.Chars(30) & s1.Chars(31) & "h"
        ' The two checksum digits are copied as text and not checked as hex.
        sCS = s2
        'bestimmt die AppTyp-Kennung
        i = Convert.ToInt16(s0.Chars(30) & s0.Chars(31), 16)
        sAppTyp = ChrW(i)
        'hier soll auch der HW-Typ der Zieleinheit gelesen werden: $00 = N47, $56 = N54, $59 = N55, $30 = S85
        For j = 0 To 29 Step 2
            ' Positions 0 to 29 add 15 characters, so a successful read leaves sAppTyp 16
            ' characters long.
            i = Convert.ToInt16(s1.Chars(j) & s1.Chars(j + 1), 16)
            sAppTyp = sAppTyp & ChrW(i)
        Next
        'aktuelle Codeversion & Werteoffset
        'bestimmt die aktuelle Codeversion des DB-s-Codes
        'BA000h = $38, BA001h = $2c, BE000h = ,, = $30, BE001h =,, = $2e, BE002h =,, = $35
        'BE003h = ,, = $41, BE004h =,, = $33, BE005h =,, = $38, BE006h =,, = $2e, BE007h = ,, = $00
        i = Convert.ToInt16(s0.Chars(12) & s0.Chars(13), 16)
        ' The comma form drops the second byte. Only sAktAppVersion2 keeps all four.
        sAktAppVersion = ChrW(i)
        sAktAppVersion2 = ChrW(i)
        i = Convert.ToInt16(s0.Chars(14) & s0.Chars(15), 16)
        sAktAppVersion = sAktAppVersion & ","
        sAktAppVersion2 = sAktAppVersion2 & ChrW(i)
        i = Convert.ToInt16(s0.Chars(16) & s0.Chars(17), 16)
        sAktAppVersion = sAktAppVersion & ChrW(i)
        sAktAppVersion2 = sAktAppVersion2 & ChrW(i)
        i = Convert.ToInt16(s0.Chars(18) & s0.Chars(19), 16)
        sAktAppVersion = sAktAppVersion & ChrW(i)
        sAktAppVersion2 = sAktAppVersion2 & ChrW(i)
        ' The number is parsed as German, where the comma is the decimal separator, so "3,50"
        ' gives 350 whatever the current culture. This must run before the next line replaces the
        ' comma form.
        iAktAppVersion = CInt(Convert.ToDouble(sAktAppVersion, New Globalization.CultureInfo("de-DE")) * 100)
        sAktAppVersion = sAktAppVersion2

#End Region

    End Sub


End Module
