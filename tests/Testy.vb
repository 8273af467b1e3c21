' The jobs of the program, run through Form1 as a user runs them, against a copy of the Optima
' stand-in's seed company.
Public Class Testy
    ''' <summary>
    ''' The registry name under which the options dialog stores this option. The registry outlives a
    ''' test, so every test that changes the value restores "Nie" in Finally.
    ''' </summary>
    Private Const Opcja As String = "Używaj tylko kontrahenta !NIEOKREŚLONY! <Tak/Nie>"

    Private Shared Function Otworz_Form1() As Form1
        ' Each call makes a fresh random folder holding its own copy of DEMO.xml, so one test's
        ' saves never reach another test's company.
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DEMO.xml"), Path.Combine(folder, "DEMO.xml"))
        Environment.SetEnvironmentVariable("OPTIMA_DANE", folder)
        Dim okno As New Form1
        okno.Show()
        ' Lets the new window handle its queued messages before the test starts clicking.
        Application.DoEvents()
        Return okno
    End Function

    Private Shared Function Zapisz_CSV(ParamArray wiersze() As String) As String
        ' Each file gets its own random folder, so a schema.ini checked for beside it can only
        ' belong to this file. With no rows the result is an empty file.
        Dim plik As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName(), "dane.csv")
        Directory.CreateDirectory(Path.GetDirectoryName(plik))
        File.WriteAllLines(plik, wiersze)
        Return plik
    End Function

    Private Shared Function Kontrolki(ByVal rodzic As Control) As IEnumerable(Of Control)
        ' Depth first: each control comes before its own descendants, to any depth.
        Return rodzic.Controls.Cast(Of Control).SelectMany(Function(k) {k}.Concat(Kontrolki(k)))
    End Function

    Private Shared Sub Kliknij(ByVal okno As Form, ByVal tekst As String)
        ' The "&" that marks an access key is removed before comparing, so "&OK" matches "OK".
        ' First throws when no button has that text.
        Kontrolki(okno).OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = tekst).PerformClick()
    End Sub

    ' Answers the modal windows that the next step opens, one after another, as a user would.
    Private Shared Sub Odpowiedz(ParamArray odpowiedzi() As Action(Of Form))
        ' A WinForms timer ticks on the UI thread, including inside the message loop of a window
        ' opened by ShowDialog. That is why the answers must be queued before the step that blocks
        ' on such a window.
        Dim zegar As New Timer With {.Interval = 100}, ktora As Integer = 0, ostatnie As Form = Nothing
        AddHandler zegar.Tick, Sub()
                                   ' Skipping the window answered last keeps a dialog that is
                                   ' still closing on the next tick from being answered twice.
                                   Dim okno As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Modal AndAlso f IsNot ostatnie)
                                   If okno Is Nothing Then Return
                                   ostatnie = okno
                                   ktora += 1
                                   ' The timer is stopped and the counter moved on before the
                                   ' answer runs. A tick raised while that answer is running then
                                   ' neither repeats it nor goes past the list. For example, with
                                   ' two answers, the first tick answers the file dialog (ktora
                                   ' 1), and a later tick stops the timer and answers the message
                                   ' (ktora 2).
                                   If ktora = odpowiedzi.Length Then zegar.Stop()
                                   odpowiedzi(ktora - 1)(okno)
                               End Sub
        zegar.Start()
    End Sub

    ' The file dialog: the file's path typed into the name box, then "Open".
    Private Shared Function Plik(ByVal sciezka As String) As Action(Of Form)
        Return Sub(okno)
                   ' This relies on the file dialog being a managed Form whose name box starts out
                   ' showing the "*.csv" filter.
                   Kontrolki(okno).OfType(Of ComboBox).First(Function(c) c.Text = "*.csv").Text = sciezka
                   Kliknij(okno, "Open")
               End Sub
    End Function

    Private Shared Function Importuj(ByVal okno As Form1, ByVal csv As String) As CDNBase.Dane_Firmy
        ' Only the file dialog is answered: Wczytaj reads the CSV, and Zapisz imports it into
        ' Optima.
        Odpowiedz(Plik(csv))
        okno.Button_Wczytaj.PerformClick()
        okno.Button_Zapisz.PerformClick()
        ' The company file is read again from disk, so the asserts see what Save wrote rather than
        ' the session's own objects.
        Return CDNBase.Dane_Firmy.Wczytaj("DEMO")
    End Function

    <Fact>
    Sub Start_pokazuje_firmy_Optimy()
        Dim okno As Form1 = Otworz_Form1()
        Assert.Equal("Import VAT z CSV", okno.Text)
        ' There is exactly one company, because Otworz_Form1 copies just DEMO.xml into the folder.
        Assert.Equal({"DEMO"}, okno.ComboBox_Bazy_Wielofirmowosc.Items.Cast(Of String))
        ' Import stays off until a file has been read.
        Assert.False(okno.Button_Zapisz.Enabled)
        Assert.NotEqual("", Rejestr_Odczytaj("Parametry2", False))
    End Sub

    <Fact>
    Sub Ustal_Connection_bez_Optimy_zamyka_program()
        Environment.SetEnvironmentVariable("OPTIMA_DANE", Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()))
        ' Without this flag, Ustal_Connection returns at once and leaves Tag True.
        _Wspolpraca_z_Optima = True
        Dim tytul As String = ""
        Using forma As New Form
            Odpowiedz(Sub(komunikat)
                          tytul = komunikat.Text
                          Kliknij(komunikat, "OK")
                      End Sub)
            ' The MessageBox in JK_Komunikat blocks this call, so the answer was queued above.
            Ustal_Connection(forma, True, "KB;KP", True)
            Assert.False(forma.Tag)
        End Using
        Assert.Equal("Brak połączenia z Optimą", tytul)
    End Sub

    <Fact>
    Sub Opcje_zapisuja_wybor_w_rejestrze()
        Dim okno As Form1 = Otworz_Form1()
        Try
            Odpowiedz(Sub(opcje)
                          ' Single fails unless the dialog holds exactly one drop-down. Choosing
                          ' "Tak" and clicking OK runs Button_OK_Click, which writes every choice
                          ' to the registry.
                          Kontrolki(opcje).OfType(Of ComboBox).Single().SelectedItem = "Tak"
                          Kliknij(opcje, "OK")
                      End Sub)
            okno._Form_Opcje.PerformClick()
            Assert.Equal("Tak", Rejestr_Odczytaj(Opcja, False))
        Finally
            Rejestr_Zapisz(Opcja, "Nie", False)
        End Try
    End Sub

    <Fact>
    Sub NIP_i_kraje_UE()
        ' The leading letters "de" come back as "DE"; a NIP made only of digits gives "".
        Assert.Equal("DE", JK_NIP_oddaj_Kraj("de123456789"))
        Assert.Equal("", JK_NIP_oddaj_Kraj("5260250274"))
        Assert.Equal("Grecja", JK_Oddaj_Kraj_UE_Nazwa("EL"))
        Assert.Equal("", JK_Oddaj_Kraj_UE_Nazwa("US"))
        ' The lookup ignores case, so "NIEMCY" matches "Niemcy".
        Assert.Equal("DE", JK_Oddaj_Kraj_UE_ISO("NIEMCY"))
        ' For a missing name, FirstOrDefault gives a pair whose Key is Nothing, and & "" turns
        ' that into "".
        Assert.Equal("", JK_Oddaj_Kraj_UE_ISO("Norwegia"))
    End Sub

    <Fact>
    Sub Wczytanie_CSV_sortuje_i_wlacza_import()
        Dim okno As Form1 = Otworz_Form1()
        Dim csv As String = Zapisz_CSV("1,2026-12-01,FV/2", "2,2026-12-01,FV/1", "", "3,2026-12-01,FV/2")
        Odpowiedz(Plik(csv))
        okno.Button_Wczytaj.PerformClick()
        ' The empty line gives a row with no fields, so its F2 is DBNull. DBNull sorts ahead of
        ' "FV/1", "FV/2" and "FV/2".
        Assert.Equal({DBNull.Value, "FV/1", "FV/2", "FV/2"}, okno._DataTable.Rows.Cast(Of DataRow).Select(Function(r) r("F2")))
        Assert.True(okno.Button_Zapisz.Enabled)
        ' Any schema.ini written beside the CSV to read it is deleted afterwards.
        Assert.False(File.Exists(Path.Combine(Path.GetDirectoryName(csv), "schema.ini")))

        ' The demo version reads at most 10 rows.
        Odpowiedz(Plik(Zapisz_CSV(Enumerable.Range(1, 12).Select(Function(i) i & ",2026-12-01,FV/" & i).ToArray)))
        okno.Button_Wczytaj.PerformClick()
        ' Twelve rows are written, but only ten are loaded.
        Assert.Equal(10, okno._DataTable.Rows.Count)

        Dim tytul As String = ""
        ' Two answers are queued: first the file dialog, then the error message that an empty file
        ' raises.
        Odpowiedz(Plik(Zapisz_CSV()), Sub(komunikat)
                                           tytul = komunikat.Text
                                           Kliknij(komunikat, "OK")
                                       End Sub)
        okno.Button_Wczytaj.PerformClick()
        Assert.Equal("Błąd", tytul)
        Assert.False(okno.Button_Zapisz.Enabled)
    End Sub

    <Fact>
    Sub Import_stawek_kwot_OSS_i_duplikatow()
        Dim okno As Form1 = Otworz_Form1()
        Dim csv As String = Zapisz_CSV(
            "1,2026-12-01,FV/1,""Firma A, sp. z o.o."",Długa,1,2,00-001,Warszawa,Polska,526-025-02-74,,23%,100.50,23.12",
            "2,2026-12-01,FV/1,""Firma A, sp. z o.o."",Długa,1,2,00-001,Warszawa,Polska,526-025-02-74,,zw,""10,00"",0",
            "3,2026-12-01,FV/1,""Firma A, sp. z o.o."",Długa,1,2,00-001,Warszawa,Polska,526-025-02-74,,np,5,0",
            "4,2026-12-02,FV/2,Firma B GmbH,Hauptstr.,5,,10115,Berlin,Niemcy,DE 123456789,,19,50,9.50")
        ' Two records come out of this file: the three FV/1 rows and the one FV/2 row.
        Dim dane As CDNBase.Dane_Firmy = Importuj(okno, csv)

        Dim fv1 As CDNRVAT.VATClass = dane.RejestryVat.Single(Function(v) v.Dokument = "FV/1")
        ' The rates "23%", "zw" and "np" give flags 2, 1 and 4. Only "23%" keeps a rate and a VAT
        ' amount; "10,00" with a decimal comma becomes 10.
        Assert.Equal({2, 1, 4}, fv1.Elementy.Select(Function(e) e.Flaga))
        Assert.Equal({23D, 0D, 0D}, fv1.Elementy.Select(Function(e) e.Stawka))
        Assert.Equal({100.5D, 10D, 5D}, fv1.Elementy.Select(Function(e) e.Netto))
        Assert.Equal({23.12D, 0D, 0D}, fv1.Elementy.Select(Function(e) e.VAT))
        Assert.Equal({"SPRZEDAŻ", "przelew", "5260250274", "Firma A, sp. z o.o."}, {fv1.Rejestr, fv1.FormaPlatnosci.Nazwa, fv1.Podmiot.Akronim, fv1.Podmiot.Nazwa1})
        Assert.Equal({0, 0, 0}, {fv1.Korekta, fv1.Export, fv1.Podmiot.Export})
        Assert.Null(fv1.WalutaOSS)

        ' A customer abroad makes the record OSS; it is the last document of the file.
        Dim fv2 As CDNRVAT.VATClass = dane.RejestryVat.Single(Function(v) v.Dokument = "FV/2")
        ' "DE 123456789" gives the acronym with its space removed, and the NIP without its country
        ' letters.
        Assert.Equal({"EUR", "DE", "DE123456789", "123456789"}, {fv2.WalutaOSS.Symbol, fv2.KodKrajuOSS, fv2.Podmiot.Akronim, fv2.Podmiot.NipE})
        Assert.Equal({10, 3}, {fv2.Export, fv2.Podmiot.Export})

        ' The same file again: the customers are found by NIP and nothing new is saved.
        dane = Importuj(okno, csv)
        Assert.Equal({2, 3}, {dane.RejestryVat.Count, dane.Kontrahenci.Count})
        ' The status window's first control is its RichTextBox. Find selects the word it finds, so
        ' SelectionColor then reads the colour of that line: red, as Form_Status_Dodaj_Opis paints
        ' lines that begin with "#C".
        Dim status As RichTextBox = Application.OpenForms.OfType(Of Form_Status).Single().Controls(0)
        Assert.True(status.Find("duplikacja") > 0)
        Assert.Equal(Color.Red, status.SelectionColor)
        ' After a run that saved nothing new, import is off again.
        Assert.False(okno.Button_Zapisz.Enabled)
    End Sub

    <Fact>
    Sub Import_bez_NIP_z_blednym_NIP_i_z_opcja_Tak()
        Dim okno As Form1 = Otworz_Form1()
        ' The amounts on FV/3 are negative. On the second FV/35 row, the net amount "1O0" has a
        ' letter O in place of a zero.
        Dim dane As CDNBase.Dane_Firmy = Importuj(okno, Zapisz_CSV(
            "1,2026-12-01,FV/3,Zły NIP,,,,,,,123-456-78-90,,23,-10.00,-2.30",
            "3,2026-12-01,FV/35,Jan Nowak,,,,,,,,,23,100,23",
            "4,2026-12-01,FV/35,Jan Nowak,,,,,,,,,23,1O0,23",
            "2,2026-12-01,FV/4,Jan Kowalski,Krótka,3,,00-002,Kraków,,,,8,20,1.60"))
        Dim fv3 As CDNRVAT.VATClass = dane.RejestryVat.Single(Function(v) v.Dokument = "FV/3")
        ' Weighting 1234567890 gives a sum of 230; 230 mod 11 = 10, not the last digit 0. The
        ' invalid NIP makes the customer a final consumer under a generated all-digit acronym. The
        ' negative amounts make the record a correction.
        Assert.Equal({1, 1}, {fv3.Korekta, fv3.Podmiot.Finalny})
        Assert.Matches("^[0-9]{15,}$", fv3.Podmiot.Akronim)
        Dim fv4 As CDNRVAT.VATClass = dane.RejestryVat.Single(Function(v) v.Dokument = "FV/4")
        ' With no NIP, the record uses the !NIEOKREŚLONY! customer, yet it still keeps the name
        ' and city from the row.
        Assert.Equal({"!NIEOKREŚLONY!", "Jan Kowalski", "Kraków"}, {fv4.Podmiot.Akronim, fv4.Podmiot.Nazwa1, fv4.PodAdres.Miasto})
        ' A document with an unreadable amount in one of its rows is not saved at all.
        Assert.DoesNotContain(dane.RejestryVat, Function(v) v.Dokument = "FV/35")

        ' 1234563218 passes the check (sum 118, 118 mod 11 = 8, the last digit). The option set to
        ' "Tak" alone must therefore be what forces the !NIEOKREŚLONY! customer.
        Rejestr_Zapisz(Opcja, "Tak", False)
        Try
            dane = Importuj(okno, Zapisz_CSV("1,2026-12-01,FV/5,Firma C,,,,,,Polska,1234563218,,23,100,23"))
        Finally
            Rejestr_Zapisz(Opcja, "Nie", False)
        End Try
        Dim fv5 As CDNRVAT.VATClass = dane.RejestryVat.Single(Function(v) v.Dokument = "FV/5")
        Assert.Equal({"!NIEOKREŚLONY!", "Firma C"}, {fv5.Podmiot.Akronim, fv5.Podmiot.Nazwa1})
    End Sub
End Class
