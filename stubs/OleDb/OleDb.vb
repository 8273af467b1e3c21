' Stand-in for the Microsoft ACE OLE DB text driver, which is Windows only: compiled into the program
' where the OS is not Windows, these classes take the place of System.Data's of the same names.
Namespace Global.System.Data.OleDb
    Public Class OleDbConnection
        Implements IDisposable

        Private ReadOnly Ustawienia As String

        Public Sub New(ByVal connectionString As String)
            Ustawienia = connectionString
        End Sub

        Friend Function Wartosc(ByVal nazwa As String) As String
            Return Text.RegularExpressions.Regex.Match(Ustawienia, nazwa & "=([^;""]*)").Groups(1).Value
        End Function

        Public Sub Open()
            If Not Directory.Exists(Wartosc("Data Source")) Then Throw New DirectoryNotFoundException(Wartosc("Data Source"))
        End Sub

        Public Sub Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class OleDbCommand
        Implements IDisposable

        Friend ReadOnly Sql As String, Polaczenie As OleDbConnection

        Public Sub New(ByVal sql As String, ByVal polaczenie As OleDbConnection)
            Me.Sql = sql
            Me.Polaczenie = polaczenie
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class OleDbDataAdapter
        Implements IDisposable

        Private ReadOnly Polecenie As OleDbCommand

        Public Sub New(ByVal polecenie As OleDbCommand)
            Me.Polecenie = polecenie
        End Sub

        ' SELECT [TOP n] * FROM [file] in the folder of Data Source: the columns in the order that the
        ' file's section of schema.ini names them, all text; a field empty or missing is DBNull.
        Public Sub Fill(ByVal tabela As DataTable)
            Dim zapytanie As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(Polecenie.Sql, "SELECT\s+(?:TOP\s+(\d+)\s+)?\*\s+FROM\s+\[(.+)\]", Text.RegularExpressions.RegexOptions.IgnoreCase)
            Dim folder As String = Polecenie.Polaczenie.Wartosc("Data Source")
            Dim plik As String = zapytanie.Groups(2).Value
            Dim sekcja As Boolean = False
            For Each linia As String In File.ReadAllLines(Path.Combine(folder, "schema.ini"))
                If linia.StartsWith("[") Then sekcja = (linia = "[" & plik & "]")
                Dim kolumna As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(linia, "^Col\d+=(\S+)")
                If sekcja And kolumna.Success Then tabela.Columns.Add(kolumna.Groups(1).Value)
            Next
            Dim wiersze As Integer = If(zapytanie.Groups(1).Success, CInt(zapytanie.Groups(1).Value), Integer.MaxValue)
            For Each linia As String In File.ReadLines(Path.Combine(folder, plik), Text.Encoding.GetEncoding(CInt(Polecenie.Polaczenie.Wartosc("CharacterSet")))).Take(wiersze)
                Dim wiersz As DataRow = tabela.NewRow
                ' CSVDelimited: fields in double quotes may hold commas, "" stands for ".
                Dim pola As Text.RegularExpressions.MatchCollection = Text.RegularExpressions.Regex.Matches(linia, "(?:^|,)(""(?:[^""]|"""")*""|[^,]*)")
                For i As Integer = 0 To Math.Min(pola.Count, tabela.Columns.Count) - 1
                    Dim pole As String = pola(i).Groups(1).Value
                    If pole.StartsWith("""") Then pole = pole.Substring(1, pole.Length - 2).Replace("""""", """")
                    If pole <> "" Then wiersz(i) = pole
                Next
                tabela.Rows.Add(wiersz)
            Next
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class
End Namespace
