' Part of the stand-in for ADODB (COM), which hands on to MySqlConnector: the one place where the
' T-SQL of the program is rewritten into SQL that MariaDB runs. The program may call it for its
' other SQL paths too.
Imports System.Globalization
Imports System.Text.RegularExpressions

Namespace ADODB

    Public NotInheritable Class SqlDialect
        Private Const Lit As Char = ChrW(1)
        Private Const Data As Char = ChrW(2)
        Private Const Opz As RegexOptions = RegexOptions.IgnoreCase

        Public Shared Function Translate(Sql As String) As String
            ' String literals are set aside, so only SQL text is rewritten.
            Dim Letterali As New List(Of String)
            Dim T As String = Regex.Replace(Sql, "'(?:[^']|'')*'", Function(m)
                                                                       Letterali.Add(m.Value)
                                                                       Return Lit & (Letterali.Count - 1) & Lit
                                                                   End Function)
            T = Regex.Replace(T, "\[([^\]]+)\]", "`$1`")
            T = Regex.Replace(T, "\.dbo\.", ".", Opz)
            ' A number glued to the keyword that follows it ("= 2024order by"): T-SQL splits them, MariaDB reads one name.
            T = Regex.Replace(T, "(?<![\w.`@#$])(\d+)(?=(?:order|where|group|union|and|or|having|from)\b)", "$1 ", Opz)
            ' "Select expr, * from t [alias]": MariaDB wants the star qualified after other items.
            T = Regex.Replace(T, ",\s*\*(\s+from\s+)([\w.`]+)(\s+(?:as\s+)?(?!(?:where|inner|left|right|join|group|order|union|on|cross|full|having|limit)\b)(\w+))?",
                              Function(m) ", " & If(m.Groups(4).Success, m.Groups(4).Value, m.Groups(2).Value) & ".*" & m.Groups(1).Value & m.Groups(2).Value & m.Groups(3).Value, Opz)
            ' OffSet, a column of the ERP tables, is a reserved word in MariaDB.
            T = Regex.Replace(T, "(?<![`\w])OffSet(?![`\w])", "`OffSet`", Opz)
            T = Regex.Replace(T, "\bISNULL\s*\(", "IFNULL(", Opz)
            T = Regex.Replace(T, "\bGETDATE\s*\(\s*\)", "NOW()", Opz)
            T = Regex.Replace(T, "\bLEN\s*\(", "CHAR_LENGTH(", Opz)
            T = Funzione(T, "CAST", Function(a) Cast(a(0)))
            T = Funzione(T, "FORMAT", Function(a) If(a.Count = 2 AndAlso Regex.IsMatch(a(1), "^\s*" & Lit & "\d+" & Lit & "\s*$"),
                                                        "DATE_FORMAT(" & a(0) & ", " & FormatoData(Letterali, a(1)) & ")", Nothing))
            T = Funzione(T, "CONVERT", Function(a) Converti(a))
            T = Funzione(T, "DATEDIFF", Function(a) If(Regex.IsMatch(a(0), "^\s*(day|dd|d)\s*$", Opz),
                                                          "DATEDIFF(" & MenoGiorni(a(2)) & ", " & MenoGiorni(a(1)) & ")",
                                                          "TIMESTAMPDIFF(" & a(0).Trim() & ", " & MenoGiorni(a(1)) & ", " & MenoGiorni(a(2)) & ")"))
            ' A date made by CONVERT(DATETIME, …) compared with 'dd/MM/yyyy' text: the text becomes an ISO date.
            T = Regex.Replace(T, Data & "(\s*(?:<=|>=|<>|=|<|>)\s*)" & Lit & "(\d+)" & Lit,
                              Function(m)
                                  Dim L As String = Letterali(CInt(m.Groups(2).Value))
                                  If Regex.IsMatch(L, "^'\d{1,2}/\d{1,2}/\d{4}") Then L = "'" & TextToDate(L.Trim("'"c)).ToString("yyyy-MM-dd HH:mm:ss") & "'"
                                  Return m.Groups(1).Value & L
                              End Function)
            T = T.Replace(Data, "")
            ' The closing ORDER BY of a UNION names "alias.column" of the first branch: T-SQL takes it, MariaDB wants the column.
            Dim Unione As Match = Regex.Match(T, "\bunion\b", Opz Or RegexOptions.RightToLeft)
            If Unione.Success AndAlso T.Substring(Unione.Index).Count(Function(c) c = ")"c) <= T.Substring(Unione.Index).Count(Function(c) c = "("c) Then
                T = Regex.Replace(T, "(\border\s+by\s)([^()]*)$", Function(m) m.Groups(1).Value & Regex.Replace(m.Groups(2).Value, "\b\w+\.(?=\w)", ""), Opz)
            End If
            T = Top(T)
            ' 'a' + col + 'b' (string concatenation with +)
            T = Regex.Replace(T, "(" & Lit & "\d+" & Lit & ")\s*\+\s*([\w.`]+)\s*\+\s*(" & Lit & "\d+" & Lit & ")", "CONCAT($1, $2, $3)")
            ' A backslash is plain text in T-SQL, an escape in MariaDB.
            Return Regex.Replace(T, Lit & "(\d+)" & Lit, Function(m) Letterali(CInt(m.Groups(1).Value)).Replace("\", "\\"))
        End Function

        ' Rewrites each call NAME(args), innermost first; the handler returns Nothing to keep a call.
        Private Shared Function Funzione(T As String, Nome As String, Riscrivi As Func(Of List(Of String), String)) As String
            Dim Chiamate As MatchCollection = Regex.Matches(T, "\b" & Nome & "\s*\(", Opz)
            For k As Integer = Chiamate.Count - 1 To 0 Step -1
                Dim Inizio As Integer = Chiamate(k).Index
                Dim Argomenti As New List(Of String)
                Dim Livello As Integer = 0, Da As Integer = Chiamate(k).Index + Chiamate(k).Length, i As Integer = Da
                Do While i < T.Length
                    Dim c As Char = T(i)
                    If c = "("c Then
                        Livello += 1
                    ElseIf c = ")"c AndAlso Livello > 0 Then
                        Livello -= 1
                    ElseIf (c = ","c AndAlso Livello = 0) OrElse c = ")"c Then
                        Argomenti.Add(T.Substring(Da, i - Da))
                        Da = i + 1
                        If c = ")"c Then Exit Do
                    End If
                    i += 1
                Loop
                If i >= T.Length Then Continue For
                Dim Nuovo As String = Riscrivi(Argomenti)
                If Nuovo IsNot Nothing Then T = T.Substring(0, Inizio) & Nuovo & T.Substring(i + 1)
            Next
            Return T
        End Function

        ' CAST(x AS money/varchar/bigint/…) with the MariaDB type names.
        Private Shared Function Cast(Argomento As String) As String
            Dim M As Match = Regex.Match(Argomento, "^(.*)\s+AS\s+(\w+)\s*(\(\s*\d+\s*\))?\s*$", Opz Or RegexOptions.Singleline)
            If Not M.Success Then Return Nothing
            Dim Tipo As String = Tipo_(M.Groups(2).Value)
            Return If(Tipo Is Nothing, Nothing, "CAST(" & M.Groups(1).Value & " AS " & Tipo & ")")
        End Function

        Private Shared Function Tipo_(Nome As String) As String
            Select Case Nome.ToLowerInvariant()
                Case "money" : Return "DECIMAL(19,4)"
                Case "varchar", "nvarchar", "char", "nchar" : Return "CHAR"
                Case "bigint", "int" : Return "SIGNED"
                Case "float" : Return "DOUBLE"
            End Select
            Return Nothing
        End Function

        ' CONVERT(type, x[, style]): dates read as dd/MM/yyyy (103) or yyyy-MM-dd / MM-dd-yyyy (102),
        ' dates written as dd/MM/yyyy (103), money written as 1,234.56 (1).
        Private Shared Function Converti(a As List(Of String)) As String
            Dim Tipo As String = a(0).Trim().ToLowerInvariant()
            Dim X As String = a(1)
            Dim Stile As String = If(a.Count > 2, a(2).Trim(), "")
            If Tipo = "datetime" OrElse Tipo = "date" Then
                If Stile = "103" Then Return "COALESCE(STR_TO_DATE(REPLACE(REPLACE(" & X & ", '-', '/'), '.', '/'), '%d/%m/%Y %H:%i:%s'), CAST(" & X & " AS DATETIME))" & Data
                If Stile = "102" Then Return "COALESCE(STR_TO_DATE(" & X & ", '%m-%d-%Y %H:%i:%s'), CAST(" & X & " AS DATETIME))" & Data
                Return "CAST(" & X & " AS DATETIME)" & Data
            End If
            If Regex.IsMatch(Tipo, "^n?(var)?char\b") Then
                If Stile = "103" Then Return "DATE_FORMAT(" & X & ", '%d/%m/%Y')"
                If Stile = "1" Then Return "FORMAT(" & X & ", 2)"
                Return "CAST(" & X & " AS CHAR)"
            End If
            If Tipo.StartsWith("decimal") Then Return "CAST(" & X & " AS " & Tipo & ")"
            Dim T As String = Tipo_(Tipo)
            Return If(T Is Nothing, Nothing, "CAST(" & X & " AS " & T & ")")
        End Function

        ' date - days (T-SQL arithmetic on datetime) inside DATEDIFF
        Private Shared Function MenoGiorni(X As String) As String
            Dim M As Match = Regex.Match(X, "^\s*([\w.`]+)\s*-\s*([\w.`]+)\s*$")
            Return If(M.Success, "DATE_SUB(" & M.Groups(1).Value & ", INTERVAL " & M.Groups(2).Value & " DAY)", X.Trim())
        End Function

        ' .NET date format ('dd-MM-yyyy') → DATE_FORMAT format ('%d-%m-%Y')
        Private Shared Function FormatoData(Letterali As List(Of String), Segnaposto As String) As String
            Dim F As String = Letterali(CInt(Segnaposto.Trim().Trim(Lit)))
            For Each Coppia As String() In {({"yyyy", "%Y"}), ({"dd", "%d"}), ({"MM", "%m"}), ({"HH", "%H"}), ({"mm", "%i"}), ({"ss", "%s"})}
                F = F.Replace(Coppia(0), Coppia(1))
            Next
            Return F
        End Function

        ' SELECT TOP n … → SELECT … LIMIT n; a branch of a UNION gets its own parentheses.
        Private Shared Function Top(T As String) As String
            Do
                Dim M As Match = Regex.Match(T, "\bSELECT\s+TOP\s+(\d+)\s+", Opz)
                If Not M.Success Then Return T
                Dim Fine As Integer = M.Index + M.Length, Livello As Integer = 0, DopoUnion As Boolean = False
                Do While Fine < T.Length
                    If T(Fine) = "("c Then Livello += 1
                    If T(Fine) = ")"c Then
                        If Livello = 0 Then Exit Do
                        Livello -= 1
                    End If
                    If Livello = 0 AndAlso Regex.IsMatch(T.Substring(Fine), "^\bUNION\b", Opz) AndAlso (Fine = 0 OrElse Not Char.IsLetterOrDigit(T(Fine - 1))) Then
                        DopoUnion = True
                        Exit Do
                    End If
                    Fine += 1
                Loop
                Dim Corpo As String = "SELECT " & T.Substring(M.Index + M.Length, Fine - M.Index - M.Length).TrimEnd() & " LIMIT " & M.Groups(1).Value
                If DopoUnion OrElse Regex.IsMatch(T.Substring(0, M.Index), "\bUNION(\s+ALL)?\s*$", Opz) Then Corpo = "(" & Corpo & ")"
                T = T.Substring(0, M.Index) & Corpo & " " & T.Substring(Fine)
            Loop
        End Function

        ''' <summary>dd/MM/yyyy text (with an optional time) as a Date.</summary>
        Friend Shared Function TextToDate(Testo As String) As Date
            Dim D As Date
            If Date.TryParseExact(Testo.Trim(), {"d/M/yyyy", "d/M/yyyy H:mm:ss", "d/M/yyyy H:mm", "yyyy-MM-dd", "yyyy-MM-dd HH:mm:ss"}, CultureInfo.InvariantCulture, DateTimeStyles.None, D) Then Return D
            Return Date.Parse(Testo, CultureInfo.GetCultureInfo("it-IT"))
        End Function
    End Class

End Namespace
