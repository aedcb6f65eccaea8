Module moMain

    ' Set by cmdExit_Click; frmStart's Form_Closing lets the window close only while it is True.
    Public isClosingGewollt As Boolean

    ' Target files, set by frmStart.initFrm.
    Public zKernDat As String
    Public zBetrDat As String

    ' One fixed encoding for the sources and the targets, the same on every machine.
    Public enc As System.Text.Encoding = System.Text.Encoding.GetEncoding(1252)

    Public Const Trennzeichen As String = vbTab

    Sub Main()
        Application.Run(New frmStart)
    End Sub

    ' Field nr (from 1) of the line ds; a field past the end of the line is "". The split stops
    ' after field nr, as it is called once for each field of a 418-field line.
    Function getDSPara(ByVal ds As String, ByVal nr As Integer) As String
        Dim felder() As String = Split(ds, Trennzeichen, nr + 1)
        If nr > felder.Length Then Return ""
        Return felder(nr - 1)
    End Function

    Function formatiereID(ByVal id As Integer) As String
        Return Format(id, "000000")
    End Function

    ' A German date (day first) as TT.MM.JJJJ; "" for anything that is no valid date.
    Function getNormiertesDatum(ByVal s As String) As String
        Dim de As System.Globalization.CultureInfo = System.Globalization.CultureInfo.GetCultureInfo("de-DE")
        Dim d As Date
        If Not Date.TryParse(s, de, System.Globalization.DateTimeStyles.None, d) Then Return ""
        Return d.ToString("dd.MM.yyyy", de)
    End Function

End Module
