' All tests stand in one class, so xunit runs them one after another: they share moMain's targets.
Public Class ProgrammTests
    Implements IDisposable

    Private ReadOnly ordner As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())

    Public Sub New()
        IO.Directory.CreateDirectory(ordner)
        zKernDat = IO.Path.Combine(ordner, "KernDat.txt")
        zBetrDat = IO.Path.Combine(ordner, "BetrDat.txt")
        ' Dates are German, day first, whatever the machine's culture.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        IO.Directory.Delete(ordner, True)
    End Sub

    ' A record of anzahl fields, all empty but those given as "nr=wert".
    Private Shared Function Satz(ByVal anzahl As Integer, ByVal ParamArray felder() As String) As String
        Dim f(anzahl - 1) As String
        For Each p As String In felder
            f(CInt(Split(p, "=")(0)) - 1) = Split(p, "=")(1)
        Next
        Return Join(f, Trennzeichen)
    End Function

    ' Converts the client's care records as erstelleImport does, the core line with the first one,
    ' and gives back the lines of KernDat.txt and BetrDat.txt, each split into its fields.
    Private Shared Function Konvertiere(ByVal kern As String, ByVal ParamArray betr() As String) As String()()()
        For i As Integer = 0 To betr.Length - 1
            moKonvertierung.importiereDS(kern, betr(i), i = 0)
        Next
        Return {Zeilen(zKernDat), Zeilen(zBetrDat)}
    End Function

    Private Shared Function Zeilen(ByVal datei As String) As String()()
        Return IO.File.ReadAllLines(datei, enc).Select(Function(z) Split(z, Trennzeichen)).ToArray()
    End Function

    ' Shows the window, then points its targets back at the test's folder, and its sources at kern
    ' and betr in the subfolder alt.
    Private Function Fenster(ByVal kern As String, ByVal betr As String) As frmStart
        Dim f As New frmStart
        f.Show()
        zKernDat = IO.Path.Combine(ordner, "KernDat.txt")
        zBetrDat = IO.Path.Combine(ordner, "BetrDat.txt")
        IO.Directory.CreateDirectory(IO.Path.Combine(ordner, "alt"))
        f.tbQKern.Text = IO.Path.Combine(ordner, "alt", "kernDat.txt")
        f.tbQBetr.Text = IO.Path.Combine(ordner, "alt", "betreuungenDat.txt")
        IO.File.WriteAllText(f.tbQKern.Text, kern, enc)
        IO.File.WriteAllText(f.tbQBetr.Text, betr, enc)
        Return f
    End Function

    ' Starts the conversion and closes the message box that it shows.
    Private Shared Sub Starte(ByVal f As frmStart)
        Using t As New Windows.Forms.Timer With {.Interval = 100}
            AddHandler t.Tick, Sub() Windows.Forms.Application.OpenForms.OfType(Of Windows.Forms.Form).Where(Function(m) m.Modal).ToList().ForEach(Sub(m) m.Close())
            t.Start()
            f.cmdImportStarten.PerformClick()
        End Using
    End Sub

    <Fact>
    Sub Start_setzt_Titel_und_Zielpfade()
        Using f As New frmStart
            f.Show()
            Dim pfad As String = IO.Path.GetDirectoryName(Windows.Forms.Application.ExecutablePath)
            Assert.StartsWith("proBADO_1to2 v", f.Text)
            Assert.Equal(pfad & "\KernDat.txt", zKernDat)
            Assert.Equal(pfad & "\BetrDat.txt", zBetrDat)
        End Using
    End Sub

    <Fact>
    Sub Beenden_nur_ueber_cmdExit()
        Dim f As New frmStart
        f.Show()
        f.Close()
        Assert.False(f.IsDisposed)
        f.cmdExit.PerformClick()
        Assert.True(f.IsDisposed)
        Assert.False(isClosingGewollt)
    End Sub

    <Fact>
    Sub Uebernahme_schreibt_Kernzeile_einmal_und_jede_Betreuung()
        Dim ergebnis = Konvertiere(Satz(20, "1=42", "5=Haus am See", "11=weiblich"),
                                   Satz(418, "1=42", "2=7", "3=1.2.2015", "4=Offen"),
                                   Satz(418, "1=42", "2=7", "418=1"))
        Dim kern = Assert.Single(ergebnis(0))
        Assert.Equal(45, kern.Length)
        Assert.Equal({"000042", "", "", "Haus am See"}, kern.Take(4))
        Assert.Equal("weiblich", kern(32))
        Assert.Equal(2, ergebnis(1).Length)
        Assert.All(ergebnis(1), Sub(z) Assert.Equal(530, z.Length))
        Assert.Equal({"000042", "000007", "01.02.2015", "offen"}, ergebnis(1)(0).Take(4))
        Assert.Equal("", ergebnis(1)(0)(529))
        Assert.Equal("1", ergebnis(1)(1)(529))
    End Sub

    ' The user may then mend the sources and start again.
    <Fact>
    Sub Uebernahme_ohne_gueltige_ID_schreibt_nichts_und_gibt_alles_frei()
        Using f = Fenster(Satz(20, "1=abc"), Satz(418, "1=abc", "2=7"))
            Assert.Throws(Of InvalidCastException)(Sub() f.cmdImportStarten.PerformClick())
            Assert.Equal(0L, New IO.FileInfo(zKernDat).Length)
            Assert.Equal(0L, New IO.FileInfo(zBetrDat).Length)
            Assert.False(f.cmdBitteWarten.Visible)
            IO.File.WriteAllText(f.tbQKern.Text, Satz(20, "1=42"), enc)
            IO.File.WriteAllText(f.tbQBetr.Text, Satz(418, "1=42", "2=7"), enc)
            Starte(f)
            Assert.Single(Zeilen(zKernDat))
        End Using
    End Sub

    ' Windows does not tell kernDat.txt from KernDat.txt.
    <Fact>
    Sub Quelle_mit_dem_Namen_eines_Ziels_wird_abgewiesen()
        Using f = Fenster(Satz(20, "1=42"), Satz(418, "1=42", "2=7"))
            f.tbQKern.Text = zKernDat.Replace("KernDat", "kernDat")
            IO.File.WriteAllText(f.tbQKern.Text, Satz(20, "1=42"), enc)
            Starte(f)
            Assert.False(IO.File.Exists(zKernDat))
        End Using
    End Sub

    ' datei 0 gives fields to the core record, 1 to the care record; feld is the output field.
    <Theory>
    <InlineData(0, 34, "03.04.1970", "10=3.4.1970")>
    <InlineData(0, 34, "FEHLER", "10=31.02.1970")>
    <InlineData(0, 34, "unbekannt", "10=unbekannt")>
    <InlineData(0, 33, "männlich", "11=Männlich")>
    <InlineData(0, 33, "FEHLER", "11=maennlich")>
    <InlineData(1, 97, "-77", "56=1", "57=1")>
    <InlineData(1, 97, "-88", "57=1")>
    <InlineData(1, 97, "15.01.2015", "46=15.01.2015")>
    <InlineData(1, 447, "erheblich", "372=erheblich", "374=wenig")>
    <InlineData(1, 447, "gar nicht", "372=nicht erhoben", "374=gar nicht")>
    <InlineData(1, 447, "nicht erhoben", "372=nicht erhoben")>
    <InlineData(1, 483, "Heroin", "248=Heroin")>
    <InlineData(1, 483, "nicht erhoben", "248=Heroin", "258=1")>
    Sub Regeln_der_Umsetzung(ByVal datei As Integer, ByVal feld As Integer, ByVal erwartet As String, ByVal ParamArray felder() As String)
        Dim kern = Satz(20, If(datei = 0, felder, {}).Concat({"1=42"}).ToArray())
        Dim betr = Satz(418, If(datei = 1, felder, {}).Concat({"1=42", "2=7"}).ToArray())
        Assert.Equal(erwartet, Konvertiere(kern, betr)(datei)(0)(feld - 1))
    End Sub

End Class
