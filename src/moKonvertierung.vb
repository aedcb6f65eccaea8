''' <summary>
''' Converts one client case from two import records into a new column layout and appends the
''' results as lines to two output files. The core record is read into 20 values and the care record
''' into 418, both through getDSPara. They are copied, recoded or blanked into 45 core and 530 care
''' output slots, which a running counter nr fills strictly in order. Recognised text values are
''' translated into target wording, and many unknown ones become "FEHLER". Yes/no flags are passed
''' on only when they equal "1", and some positions are held empty. The core line is appended only
''' for a new core record, while the care line is appended on every call, using the paths zKernDat
''' and zBetrDat, the encoding enc and the joiner Trennzeichen defined outside this procedure.
''' </summary>
Module moKonvertierung

    ''' <summary>
    ''' kernDS and betrDS are the raw core and care import records, and getDSPara reads them by
    ''' 1-based position. isNeuerKernDS decides only whether the core line is written, so a care
    ''' line can be appended for a case whose core line was written on an earlier call. Both output
    ''' files are opened and closed inside each call, so every record costs one open and close per
    ''' file.
    ''' </summary>
    Sub importiereDS(ByVal kernDS As String, _
                     ByVal betrDS As String, _
                     ByVal isNeuerKernDS As Boolean)


        ' Neue Strukturen nach Importformat KONSIL-klinü3.xls
        ' 21 Felder
        ' 419 Felder

        Dim nr As Integer
        Dim s1 As String
        Dim s2 As String
        Dim i, k As Integer
        Dim kernFeld() As String ' Importstring in einzelne Felder
        Dim betrFeld() As String
        Dim dsKern() As String ' Neuer Datensatz Kerndaten
        Dim dsBetr() As String ' Neuer Datensatz Betreuungsdaten

        ' The second constructor argument True opens the file in append mode, so repeated calls
        ' add lines after earlier ones instead of replacing the file. Both writers are created
        ' before the Try block, so the Finally block below only covers work done after both files
        ' are open.
        Dim fKern As New System.IO.StreamWriter(zKernDat, True, enc) ' 2.2.2016, Encoding enc ergänzt
        Dim fBetr As New System.IO.StreamWriter(zBetrDat, True, enc)
        ' Any exception raised while converting, for example from CInt on a non-numeric ID, leaves
        ' the block before either WriteLine runs. In that case no partial line is written for this
        ' record, and the Finally block still closes both files.
        Try

        ' ReDim with an upper bound of 20 gives indices 0 to 20, and the loops below fill only 1
        ' to 20 (1 to 418 for betrFeld). That keeps source field n at index n, so betrFeld(56) is
        ' the 56th field of betrDS.
        ReDim kernFeld(20) ' Importstring in einzelne Felder
        ReDim betrFeld(418)

        ' dsKern holds indices 0 to 45 and dsBetr 0 to 530. Slot 0 is never written or output, and
        ' the join loops at the end read exactly 1 to 45 and 1 to 530. Slots that no step assigns
        ' stay Nothing, and the & operator turns Nothing into an empty string, so such slots come
        ' out as empty fields.
        ReDim dsKern(45) ' Neuer Datensatz
        ReDim dsBetr(530)

        ' Source positions are fixed. Every later step addresses kernFeld and betrFeld by number,
        ' so a change in the import layout means renumbering all of those references.
        For i = 1 To 20
            kernFeld(i) = getDSPara(kernDS, i)
        Next

        For i = 1 To 418
            betrFeld(i) = getDSPara(betrDS, i)
        Next


        ' Each nr += 1 advances to the next output column, and the value written after it lands in
        ' that column. Adding or dropping a single increment shifts every later core column. For
        ' example, slot 7 is the affected-persons code, slot 33 is gender and slot 45 is the
        ' completion date.
        nr = 0 ' neue Struktur
        ' CInt throws on an empty or non-numeric first field, which aborts the whole record as
        ' described at the Try block. A value such as "12" becomes 12 before formatiereID formats
        ' it.
        nr += 1 : dsKern(nr) = formatiereID(CInt(kernFeld(1))) ' ID / Aktenzeichen
        nr += 1 : dsKern(nr) = kernFeld(4) ' Stichtag
        nr += 1 : dsKern(nr) = kernFeld(3) ' Trägername
        nr += 1 : dsKern(nr) = kernFeld(5) ' Einrichtungsname
        nr += 1 : dsKern(nr) = kernFeld(7) ' Haupt2 Bereich
        nr += 1 : dsKern(nr) = kernFeld(8) ' Haupt3 Einrichtungsart
        nr += 1 ' Betroffene Personen
        ' Only the codes "", "0", "1", "2" and "3" are listed, and both "" and "0" give an empty
        ' field. Any other code matches no case, so slot 7 stays unset and is written as an empty
        ' field rather than "FEHLER".
        Select Case kernFeld(2)
            Case "", "0"
                dsKern(nr) = ""
            Case "1" : dsKern(nr) = "Klient mit eigenständiger Suchtproblematik"
            Case "2" : dsKern(nr) = "Problematik von Personen im sozialen Umfeld"
            Case "3" : dsKern(nr) = "nicht erhoben"
        End Select
        ' Slot 8 and the 24 slots filled by the two loops below (9 to 32) are always empty in the
        ' core output. They keep gender at position 33, as the target layout expects.
        nr += 1 : dsKern(nr) = "" ' Haupt4 Einzelangebot
        ' EB 1 bis 14 sind leer
        For i = 1 To 14
            nr += 1 : dsKern(nr) = ""
        Next
        ' weitere 10 leere Felder
        For i = 1 To 10
            nr += 1 : dsKern(nr) = ""
        Next

        nr += 1 ' Geschlecht, FEHLER MÖGLICH
        ' LCase makes the comparison case-insensitive, so "Männlich" or "WEIBLICH" still match and
        ' are written in lowercase. Any other non-empty text becomes "FEHLER".
        Select Case LCase(kernFeld(11))
            Case ""
                dsKern(nr) = ""
            Case "männlich"
                dsKern(nr) = "männlich"
            Case "weiblich"
                dsKern(nr) = "weiblich"
            Case "nicht erhoben"
                dsKern(nr) = "nicht erhoben"
            Case Else
                dsKern(nr) = "FEHLER"
        End Select
        nr += 1 ' Geburtsjahr, DAT TT.MM.JJJJ, FEHLER MÖGLICH
        ' "unbekannt" passes through unchanged. Otherwise the value goes to getNormiertesDatum,
        ' and an empty result from it is treated as an unreadable date and stored as "FEHLER". An
        ' empty source value therefore also becomes "FEHLER", because it reaches the date check.
        s1 = kernFeld(10)
        If s1 = "unbekannt" Then
            dsKern(nr) = "unbekannt"
        Else
            If getNormiertesDatum(s1) = "" Then
                dsKern(nr) = "FEHLER"
            Else
                dsKern(nr) = getNormiertesDatum(s1)
            End If
        End If

        nr += 1 ' Wohnort, FEHLER MÖGLICH
        s1 = kernFeld(9)
        ' Only a few values are rewritten. "Klostertor" is blanked, and the three Hamm district
        ' names collapse to "Hamm", so "Hamm-Süd" becomes "Hamm". Every other district name,
        ' including unexpected text, is copied unchanged, so this field never produces "FEHLER".
        Select Case s1
            Case ""
                dsKern(nr) = ""
            Case "ohne festen Wohnsitz"
                dsKern(nr) = "ohne festen Wohnsitz"
            Case "außerhalb Hamburg"
                dsKern(nr) = "außerhalb Hamburg"
            Case "nicht erhoben"
                dsKern(nr) = "nicht erhoben"
            Case "Klostertor"
                dsKern(nr) = ""
            Case "Hamm-Nord", "Hamm-Mitte", "Hamm-Süd" ' 23.3.2016
                dsKern(nr) = "Hamm" ' 23.3.2016
            Case Else
                dsKern(nr) = s1
        End Select

        nr += 1 ' Staatsangehoerigkeit, FEHLER MÖGLICH
        ' The source wording is translated into target wording, for example "Deutsche(r)" becomes
        ' "deutsch". Any unlisted text becomes "FEHLER", so a new source value shows up in the
        ' output instead of passing through silently.
        Select Case kernFeld(12)
            Case "" : dsKern(nr) = ""
            Case "Deutsche(r)" : dsKern(nr) = "deutsch"
            Case "Bürger eines EU-Landes" : dsKern(nr) = "EU - Europäische Union"
            Case "Sonstige" : dsKern(nr) = "andere Staatsangehörigkeit"
            Case "nicht erhoben" : dsKern(nr) = "nicht erhoben"
            Case Else : dsKern(nr) = "FEHLER"
        End Select

        nr += 1 ' Migrationshintergrund, FEHLER MÖGLICH
        ' The long wording about children of migrants is shortened to "als Kind von Migranten
        ' geboren". An exact string match is required, so any difference in spelling or
        ' punctuation yields "FEHLER".
        Select Case kernFeld(13)
            Case "" : dsKern(nr) = ""
            Case "kein Migrationshintergrund" : dsKern(nr) = "kein Migrationshintergrund"
            Case "selbst migriert" : dsKern(nr) = "selbst migriert"
            Case "als Kind von Migranten in D. geboren (auch zusammengesetzter Migrationsstatus der Familie)" : dsKern(nr) = "als Kind von Migranten geboren"
            Case "nicht erhoben" : dsKern(nr) = "nicht erhoben"
            Case Else : dsKern(nr) = "FEHLER"
        End Select

        nr += 1 ' 'Haupt9	Vermittelt;1:ja/0:nein;{"","A"}
        ' Slot 38 is always empty, whatever the import contains.
        dsKern(nr) = ""

        ' Core fields 14 to 18 go verbatim into slots 39 to 43 with no validation. Slot 44 is held
        ' empty, and kernFeld(19) is placed in slot 45.
        nr += 1 : dsKern(nr) = kernFeld(14) ' Haupt10	Sozialdatenschutz;{"ja/nein","A"}
        nr += 1 : dsKern(nr) = kernFeld(15) ' Haupt11	Kostenträger;{"ja/nein","A"}
        nr += 1 : dsKern(nr) = kernFeld(16) ' Haupt12		Schweigepflichtentbindung;{"ja/nein","A"}
        nr += 1 : dsKern(nr) = kernFeld(17) ' Haupt13		Krankenkasse;{"ja/nein","A"}
        nr += 1 : dsKern(nr) = kernFeld(18) ' Haupt14		Rentenversicherung;{"ja/nein","A"}
        nr += 1 : dsKern(nr) = "" ' Haupt15		Krankenversicherung;{"ja/nein","A"}
        nr += 1 : dsKern(nr) = kernFeld(19) ' Haupt16		Datum_Abschluss_Dokumentat;{"DAT","A"}

        'A1		ID;{"","W"}
        nr = 0
        ' nr restarts at 0, so the care record is numbered independently of the core record. Care
        ' fields 1 and 2 both pass through CInt, so either one being non-numeric aborts the
        ' record.
        nr += 1 : dsBetr(nr) = formatiereID(CInt(betrFeld(1))) ' ID setzen
        'A2		verantwortliche_ambulante_Bezugseinrichtung;{"","W"}
        nr += 1 : dsBetr(nr) = formatiereID(CInt(betrFeld(2)))
        'A3		Datum_der_Eingangsuntersuchung;{"DAT","W"}
        nr += 1 : dsBetr(nr) = getNormiertesDatum(betrFeld(3)) ' Eingangsuntersuchung normiert
        'A4		Datum_der_Ausgangsuntersuchung;{"DAT","W"}
        nr += 1
        s1 = betrFeld(4)
        ' UCase makes "offen", "Offen" and "OFFEN" all match, and the output is normalised to
        ' lowercase "offen". Every other value, including an empty one, is passed to
        ' getNormiertesDatum.
        If UCase(s1) = "OFFEN" Then
            dsBetr(nr) = "offen"
        Else
            dsBetr(nr) = getNormiertesDatum(s1)
        End If

        'A5		zuweisende_Einrichtung_oder_Institution;{"","W"}
        nr += 1
        s1 = betrFeld(5)
        ' Most referral values are copied under the same or a longer target name. For example,
        ' "Justiz/JVA" widens to "Justiz/JVA/Polizei/Gerichtshilfe". Any unlisted value becomes
        ' "FEHLER".
        Select Case s1
            Case "" : dsBetr(nr) = ""
            Case "Justiz/JVA" : dsBetr(nr) = "Justiz/JVA/Polizei/Gerichtshilfe"
            Case "Familie/Freund(in)/Partner(in)" : dsBetr(nr) = "Familie/Freund(in)/Partner(in)"
            Case "Arbeitgeber/Schule/Betrieb/öff. Institutionen" : dsBetr(nr) = "Arbeitgeber/Betrieb"
            Case "andere Klient(inn)en" : dsBetr(nr) = "andere Klient(inn)en"
            Case "medizinische Versorgung, inkl. Psychiatrie" : dsBetr(nr) = "medizinische Versorgung, inklusive Psychiatrie"
            Case "Einrichtungen der Suchthilfe" : dsBetr(nr) = "Einrichtungen der Suchthilfe"
            Case "Selbsthilfegruppen" : dsBetr(nr) = "Selbsthilfegruppen"
            Case "sonstiges" : dsBetr(nr) = "sonstiges"
            Case "keine Kontaktempfehlung/Eigeninitiative" : dsBetr(nr) = "keine Kontaktempfehlung/Eigeninitiative"
            Case "nicht erhoben" : dsBetr(nr) = "nicht erhoben"
            Case Else : dsBetr(nr) = "FEHLER"

        End Select

        'A6		eingebundene_Helfersysteme_Institutionen;{"","W"}
        nr += 1
        s1 = betrFeld(6)
        ' Several source values are merged or dropped. "Wohnungssicherung" and "sonstige öff.
        ' Einrichtungen" both become "sonstige öffentliche Einrichtungen", and "Arbeitsamt"
        ' becomes an empty field.
        Select Case s1
            Case "" : dsBetr(nr) = ""
            Case "keine" : dsBetr(nr) = "keine"
            Case "Krankenkasse/Rentenversicherer" : dsBetr(nr) = "Krankenkasse/Rentenversicherer"
            Case "Justiz" : dsBetr(nr) = "Justiz"
            Case "Arbeitgeber" : dsBetr(nr) = "Arbeitgeber"
            Case "Arbeitsamt" : dsBetr(nr) = ""
            Case "sonstige öff. Einrichtungen" : dsBetr(nr) = "sonstige öffentliche Einrichtungen"
            Case "Wohnungssicherung" : dsBetr(nr) = "sonstige öffentliche Einrichtungen"
            Case "MPU (mediz.-psych. Untersuchung)" : dsBetr(nr) = "Straßenverkehrsbehörde/Führerscheinstelle"
            Case "nicht erhoben" : dsBetr(nr) = "nicht erhoben"
            Case Else : dsBetr(nr) = "FEHLER"
        End Select

        'A7.1		eingebundene_Helfersysteme_Justiz_;0/1;{"","W"}
        're-formatierung Ja/Nein zu 1/0 Tk
        For i = 1 To 7
            ' This loop fills slots 7 to 13 from care fields 8 to 14. Only the exact text "1" is
            ' copied, and anything else, including "0", leaves the slot unset, so it is written as
            ' an empty field.
            nr += 1
            If betrFeld(7 + i) = "1" Then dsBetr(nr) = "1"
        Next

        'A7.8		einrichtungsintern;0/1;{"","W"}: EB27-34 auf 0/1 normiert
        k = 0
        For i = 1 To 20
            nr += 1
            ' The case list holds absolute output positions, not loop indices, which is why it
            ' depends on nr being exactly 13 when the loop starts. The loop runs nr from 14 to 33.
            ' The 13 listed positions take flags from betrFeld(15) to betrFeld(27) in order: nr 14
            ' reads betrFeld(15), nr 18 reads betrFeld(18) and nr 33 reads betrFeld(27). The other
            ' seven positions are emptied.
            Select Case nr
                Case 14, 15, 16, 18, 24, 25, 26, 27, 28, 29, 30, 32, 33
                    k += 1
                    If betrFeld(14 + k) = "1" Then dsBetr(nr) = "1"
                Case Else
                    dsBetr(nr) = ""
            End Select
        Next

        ' auf 0/1 normiert, SiS Gruppe f2 (37-67), moeglicher Fehler:
        ' Beschreibung nicht vorhanden bei SiS1_zuvor_erhalten_zs_0_1; 37 ist dagegen leer (160316)
        k = 0
        For i = 1 To 40
            nr += 1
            ' The loop runs nr from 34 to 73, and k counts only the 18 positions in the first
            ' list, which read betrFeld(28) to betrFeld(45) in order. For example, nr 34 reads
            ' betrFeld(28), nr 42 reads betrFeld(34) and nr 73 reads betrFeld(45). The second list
            ' gives the same empty result as Case Else.
            Select Case nr
                Case 34, 35, 36, 38, 39, 40, 42, 46, 47, 48, 49, 50, 51, 52, 53, 71, 72, 73
                    k += 1
                    If betrFeld(27 + k) = "1" Then dsBetr(nr) = "1"
                Case 37, 41, 43, 45, 54, 56, 57, 58, 59, 60, 61, 62, 63, 64, 65, 66, 67, 68, 69, 70 ' Felder mit Datum bleiben leer
                    dsBetr(nr) = "" ' Felder mit Datum bleiben leer

                Case Else
                    dsBetr(nr) = ""
            End Select
        Next


        'SiS2		zuvor_erhalten_KH;0/1;{"","O"} (74-95)
        'SiS2.1		Datum_zuvor_erhalten_KH;DAT;{"","D"} (75-96)
        'SiS2.2		zuvor_erhalten_ZS;0/1;{"","O"} (76-97)
        'SiS2.3		Datum_zuvor_erhalten_ZS;DAT;{"","D"} (77-98)
        'SiS2.4		zuvor_erhalten_SR;0/1;{"","O"} (78-99)
        'SiS2.5		Datum_zuvor_erhalten_SR;DAT;{"","D"} (79-100)
        'SiS2.6		zuvor_abgebrochen_KH;0/1;{"","O"} (80-101)
        'SiS2.7		Datum_zuvor_abgebrochen_KH;DAT;{"","D"} (81-102)
        'SiS2.8		zuvor_abgebrochen_TG;0/1;{"","O"} (82-103)
        'SiS2.9		Datum_zuvor_abgebrochen_TG;DAT;{"","D"} (83-104)
        'SiS2.10	Rueckfall;0/1;{"","O"} (84-105)
        'SiS2.11	Datum_des_Rueckfalls;DAT;{"","O"} (85-106)

        k = 0
        For i = 1 To 23
            nr += 1
            ' The loop runs nr from 74 to 96, and its 18 listed positions take flags from
            ' betrFeld(76) to betrFeld(93) in order. For example, nr 74 reads betrFeld(76) and nr
            ' 96 reads betrFeld(93). The five unlisted positions are emptied.
            Select Case nr
                Case 74, 75, 76, 78, 79, 80, 82, 86, 87, 88, 89, 90, 91, 92, 93, 94, 95, 96
                    k += 1
                    If betrFeld(75 + k) = "1" Then dsBetr(nr) = "1"
                Case Else
                    dsBetr(nr) = ""
            End Select
        Next


        'FDok0		Datum_der_Erstdokumentation;{"DAT","W"} (KONSIL-Bezug)
        nr += 1
        ' The first flag wins. If betrFeld(56) is "1", the output is "-77" even when betrFeld(57)
        ' is also "1". Only when neither flag is "1" is the value from betrFeld(46) copied. The
        ' same pattern repeats for the following slots, with source values 47 to 53 and flag pairs
        ' 58/59 to 70/71.
        If betrFeld(56) = "1" Then dsBetr(nr) = "-77" _
                    Else If betrFeld(57) = "1" Then dsBetr(nr) = "-88" _
                    Else dsBetr(nr) = betrFeld(46)
        nr += 1
        If betrFeld(58) = "1" Then dsBetr(nr) = "-77" _
                    Else If betrFeld(59) = "1" Then dsBetr(nr) = "-88" _
                    Else dsBetr(nr) = betrFeld(47)
        nr += 1
        If betrFeld(60) = "1" Then dsBetr(nr) = "-77" _
                    Else If betrFeld(61) = "1" Then dsBetr(nr) = "-88" _
                    Else dsBetr(nr) = betrFeld(48)

        ' This slot and the FDok6 slot below are held empty. That keeps the flag-pair pattern in
        ' step with the target order, even though the source value numbers run on without a gap.
        nr += 1 : dsBetr(nr) = "" ' FDok4	Betreuungsdatum_end: leer setzen
        nr += 1
        If betrFeld(62) = "1" Then dsBetr(nr) = "-77" _
                    Else If betrFeld(63) = "1" Then dsBetr(nr) = "-88" _
                    Else dsBetr(nr) = betrFeld(49)
        nr += 1
        If betrFeld(64) = "1" Then dsBetr(nr) = "-77" _
                    Else If betrFeld(65) = "1" Then dsBetr(nr) = "-88" _
                    Else dsBetr(nr) = betrFeld(50)
        nr += 1
        If betrFeld(66) = "1" Then dsBetr(nr) = "-77" _
                    Else If betrFeld(67) = "1" Then dsBetr(nr) = "-88" _
                    Else dsBetr(nr) = betrFeld(51)

        nr += 1 : dsBetr(nr) = "" ' FDok6	Datum_des_letzten_Kontaktes: leer setzen
        nr += 1
        If betrFeld(68) = "1" Then dsBetr(nr) = "-77" _
                    Else If betrFeld(69) = "1" Then dsBetr(nr) = "-88" _
                    Else dsBetr(nr) = betrFeld(52)
        nr += 1
        If betrFeld(70) = "1" Then dsBetr(nr) = "-77" _
                    Else If betrFeld(71) = "1" Then dsBetr(nr) = "-88" _
                    Else dsBetr(nr) = betrFeld(53)

        'FDok7.1	Diagnose_zum_Erstkontakt_F0;{"","W"}
        'FDok7.2	Diagnose_zum_Erstkontakt_F1;{"","W"}
        'FDok7.3	Diagnose_zum_Erstkontakt_F2;{"","W"}
        'FDok7.4	Diagnose_zum_Erstkontakt_weitere_F;{"","W"}

        For i = 1 To 9
            nr += 1
            ' The stride is 4, so the nine flags come from care fields 96, 100, 104, … up to 128.
            ' The consecutive fields in between are read by the loops that follow, offset by 1, 2
            ' and 3.
            If betrFeld(96 + ((i - 1) * 4)) = "1" Then dsBetr(nr) = "1"
        Next

        ' FD7.1a Diagnose_weitere_F_ICD__F1_Datum
        For i = 1 To 2
            nr += 1
            ' This copies betrFeld(94) and betrFeld(95) unchanged into two consecutive slots.
            dsBetr(nr) = betrFeld(93 + i)
        Next

        For i = 1 To 2
            nr += 1
            ' The stride is 4 again, so the two flags come from betrFeld(140) and betrFeld(144).
            If betrFeld(140 + ((i - 1) * 4)) = "1" Then dsBetr(nr) = "1"
        Next

        nr += 1 ' FD7.2	Datum_aller_sonstigen_Diagnosen_leerfeld
        ' Only the exact text "1" is carried over, and any other value leaves this slot empty.
        If betrFeld(148) = "1" Then dsBetr(nr) = "1" ' FD7.3b0 nie konsumiert

        ' 11 Felder FD7.3b01...
        For i = 1 To 11
            nr += 1
            ' The stride-4 read starts at 97 and ends at 137. Both branches store s1, so every
            ' value, including "nie konsumiert", passes through as it is.
            s1 = betrFeld(97 + ((i - 1) * 4))
            If s1 = "nie konsumiert" Then
                dsBetr(nr) = "nie konsumiert"
            Else : dsBetr(nr) = s1
            End If
        Next

        nr += 1 ' FD7.3b1A	keine Stoerung F1x.0 Akute Intoxikation
        If betrFeld(149) = "1" Then dsBetr(nr) = "1" ' FD7.3b1A

        ' 12 Felder FD7.3b1B1...
        For i = 1 To 12
            nr += 1
            s1 = betrFeld(98 + ((i - 1) * 4))
            ' The source can give "no disorder" in two wordings, and both become "keine Störung".
            ' Fields 98, 102, … up to 142 are read, and other text is copied unchanged.
            If s1 = "keine Störung" Then
                dsBetr(nr) = "keine Störung"
            ElseIf s1 = "nie problematisch konsumiert" Then
                dsBetr(nr) = "keine Störung"
            Else
                dsBetr(nr) = s1
            End If
        Next

        nr += 1 ' FD7.3c		Abhängigkeit F1x.2	FD7.3c
        ' The dependence flag comes from betrFeld(150) and is kept only when it is "1".
        If betrFeld(150) = "1" Then dsBetr(nr) = "1"

        ' 9 Felder 99-131
        For i = 1 To 9 ' FD7.3d01...
            nr += 1
            s1 = betrFeld(99 + ((i - 1) * 4))
            ' Numeric codes are translated into text, for example "22" becomes "Abh., ggw.
            ' abstinent mit Substitutionsmittel". Any code not listed here, such as "27" or a
            ' value with spaces, becomes "FEHLER".
            Select Case s1
                Case ""
                    dsBetr(nr) = ""
                Case "10"
                    dsBetr(nr) = "schädlicher Gebrauch"
                Case "20"
                    dsBetr(nr) = "Abh., ggw.abstinent"
                Case "21"
                    dsBetr(nr) = "Abh., ggw.abstinent in geschützter Umgebung"
                Case "22"
                    dsBetr(nr) = "Abh., ggw. abstinent mit Substitutionsmittel"
                Case "23"
                    dsBetr(nr) = "Abh., ggw. abstinent mit aversiven Med."
                Case "24"
                    dsBetr(nr) = "Abh., ggw. Substanzgebrauch"
                Case "25"
                    dsBetr(nr) = "Abh., ständiger Substanzgeb."
                Case "26"
                    dsBetr(nr) = "Abh., episodischer Substanzgebrauch"
                Case Else
                    dsBetr(nr) = "FEHLER"
            End Select
        Next
        nr += 1 ' Essstörungen
        s1 = betrFeld(143)

        ' A single code field is translated into text. The codes run from "0" to "5", then jump to
        ' "8", so "6" and "7" fall into Case Else and become "FEHLER".
        Select Case s1
            Case ""
                dsBetr(nr) = ""
            Case "0"
                dsBetr(nr) = "Anorexia nervosa"
            Case "1"
                dsBetr(nr) = "atypische Anorexia nervosa"
            Case "2"
                dsBetr(nr) = "Bulemia nervosa"
            Case "3"
                dsBetr(nr) = "atypische Bulemia nervosa"
            Case "4"
                dsBetr(nr) = "Essattacken bei anderen psychischen Störungen"
            Case "5"
                dsBetr(nr) = "Erbrechen bei anderen psychischen Störungen"
            Case "8"
                dsBetr(nr) = "sonstige Essstörungen"
            Case Else
                dsBetr(nr) = "FEHLER"
        End Select

        nr += 1 'FD7.3D11		Pathologisches_Gluecksspiel_F63.0;0/1;{"","D"}
        s1 = betrFeld(147)
        ' Only "0" is accepted and is written as "pathologisches Glücksspiel". Every other
        ' non-empty value, including "1", becomes "FEHLER".
        Select Case s1
            Case "" : dsBetr(nr) = ""
            Case "0" : dsBetr(nr) = "pathologisches Glücksspiel"
            Case Else : dsBetr(nr) = "FEHLER"
        End Select


        ' This flag slot is followed by 12, then 1, then 30 forced-empty slots. Together they
        ' reserve target columns that this import never fills.
        nr += 1 : If betrFeld(151) = "1" Then dsBetr(nr) = "1" ' FD7.3e00	Entzug_leerfeld
        ' 12 Leerfelder für FD7.3e01...e12
        For i = 1 To 12
            nr += 1 : dsBetr(nr) = ""
        Next


        nr += 1 : dsBetr(nr) = "" ' FD7.4	Datum_der_weiteren_Diagnosen_leerfeld


        '	30 Leerfelder
        For i = 1 To 30
            nr += 1
            dsBetr(nr) = ""
        Next

        ' These four source fields (154, 157, 165 and 168) are copied verbatim. Four empty slots
        ' follow before the frequency block.
        nr += 1 : dsBetr(nr) = betrFeld(154) 'FD7.5	substanzspezifischer_Konsum_Qtm_Freq; (Vergleich C18 KONSIL-Mapping.xls)
        nr += 1 : dsBetr(nr) = betrFeld(157) 'FD7.6	ICD_10_F1_vorhanden_X;0/1
        nr += 1 : dsBetr(nr) = betrFeld(165) 'SPKD0	Diagnose_zum_Erstkontakt_weitere_F_leerfeld
        nr += 1 : dsBetr(nr) = betrFeld(168) 'SPKD1	Datum_SPKD


        'SPKD2		zur_Diagnose_geführt_Merkmal;{"","D"}
        nr += 1 : dsBetr(nr) = "" ' Diagnose zur Feststellung geführt

        'SPKD3.2.1	injiziert;0/1;{"","W"}
        nr += 1 : dsBetr(nr) = ""
        'SPKD3.2.2	Spuelutensilien;0/1;{"","W"}
        nr += 1 : dsBetr(nr) = ""
        'SPKD3.2.3	Monowirkstoffprodukt;0/1;{"","W"}
        nr += 1 : dsBetr(nr) = ""
        'SPKD3.2.4	Generikum;0/1;{"","W"}
        nr += 1 : dsBetr(nr) = ""


        'SPKD4		substanzspezifischer_Konsum_Frequenz;2-8;{"1","D"}
        nr += 1 : dsBetr(nr) = betrFeld(174)
        ' The frequency values are read with a stride of 3, from betrFeld(174) to betrFeld(198).
        ' This block and the similar ones below (201–215 and 221–245) pass the values through
        ' without checking them.
        nr += 1 : dsBetr(nr) = betrFeld(177)
        nr += 1 : dsBetr(nr) = betrFeld(180)
        nr += 1 : dsBetr(nr) = betrFeld(183)
        nr += 1 : dsBetr(nr) = betrFeld(186)
        nr += 1 : dsBetr(nr) = betrFeld(189)
        nr += 1 : dsBetr(nr) = betrFeld(192)
        nr += 1 : dsBetr(nr) = betrFeld(195)
        nr += 1 : dsBetr(nr) = betrFeld(198)

        'SPKD6		Familienanamnese;0/1;{"","W"}
        nr += 1
        ' The family-history flag comes from betrFeld(252) and is kept only when it is "1".
        If betrFeld(252) = "1" Then dsBetr(nr) = "1"
        'SPKD7		Entgiftung_Wo_micro;0/1;{"","W"}
        nr += 1 : dsBetr(nr) = "" ' Entgiftung
        nr += 1
        s1 = betrFeld(169)
        ' "illegal" is renamed "Schwarzmarkt", the other two known values pass through, and
        ' unknown text becomes "FEHLER". The same mapping is applied later to fields 187, 216 and
        ' 234.
        Select Case s1
            Case "" : dsBetr(nr) = ""
            Case "illegal" : dsBetr(nr) = "Schwarzmarkt"
            Case "auf Rezept" : dsBetr(nr) = "auf Rezept"
            Case "beides" : dsBetr(nr) = "beides"
            Case Else : dsBetr(nr) = "FEHLER"
        End Select
        For i = 1 To 4
            nr += 1 : dsBetr(nr) = ""
        Next

        nr += 1
        s1 = betrFeld(187)
        Select Case s1
            Case "" : dsBetr(nr) = ""
            Case "illegal" : dsBetr(nr) = "Schwarzmarkt"
            Case "auf Rezept" : dsBetr(nr) = "auf Rezept"
            Case "beides" : dsBetr(nr) = "beides"
            Case Else : dsBetr(nr) = "FEHLER"
        End Select

        nr += 1
        If betrFeld(253) = "1" Then dsBetr(nr) = "1"

        nr += 1
        s1 = betrFeld(159)
        ' The special value "nicht erhoben" is replaced by the code "-88", and every other value
        ' is copied as it is.
        If s1 = "nicht erhoben" Then
            dsBetr(nr) = "-88"
        Else
            dsBetr(nr) = s1
        End If

        For i = 1 To 5 ' 160 bis 164
            ' This copies betrFeld(160) to betrFeld(164) into the next five slots, so the six
            ' values from 159 to 164 land next to each other.
            nr += 1 : dsBetr(nr) = betrFeld(159 + i)
        Next


        ' This reserves eleven empty slots in total, ten from the loop and one from the line
        ' below.
        For i = 1 To 10
            nr += 1 : dsBetr(nr) = ""
        Next
        nr += 1 : dsBetr(nr) = ""

        nr += 1
        ' The route-of-use field accepts exactly four values plus empty, and anything else becomes
        ' "FEHLER". The same check is repeated for fields 176, 179 and 188, and then for 217, 223,
        ' 226 and 235.
        s1 = betrFeld(170)
        Select Case s1
            Case "" : dsBetr(nr) = ""
            Case "intravenös" : dsBetr(nr) = "intravenös"
            Case "rauchen" : dsBetr(nr) = "rauchen"
            Case "oral" : dsBetr(nr) = "oral"
            Case "nasal" : dsBetr(nr) = "nasal"
            Case Else : dsBetr(nr) = "FEHLER"
        End Select
        For i = 1 To 4
            nr += 1
            dsBetr(nr) = ""
        Next
        nr += 1
        s1 = betrFeld(176)
        Select Case s1
            Case "" : dsBetr(nr) = ""
            Case "intravenös" : dsBetr(nr) = "intravenös"
            Case "rauchen" : dsBetr(nr) = "rauchen"
            Case "oral" : dsBetr(nr) = "oral"
            Case "nasal" : dsBetr(nr) = "nasal"
            Case Else : dsBetr(nr) = "FEHLER"
        End Select

        nr += 1
        s1 = betrFeld(179)
        Select Case s1
            Case "" : dsBetr(nr) = ""
            Case "intravenös" : dsBetr(nr) = "intravenös"
            Case "rauchen" : dsBetr(nr) = "rauchen"
            Case "oral" : dsBetr(nr) = "oral"
            Case "nasal" : dsBetr(nr) = "nasal"
            Case Else : dsBetr(nr) = "FEHLER"
        End Select

        nr += 1
        s1 = betrFeld(188)
        Select Case s1
            Case "" : dsBetr(nr) = ""
            Case "intravenös" : dsBetr(nr) = "intravenös"
            Case "rauchen" : dsBetr(nr) = "rauchen"
            Case "oral" : dsBetr(nr) = "oral"
            Case "nasal" : dsBetr(nr) = "nasal"
            Case Else : dsBetr(nr) = "FEHLER"
        End Select

        nr += 1
        ' The flags 253 to 257 are each kept only when they equal "1". Each one is placed after
        ' its own group of substance values.
        If betrFeld(254) = "1" Then dsBetr(nr) = "1"

        ' These four values are copied unchanged from fields 201, 204, 212 and 215. The step from
        ' 204 to 212 is part of the source mapping, and four empty slots follow.
        nr += 1 : dsBetr(nr) = betrFeld(201)
        nr += 1 : dsBetr(nr) = betrFeld(204)
        nr += 1 : dsBetr(nr) = betrFeld(212)
        nr += 1 : dsBetr(nr) = betrFeld(215)

        nr += 1 : dsBetr(nr) = ""
        nr += 1 : dsBetr(nr) = ""
        nr += 1 : dsBetr(nr) = ""
        nr += 1 : dsBetr(nr) = ""

        ' The stride is 3, from 221 to 245, so nine values are copied unchanged.
        nr += 1 : dsBetr(nr) = betrFeld(221)
        nr += 1 : dsBetr(nr) = betrFeld(224)
        nr += 1 : dsBetr(nr) = betrFeld(227)
        nr += 1 : dsBetr(nr) = betrFeld(230)
        nr += 1 : dsBetr(nr) = betrFeld(233)
        nr += 1 : dsBetr(nr) = betrFeld(236)
        nr += 1 : dsBetr(nr) = betrFeld(239)
        nr += 1 : dsBetr(nr) = betrFeld(242)
        nr += 1 : dsBetr(nr) = betrFeld(245)

        nr += 1 : If betrFeld(255) = "1" Then dsBetr(nr) = "1"

        nr += 1
        s1 = betrFeld(216)
        Select Case s1
            Case "" : dsBetr(nr) = ""
            Case "illegal" : dsBetr(nr) = "Schwarzmarkt"
            Case "auf Rezept" : dsBetr(nr) = "auf Rezept"
            Case "beides" : dsBetr(nr) = "beides"
            Case Else : dsBetr(nr) = "FEHLER"
        End Select
        For i = 1 To 4
            nr += 1
            dsBetr(nr) = ""
        Next
        nr += 1
        s1 = betrFeld(234)
        Select Case s1
            Case "" : dsBetr(nr) = ""
            Case "illegal" : dsBetr(nr) = "Schwarzmarkt"
            Case "auf Rezept" : dsBetr(nr) = "auf Rezept"
            Case "beides" : dsBetr(nr) = "beides"
            Case Else : dsBetr(nr) = "FEHLER"
        End Select

        nr += 1 : If betrFeld(256) = "1" Then dsBetr(nr) = "1"

        nr += 1
        ' This repeats the handling of field 159 for the second substance group: "nicht erhoben"
        ' becomes "-88", and fields 207 to 211 follow unchanged.
        s1 = betrFeld(206)
        If s1 = "nicht erhoben" Then
            dsBetr(nr) = "-88"
        Else
            dsBetr(nr) = s1
        End If
        For i = 1 To 5
            nr += 1 : dsBetr(nr) = betrFeld(206 + i)
        Next

        For i = 1 To 10
            nr += 1 : dsBetr(nr) = ""
        Next

        nr += 1 : dsBetr(nr) = ""
        nr += 1
        s1 = betrFeld(217)
        Select Case s1
            Case "" : dsBetr(nr) = ""
            Case "intravenös" : dsBetr(nr) = "intravenös"
            Case "rauchen" : dsBetr(nr) = "rauchen"
            Case "oral" : dsBetr(nr) = "oral"
            Case "nasal" : dsBetr(nr) = "nasal"
            Case Else : dsBetr(nr) = "FEHLER"
        End Select
        For i = 1 To 4
            nr += 1
            dsBetr(nr) = ""
        Next
        nr += 1
        s1 = betrFeld(223)
        Select Case s1
            Case "" : dsBetr(nr) = ""
            Case "intravenös" : dsBetr(nr) = "intravenös"
            Case "rauchen" : dsBetr(nr) = "rauchen"
            Case "oral" : dsBetr(nr) = "oral"
            Case "nasal" : dsBetr(nr) = "nasal"
            Case Else : dsBetr(nr) = "FEHLER"
        End Select
        nr += 1
        s1 = betrFeld(226)
        Select Case s1
            Case "" : dsBetr(nr) = ""
            Case "intravenös" : dsBetr(nr) = "intravenös"
            Case "rauchen" : dsBetr(nr) = "rauchen"
            Case "oral" : dsBetr(nr) = "oral"
            Case "nasal" : dsBetr(nr) = "nasal"
            Case Else : dsBetr(nr) = "FEHLER"
        End Select
        nr += 1
        s1 = betrFeld(235)
        Select Case s1
            Case "" : dsBetr(nr) = ""
            Case "intravenös" : dsBetr(nr) = "intravenös"
            Case "rauchen" : dsBetr(nr) = "rauchen"
            Case "oral" : dsBetr(nr) = "oral"
            Case "nasal" : dsBetr(nr) = "nasal"
            Case Else : dsBetr(nr) = "FEHLER"
        End Select
        nr += 1 : If betrFeld(257) = "1" Then dsBetr(nr) = "1"

        ' Behandlungsmotivation
        For i = 1 To 40
            ' Forty consecutive slots are held empty for the treatment-motivation block. Changing
            ' this count shifts every column after it.
            nr += 1 : dsBetr(nr) = ""
        Next

        'SPK19	Familienstand; FEHLER MÖGLICH
        For i = 1 To 2
            nr += 1
            ' Each demographic question below occupies two consecutive source fields, and each one
            ' produces two consecutive output slots. For example, i = 1 and i = 2 read
            ' betrFeld(262) and betrFeld(263). The abbreviated source wording is written out in
            ' full, and unknown text becomes "FEHLER".
            s1 = betrFeld(261 + i)
            Select Case s1
                Case ""
                    dsBetr(nr) = ""
                Case "ledig"
                    dsBetr(nr) = "ledig"
                Case "verheiratet"
                    dsBetr(nr) = "verheiratet"
                Case "geschieden"
                    dsBetr(nr) = "geschieden"
                Case "verwitwet"
                    dsBetr(nr) = "verwitwet"
                Case "eheähnliche Gem."
                    dsBetr(nr) = "eheähnliche Gemeinschaft"
                Case "dauerhaft getrennt lebend"
                    dsBetr(nr) = "dauerhaft getrennt lebend"
                Case "nicht erhoben"
                    dsBetr(nr) = "nicht erhoben"
                Case Else
                    dsBetr(nr) = "FEHLER"
            End Select
        Next
        'SPK20	Partnerschaftsstatus
        For i = 1 To 2
            nr += 1
            ' This uses the same two-field pattern with fields 264 and 265. Its abbreviations,
            ' such as "feste Bez., zus. lbd.", are expanded.
            s1 = betrFeld(263 + i)
            Select Case s1
                Case ""
                    dsBetr(nr) = ""
                Case "alleinstehend"
                    dsBetr(nr) = "alleinstehend"
                Case "feste Bez., getr. lbd."
                    dsBetr(nr) = "feste Beziehung, getrennt lebend"
                Case "feste Bez., zus. lbd."
                    dsBetr(nr) = "feste Beziehung, zusammen lebend"
                Case "nicht erhoben"
                    dsBetr(nr) = "nicht erhoben"
                Case Else
                    dsBetr(nr) = "FEHLER"
            End Select
        Next
        ' Leben mit Kind
        For i = 1 To 2
            nr += 1
            s1 = betrFeld(265 + i)
            Select Case s1
                Case ""
                    dsBetr(nr) = ""
                Case "ja"
                    dsBetr(nr) = "ja"
                Case "nein"
                    dsBetr(nr) = "nein"
                Case "nicht erhoben"
                    dsBetr(nr) = "nicht erhoben"
                Case Else
                    dsBetr(nr) = "FEHLER"
            End Select
        Next

        ' Eight empty slots separate the household block from the housing block.
        For i = 1 To 8
            nr += 1
            dsBetr(nr) = ""
        Next

        For i = 1 To 2
            nr += 1 ' SPK23.1	Wohnform
            ' This reads fields 268 and 269 and expands abbreviated phrasings, so "m.d. Eltern"
            ' becomes "mit den Eltern".
            s1 = betrFeld(267 + i)
            Select Case s1
                Case ""
                    dsBetr(nr) = ""
                Case "alleinlebend"
                    dsBetr(nr) = "alleinlebend"
                Case "m.d. Eltern"
                    dsBetr(nr) = "mit den Eltern"
                Case "alleine mit Kind(ern)"
                    dsBetr(nr) = "alleine mit Kind(ern)"
                Case "m.Partner(in) allein"
                    dsBetr(nr) = "mit Partner(in) allein"
                Case "m.Partner(in) u.Kind(ern)"
                    dsBetr(nr) = "mit Partner(in) und Kind(ern)"
                Case "m.Freund(inn)en"
                    dsBetr(nr) = "mit Freund(inn)en"
                Case "anderes"
                    dsBetr(nr) = "anderes"
                Case "nicht erhoben"
                    dsBetr(nr) = "nicht erhoben"
                Case Else
                    dsBetr(nr) = "FEHLER"
            End Select
        Next

        ' Wohnform bisher
        For i = 1 To 2
            nr += 1
            ' "Frauenhaus" and "Hotel/Pension/Unterkunft" both map to the same combined target
            ' value. That means the output cannot tell which of the two the source held.
            s1 = betrFeld(279 + i)
            Select Case s1
                Case ""
                    dsBetr(nr) = ""
                Case "in eigener Wohnung"
                    dsBetr(nr) = "in eigener Wohnung"
                Case "vorübergehend b.Freund(inn)en"
                    dsBetr(nr) = "vorübergehend bei Freund(inn)en"
                Case "bei Partner(in)"
                    dsBetr(nr) = "bei Partner(in)"
                Case "bei Angehörigen"
                    dsBetr(nr) = "bei Angehörigen"
                Case "betreutes Wohnen (Suchthilfeeinr., Nachsorge)"
                    dsBetr(nr) = "betreutes Wohnen (Suchthilfeeinrichtung, Nachsorge)"
                Case "Frauenhaus"
                    dsBetr(nr) = "Hotel/Pension/Unterkunft/Frauenhaus"
                Case "Klinik/Krankenhaus"
                    dsBetr(nr) = "Klinik/Krankenhaus"
                Case "JVA/Haftanstalt"
                    dsBetr(nr) = "JVA/Haftanstalt"
                Case "Hotel/Pension/Unterkunft"
                    dsBetr(nr) = "Hotel/Pension/Unterkunft/Frauenhaus"
                Case "a.d.Straße/auf Trebe"
                    dsBetr(nr) = "auf der Straße/auf Trebe"
                Case "nicht erhoben"
                    dsBetr(nr) = "nicht erhoben"
                Case Else
                    dsBetr(nr) = "FEHLER"
            End Select
        Next

        ' Wohnstatus
        For i = 1 To 2
            nr += 1
            s1 = betrFeld(281 + i)
            Select Case s1
                Case ""
                    dsBetr(nr) = ""
                Case "ja"
                    dsBetr(nr) = "ja"
                Case "nein"
                    dsBetr(nr) = "nein"
                Case "nicht erhoben"
                    dsBetr(nr) = "nicht erhoben"
                Case Else
                    dsBetr(nr) = "FEHLER"
            End Select
        Next

        'SPK25.4	Wohnort_betreutes_Wohnen;0/1;0/1;{"","O"}
        nr += 1
        ' If the flag in field 274 is "1", the slot gets "-88". Otherwise the value from field 270
        ' is copied. The next three slots pair the flags 275 to 277 with the values 271 to 273 in
        ' the same way.
        If betrFeld(274) = "1" Then dsBetr(nr) = "-88" _
                    Else dsBetr(nr) = betrFeld(270)

        'SPK25.5	Wohnort_Krankenhaus;0/1;0/1;{"","O"}
        nr += 1
        If betrFeld(275) = "1" Then dsBetr(nr) = "-88" _
                    Else dsBetr(nr) = betrFeld(271)

        'SPK25.6	Wohnort_JVA;0/1;0/1;{"","O"}
        nr += 1
        If betrFeld(276) = "1" Then dsBetr(nr) = "-88" _
                    Else dsBetr(nr) = betrFeld(272)

        'SPK25.7	Wohnort_sonstige;0/1;0/1;{"","O"}
        nr += 1
        If betrFeld(277) = "1" Then dsBetr(nr) = "-88" _
                    Else dsBetr(nr) = betrFeld(273)

        For i = 1 To 2
            nr += 1
            dsBetr(nr) = ""
        Next
        ' Ort Eltern erhalten
        For i = 1 To 2
            nr += 1
            ' The value "im Haushalt der/des Klientin/en" is deliberately blanked, while the other
            ' known locations are renamed. Unknown text becomes "FEHLER".
            s1 = betrFeld(277 + i)
            Select Case s1
                Case ""
                    dsBetr(nr) = ""
                Case "im Haushalt der/des Klientin/en"
                    dsBetr(nr) = ""
                Case "bei anderem Elternteil" : dsBetr(nr) = "bei anderem Elternteil"
                Case "bei Großeltern" : dsBetr(nr) = "bei Großeltern"
                Case "in Pflegefamilie" : dsBetr(nr) = "in Pflegefamilie"
                Case "in öff. Erziehungseinrichtung" : dsBetr(nr) = "in öffentl.Erziehungseinrichtung"
                Case "in eigenem Haushalt" : dsBetr(nr) = "im eigenen Haushalt"
                Case "Sonstiges" : dsBetr(nr) = "sonstiges"
                Case "nicht erhoben" : dsBetr(nr) = "nicht erhoben"
                Case Else : dsBetr(nr) = "FEHLER"
            End Select
        Next

        ' SPK29.1-SPK29.6 und SPK29.8    Schulabschluss
        For i = 1 To 2
            nr += 1
            ' Both "Mittlere Reife" and "mindestens FH-Reife" are recognised, and the latter is
            ' expanded to the full target wording.
            s1 = betrFeld(283 + i)
            Select Case s1
                Case ""
                    dsBetr(nr) = ""
                Case "ohne Abschluss" : dsBetr(nr) = "ohne Abschluss"
                Case "Sonderschulabschluss" : dsBetr(nr) = "Sonderschulabschluss"
                Case "Hauptschulabschluss" : dsBetr(nr) = "Hauptschulabschluss"
                Case "Mittlere Reife"
                    dsBetr(nr) = "Mittlere Reife"
                Case "mindestens FH-Reife"
                    dsBetr(nr) = "Fachhochschulreife oder höherwertiger Abschluss"
                Case "nicht erhoben"
                    dsBetr(nr) = "nicht erhoben"
                Case Else
                    dsBetr(nr) = "FEHLER"
            End Select
        Next

        ' Ausbildungsabschluss bisher
        For i = 1 To 2
            nr += 1
            ' "keine Ausbildung" and "keine Ausbildung begonnen" are merged into one target value.
            s1 = betrFeld(285 + i)
            Select Case s1
                Case ""
                    dsBetr(nr) = ""
                Case "keine Ausbildung" : dsBetr(nr) = "keine Ausbildung"
                Case "keine Ausbildung begonnen" : dsBetr(nr) = "keine Ausbildung"
                Case "Ausbildung abgeschlossen" : dsBetr(nr) = "Ausbildung abgeschlossen"
                Case "nicht erhoben" : dsBetr(nr) = "nicht erhoben"
                Case Else : dsBetr(nr) = "FEHLER"
            End Select
        Next

        ' Beschäftigung bisher
        For i = 1 To 2
            nr += 1
            ' "Gelegenheitsarbeit" and the pupil, student or trainee value are blanked rather than
            ' flagged as errors. Other known values are normalised, for example by adding spaces
            ' after commas.
            s1 = betrFeld(287 + i)
            Select Case s1
                Case ""
                    dsBetr(nr) = ""
                Case "Vollzeit"
                    dsBetr(nr) = "Vollzeit"
                Case "Teilzeit (regelmäßig)"
                    dsBetr(nr) = "Teilzeit (regelmäßig)"
                Case "Gelegenheitsarbeit"
                    dsBetr(nr) = ""
                Case "Schüler(in),Student(in),Auszubildende(r)"
                    dsBetr(nr) = ""
                Case "Bundeswehr,Zivildienst"
                    dsBetr(nr) = "Bundeswehr, Zivildienst"
                Case "Rentner(in)"
                    dsBetr(nr) = "Rentner(in)" ' 19.3.2016
                Case "erwerbslos/arbeitslos"
                    dsBetr(nr) = "erwerbslos/arbeitslos"
                Case "in Einrichtung(Krankenhaus,Gefängnis,Therapie o.ä.)"
                    dsBetr(nr) = "in Einrichtung (Krankenhaus, Gefängnis, Therapie o.ä.)"
                Case "Hausfrau/-mann"
                    dsBetr(nr) = "Hausfrau/-mann"
                Case "nicht erhoben"
                    dsBetr(nr) = "nicht erhoben"
                Case Else
                    dsBetr(nr) = "FEHLER"
            End Select
        Next

        ' Erwerbslosigkeit bisher
        ' 290	SPK30.1_1	erwerbslos objekt
        ' 291	SPK30.7.9	Eigabe nicht möglich 0/1
        ' 292	SPK30.7.8	Nicht erhoben	0/1
        ' 293	SPK30.2_2	Arbeitslose bereich
        ' 294	SPK30.7.9.1	Eigabe nicht möglich 0/1
        ' 295	SPK30.7.8.1	Nicht erhoben	0/1
        nr += 1
        ' The "Eingabe nicht möglich" flag in field 291 takes priority and is written as "nicht
        ' erwerbslos". Next comes the "nicht erhoben" flag in field 292. Only when neither flag is
        ' "1" is the value from field 290 copied.
        If betrFeld(291) = "1" Then dsBetr(nr) = "nicht erwerbslos" _
                    Else If betrFeld(292) = "1" Then dsBetr(nr) = "nicht erhoben" _
                    Else dsBetr(nr) = betrFeld(290)

        nr += 1
        If betrFeld(294) = "1" Then dsBetr(nr) = "nicht erwerbslos" _
                    Else If betrFeld(295) = "1" Then dsBetr(nr) = "nicht erhoben" _
                    Else dsBetr(nr) = betrFeld(293)

        ' SPK33.1	Haupteinnahmen
        For i = 1 To 2
            nr += 1
            ' Several source incomes collapse into one target value. For example, "Unterstützung
            ' d. Partner(in)" and "Familieneinkommen (Hausfrau/-mann)" both become the combined
            ' partner/family text, and "Sozialhilfe (inkl.Wohngeld)" becomes "Grundsicherung (SGB
            ' XII)".
            s1 = betrFeld(295 + i)
            Select Case s1
                Case ""
                    dsBetr(nr) = ""
                Case "Einkommen aus Erwerbstätigkeit (Arbeitnehmer)"
                    dsBetr(nr) = "Einkommen aus Erwerbstätigkeit (Arbeitnehmer)"
                Case "Krankengeld"
                    dsBetr(nr) = "Krankengeld"
                Case "Arbeitslosengeld 1"
                    dsBetr(nr) = "Arbeitslosengeld (SGB III)"
                Case "Arbeitslosengeld 2"
                    dsBetr(nr) = "Arbeitslosengeld II (SGB II)"
                Case "Ausbildungsvergütung/Umschulungsgeld/BAFÖG"
                    dsBetr(nr) = "Ausbildungsvergütung/Umschulungsgeld/BAFÖG"
                Case "Sozialhilfe (inkl.Wohngeld)"
                    dsBetr(nr) = "Grundsicherung (SGB XII)"
                Case "Rente"
                    dsBetr(nr) = "Rente"
                Case "Unterstützung d. Eltern/Verwandte"
                    dsBetr(nr) = "Unterstützung durch Eltern/Verwandte"
                Case "Unterstützung d. Partner(in)"
                    dsBetr(nr) = "Unterstützung durch Partner(in)/Familieneinkommen (Hausfrau/-mann)"
                Case "Familieneinkommen (Hausfrau/-mann)"
                    dsBetr(nr) = "Unterstützung durch Partner(in)/Familieneinkommen (Hausfrau/-mann)"
                Case "Versorgung in einer Institution"
                    dsBetr(nr) = "Versorgung in einer Institution"
                Case "Einkommen aus selbstst.Arbeit"
                    dsBetr(nr) = "Einkommen aus selbstständiger Tätigkeit"
                Case "kein Einkommen"
                    dsBetr(nr) = "kein Einkommen/mittellos"
                Case "Sonstiges"
                    dsBetr(nr) = "sonstiges"
                Case "nicht erhoben"
                    dsBetr(nr) = "nicht erhoben"
                Case Else
                    dsBetr(nr) = "FEHLER"
            End Select
        Next

        For i = 1 To 2
            nr += 1
            ' These are two yes/no questions that use paired source fields (298/299, then
            ' 300/301). "nicht erhoben" is kept, and any other text becomes "FEHLER".
            s1 = betrFeld(297 + i)
            Select Case s1
                Case ""
                    dsBetr(nr) = ""
                Case "ja"
                    dsBetr(nr) = "ja"
                Case "nein"
                    dsBetr(nr) = "nein"
                Case "nicht erhoben"
                    dsBetr(nr) = "nicht erhoben"
                Case Else
                    dsBetr(nr) = "FEHLER"
            End Select
        Next

        For i = 1 To 2
            nr += 1
            s1 = betrFeld(299 + i)
            Select Case s1
                Case ""
                    dsBetr(nr) = ""
                Case "ja"
                    dsBetr(nr) = "ja"
                Case "nein"
                    dsBetr(nr) = "nein"
                Case "nicht erhoben"
                    dsBetr(nr) = "nicht erhoben"
                Case Else
                    dsBetr(nr) = "FEHLER"
            End Select
        Next
        ' Schuldenhöhe
        For i = 1 To 2
            nr += 1
            ' All concrete debt bands and "keine" are blanked. Only the "amount unclear" value,
            ' with corrected spacing, and "nicht erhoben" survive. Anything else becomes "FEHLER".
            s1 = betrFeld(301 + i)
            Select Case s1
                Case ""
                    dsBetr(nr) = ""
                Case "keine"
                    dsBetr(nr) = ""
                Case "bis 5.000€"
                    dsBetr(nr) = ""
                Case "5.000-25.000€"
                    dsBetr(nr) = ""
                Case "25.000-50.000€"
                    dsBetr(nr) = ""
                Case "über 50.000€"
                    dsBetr(nr) = ""
                Case "Schulden, Höhe der/dem Kl.unklar"
                    dsBetr(nr) = "Schulden, Höhe der/dem Kl. unklar"
                Case "nicht erhoben"
                    dsBetr(nr) = "nicht erhoben"
                Case Else
                    dsBetr(nr) = "FEHLER"
            End Select
        Next

        For i = 1 To 2
            nr += 1 : dsBetr(nr) = ""
        Next

        nr += 1 : If betrFeld(304) = "1" Then dsBetr(nr) = "1"
        ' The target slot is set to "1" when either of the two source flags, field 305 or field
        ' 306, is "1". This is a logical OR that merges two source options into one column.
        nr += 1 : If (betrFeld(305) = "1" Or betrFeld(306) = "1") Then dsBetr(nr) = "1"
        nr += 1 : If betrFeld(307) = "1" Then dsBetr(nr) = "1"
        nr += 1 : If betrFeld(308) = "1" Then dsBetr(nr) = "1"

        nr += 1 : If betrFeld(309) = "1" Then dsBetr(nr) = "1"
        nr += 1 : If betrFeld(310) = "1" Then dsBetr(nr) = "1"
        nr += 1 : If betrFeld(311) = "1" Then dsBetr(nr) = "1"

        'SPK39.5	freies_Textfeld;{"","D"} auf Verdacht leer
        nr += 1 : dsBetr(nr) = ""

        nr += 1 : If betrFeld(312) = "1" Then dsBetr(nr) = "1"
        nr += 1 : If betrFeld(313) = "1" Then dsBetr(nr) = "1"
        ' Field 342 is read out of numeric sequence and placed right after fields 312 and 313. The
        ' same happens with fields 343, 344 and 345 in the blocks below.
        nr += 1 : If betrFeld(342) = "1" Then dsBetr(nr) = "1"

        nr += 1 : If betrFeld(314) = "1" Then dsBetr(nr) = "1"
        ' This is again an OR of two source flags, fields 315 and 316, producing one output flag.
        nr += 1 : If (betrFeld(315) = "1" Or betrFeld(316) = "1") Then dsBetr(nr) = "1"
        nr += 1 : If betrFeld(317) = "1" Then dsBetr(nr) = "1"
        nr += 1 : If betrFeld(318) = "1" Then dsBetr(nr) = "1"
        nr += 1 : If betrFeld(319) = "1" Then dsBetr(nr) = "1"
        nr += 1 : If betrFeld(320) = "1" Then dsBetr(nr) = "1"
        nr += 1 : If betrFeld(321) = "1" Then dsBetr(nr) = "1"
        nr += 1 : dsBetr(nr) = "" ' freies_Textfeld;{"","D"} auf Verdacht leer
        nr += 1 : If betrFeld(322) = "1" Then dsBetr(nr) = "1"
        nr += 1 : If betrFeld(323) = "1" Then dsBetr(nr) = "1"
        nr += 1 : If betrFeld(343) = "1" Then dsBetr(nr) = "1"

        ' Fields 325 to 329 go first, followed by field 324 and then field 344. The source field
        ' that comes first numerically therefore lands after its group.
        For i = 1 To 5
            nr += 1
            If betrFeld(324 + i) = "1" Then dsBetr(nr) = "1"
        Next

        nr += 1
        If betrFeld(324) = "1" Then dsBetr(nr) = "1"
        nr += 1
        If betrFeld(344) = "1" Then dsBetr(nr) = "1"

        ' This uses the same reordering: fields 331 to 335 are followed by field 330 and then
        ' field 345.
        For i = 1 To 5
            nr += 1
            If betrFeld(330 + i) = "1" Then dsBetr(nr) = "1"
        Next

        nr += 1
        If betrFeld(330) = "1" Then dsBetr(nr) = "1"
        nr += 1
        If betrFeld(345) = "1" Then dsBetr(nr) = "1"

        ' Haft
        nr += 1 : If betrFeld(337) = "1" Then dsBetr(nr) = "keine Haft bisher" _
                             Else If betrFeld(338) = "1" Then dsBetr(nr) = "nicht erhoben" _
                             Else dsBetr(nr) = betrFeld(336)

        ' Field 340 set to "1" gives "keine Haft bisher", and field 341 set to "1" gives "nicht
        ' erhoben". Otherwise the value from field 339 is copied. The slot just above applies the
        ' same rule to fields 337, 338 and 336.
        nr += 1 : If betrFeld(340) = "1" Then dsBetr(nr) = "keine Haft bisher" _
                             Else If betrFeld(341) = "1" Then dsBetr(nr) = "nicht erhoben" _
                             Else dsBetr(nr) = betrFeld(339)

        For i = 1 To 2
            nr += 1
            s1 = betrFeld(345 + i)
            ' This Select has no Case Else, so an unlisted value leaves the slot unset and it is
            ' written as an empty field, not "FEHLER". The rating blocks for fields 368 to 371 and
            ' 376 to 383 behave the same way.
            Select Case s1
                Case ""
                    dsBetr(nr) = ""
                Case "gar nicht"
                    dsBetr(nr) = "gar nicht"
                Case "wenig" : dsBetr(nr) = "wenig"
                Case "mittel" : dsBetr(nr) = "mittel"
                Case "erheblich" : dsBetr(nr) = "erheblich"
                Case "extrem" : dsBetr(nr) = "extrem"
                Case "nicht erhoben" : dsBetr(nr) = "nicht erhoben"
            End Select
        Next

        ' Behinderung
        For i = 1 To 2
            nr += 1
            s1 = betrFeld(395 + i)
            Select Case s1
                Case ""
                    dsBetr(nr) = ""
                Case "behindert, aber nicht beantragt"
                    dsBetr(nr) = "Behindert, aber nicht beantragt"
                Case "keine Behinderung"
                    dsBetr(nr) = "keine Behinderung"
                Case "nicht erhoben"
                    dsBetr(nr) = "nicht erhoben"
                Case Else
                    ' Any other text is treated as a number. Val reads its leading numeric part,
                    ' and the Double result is stored back as text. For example, "50" stays "50",
                    ' while a value with no leading digits, such as "abc", becomes "0".
                    dsBetr(nr) = Val(s1)
            End Select
        Next

        For i = 1 To 2
            nr += 1 : s1 = betrFeld(347 + i)
            Select Case s1
                Case "" : dsBetr(nr) = ""
                Case "ja" : dsBetr(nr) = "ja"
                Case "nein" : dsBetr(nr) = "nein"
                ' "kein Test" is expanded to "kein Test bisher". The same mapping is applied to
                ' fields 350 and 351 below.
                Case "kein Test" : dsBetr(nr) = "kein Test bisher"
                Case "nicht erhoben" : dsBetr(nr) = "nicht erhoben"
                Case Else : dsBetr(nr) = "FEHLER"
            End Select
        Next

        For i = 1 To 2
            nr += 1 : s1 = betrFeld(349 + i)
            Select Case s1
                Case "" : dsBetr(nr) = ""
                Case "ja" : dsBetr(nr) = "ja"
                Case "nein" : dsBetr(nr) = "nein"
                Case "kein Test" : dsBetr(nr) = "kein Test bisher"
                Case "nicht erhoben" : dsBetr(nr) = "nicht erhoben"
                Case Else : dsBetr(nr) = "FEHLER"
            End Select
        Next

        For i = 1 To 2
            ' This reads fields 364 and 365, a yes/no pair without the "kein Test" option, so
            ' "kein Test" here becomes "FEHLER".
            nr += 1 : s1 = betrFeld(363 + i)
            Select Case s1
                Case "" : dsBetr(nr) = ""
                Case "ja" : dsBetr(nr) = "ja"
                Case "nein" : dsBetr(nr) = "nein"
                Case "nicht erhoben" : dsBetr(nr) = "nicht erhoben"
                Case Else : dsBetr(nr) = "FEHLER"
            End Select
        Next


        For i = 1 To 2
            ' This reads fields 398 and 399, three condition levels plus "nicht erhoben".
            nr += 1 : s1 = betrFeld(397 + i)
            Select Case s1
                Case "" : dsBetr(nr) = ""
                Case "normal/saniert" : dsBetr(nr) = "normal/saniert"
                Case "behandlungsbedürftig" : dsBetr(nr) = "behandlungsbedürftig"
                Case "ruinös" : dsBetr(nr) = "ruinös"
                Case "nicht erhoben" : dsBetr(nr) = "nicht erhoben"
                Case Else : dsBetr(nr) = "FEHLER"
            End Select
        Next

        ' Two empty slots separate the dental block from the rating blocks.
        For i = 1 To 2
            nr += 1 : dsBetr(nr) = ""
        Next


        For i = 1 To 2
            nr += 1 : s1 = betrFeld(367 + i)
            Select Case s1
                Case "" : dsBetr(nr) = ""
                Case "gar nicht"
                    dsBetr(nr) = "gar nicht"
                Case "wenig" : dsBetr(nr) = "wenig"
                Case "mittel" : dsBetr(nr) = "mittel"
                Case "erheblich" : dsBetr(nr) = "erheblich"
                Case "extrem" : dsBetr(nr) = "extrem"
                Case "nicht erhoben" : dsBetr(nr) = "nicht erhoben"
            End Select
        Next
        For i = 1 To 2
            nr += 1 : s1 = betrFeld(369 + i)
            Select Case s1
                Case "" : dsBetr(nr) = ""
                Case "gar nicht"
                    dsBetr(nr) = "gar nicht"
                Case "wenig" : dsBetr(nr) = "wenig"
                Case "mittel" : dsBetr(nr) = "mittel"
                Case "erheblich" : dsBetr(nr) = "erheblich"
                Case "extrem" : dsBetr(nr) = "extrem"
                Case "nicht erhoben" : dsBetr(nr) = "nicht erhoben"
            End Select
        Next


        nr += 1
        ' ISS
        s1 = betrFeld(372) : s2 = betrFeld(374)
        ' Both source values are checked, and the later If lines override the earlier ones. The
        ' result is the most severe rating found in either field: extrem, then erheblich, mittel,
        ' wenig, gar nicht, nicht erhoben, and finally empty. For example, "wenig" in field 372
        ' and "erheblich" in field 374 give "erheblich". If neither value is one of these words,
        ' the slot stays unset and is written empty.
        If s1 = "" Or s2 = "" Then dsBetr(nr) = ""
        If s1 = "nicht erhoben" Or s2 = "nicht erhoben" Then dsBetr(nr) = "nicht erhoben"
        If s1 = "gar nicht" Or s2 = "gar nicht" Then dsBetr(nr) = "gar nicht"
        If s1 = "wenig" Or s2 = "wenig" Then dsBetr(nr) = "wenig"
        If s1 = "mittel" Or s2 = "mittel" Then dsBetr(nr) = "mittel"
        If s1 = "erheblich" Or s2 = "erheblich" Then dsBetr(nr) = "erheblich"
        If s1 = "extrem" Or s2 = "extrem" Then dsBetr(nr) = "extrem"

        nr += 1
        ' This applies the same combined rule to fields 373 and 375. Field 375 is read here and
        ' also again by the loop below.
        s1 = betrFeld(373) : s2 = betrFeld(375)
        If s1 = "" Or s2 = "" Then dsBetr(nr) = ""
        If s1 = "nicht erhoben" Or s2 = "nicht erhoben" Then dsBetr(nr) = "nicht erhoben"
        If s1 = "gar nicht" Or s2 = "gar nicht" Then dsBetr(nr) = "gar nicht"
        If s1 = "wenig" Or s2 = "wenig" Then dsBetr(nr) = "wenig"
        If s1 = "mittel" Or s2 = "mittel" Then dsBetr(nr) = "mittel"
        If s1 = "erheblich" Or s2 = "erheblich" Then dsBetr(nr) = "erheblich"
        If s1 = "extrem" Or s2 = "extrem" Then dsBetr(nr) = "extrem"

        For i = 1 To 2
            nr += 1 : s1 = betrFeld(375 + i)
            Select Case s1
                Case "" : dsBetr(nr) = ""
                Case "gar nicht"
                    dsBetr(nr) = "gar nicht"
                Case "wenig" : dsBetr(nr) = "wenig"
                Case "mittel" : dsBetr(nr) = "mittel"
                Case "erheblich" : dsBetr(nr) = "erheblich"
                Case "extrem" : dsBetr(nr) = "extrem"
                Case "nicht erhoben" : dsBetr(nr) = "nicht erhoben"
            End Select
        Next
        For i = 1 To 2
            nr += 1 : s1 = betrFeld(377 + i)
            Select Case s1
                Case "" : dsBetr(nr) = ""
                Case "gar nicht"
                    dsBetr(nr) = "gar nicht"
                Case "wenig" : dsBetr(nr) = "wenig"
                Case "mittel" : dsBetr(nr) = "mittel"
                Case "erheblich" : dsBetr(nr) = "erheblich"
                Case "extrem" : dsBetr(nr) = "extrem"
                Case "nicht erhoben" : dsBetr(nr) = "nicht erhoben"
            End Select
        Next


        For i = 1 To 2
            nr += 1 : s1 = betrFeld(379 + i)
            Select Case s1
                Case "" : dsBetr(nr) = ""
                Case "gar nicht"
                    dsBetr(nr) = "gar nicht"
                Case "wenig" : dsBetr(nr) = "wenig"
                Case "mittel" : dsBetr(nr) = "mittel"
                Case "erheblich" : dsBetr(nr) = "erheblich"
                Case "extrem" : dsBetr(nr) = "extrem"
                Case "nicht erhoben" : dsBetr(nr) = "nicht erhoben"
            End Select
        Next
        For i = 1 To 2
            nr += 1 : s1 = betrFeld(381 + i)
            Select Case s1
                Case "" : dsBetr(nr) = ""
                Case "gar nicht"
                    dsBetr(nr) = "gar nicht"
                Case "wenig" : dsBetr(nr) = "wenig"
                Case "mittel" : dsBetr(nr) = "mittel"
                Case "erheblich" : dsBetr(nr) = "erheblich"
                Case "extrem" : dsBetr(nr) = "extrem"
                Case "nicht erhoben" : dsBetr(nr) = "nicht erhoben"
            End Select
        Next

        'Testdaten übernehmen


        For i = 1 To 2
            nr += 1
            dsBetr(nr) = ""
        Next

        nr += 1
        ' The first flag wins again. Field 392 gives "-77", field 393 gives "-88", and otherwise
        ' the value from field 390 is copied. The next slot repeats this with flags 394 and 395
        ' and value 391.
        If betrFeld(392) = "1" Then dsBetr(nr) = "-77" _
                    Else If betrFeld(393) = "1" Then dsBetr(nr) = "-88" _
                    Else dsBetr(nr) = betrFeld(390)
        nr += 1
        If betrFeld(394) = "1" Then dsBetr(nr) = "-77" _
                    Else If betrFeld(395) = "1" Then dsBetr(nr) = "-88" _
                    Else dsBetr(nr) = betrFeld(391)

        ' Sixteen empty slots follow the two test values.
        For i = 1 To 16
            nr += 1 : dsBetr(nr) = ""
        Next

        ' Field 260 or 261 set to "1" replaces the value with "nicht erhoben". Otherwise field 249
        ' or 251 is copied.
        nr += 1 : If betrFeld(260) = "1" Then dsBetr(nr) = "nicht erhoben" Else dsBetr(nr) = betrFeld(249)
        nr += 1 : If betrFeld(261) = "1" Then dsBetr(nr) = "nicht erhoben" Else dsBetr(nr) = betrFeld(251)

        For i = 1 To 4
            nr += 1 : dsBetr(nr) = ""
        Next

        nr += 1

        ' C60_Substitutionsmittel_aktuell
        s1 = betrFeld(248)
        ' This Select has no Case Else, so an unlisted substance leaves the slot unset, which is
        ' written as empty. "Methadon/Polamidon" is blanked on purpose, and "nein" becomes "nicht
        ' substituiert".
        Select Case s1
            Case ""
                dsBetr(nr) = ""
            Case "Methadon/Polamidon" : dsBetr(nr) = ""
            Case "Buprenorphin, Subutex" : dsBetr(nr) = "Buprenorphin, Subutex"
            Case "Codein, DHC" : dsBetr(nr) = "Codein, DHC"
            Case "Heroin" : dsBetr(nr) = "Heroin"
            Case "nein" : dsBetr(nr) = "nicht substituiert"
        End Select
        ' Runs after the Select, so it overrides it: whenever the flag betrFeld(258) is "1" the
        ' output is "nicht erhoben", whatever betrFeld(248) holds.
        If betrFeld(258) = "1" Then dsBetr(nr) = "nicht erhoben"

        nr += 1
        ' C61_Substitutionsmittel_planung
        s1 = betrFeld(250)
        Select Case s1
            Case ""
                dsBetr(nr) = ""
            Case "Methadon/Polamidon" : dsBetr(nr) = ""
            Case "Buprenorphin, Subutex" : dsBetr(nr) = "Buprenorphin, Subutex"
            Case "Codein, DHC" : dsBetr(nr) = "Codein, DHC"
            Case "Heroin" : dsBetr(nr) = "Heroin"
            Case "nein" : dsBetr(nr) = "nicht substituiert"
        End Select
        ' This runs after the Select, so the flag in field 259 overrides the planned-substitution
        ' value in the same way field 258 overrides the current one.
        If betrFeld(259) = "1" Then dsBetr(nr) = "nicht erhoben"

        ' Leerfeld x4
        For i = 1 To 4
            ' Twenty-two empty slots, from this loop and the next, come before the grouped contact
            ' count.
            nr += 1 : dsBetr(nr) = ""
        Next

        ' Leerfeld x18
        For i = 1 To 18
            nr += 1 : dsBetr(nr) = ""
        Next

        'kontakte_gruppiert_c65_auswahl_einfach
        nr += 1
        ' Field 7 is read only here, near the end, even though it sits early in the source record.
        ' Numeric ranges are spelled out in words, so "elf bis 30 Kontakte" becomes "elf bis
        ' dreißig Kontakte".
        s1 = betrFeld(7) 'C65_Kontakte_gruppiert
        Select Case s1
            Case "" : dsBetr(nr) = ""
            Case "Einmalkontakt"
                dsBetr(nr) = "Einmalkontakt"
            Case "zwei bis fünf Kontakte"
                dsBetr(nr) = "zwei bis fünf Kontakte"
            Case "sechs bis zehn Kontakte"
                dsBetr(nr) = "sechs bis zehn Kontakte"
            Case "elf bis 30 Kontakte"
                dsBetr(nr) = "elf bis dreißig Kontakte" ' 30.4.2016
            Case "31 bis 50 Kontakte"
                dsBetr(nr) = "einunddreißig bis fünfzig Kontakte" ' 30.4.2016
            Case "51 bis 100 Kontakte"
                dsBetr(nr) = "einundfünfzig bis hundert Kontakte" ' 30.4.2016
            Case "über 100 Kontakte"
                dsBetr(nr) = "über hundert Kontakte" ' 30.4.2016
            Case "nicht erhoben"
                dsBetr(nr) = "nicht erhoben"
            Case Else
                dsBetr(nr) = "FEHLER"
        End Select
        'C7_Beendigung_Betreuung_Kategorie, C731_Beendigung_Betreuung_Kategorie
        nr += 1
        s1 = betrFeld(400)
        ' There is no Case Else here, so an unlisted ending reason leaves the slot empty rather
        ' than "FEHLER". "Abschiebung / Haftverlegung" is widened to include release from custody.
        Select Case s1
            Case "" : dsBetr(nr) = ""
            Case "reguläre Beendigung" : dsBetr(nr) = "reguläre Beendigung"
            Case "Beendigung durch Weitervermittlung in andere Einrichtung" : dsBetr(nr) = "Beendigung durch Weitervermittlung in andere Einrichtung"
            Case "Beendigung durch Einrichtung" : dsBetr(nr) = "Beendigung durch Einrichtung"
            Case "formelle Beendigung durch Klientin/en" : dsBetr(nr) = "formelle Beendigung durch Klientin/en"
            Case "Beendigung durch Kontaktverlust über 2 Monate" : dsBetr(nr) = "Beendigung durch Kontaktverlust über 2 Monate"
            Case "Haft" : dsBetr(nr) = "Haft"
            Case "Abschiebung / Haftverlegung" : dsBetr(nr) = "Abschiebung/Haftverlegung/Haftentlassung" ' Gültigkeit ab Juni 2016
            Case "Tod" : dsBetr(nr) = "Tod"
            Case "nicht erhoben" : dsBetr(nr) = "nicht erhoben"
        End Select

        ' c741_Regulaere_Beendigung
        nr += 1 : If betrFeld(401) = "1" Then dsBetr(nr) = "1"

        'c742_Beendigung_durch_Weiterverm_in_andere_Einr
        nr += 1 : If betrFeld(402) = "1" Then dsBetr(nr) = "1"

        'c743_Beendigung_durch_Einrichtung
        nr += 1 : If betrFeld(403) = "1" Then dsBetr(nr) = "1"


        ' The ending flags come from fields 401 to 408, each kept only when it is "1". The reasons
        ' with no source field get fixed empty slots in between.
        nr += 1 : dsBetr(nr) = "" ' C744_Beendigung_durch_keine_Kontaktaufnahme
        nr += 1 : If betrFeld(404) = "1" Then dsBetr(nr) = "1" ' C745_Beendigung_durch_Kontaktverlust
        nr += 1 : If betrFeld(405) = "1" Then dsBetr(nr) = "1" ' C748_Beendigung_durch_Haft
        nr += 1 : If betrFeld(406) = "1" Then dsBetr(nr) = "1" ' C7432_Abschiebung_Haftverlegung_Haftentlassung_oder_Tod


        nr += 1 : dsBetr(nr) = "" ' C746_Beendigung_durch_Abschiebung_Tod
        nr += 1 : If betrFeld(407) = "1" Then dsBetr(nr) = "1"
        nr += 1 : dsBetr(nr) = "" ' C749_Nicht_erhoben
        nr += 1 : dsBetr(nr) = "" ' C7471_Beendigung_oder_Auslagerung_in_Langzeittherapie

        nr += 1 : If betrFeld(408) = "1" Then dsBetr(nr) = "1"

        ' The test-done flags come from fields 409 to 418, one slot each, in source order. Field
        ' 418 is the last source field that is read.
        nr += 1 : If betrFeld(409) = "1" Then dsBetr(nr) = "1" ' Test_KDT
        nr += 1 : If betrFeld(410) = "1" Then dsBetr(nr) = "1" ' Test_SLT
        nr += 1 : If betrFeld(411) = "1" Then dsBetr(nr) = "1" ' Test_ISS
        nr += 1 : If betrFeld(412) = "1" Then dsBetr(nr) = "1" ' Test_EBF
        nr += 1 : If betrFeld(413) = "1" Then dsBetr(nr) = "1" ' Test_SKSS
        nr += 1 : If betrFeld(414) = "1" Then dsBetr(nr) = "1" ' Test_ECQ
        nr += 1 : If betrFeld(415) = "1" Then dsBetr(nr) = "1" ' Test_KAT
        nr += 1 : If betrFeld(416) = "1" Then dsBetr(nr) = "1" ' Test_FDRO

        nr += 1 : If betrFeld(417) = "1" Then dsBetr(nr) = "1" ' Test_DT1
        nr += 1 : If betrFeld(418) = "1" Then dsBetr(nr) = "1" ' Test_DT2

        ' der datensatz KERN wird nur bei neuen pat. ausgegeben
        If isNeuerKernDS Then
            ' The line starts with slot 1 and appends Trennzeichen plus each of slots 2 to 45.
            ' Unset slots become empty strings, so three slots holding "a", Nothing and "c" give
            ' "a", the separator, nothing, the separator, "c".
            s1 = dsKern(1)
            For i = 2 To 45
                s1 = s1 & Trennzeichen & dsKern(i)
            Next
            fKern.WriteLine(s1)
        End If
        ' The care line is built in the same way from all 530 slots and is written on every call,
        ' whatever isNeuerKernDS is. The number of fields per line is therefore fixed at 530,
        ' however many slots the steps above actually filled.
        s1 = dsBetr(1)
        For i = 2 To 530
            s1 = s1 & Trennzeichen & dsBetr(i)
        Next
        ' Both writes happen only after every slot has been computed, so an exception earlier in
        ' the procedure writes nothing for this record.
        fBetr.WriteLine(s1)
        Finally
            ' Closing flushes the buffered lines, and frees both files also when a record throws.
            ' The core file is opened and closed even when isNeuerKernDS is False, which leaves its
            ' content unchanged.
            fBetr.Close()
            fKern.Close()
        End Try

    End Sub

End Module
