Module C_flash

    ''' <summary>
    ''' These fields are declared without As, so they are Object.
    ''' </summary>
    Public iAnzahlSector = 2
    Public sSectorErase = "000011000000"
    Public boBlash_S4 = True
    Public boBlash_S5 = True
    Public boBlash_S6 = False
    Public boBlash_S7 = False
    Public boBlash_S8 = False
    Public boBlash_S9 = False
    Public boBlash_S10 = False

    '8192  'Array, das den Flash-Code speichert $0000-$1FFFh
    Public UpdateCode(8192) As String

    ''' <summary>
    ''' Fills UpdateCode(0) to UpdateCode(8191) from UpdateCode.bin in the program's folder, each
    ''' line the next 16 bytes as 32 upper-case hex digits.
    ''' </summary>
    Public Sub InitCode()
        Dim abCode() As Byte = IO.File.ReadAllBytes(IO.Path.Combine(My.Application.Info.DirectoryPath, "UpdateCode.bin"))
        For i As Integer = 0 To 8191
            UpdateCode(i) = BitConverter.ToString(abCode, i * 16, 16).Replace("-", "")
        Next
    End Sub

End Module
