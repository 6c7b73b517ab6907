Imports Xunit

''' <summary>
''' Drives the program as it runs: the main form made by My.Forms, then the timer's work until it
''' comes to rest, against the stand-in unit in stubs/D2XX_mod.vb. The program's state lives in
''' modules, so each test resets it first.
''' </summary>
Public Class UnitTests
    Private ReadOnly Log As New IO.StringWriter

    Public Sub New()
        Console.SetOut(Log)
        For Each sName As String In {"DGA_CABLE", "DGA_APP", "DGA_SERIAL", "DGA_TYPE", "DGA_FLASH"}
            Environment.SetEnvironmentVariable(sName, Nothing)
        Next
        c_app.boM3M4UpdateV23ExhaustFlap = False
        c_app.boNo14MileScreen = False
        c_app.boExhaustFlapUpdate = False
        c_app.boM3M4Upgrade = False
        c_app.boECURuecksetzer = False
        c_app.boUpdateLereDGA = False
        c_app.boCheckSN = False
        EmpfangsQueue.Clear()
        DecodePhase = 0
        infoNr = 0
        sInfoString = ""
        boBlash_S5_programmed = False
        boBlash_S6_programmed = False
        boBlash_S7_programmed = False
        boBlash_S8_programmed = False
        boBlash_S9_programmed = False
        boBlash_S10_programmed = False
        ' Only sector 5 is enabled by default; the flashing theory sets both flags itself.
        c_flash.boBlash_S5 = True
        c_flash.boBlash_S8 = False
    End Sub

    Private Function MakeForm() As FormAwFlsh
        ' Setting the My.Forms property to Nothing drops the cached form, so the next read builds
        ' a new one that runs its startup again.
        MeldaLia.My.MyProject.Forms.FormAwFlsh = Nothing
        Return MeldaLia.My.MyProject.Forms.FormAwFlsh
    End Function

    ''' <summary>What MainTimer_Tick does, for as long as the timer runs and replies come in.</summary>
    Private Sub RunToRest(ByVal form As FormAwFlsh)
        ' Mirrors the timer, but also stops once a read leaves EmpfangsQueue empty, so the loop
        ' cannot spin waiting for a reply.
        Do While form.MainTimer.Enabled
            MeldaLia.Timer.GetUSBData()
            If EmpfangsQueue.Count = 0 Then Exit Do
            MeldaLia.Timer.DecodeUSBData()
        Loop
    End Sub

    ''' <summary>The requests that reached the unit, in order, as the stand-in prints them.</summary>
    Private Function Requests() As String
        Return String.Join(" ", Log.ToString.Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).
            Where(Function(l) l.StartsWith("DGA unit: ")).Select(Function(l) l.Substring(10, l.IndexOf(" -> ") - 10)))
    End Function

    <Fact>
    Public Sub ShowsTheShippedImagesInfo()
        Dim form As FormAwFlsh = MakeForm()
        Assert.Equal("Fxx LORSATO      V3.50", form.Text)
        Assert.Equal("Fxx M3/4 Version", form.Label1.Text)
        Assert.Equal("active", form.Label2.Text)
        Assert.Equal("3.50", form.Label6.Text)
        Assert.Equal("5Ah", form.Label5.Text)
        Assert.Equal("DGA found.", form.BLVersion.Text)
    End Sub

    <Fact>
    Public Sub GetAppInfoClearsFlagsAndTakesTypeAndChecksumAsText()
        ' Both flags start as True, so the asserts show that getAppInfo clears them rather than
        ' finding them already False.
        c_app.boPro = True
        c_app.boDPF = True
        ' Pins the culture so the expected version text and number do not depend on the machine
        ' running the test.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")
        UpdateCode(8190) = "FFFFFFFFFFFF332E3530FF0201000046"
        ' The last two characters are not hex digits, yet the test expects "ZZh", so the checksum
        ' must be copied as text rather than parsed.
        UpdateCode(8191) = "414243444546474849505152535455ZZ"
        getAppInfo()
        Assert.False(c_app.boPro)
        Assert.True(c_app.boDGK)
        Assert.False(c_app.boDPF)
        Assert.Equal("FABCDEFGHIPQRSTU", c_app.sAppTyp)
        Assert.Equal("ZZh", c_app.sCS)
        Assert.Equal("3.50", c_app.sAktAppVersion)
        Assert.Equal(350, c_app.iAktAppVersion)
    End Sub

    <Fact>
    Public Sub FindsNoCableOfAnotherName()
        Dim form As FormAwFlsh = MakeForm()
        ' The cable is renamed only after the form has started against the default one; from then
        ' on each of the form's device names must give -1.
        Environment.SetEnvironmentVariable("DGA_CABLE", "USB Serial")
        For Each sName As String In {form.Devicename1, form.Devicename2, form.Devicename3, form.Devicename4}
            Assert.Equal(-1, boOPENGeraet(sName))
        Next
    End Sub

    <Fact>
    Public Sub ReadsTheUnitAndStopsAtAnotherType()
        Environment.SetEnvironmentVariable("DGA_TYPE", "Fxx OTHER      ")
        Dim form As FormAwFlsh = MakeForm()
        RunToRest(form)
        Assert.Equal("BL: D1.2", form.BLVersion.Text)
        Assert.Equal("App: 2.30", form.AppVersion.Text)
        Assert.Equal(" Try to update worng Appication !", form.Meldung.Text)
        ' The order shows that the type request 3004 comes last and that no 3001 follows it once
        ' the type differs.
        Assert.Equal("3003 3005 3002 3004", Requests())
    End Sub

    <Theory>
    <InlineData("2.30", "", 5)>
    <InlineData("x.xx", "x", 5)>
    <InlineData("2.30", "", 8)>
    Public Sub FlashesSector4AndTheNextEnabledWithTheImage(ByVal sAppVersion As String, ByVal sSerial As String, ByVal iSector As Integer)
        ' Lines 0 to 8189 differ from each other; the info lines stay those shipped.
        Dim sImage As String = IO.Path.Combine(MeldaLia.My.MyProject.Application.Info.DirectoryPath, "UpdateCode.bin")
        Dim abImage() As Byte = IO.File.ReadAllBytes(sImage)
        For i As Integer = 0 To 8189 * 16 - 1
            abImage(i) = CByte((i \ 16 >> (i Mod 2 * 8)) And &HFF)
        Next
        IO.File.WriteAllBytes(sImage, abImage)
        Dim sFlash As String = IO.Path.GetTempFileName()
        Environment.SetEnvironmentVariable("DGA_FLASH", sFlash)
        Environment.SetEnvironmentVariable("DGA_APP", sAppVersion)
        Environment.SetEnvironmentVariable("DGA_SERIAL", sSerial)
        ' Each line assigns a Boolean comparison, so exactly one of sectors 5 and 8 is enabled.
        c_flash.boBlash_S5 = iSector = 5
        c_flash.boBlash_S8 = iSector = 8
        Dim form As FormAwFlsh = MakeForm()
        RunToRest(form)
        Assert.Equal("Update finished.", form.Meldung.Text)
        Assert.Equal(100, form.ProgressBar_Flash.Value)
        Dim abFlash() As Byte = IO.File.ReadAllBytes(sFlash)
        Assert.Equal(abImage.Take(2 * 65536), abFlash.Skip(4 * 65536).Take(65536).Concat(abFlash.Skip(iSector * 65536).Take(65536)))
        IO.File.Delete(sFlash)
    End Sub

    <Theory>
    <InlineData(3, "Fxx LOR", "SATO    ")>
    <InlineData(4, "F1", "EA0")>
    Public Sub TakesATypeReplyThatComesInPieces(ByVal iInfoNr As Integer, ByVal sFirst As String, ByVal sRest As String)
        boOPENGeraet("DGA")
        infoNr = iInfoNr
        EmpfangsQueue.Enqueue(ChrW(1) & sFirst)
        ' The framed reply arrives in two pieces, so each DecodeUSBData call sees only part of it,
        ' yet after both calls only 3001 has been sent.
        EmpfangsQueue.Enqueue(sRest & ChrW(3))
        MeldaLia.Timer.DecodeUSBData()
        MeldaLia.Timer.DecodeUSBData()
        Assert.Equal(1, DecodePhase)
        Assert.Equal("3001", Requests())
    End Sub

    <Theory>
    <InlineData("0012160399", "", "3003 3005 3002", " Try to update worng Serial Number !", 0)>
    <InlineData("0012160313", "ECU", "3003 3005 3002 30090 300911", " ECU Type erfolgreich rückgesetzt!", 0)>
    <InlineData("0012160313", "M3M4", "3003 3005 3002 30090 300922003200013 3001 BLS", "Update finished.", 100)>
    <InlineData("0012160313", "V23", "3003 3005 3002 30090 300922003200013 30092200330001U 300922003400013 3001 BLS", "Update finished.", 100)>
    <InlineData("0012160313", "Flap", "3003 3005 3002 30090 30092200330001U 3001 BLS", "Update finished.", 100)>
    Public Sub CheckSNRunsTheChosenSettingsPath(ByVal sSerial As String, ByVal sOption As String, ByVal sRequests As String, ByVal sMessage As String, ByVal iProgress As Integer)
        Environment.SetEnvironmentVariable("DGA_SERIAL", sSerial)
        c_app.boCheckSN = True
        c_app.boECURuecksetzer = sOption = "ECU"
        c_app.boM3M4Upgrade = sOption = "M3M4"
        c_app.boM3M4UpdateV23ExhaustFlap = sOption = "V23"
        ' The V23 option is set together with boNo14MileScreen.
        c_app.boNo14MileScreen = sOption = "V23"
        c_app.boExhaustFlapUpdate = sOption = "Flap"
        Dim form As FormAwFlsh = MakeForm()
        RunToRest(form)
        ' StartsWith is used because the bootloader requests after "3001 BLS" are not checked
        ' here.
        Assert.StartsWith(sRequests, Requests())
        Assert.Equal(sMessage, form.Meldung.Text)
        Assert.Equal(iProgress, form.ProgressBar_Flash.Value)
    End Sub

    <Fact>
    Public Sub UpdateStartSendsNothingUntilClicked()
        c_app.boUpdateLereDGA = True
        Dim form As FormAwFlsh = MakeForm()
        ' The form is shown so the button's visibility is real; nothing may reach the unit before
        ' the click.
        form.Show()
        Assert.True(form.Button_Update.Visible)
        Assert.Equal("", Requests())
        form.Button_Update.PerformClick()
        RunToRest(form)
        Assert.StartsWith("3001 BLS", Requests())
        Assert.Equal("Update finished.", form.Meldung.Text)
    End Sub

    <Theory>
    <InlineData("Button1_Click", "30090 300911 300912 300913 3009220000130000000288DGA")>
    <InlineData("Button3_Click", "3001")>
    Public Sub ResetButtonsReachTheUnit(ByVal sHandler As String, ByVal sRequests As String)
        c_app.boUpdateLereDGA = True
        Dim form As FormAwFlsh = MakeForm()
        ' The handlers are private, so they are invoked through reflection with the form as
        ' sender.
        GetType(FormAwFlsh).GetMethod(sHandler, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(form, {form, EventArgs.Empty})
        RunToRest(form)
        Assert.Equal(sRequests, Requests())
    End Sub
End Class
