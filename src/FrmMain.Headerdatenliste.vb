' Builds the header text lines that summarise a list of TStrecke records, and resolves their code
' numbers into text through lookups in a TSchltab code table. Headerdatenliste appends to fliste
' in a fixed order: work numbers, numbering districts, temperature range, line numbers, then
' observer-based blocks for instruments, staff pairs, reading order, precision and measurement
' period. The observer list is built once and reused by every later block, so that block must run
' before them. Each lookup scans sliste for the first entry whose abschnitt and index match and
' cuts a fixed-width slice from its text; some lookups chain two of these, reading an index in one
' section and resolving it in another.
Option Explicit On

Partial Public Class FrmMain

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Appends to fliste without clearing it. In each section only the first line carries the
    ''' label, and follow-on lines are indented to the same column. With an empty dliste the list
    ''' sections still add their label with nothing after it, and the per-observer sections add
    ''' nothing.
    ''' </summary>
    Public Sub Headerdatenliste(ByRef fliste As List(Of String), dliste As List(Of TStrecke), sliste As List(Of TSchltab))
        Dim ebezliste As New List(Of String)
        Dim spliste As New List(Of String)

        Dim d As TStrecke
        Dim count As Integer = 0
        Dim sz As String = ""
        Dim txt, text, bez As String
        Dim ind As Integer
        Dim erstesDatum As Date
        Dim letztesDatum As Date
        ' The start values are set past each other so the first record replaces both. With no
        ' records the line reads "50 bis -50".
        Dim tempMin As Integer = 50
        Dim tempMax As Integer = -50
        Dim temp As Integer

        ' Values are made unique by a linear IndexOf check per record and then sorted as text, so
        ' "10" sorts before "9".
        ebezliste.Clear()
        For Each d In dliste
            If ebezliste.IndexOf(d.arbeit) < 0 Then ebezliste.Add(d.arbeit)
        Next
        ebezliste.Sort()
        sz = ""
        For Each x As String In ebezliste
            sz = sz & "  " & x
        Next
        fliste.Add("Arbeitsnummer(n):            " & sz)

        ebezliste.Clear()
        For Each d In dliste
            ' Both the start and the end key of every record contribute their first four
            ' characters. A key shorter than four characters makes Substring throw.
            If ebezliste.IndexOf(d.apkz.Substring(0, 4)) < 0 Then ebezliste.Add(d.apkz.Substring(0, 4))
            If ebezliste.IndexOf(d.epkz.Substring(0, 4)) < 0 Then ebezliste.Add(d.epkz.Substring(0, 4))
        Next
        ebezliste.Sort()
        sz = ""
        For Each x As String In ebezliste
            sz = sz & "  " & x
        Next
        fliste.Add("Nummerierungsbezirk(e):      " & sz)

        ebezliste.Clear()
        For Each d In dliste
            temp = d.lu_temperatur
            ' Stored values above 50 are read as negative: 97 becomes -3, while 50 stays 50.
            If temp > 50 Then temp = temp - 100
            If temp < tempMin Then tempMin = temp
            If temp > tempMax Then tempMax = temp
        Next
        fliste.Add("Temperatur (Invarband):        " & tempMin & " bis " & tempMax & " Grad Celsius")

        ebezliste.Clear()
        For Each d In dliste
            If ebezliste.IndexOf(d.linie) < 0 Then ebezliste.Add(d.linie)
        Next
        ebezliste.Sort()
        sz = ""
        For Each x As String In ebezliste
            sz = sz & "  " & x
        Next
        fliste.Add("Linien- /Schleifennummer(n): " & sz)

        count = 0
        ebezliste.Clear()
        ' Observer numbers are kept as strings and sorted as text. The CInt calls below turn them
        ' back into numbers, so this list drives the order of every observer block that follows.
        For Each d In dliste
            If ebezliste.IndexOf(CStr(d.beobachter)) < 0 Then ebezliste.Add(CStr(d.beobachter))
        Next
        ebezliste.Sort()
        For Each z As String In ebezliste
            ' Resolves both the observer's name and, through the index stored in the observer
            ' entry, the name of its linked Stelle entry. The number is printed as four digits, so
            ' 7 prints as "0007".
            txt = Schltab_Beobachter_Text(sliste, CInt(z)).Trim
            bez = Schltab_Beobachter_Stelle_Text(sliste, CInt(z)).Trim
            ind = CInt(z)
            count += 1
            ' count runs across all observers, so only the very first line of the section gets the
            ' label.
            If count = 1 Then
                fliste.Add("Beobachter:                    " & ind.ToString("0000") & " = " & txt & " (" & bez & ")")
            Else
                fliste.Add("                               " & ind.ToString("0000") & " = " & txt & " (" & bez & ")")
            End If
        Next

        ' Groups instruments by observer, so an instrument used by two observers is listed once
        ' under each of them. Every observer pass scans the whole of dliste.
        count = 0
        For Each x As String In ebezliste
            spliste.Clear()
            For Each d In dliste
                If CInt(x) = d.beobachter And spliste.IndexOf(d.instrument.ToString) < 0 Then spliste.Add(d.instrument.ToString)
            Next
            For Each y As String In spliste
                ind = CInt(y)
                ' The type text comes from a two-digit type index stored in the instrument entry,
                ' resolved in section 2. bez is the instrument's 8-character number.
                txt = Schltab_Instrument_Typ_Text(sliste, ind).Trim
                bez = Schltab_Instrument_Text(sliste, ind).Trim
                text = Schltab_Beobachter_Text(sliste, CInt(x)).Trim
                count += 1
                If count = 1 Then
                    fliste.Add("Instrument:                    " & ind.ToString("0000") & " = " & txt & ", Nr." & bez & " (" & text & ")")
                Else
                    fliste.Add("                               " & ind.ToString("0000") & " = " & txt & ", Nr." & bez & " (" & text & ")")
                End If
            Next
        Next

        count = 0
        Dim val1 As Integer = 0
        Dim val2 As Integer = 0
        For Each x As String In ebezliste
            spliste.Clear()
            For Each d In dliste
                ' Pair number and setup are packed into one key so that each distinct combination
                ' is listed once. For example, la_paar 12 with la_stand 3 gives "00123", which the
                ' loop below splits back into 12 and 3.
                sz = d.la_paar.ToString("0000") & d.la_stand.ToString("0")
                If CInt(x) = d.beobachter And spliste.IndexOf(sz) < 0 Then spliste.Add(sz)
            Next
            For Each z As String In spliste
                val1 = CInt(z.Substring(0, 4))
                val2 = CInt(z.Substring(4, 1))
                ' bez and text are the first and second staff numbers of the same section-6 entry.
                ' Both are trimmed, because their order is chosen by numeric value below.
                txt = Schltab_Latte1_Typ_Text(sliste, val1).Trim
                bez = Schltab_Latte1_Text(sliste, val1).Trim
                text = Schltab_Latte2_Text(sliste, val1).Trim
                ind = val1
                sz = Schltab_Beobachter_Text(sliste, CInt(x)).Trim
                ' Setups 1 and 2 print both staffs. Setup 1 names the lower number as
                ' Bolzenlatte, setup 2 the higher. Setups 3 and 4 print a single staff, the lower
                ' and the higher one respectively. Any other setup adds no line and is not counted.
                If val2 >= 1 And val2 <= 4 Then count += 1
                If val2 = 1 Then
                    ' The staff numbers are compared as numbers, so 9 is lower than 10.
                    If Val(bez) < Val(text) Then
                        If count = 1 Then
                            fliste.Add("Lattenpaar:                    " & ind.ToString("0000") & " = " & txt & ", Nr." & bez & " (Bolzenlatte) und Nr." & text & " (" & sz & ")")
                        Else
                            fliste.Add("                               " & ind.ToString("0000") & " = " & txt & ", Nr." & bez & " (Bolzenlatte) und Nr." & text & " (" & sz & ")")
                        End If
                    Else
                        If count = 1 Then
                            fliste.Add("Lattenpaar:                    " & ind.ToString("0000") & " = " & txt & ", Nr." & text & " (Bolzenlatte) und Nr." & bez & " (" & sz & ")")
                        Else
                            fliste.Add("                               " & ind.ToString("0000") & " = " & txt & ", Nr." & text & " (Bolzenlatte) und Nr." & bez & " (" & sz & ")")
                        End If
                    End If
                End If
                ' Worked example: for setup 2 with bez "9" and text "10", Val gives 9 < 10, so the
                ' line reads "Nr.10 (Bolzenlatte) und Nr.9". When the values are equal, the Else
                ' branch is taken.
                If val2 = 2 Then
                    If Val(bez) < Val(text) Then
                        If count = 1 Then
                            fliste.Add("Lattenpaar:                    " & ind.ToString("0000") & " = " & txt & ", Nr." & text & " (Bolzenlatte) und Nr." & bez & " (" & sz & ")")
                        Else
                            fliste.Add("                               " & ind.ToString("0000") & " = " & txt & ", Nr." & text & " (Bolzenlatte) und Nr." & bez & " (" & sz & ")")
                        End If
                    Else
                        If count = 1 Then
                            fliste.Add("Lattenpaar:                    " & ind.ToString("0000") & " = " & txt & ", Nr." & bez & " (Bolzenlatte) und Nr." & text & " (" & sz & ")")
                        Else
                            fliste.Add("                               " & ind.ToString("0000") & " = " & txt & ", Nr." & bez & " (Bolzenlatte) und Nr." & text & " (" & sz & ")")
                        End If
                    End If
                End If
                ' With bez "9" and text "10", only "Nr.9" is printed. Val returns 0 for text that
                ' does not start with a digit, so such a staff number counts as the lowest.
                If val2 = 3 Then
                    If Val(bez) < Val(text) Then
                        If count = 1 Then
                            fliste.Add("Lattenpaar:                    " & ind.ToString("0000") & " = " & txt & ", Nr." & bez & " (Bolzenlatte) (" & sz & ")")
                        Else
                            fliste.Add("                               " & ind.ToString("0000") & " = " & txt & ", Nr." & bez & " (Bolzenlatte) (" & sz & ")")
                        End If
                    Else
                        If count = 1 Then
                            fliste.Add("Lattenpaar:                    " & ind.ToString("0000") & " = " & txt & ", Nr." & text & " (Bolzenlatte) (" & sz & ")")
                        Else
                            fliste.Add("                               " & ind.ToString("0000") & " = " & txt & ", Nr." & text & " (Bolzenlatte) (" & sz & ")")
                        End If
                    End If
                End If
                ' Mirror of setup 3: with bez "9" and text "10", only "Nr.10" is printed.
                If val2 = 4 Then
                    If Val(bez) < Val(text) Then
                        If count = 1 Then
                            fliste.Add("Lattenpaar:                    " & ind.ToString("0000") & " = " & txt & ", Nr." & text & " (Bolzenlatte) (" & sz & ")")
                        Else
                            fliste.Add("                               " & ind.ToString("0000") & " = " & txt & ", Nr." & text & " (Bolzenlatte) (" & sz & ")")
                        End If
                    Else
                        If count = 1 Then
                            fliste.Add("Lattenpaar:                    " & ind.ToString("0000") & " = " & txt & ", Nr." & bez & " (Bolzenlatte) (" & sz & ")")
                        Else
                            fliste.Add("                               " & ind.ToString("0000") & " = " & txt & ", Nr." & bez & " (Bolzenlatte) (" & sz & ")")
                        End If
                    End If
                End If
            Next
        Next

        count = 0
        For Each x As String In ebezliste
            spliste.Clear()
            For Each d In dliste
                ' Reading-order codes are collected per observer in first-seen order, not sorted.
                ' They are printed exactly as stored, without the four-digit padding used for
                ' instruments.
                If CInt(x) = d.beobachter And spliste.IndexOf(d.ablesefolge.ToString) < 0 Then spliste.Add(d.ablesefolge.ToString)
            Next
            For Each z As String In spliste
                text = Schltab_Ablesefolge_Text(sliste, CInt(z)).Trim
                sz = Schltab_Beobachter_Text(sliste, CInt(x)).Trim
                count += 1
                If count = 1 Then
                    fliste.Add("Ablesefolge:                   " & z & " = " & text & " (" & sz & ")")
                Else
                    fliste.Add("                               " & z & " = " & text & " (" & sz & ")")
                End If
            Next
        Next

        count = 0
        For Each x As String In ebezliste
            spliste.Clear()
            For Each d In dliste
                ' Precision codes follow the same per-observer pattern as the reading order:
                ' unsorted, printed as stored, with their resolved text and the observer name.
                If CInt(x) = d.beobachter And spliste.IndexOf(d.genauigkeit.ToString) < 0 Then spliste.Add(d.genauigkeit.ToString)
            Next
            For Each z As String In spliste
                text = Schltab_Fehlergrenze_Text(sliste, CInt(z)).Trim
                sz = Schltab_Beobachter_Text(sliste, CInt(x)).Trim
                count += 1
                If count = 1 Then
                    fliste.Add("Vorg. Messgenauigkeit:         " & z & " = " & text & " (" & sz & ")")
                Else
                    fliste.Add("                               " & z & " = " & text & " (" & sz & ")")
                End If
            Next
        Next

        count = 0
        For Each x As String In ebezliste
            ' These are sentinel dates that any real date replaces. CDate parses them with the
            ' current culture. Every observer in ebezliste comes from at least one record, so both
            ' sentinels are always replaced.
            erstesDatum = CDate("01.01.9999")
            letztesDatum = CDate("01.01.0001")
            For Each d In dliste
                If CInt(x) = d.beobachter And d.datum < erstesDatum Then erstesDatum = d.datum
                If CInt(x) = d.beobachter And d.datum > letztesDatum Then letztesDatum = d.datum
            Next
            sz = Schltab_Beobachter_Text(sliste, CInt(x)).Trim
            count += 1
            If count = 1 Then
                ' The dates are joined with &, so they appear in the current culture's default
                ' date format.
                fliste.Add("Messzeitraum:                  " & sz & " = " & erstesDatum & " bis " & letztesDatum)
            Else
                fliste.Add("                               " & sz & " = " & erstesDatum & " bis " & letztesDatum)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Section 0 entry text: 32 characters from offset 5, so the stored text must be at least 37
    ''' characters or Substring throws. The first match wins, and an empty string is returned when
    ''' nothing matches.
    ''' </summary>
    Public Function Schltab_Stelle_Text(sliste As List(Of TSchltab), index As Integer) As String
        For Each s As TSchltab In sliste
            If s.abschnitt = 0 And s.index = index Then Return s.text.Substring(5, 32)
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Observer name from section 1: 25 characters from offset 5.
    ''' </summary>
    Public Function Schltab_Beobachter_Text(sliste As List(Of TSchltab), index As Integer) As String
        For Each s As TSchltab In sliste
            If s.abschnitt = 1 And s.index = index Then Return s.text.Substring(5, 25)
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Reads a four-digit index at offset 31 of the observer entry. It returns 0 when the observer
    ''' is absent, which the caller then looks up as section-0 index 0.
    ''' </summary>
    Public Function Schltab_Beobachter_Stelle_Index(sliste As List(Of TSchltab), index As Integer) As Integer
        For Each s As TSchltab In sliste
            If s.abschnitt = 1 And s.index = index Then Return CInt(s.text.Substring(31, 4))
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Two-step lookup: observer entry to Stelle index, then that index to the section-0 text.
    ''' </summary>
    Public Function Schltab_Beobachter_Stelle_Text(sliste As List(Of TSchltab), index As Integer) As String
        Dim ind As Integer = Schltab_Beobachter_Stelle_Index(sliste, index)
        Return Schltab_Stelle_Text(sliste, ind)
    End Function

    ''' <summary>
    ''' Instrument type names live in section 2 and are reached through Schltab_Instrument_Typ_Text.
    ''' </summary>
    Public Function Schltab_Instrumententyp_Text(sliste As List(Of TSchltab), index As Integer) As String
        For Each s As TSchltab In sliste
            If s.abschnitt = 2 And s.index = index Then Return s.text.Substring(5, 32)
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Staff type names live in section 3 and are shared by the Latte1 and Latte2 type lookups.
    ''' </summary>
    Public Function Schltab_Lattentyp_Text(sliste As List(Of TSchltab), index As Integer) As String
        For Each s As TSchltab In sliste
            If s.abschnitt = 3 And s.index = index Then Return s.text.Substring(5, 32)
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Section 4 holds two fields per entry: the 9-character text taken here from offset 12, and
    ''' the 2-character field at offset 27 read by the next function.
    ''' </summary>
    Public Function Schltab_Ablesefolge_Text(sliste As List(Of TSchltab), index As Integer) As String
        For Each s As TSchltab In sliste
            If s.abschnitt = 4 And s.index = index Then Return s.text.Substring(12, 9)
        Next
        Return ""
    End Function

    Public Function Schltab_Ablesefolge_Liniv(sliste As List(Of TSchltab), index As Integer) As String
        For Each s As TSchltab In sliste
            If s.abschnitt = 4 And s.index = index Then Return s.text.Substring(27, 2)
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Instrument number from section 5: 8 characters from offset 5.
    ''' </summary>
    Public Function Schltab_Instrument_Text(sliste As List(Of TSchltab), index As Integer) As String
        For Each s As TSchltab In sliste
            If s.abschnitt = 5 And s.index = index Then Return s.text.Substring(5, 8)
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Two-digit type index at offset 14 of the instrument entry. CInt throws if those characters
    ''' are not numeric, and 0 is returned when no entry matches.
    ''' </summary>
    Public Function Schltab_Instrument_Typ_Index(sliste As List(Of TSchltab), index As Integer) As Integer
        For Each s As TSchltab In sliste
            If s.abschnitt = 5 And s.index = index Then Return CInt(s.text.Substring(14, 2))
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Chains the instrument's type index into the section-2 type names.
    ''' </summary>
    Public Function Schltab_Instrument_Typ_Text(sliste As List(Of TSchltab), index As Integer) As String
        Dim ind As Integer = Schltab_Instrument_Typ_Index(sliste, index)
        Return Schltab_Instrumententyp_Text(sliste, ind)
    End Function

    ''' <summary>
    ''' A section-6 entry describes a staff pair. The first staff's number is at offset 5 and its
    ''' type index at offset 14; the second staff uses offsets 25 and 34 in the functions below.
    ''' </summary>
    Public Function Schltab_Latte1_Text(sliste As List(Of TSchltab), index As Integer) As String
        For Each s As TSchltab In sliste
            If s.abschnitt = 6 And s.index = index Then Return s.text.Substring(5, 8)
        Next
        Return ""
    End Function

    Public Function Schltab_Latte1_Typ_Index(sliste As List(Of TSchltab), index As Integer) As Integer
        For Each s As TSchltab In sliste
            If s.abschnitt = 6 And s.index = index Then Return CInt(s.text.Substring(14, 2))
        Next
        Return 0
    End Function

    Public Function Schltab_Latte1_Typ_Text(sliste As List(Of TSchltab), index As Integer) As String
        Dim ind As Integer = Schltab_Latte1_Typ_Index(sliste, index)
        Return Schltab_Lattentyp_Text(sliste, ind)
    End Function


    ''' <summary>
    ''' Second staff number of the pair. The entry text must be at least 33 characters long.
    ''' </summary>
    Public Function Schltab_Latte2_Text(sliste As List(Of TSchltab), index As Integer) As String
        For Each s As TSchltab In sliste
            If s.abschnitt = 6 And s.index = index Then Return s.text.Substring(25, 8)
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Second staff's two-digit type index at offset 34, so the entry text must be at least 36
    ''' characters long.
    ''' </summary>
    Public Function Schltab_Latte2_Typ_Index(sliste As List(Of TSchltab), index As Integer) As Integer
        For Each s As TSchltab In sliste
            If s.abschnitt = 6 And s.index = index Then Return CInt(s.text.Substring(34, 2))
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Resolves the second staff's type through the same section-3 names as the first staff.
    ''' </summary>
    Public Function Schltab_Latte2_Typ_Text(sliste As List(Of TSchltab), index As Integer) As String
        Dim ind As Integer = Schltab_Latte2_Typ_Index(sliste, index)
        Return Schltab_Lattentyp_Text(sliste, ind)
    End Function


    ''' <summary>
    ''' Section 7 texts are wider: 40 characters from offset 5, so the entry text must be at least
    ''' 45 characters long.
    ''' </summary>
    Public Function Schltab_Messart_Text(sliste As List(Of TSchltab), index As Integer) As String
        For Each s As TSchltab In sliste
            If s.abschnitt = 7 And s.index = index Then Return s.text.Substring(5, 40)
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Sections 8 to 15 all use the 32-character slice from offset 5. Only the section number
    ''' differs among this function and the ones after it.
    ''' </summary>
    Public Function Schltab_Besonderheit_Text(sliste As List(Of TSchltab), index As Integer) As String
        For Each s As TSchltab In sliste
            If s.abschnitt = 8 And s.index = index Then Return s.text.Substring(5, 32)
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Section 9 entry text: same 32-character slice; an empty string is returned when nothing
    ''' matches.
    ''' </summary>
    Public Function Schltab_Punktart_Text(sliste As List(Of TSchltab), index As Integer) As String
        For Each s As TSchltab In sliste
            If s.abschnitt = 9 And s.index = index Then Return s.text.Substring(5, 32)
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Section 10 entry text, cut the same way as the other 32-character sections.
    ''' </summary>
    Public Function Schltab_Wind_Text(sliste As List(Of TSchltab), index As Integer) As String
        For Each s As TSchltab In sliste
            If s.abschnitt = 10 And s.index = index Then Return s.text.Substring(5, 32)
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Section 11 entry text, cut the same way as the other 32-character sections.
    ''' </summary>
    Public Function Schltab_Luftfeuchte_Text(sliste As List(Of TSchltab), index As Integer) As String
        For Each s As TSchltab In sliste
            If s.abschnitt = 11 And s.index = index Then Return s.text.Substring(5, 32)
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Section 12 entry text, cut the same way as the other 32-character sections.
    ''' </summary>
    Public Function Schltab_Verkehr_Text(sliste As List(Of TSchltab), index As Integer) As String
        For Each s As TSchltab In sliste
            If s.abschnitt = 12 And s.index = index Then Return s.text.Substring(5, 32)
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Section 13 entry text, cut the same way as the other 32-character sections.
    ''' </summary>
    Public Function Schltab_Boden_Text(sliste As List(Of TSchltab), index As Integer) As String
        For Each s As TSchltab In sliste
            If s.abschnitt = 13 And s.index = index Then Return s.text.Substring(5, 32)
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Section 14 entry text, cut the same way as the other 32-character sections.
    ''' </summary>
    Public Function Schltab_Lattenuntersatz_Text(sliste As List(Of TSchltab), index As Integer) As String
        For Each s As TSchltab In sliste
            If s.abschnitt = 14 And s.index = index Then Return s.text.Substring(5, 32)
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Section 15 entry text: as with every lookup here, the first matching entry wins.
    ''' </summary>
    Public Function Schltab_Ordnung_Text(sliste As List(Of TSchltab), index As Integer) As String
        For Each s As TSchltab In sliste
            If s.abschnitt = 15 And s.index = index Then Return s.text.Substring(5, 32)
        Next
        Return ""
    End Function

End Class
