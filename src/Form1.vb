' Loads a comma-delimited CSV of sales lines into a DataTable and posts it to the Optima sales VAT
' register. Wczytaj_XLS reads the file through the ACE text driver with a temporary schema.ini,
' and only a successful load enables Save. Zapisz_XLS logs into the chosen company and runs
' Dodaj_Vat. Dodaj_Vat turns each run of consecutive rows sharing a document number into one VAT
' record, with one element per row, and passes each finished record to Zapisz_Vat. Contractors are
' found by code or NIP; if lookup fails, Dodaj_KNT creates one, and failures fall back to the
' !NIEOKREŚLONY! contractor.
Imports CDNBase
Imports CDNBase.ApplicationClass
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.IO
Imports System
Imports System.Data
Imports System.Drawing
Imports System.Windows.Forms
Imports JK_Bibliotekax_4
Imports JK_Bibliotekax_4.Module_JK_Funkcje
Imports JK_Bibliotekax_4.JK_Struktury
Imports JK_Bibliotekax_4.JK_Funkcje_Graficzne
Imports JK_Bibliotekax_4.JK_Progress
Imports JK_Bibliotekax_4.Module_JK_Licencja
Imports JK_Bibliotekax_4.Module_Komunikat
Imports JK_Bibliotekax_4.Module_Form_Status
Imports JK_Bibliotekax_4.JK_Rejestry
Imports JK_Bibliotekax_4.JK_XLS_Dll_FUN
Imports JK_Bibliotekax_4.Module_JK_Tabele
Imports JK_Bibliotekax_4.JK_Timing
Imports JK_Bibliotekax_4.JK_Wielofirmowosc_Module
Imports JK_Bibliotekax_4.JK_NIP
Imports JK_Bibliotekax_4.JK_Licencje
Imports JK_Bibliotekax_4.JK_Reduktor_Pamieci
Imports JK_Bibliotekax_4.JK_Module_Optima
Imports JK_Bibliotekax_4.Module_Pliki
Imports JK_Bibliotekax_4.JK_FUN_Sciezka_PROJEKTU
Imports JK_Bibliotekax_4.JK_CDN
Imports JK_Bibliotekax_4.JK_CDN_SPRAWDZ_OBECNOSC_DOKUMENTU_W_OPTIMA

Public Class Form1
    Public GenerujDokumenty_BLAD As Boolean = False

    Public JK_Progres As JK_Progress = New JK_Progress

    ''' <summary>
    ''' Rows from the most recent CSV load. Wczytaj_XLS replaces it and Dodaj_Vat reads it, so Save
    ''' always posts whatever was loaded last.
    ''' </summary>
    Public _DataTable As New DataTable

    ''' <summary>
    ''' Declared without a type, so calls on it are late-bound; Dodaj_KNT keeps the contractor
    ''' collection here.
    ''' </summary>
    Private Podmioty
    ''' <summary>
    ''' Stays True until Form1_Load has finished.
    ''' </summary>
    Public _load As Boolean = True

    ''' <summary>
    ''' Session used for contractor creation and the !NIEOKREŚLONY! lookup, kept apart from
    ''' JK_OPT_Sesja, which holds the VAT record being built.
    ''' </summary>
    Private sesja_KNT As CDNBase.AdoSession

    Public Sub New()

        MyBase.New()

        InitializeComponent()

        ' Registers the Tak/Nie option under the same text Dodaj_KNT reads back from the registry;
        ' with the default "Nie", missing contractors are created rather than replaced by
        ' !NIEOKREŚLONY!.
        MyApp_Par_Dodatkowe.AddNew("Używaj tylko kontrahenta !NIEOKREŚLONY! <Tak/Nie>", "Nie", "", JK_Struktury.MyApp_Par_Dodatkowe_Class.Par_Dodatkowy.MyApp_Par_Dodatkowe_Enum_Typ_Elementow.E_Wybor, New String() {"Tak", "Nie"})

        JK_Dodaj_Handler_MouseEnter_Leave(Me)

        _Wspolpraca_z_Optima = True
        Module_JK_Tabele._Sprawdzac_Wersje = False
        Ustal_Connection(Me, True, "KB;KP", True)

        ' When Tag is False after the connection setup, End stops the whole application before the
        ' form is ever shown.
        If Me.Tag = False Then
            End
        End If

    End Sub
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'obiekty stopki i statusu
        SS_Dolny.Visible = True
        SS_Gorny.Visible = True
        TSL_Status.TextAlign = ContentAlignment.MiddleLeft


        'obiekt ustalania statusu badania licencji
        _Czy_Wersja_Demo = _Czy_Wersja_Demo

        Rejestr_Zapisz("Parametry2", JK_Kr(JK_Kr(Now.ToString & 12345, True, ""), True, ""), False)

        JK_OPT_Wielofirmowosc(Me, False)

        My.Application.DoEvents()

        ' From here on the form counts as loaded.
        _load = False

        TSL_Status.Visible = True
        TSL_Status.Text = ""
    End Sub
    ''' <summary>
    ''' Returns a contractor for a CSV row: either !NIEOKREŚLONY! (when the option is Tak or any
    ''' step fails) or a newly saved one built from the row's NIP (column 10), name (column 3) and
    ''' address (columns 4–9).
    ''' </summary>
    Function Dodaj_KNT(ByVal pom_tab_TraNag_row As DataRow) As CDNHeal.Kontrahent

        Dim rKontrahent_KNT As CDNHeal.Kontrahent = Nothing

        If Rejestr_Odczytaj("Używaj tylko kontrahenta !NIEOKREŚLONY! <Tak/Nie>", False).ToString.Trim.ToUpper = "TAK" Then
            Form_Status_Dodaj_Opis("#PUżyję kontrahenta: !NIEOKREŚLONY!", False, "", False, False)
            rKontrahent_KNT = Uzyj_KNT_Nieokreslony(rKontrahent_KNT, pom_tab_TraNag_row)
        Else

            ' Spaces and hyphens are removed, e.g. "DE 12-34" becomes "DE1234".
            Dim Nip As String = (pom_tab_TraNag_row(10) & "").ToString.Replace(" ", "").Replace("-", "").Trim

            sesja_KNT = JK_OPT_Login.CreateSession

            Try
                sesja_KNT = JK_OPT_Login.CreateSession
                Podmioty = sesja_KNT.CreateObject("CDN.Kontrahenci")
                rKontrahent_KNT = Podmioty.addNew()

                'nip pustych nazw nie zapisujemy
                Dim Kraj As String = JK_NIP_oddaj_Kraj(Nip)
                ' A single space replaces an empty country because String.Replace throws on an
                ' empty search string; the space is harmless since the NIP no longer contains
                ' spaces.
                If Kraj = "" Then Kraj = " "
                ' A result of 0 from SprawdzNIP counts as an invalid NIP, which empties Nip so the
                ' else branch below uses a tick-based acronym.
                If rKontrahent_KNT.NumerNIP.SprawdzNIP(Kraj.Trim, Nip.Replace(Kraj, "")) = 0 Then
                    Form_Status_Dodaj_Opis("#PBłędny NIP: " & Nip & " !|Akronimem kontrahenta będzie: " & Now.Ticks, False, "", False, False)
                    Nip = ""
                End If

                If Nip <> "" Then
                    ' The acronym keeps the country prefix, while NipE stores the number with the
                    ' prefix removed.
                    rKontrahent_KNT.Akronim = Nip
                    rKontrahent_KNT.NumerNIP.NIPKraj = Kraj.Trim
                    rKontrahent_KNT.NumerNIP.NipE = Nip.Replace(Kraj, "")
                    rKontrahent_KNT.NipE = Nip.Replace(Kraj, "")

                    ' Export is set to 3 only for an EU country other than PL; both conditions are
                    ' evaluated because And does not short-circuit.
                    If JK_Oddaj_Kraj_UE_Nazwa(Kraj) <> "" And Kraj <> "PL" Then
                        rKontrahent_KNT.Export = 3
                    End If

                    rKontrahent_KNT.Finalny = 0
                Else

                    ' Without a valid NIP, the current tick count serves as a unique acronym and
                    ' the contractor is flagged Finalny = 1.
                    rKontrahent_KNT.Akronim = Now.Ticks.ToString
                    rKontrahent_KNT.Finalny = 1

                End If


                ' The name is split into three 50-character slices; e.g. a 120-character name
                ' fills Nazwa1 with 1–50, Nazwa2 with 51–100 and Nazwa3 with 101–120.
                rKontrahent_KNT.Nazwa1 = Mid(pom_tab_TraNag_row(3) & "", 1, 50)
                rKontrahent_KNT.Nazwa2 = Mid(pom_tab_TraNag_row(3) & "", 51, 50)
                rKontrahent_KNT.Nazwa3 = Mid(pom_tab_TraNag_row(3) & "", 101, 50)
                rKontrahent_KNT.Adres.Ulica = pom_tab_TraNag_row(4) & ""
                rKontrahent_KNT.Adres.NrDomu = pom_tab_TraNag_row(5) & ""
                rKontrahent_KNT.Adres.NrLokalu = pom_tab_TraNag_row(6) & ""
                rKontrahent_KNT.Adres.KodPocztowyZKreska = pom_tab_TraNag_row(7) & ""
                rKontrahent_KNT.Adres.Miasto = pom_tab_TraNag_row(8) & ""
                rKontrahent_KNT.Adres.Kraj = pom_tab_TraNag_row(9) & ""
                sesja_KNT.Save()
                Form_Status_Dodaj_Opis("#PDodano kontrahenta: " & pom_tab_TraNag_row(3), False, "", False, False)
                ' After saving, the contractor is read back by its acronym, so the caller gets the
                ' stored record rather than the unsaved new object.
                rKontrahent_KNT = sesja_KNT.CreateObject("CDN.Kontrahenci").Item("Knt_Kod='" & rKontrahent_KNT.Akronim & "'")
            Catch ex As Exception
                ' Any failure, whether in the NIP check, the field assignments or the save, leads
                ' to the !NIEOKREŚLONY! fallback instead of an exception.
                Form_Status_Dodaj_Opis("#PBłąd dodawania kontrahenta: " & pom_tab_TraNag_row(3) & "|Użyję kontrahenta: !NIEOKREŚLONY!", False, "", False, False)
                rKontrahent_KNT = Uzyj_KNT_Nieokreslony(rKontrahent_KNT, pom_tab_TraNag_row)
            End Try
        End If


        Return rKontrahent_KNT

    End Function
    ''' <summary>
    ''' The incoming contractor argument is replaced by the !NIEOKREŚLONY! record loaded in a fresh
    ''' sesja_KNT, which is then filled with the row's NIP, name and address.
    ''' </summary>
    Private Function Uzyj_KNT_Nieokreslony(ByVal rKontrahent_KNT As CDNHeal.Kontrahent, ByVal pom_tab_TraNag_row As DataRow) As CDNHeal.Kontrahent
        sesja_KNT = JK_OPT_Login.CreateSession
        rKontrahent_KNT = sesja_KNT.CreateObject("CDN.Kontrahenci").Item("Knt_Kod='!NIEOKREŚLONY!'")

        ' These assignments only change the object in memory; this method never calls Save.
        rKontrahent_KNT.NipE = pom_tab_TraNag_row(10).ToString().Replace(" ", "").Replace("-", "").Trim
        rKontrahent_KNT.Nazwa1 = Mid(pom_tab_TraNag_row(3) & "", 1, 50)
        rKontrahent_KNT.Nazwa2 = Mid(pom_tab_TraNag_row(3) & "", 51, 50)
        rKontrahent_KNT.Nazwa3 = Mid(pom_tab_TraNag_row(3) & "", 101, 50)
        rKontrahent_KNT.Adres.Ulica = pom_tab_TraNag_row(4) & ""
        rKontrahent_KNT.Adres.NrDomu = pom_tab_TraNag_row(5) & ""
        rKontrahent_KNT.Adres.NrLokalu = pom_tab_TraNag_row(6) & ""
        rKontrahent_KNT.Adres.KodPocztowyZKreska = pom_tab_TraNag_row(7) & ""
        rKontrahent_KNT.Adres.Miasto = pom_tab_TraNag_row(8) & ""
        rKontrahent_KNT.Adres.Kraj = pom_tab_TraNag_row(9) & ""

        Return rKontrahent_KNT
    End Function
    Private Sub Button_Wczytaj_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button_Wczytaj.Click
        Wczytaj_XLS()
    End Sub
    Private Sub Button_Zapisz_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button_Zapisz.Click
        JK_Powiedz(True)
        Zapisz_XLS()
        JK_Powiedz(False)
    End Sub
    ''' <summary>
    ''' Posting runs only when the login to the company picked in ComboBox_Bazy_Wielofirmowosc
    ''' succeeds.
    ''' </summary>
    Private Sub Zapisz_XLS()

        If JK_CDN_Logowanie_OPT("KB;KP", ComboBox_Bazy_Wielofirmowosc, New ApplicationClass, JK_OPT_Login, False, Nothing, False) Then
            Dodaj_Vat()
            ' Save stays disabled afterwards, so the same data cannot be posted twice without
            ' loading the file again.
            Button_Zapisz.Enabled = False
        End If

        ' The progress display is hidden whether or not the login succeeded.
        JK_Progres_Ukryj(JK_Progres)

    End Sub
    ''' <summary>
    ''' Reads the chosen CSV into _DataTable, sorted, and enables Save only if the whole read
    ''' succeeds.
    ''' </summary>
    Private Sub Wczytaj_XLS()

        'ustalam zródło danych
        _DataTable = New DataTable
        Button_Zapisz.Enabled = False

        OpenFileDialog1.Filter = "Plik CSV|*.csv"
        ' The "*.csv" placeholder doubles as a cancel marker: if it is still the file name after
        ' the dialog, nothing is loaded.
        OpenFileDialog1.FileName = "*.csv"
        OpenFileDialog1.ShowDialog()
        Refresh()

        If OpenFileDialog1.FileName <> "*.csv" Then
            JK_Progres_Pokaz_Center_Form(Me, JK_Progres)
            ' A schema.ini of the user's own in that folder is put back after loading.
            Dim pom_schema_ini As String = OpenFileDialog1.FileName.Replace(OpenFileDialog1.SafeFileName, "") & "schema.ini"
            Dim pom_schema_ini_uzytkownika As Byte() = Nothing

            Try
                ' The user's schema.ini is kept as bytes before the generated one overwrites it.
                If IO.File.Exists(pom_schema_ini) Then pom_schema_ini_uzytkownika = IO.File.ReadAllBytes(pom_schema_ini)
                '====================================================================================
                '===================== Nakładka schema ini 
                'ale to jest to!
                'http://www.connectionstrings.com/text-file/

                Using sw As System.IO.FileStream = New System.IO.FileStream(OpenFileDialog1.FileName.Replace(OpenFileDialog1.SafeFileName, "") & "schema.ini", IO.FileMode.Create, IO.FileAccess.Write)
                    Using sw2 As System.IO.StreamWriter = New System.IO.StreamWriter(sw)

                        ' The section name must match the file name for the text driver to apply
                        ' these settings to it.
                        sw2.WriteLine("[" & OpenFileDialog1.SafeFileName & "]")
                        sw2.WriteLine("Format=CSVDelimited")
                        sw2.WriteLine("DecimalSymbol=.")
                        sw2.WriteLine("DateTimeFormat=yyyy-MMM-dd")

                        ' Declares 51 columns (Col0–Col50) as text, so the driver does not guess
                        ' types and values come back as strings for Dodaj_Vat to convert.
                        For i As Integer = 0 To 50
                            sw2.WriteLine("Col" & i & "=F" & i & " Text Width 100")
                        Next

                        sw2.Close()
                        sw2.Dispose()
                    End Using

                    sw.Close()
                    sw.Dispose()
                End Using
                '===================== Nakładka schema ini 
                '====================================================================================



                Dim pom_connectionString As String = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & OpenFileDialog1.FileName.Replace(OpenFileDialog1.SafeFileName, "") & ";Extended Properties=""Text;HDR=No;IMEX=1;CharacterSet=65001"""
                ' In demo mode only the first 10 rows are read.
                Dim pom_cmd As String = "SELECT " & IIf(_Czy_Wersja_Demo, " TOP  10 ", "") & " * FROM [" & OpenFileDialog1.SafeFileName & "]   "
                Using cn As OleDbConnection = New System.Data.OleDb.OleDbConnection(pom_connectionString)
                    cn.Open()

                    Using cmd2 As New System.Data.OleDb.OleDbCommand(pom_cmd, cn)

                        ' Data Adapter
                        Using OleDbAdapter As New System.Data.OleDb.OleDbDataAdapter(cmd2)

                            OleDbAdapter.Fill(_DataTable)
                            OleDbAdapter.Dispose()
                        End Using

                        cmd2.Dispose()
                    End Using
                    cn.Close()
                    cn.Dispose()
                End Using

                Try
                    ' The generated schema.ini is deleted before the user's copy is written back
                    ' further down.
                    System.IO.File.Delete(OpenFileDialog1.FileName.Replace(OpenFileDialog1.SafeFileName, "") & "schema.ini")
                Catch ex As Exception
                    oo()
                End Try

                ' The "1=1" filter keeps every row; only the sort on F2 matters here.
                ' CopyToDataTable throws on an empty row set, so an empty file ends in the error
                ' message below and Save stays disabled.
                _DataTable = _DataTable.Select("1=1", "F2 ASC").CopyToDataTable


                Button_Zapisz.Enabled = True
            Catch ex As Exception
                JK_Progres_Ukryj(JK_Progres)
                JK_Komunikat(_Tlo.Czerwony, _Ikona.Wykrzyknik, "Błąd", ex.Message, "", _Button_Ikona.OK, "", Nothing, True, -1, DialogResult.OK, -1, "", Nothing, Nothing)
            End Try

            Try
                ' Restoration runs even after a load error; if the folder had no schema.ini of its
                ' own, nothing is written.
                If Not IsNothing(pom_schema_ini_uzytkownika) Then IO.File.WriteAllBytes(pom_schema_ini, pom_schema_ini_uzytkownika)
            Catch ex As Exception
                oo()
            End Try

            JK_Progres_Ukryj(JK_Progres)


        End If

    End Sub

    ''' <summary>
    ''' Builds VAT records from _DataTable. A row whose column 2 differs from the current document
    ''' starts a new record, so rows of one document must be adjacent. Every row adds one element,
    ''' and records are saved through Zapisz_Vat.
    ''' </summary>
    Sub Dodaj_Vat()

        Dim Vat As CDNRVAT.VATClass

        If _DataTable.Rows.Count > 0 Then
            dodajopis("Liczba dokumentów do przeniesienia: " & _DataTable.Rows.Count & IIf(_Czy_Wersja_Demo, " - wersja DEMO przenosi max 10 dokumentów.", ""))
            Dim i As Integer = 0
            Dim pom_akt_dokument As String = ""
            Dim pom_blad As Boolean = False

            For Each pom_TraNag_row As DataRow In _DataTable.Rows
                i = i + 1
                ' Rows with no document number are skipped entirely and do not close the current
                ' document.
                If Not IsDBNull(pom_TraNag_row(2)) Then

                    'generuję nagłówki zapisów

                    dodajopis("(" & i & " z " & _DataTable.Rows.Count & ") Generuję zapisy vat dla kontrahenta: " & pom_TraNag_row(3))
                    TSL_Status.Text = "(" & i & " z " & _DataTable.Rows.Count & ") Generuję zapisy vat dla kontrahenta: " & vbNewLine & pom_TraNag_row(3)
                    My.Application.DoEvents()


                    Try
                        ' The header branch runs on the first row and whenever the document number
                        ' changes.
                        If pom_akt_dokument.Trim <> (pom_TraNag_row(2) & "").trim Then
                            ' The previous document is saved when the next one starts, the last one
                            ' after the loop, unless one of its rows failed.
                            If pom_akt_dokument.Trim <> "" And Not pom_blad Then
                                Zapisz_Vat(Vat)
                            End If
                            pom_blad = False

                            ' Each document gets its own session, so Zapisz_Vat's save of
                            ' JK_OPT_Sesja must happen before this line replaces it.
                            JK_OPT_Sesja = JK_OPT_Login.CreateSession

                            Vat = JK_OPT_Sesja.CreateObject("CDN.RejestryVat").AddNew

                            'sprawdzam czy mam w optima kontrahenta

                            Dim pom_kontrahent As CDNHeal.Kontrahent


                            'Kontrahent //////////// start

                            Try
                                ' RadioButton1 makes column 10 a contractor code; otherwise it is
                                ' treated as a NIP. Single quotes are doubled to keep the filter
                                ' string valid.
                                If RadioButton1.Checked = True Then
                                    pom_kontrahent = JK_OPT_Sesja.CreateObject("CDN.Kontrahenci").Item("Knt_Kod='" & (pom_TraNag_row(10) & "").ToString.Replace("'", "''") & "'")
                                Else

                                    If (pom_TraNag_row(10) & "").ToString.Replace(" ", "").Replace("-", "").Trim <> "" Then
                                        ' The NIP is matched without spaces, hyphens or country
                                        ' prefix, using the same space substitute as in Dodaj_KNT
                                        ' when no country is found.
                                        pom_kontrahent = JK_OPT_Sesja.CreateObject("CDN.Kontrahenci").Item("Knt_Nip='" & pom_TraNag_row(10).ToString.Replace(" ", "").Replace("-", "").Replace(IIf(JK_NIP_oddaj_Kraj(pom_TraNag_row(10).ToString.Trim) = "", " ", JK_NIP_oddaj_Kraj(pom_TraNag_row(10).ToString.Trim)), "").Trim.Replace("'", "''") & "'")
                                    Else
                                        pom_kontrahent = Uzyj_KNT_Nieokreslony(pom_kontrahent, pom_TraNag_row)
                                    End If
                                End If
                            Catch excep As Exception
                                ' A failed lookup, such as no matching contractor, creates one
                                ' through Dodaj_KNT.
                                pom_kontrahent = Dodaj_KNT(pom_TraNag_row)               'dodaję 
                            End Try

                            Vat.Podmiot = pom_kontrahent


                            'zagranica
                            If Vat.PodAdres.Kraj = "" Or Vat.PodAdres.Kraj.ToUpper = "POLSKA" Then
                                oo()
                            Else

                                Dim pom_Waluta As CDNHeal.Waluta = JK_OPT_Sesja.CreateObject("CDN.Waluty").Item("WNa_Symbol='EUR'")
                                Vat.WalutaOSS = pom_Waluta
                                Dim ISO As String = JK_NIP.JK_Oddaj_Kraj_UE_ISO(Vat.PodAdres.Kraj)
                                Vat.KntNumerNIP.NIPKraj = ISO
                                Vat.KodKrajuOSS = ISO
                                Vat.Export = 10

                                Vat.PrzeliczAgregatyOSS()
                            End If

                            oo()

                            Vat.Dokument = (pom_TraNag_row(2) & "").Trim()

                            ' This line is reached only if the header steps above succeeded; after
                            ' an earlier failure the next row with the same number rebuilds the
                            ' header and clears pom_blad.
                            pom_akt_dokument = Vat.Dokument.Trim

                            Vat.Typ = 2
                            Vat.Rejestr = "SPRZEDAŻ"

                            Form_Status_Dodaj_Opis("#S    Ustawiono rejestr: " & Vat.Rejestr, False, "", False, False)

                            Vat.DataWys = CDate(pom_TraNag_row(1))
                            Vat.DataZap = CDate(pom_TraNag_row(1))
                            Vat.DataOpe = CDate(pom_TraNag_row(1))

                            Vat.FormaPlatnosci = JK_OPT_Sesja.CreateObject("CDN.FormyPlatnosci").Item("FPl_Nazwa='przelew'")

                            ' The decimal point becomes a comma before CDbl, which depends on the
                            ' current culture; e.g. "-150.00" gives -150, so the record is marked
                            ' as a correction (1).
                            Vat.Korekta = IIf(CDbl(pom_TraNag_row(13).ToString.Replace(".", ",")) < 0, 1, 0)
                        End If

                        Dim _pom_VATElement As CDNRVAT.VATElement = Vat.Elementy.AddNew
                        'przeliczenie netto brutto,... itp.
                        Select Case pom_TraNag_row(12).ToString.ToUpper.Replace("%", "")
                            Case "ZW.", "ZW"
                                _pom_VATElement.Flaga = 1
                                _pom_VATElement.Stawka = 0
                            Case "NP.", "NP"
                                _pom_VATElement.Flaga = 4
                                _pom_VATElement.Stawka = 0
                            Case Else
                                _pom_VATElement.Flaga = 2
                                _pom_VATElement.Stawka = pom_TraNag_row(12).ToString.Replace(".", ",").Replace("%", "")

                        End Select

                        _pom_VATElement.Netto = pom_TraNag_row(13).ToString.Replace(".", ",")
                        _pom_VATElement.VAT = pom_TraNag_row(14).ToString.Replace(".", ",")

                    Catch ex As Exception
                        ' The flag blocks saving of the current document only; its later rows are
                        ' still added, and the flag resets when the next document starts.
                        pom_blad = True
                        If Not IsNothing(ex.InnerException) Then
                            dodajopis("#CBłąd generowania zapisu VAT! " & vbNewLine & ex.Message & vbNewLine & ex.InnerException.Message)
                        Else
                            dodajopis("#CBłąd generowania zapisu VAT! " & vbNewLine & ex.Message)
                        End If
                    End Try

                End If
            Next

            ' The last document has no following row to trigger its save, so it is saved here
            ' under the same error rule.
            If pom_akt_dokument.Trim <> "" And Not pom_blad Then
                Zapisz_Vat(Vat)
            End If

            ' Logs out once, after all rows are processed.
            Wylogowanie(Nothing, False)

            My.Application.DoEvents()
        End If
        TSL_Status.Visible = True
        TSL_Status.Text = ""

    End Sub

    ' A document is saved only if the duplicate check returns an empty list. Otherwise that record
    ' is not saved.
    Private Sub Zapisz_Vat(ByVal Vat As CDNRVAT.VATClass)
        Try
            ' Save and memory reduction apply to JK_OPT_Sesja, the session in which Dodaj_Vat
            ' created this record.
            Dim pom_duplikaty As String = Vat.SprawdzDuplikatVATEx(0)
            If pom_duplikaty = "" Then
                JK_OPT_Sesja.Save()
                JK_Redukuj_Pamiec()
            Else
                dodajopis("#CBłąd generowania zapisu VAT! - duplikacja z dokumentem(ami): " & pom_duplikaty)
            End If
        Catch ex As Exception
            oo()
            ' Failures of the save itself also end up here and are reported as a duplicate-check
            ' error.
            dodajopis("#CBłąd generowania zapisu VAT! - błąd kontroli duplikacji")
        End Try
    End Sub

    Sub dodajopis(ByVal opis As String)
        Module_Form_Status.Form_Status_Dodaj_Opis(opis, False, "", False, False)
        ' Form_Status receives the full text, while the status strip shows it without a leading
        ' "#C" or "#P" marker, e.g. "#CBłąd" is shown as "Błąd".
        If Mid(opis, 1, 2) = "#C" Or Mid(opis, 1, 2) = "#P" Then opis = Mid(opis, 3)
        TSL_Status.Text = opis
    End Sub


    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs)
        ' Disables posting, so the file has to be loaded again before saving.
        Button_Zapisz.Enabled = False
    End Sub
End Class
