''' <summary>
''' Rebuilds two target text files beside the executable from an old core-data file and an old
''' care-data file that the user picks. initFrm puts the target paths into moMain on load. The
''' import button checks the chosen sources, then erstelleImport empties the targets and, for each
''' core line, scans the whole care file for lines whose first parameter matches, handing each pair
''' to moKonvertierung.importiereDS. machKernIDFeld tracks which core IDs were already passed on, so
''' importiereDS learns whether a pair is the first for its ID. The window can only be closed
''' through the exit button, which sets moMain.isClosingGewollt first.
''' </summary>
Public Class frmStart

    ''' <summary>
    ''' Core IDs already handed to importiereDS. Slot 0 is never filled, so UBound equals the number
    ''' of stored IDs. No code in this form clears it between imports.
    ''' </summary>
    Public importierteKernID(0) As String

    Private Sub frmStart_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        initFrm()
    End Sub

    Private Sub Form_Closing(ByVal sender As Object, _
        ByVal e As System.ComponentModel.CancelEventArgs) _
        Handles MyBase.FormClosing
        ' The flag is used up here, so a later close is cancelled again unless cmdExit sets it
        ' anew. Every other close, such as the title-bar button, is cancelled.
        If moMain.isClosingGewollt Then
            moMain.isClosingGewollt = False
        Else
            e.Cancel = True
        End If
    End Sub

    Private Sub initFrm()
        Dim appVersion As String
        Dim pfad_app As String

        appVersion = My.Application.Info.Version.ToString
        Me.Text = "proBADO_1to2 v" & appVersion

        ' The targets always sit in the executable's folder, which is why the import refuses
        ' sources with those exact paths.
        pfad_app = System.IO.Path.GetDirectoryName _
                            (Application.ExecutablePath)

        moMain.zKernDat = pfad_app & "\KernDat.txt"
        moMain.zBetrDat = pfad_app & "\BetrDat.txt"

        'Versuch! die Überlagerung mit Waiting angezeigt!
        Me.cmdBitteWarten.Visible = False

    End Sub
    Private Sub cmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExit.Click
        ' This must be set before Close, because Form_Closing reads it to decide whether to
        ' cancel.
        moMain.isClosingGewollt = True
        Me.Close()
    End Sub
    Private Sub cmdSuche1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSuche1.Click

        With OpenFileDialog1
            .Title = "proBADO_1to2 - Bitte (alte) kernDat.txt auswählen"
            .Filter = "Textdateien (*.txt)|*.txt"
            If .ShowDialog = DialogResult.OK Then
                tbQKern.Text = .FileName
            End If
        End With

    End Sub

    Private Sub cmdSuche2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSuche2.Click

        With OpenFileDialog1
            .Title = "proBADO_1to2 - Bitte (alte) betreuungenDat.txt auswählen"
            .Filter = "Textdateien (*.txt)|*.txt"
            If .ShowDialog = DialogResult.OK Then
                tbQBetr.Text = .FileName
            End If
        End With

    End Sub

    Private Sub cmdImportStarten_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdImportStarten.Click
        ' Or evaluates both sides, so an empty box for either source stops the import.
        If tbQKern.Text = "" Or tbQBetr.Text = "" Then
            MsgBox("Bitte zunächst die Quell-Dateien auswählen", vbOKOnly + vbExclamation, "proBADO_1to2")
            Exit Sub
        End If

        ' The targets are emptied before reading, so a source must not have the same path as a
        ' target. Paths are compared without regard to case, as Windows names files.
        If LCase(tbQKern.Text) = LCase(zKernDat) Or LCase(tbQBetr.Text) = LCase(zBetrDat) Then
            MsgBox("Sollten Sie die 'alten' proBADO-DB-Dateien ins Programmverzeichnis dieses Programms kopiert haben, benennen Sie sie bitte um oder verschieben Sie sie in ein anderes Verzeichnis", vbOKCancel + vbQuestion + vbCritical, "proBADO_1to2")
            Exit Sub
        End If

        erstelleImport(tbQKern.Text, tbQBetr.Text)
    End Sub

    Private Sub erstelleImport(ByVal qKernDat As String, ByVal qBetrDat As String)
        'Leere zieldateien erstellen
        '1. Kerndaten:
        Dim objReader As New System.IO.StreamReader(qKernDat, moMain.enc)
        Dim objWriter As System.IO.StreamWriter
        '2. Betreuungsdaten
        Dim objBetrReader As New System.IO.StreamReader(qBetrDat, moMain.enc)
        Dim objBetrWriter As System.IO.StreamWriter
        '3.
        Dim aktKernDS As String
        Dim aktBetrDS As String
        Dim aktKernID As String
        Dim zaehlBetreuungen As Integer
        Dim anzahlKern As Integer
        Dim macheKernIDFeld As Boolean

        cmdBitteWarten.Visible = True
        ' Refresh paints the overlay at once, because the loop below runs on the UI thread and
        ' nothing else repaints until it ends.
        Me.Refresh()

        ' Opening with append False truncates each target, and closing them right away leaves both
        ' empty before any record is converted.
        objWriter = New System.IO.StreamWriter(moMain.zKernDat, False, moMain.enc)
        objBetrWriter = New System.IO.StreamWriter(moMain.zBetrDat, False, moMain.enc)
        objWriter.Close()
        objBetrWriter.Close()

        Try
        ' For N core lines and M care lines, the care file is read N times in full, giving N×M
        ' comparisons. For example, 100 and 500 lines give 50,000.
        Do While objReader.Peek <> -1
            aktKernDS = objReader.ReadLine
            aktKernID = getDSPara(aktKernDS, 1)
            Do While objBetrReader.Peek <> -1
                aktBetrDS = objBetrReader.ReadLine
                If getDSPara(aktBetrDS, 1) = aktKernID Then
                    ' Only the first matching pair for an ID gets True. With two care lines for
                    ' the same ID, the first returns True and raises anzahlKern, the second
                    ' returns False, and zaehlBetreuungen counts both.
                    macheKernIDFeld = machKernIDFeld(aktKernID)
                    If macheKernIDFeld = True Then
                        anzahlKern = anzahlKern + 1
                    End If
                    zaehlBetreuungen = zaehlBetreuungen + 1
                    'Datensatz kopieren:
                    moKonvertierung.importiereDS(aktKernDS, aktBetrDS, macheKernIDFeld)
                End If

            Loop
            objBetrReader.Close()
            ' The care file is reopened so the next core line scans it again from its first line.
            objBetrReader = New System.IO.StreamReader(qBetrDat, moMain.enc)
        Loop
        Finally
            ' close the reader, and hide the overlay, also when a record throws
            objBetrReader.Close()
            ' On an exception the summary message is skipped, but both readers are still closed
            ' and the overlay is hidden.
            objReader.Close()

            cmdBitteWarten.Visible = False
            Me.Refresh()
        End Try

        MsgBox("Die Datenübernahme ist abgeschlossen" & vbCr & "Anzahl Datensätze in kernDat.txt: " & anzahlKern & vbCr & "Anzahl Datensätze in betrDat.txt: " & zaehlBetreuungen, vbOKOnly + vbInformation, "proBADO_1to2")

    End Sub

    Private Function machKernIDFeld(ByVal aktKernID As String) As Boolean
        Dim anzahlIDs As Integer
        Dim z As Integer
        Dim schonVorhanden As Boolean = False
        anzahlIDs = UBound(importierteKernID)

        ' This is a linear search from slot 1 over all IDs stored so far.
        For z = 1 To anzahlIDs
            If importierteKernID(z) = aktKernID Then
                schonVorhanden = True
                Exit For
            End If

        Next

        If schonVorhanden Then
            machKernIDFeld = False
            Exit Function
        Else
            anzahlIDs = anzahlIDs + 1
            ' The array grows by one per new ID, and Preserve keeps the earlier entries.
            ReDim Preserve importierteKernID(anzahlIDs)
            importierteKernID(anzahlIDs) = aktKernID
            machKernIDFeld = True

        End If

    End Function

End Class
