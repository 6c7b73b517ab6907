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

End Module
