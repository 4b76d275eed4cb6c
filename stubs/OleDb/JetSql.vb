' Stand-in for the Jet OLE DB provider for Mono, handing on to SQLite (Mono.Data.Sqlite).
' This file turns the Jet SQL that the library sends into SQL that SQLite accepts:
'   DELETE * FROM t             -> DELETE FROM t
'   yes / no (values)           -> 1 / 0
'   TEXT / MEMO in CREATE/ALTER -> TEXT COLLATE NOCASE (Jet compares text case-insensitively)
' Quoted strings ('..', "..", `..`) and bracketed names ([..]) are never touched.
Imports System.Text
Imports System.Text.RegularExpressions

Namespace Global.System.Data.OleDb

    Friend Module JetSql

        Private ReadOnly DeleteStar As New Regex("^\s*delete\s*\*\s*from\b", RegexOptions.IgnoreCase)
        Private ReadOnly DdlHead As New Regex("^\s*(create|alter|drop)\b", RegexOptions.IgnoreCase)
        Private ReadOnly DropTableHead As New Regex("^\s*drop\s+table\b", RegexOptions.IgnoreCase)
        Private ReadOnly Keywords As String() = {"TABLE", "COLUMN", "ADD", "ALTER", "CREATE", "EXISTS", "NOT", "IF"}

        Friend Function IsDropTable(sql As String) As Boolean
            Return sql IsNot Nothing AndAlso DropTableHead.IsMatch(sql)
        End Function

        Private Function IsWordChar(c As Char) As Boolean
            Return Char.IsLetterOrDigit(c) OrElse c = "_"c
        End Function

        Friend Function ToSqlite(sql As String) As String
            If String.IsNullOrEmpty(sql) Then Return sql
            sql = DeleteStar.Replace(sql, "DELETE FROM", 1)
            Dim ddl = DdlHead.IsMatch(sql)
            Dim sb As New StringBuilder(sql.Length + 16)
            Dim lastToken As String = ""      ' previous word or quoted name, upper case, for DDL type positions
            Dim n = sql.Length
            Dim i = 0
            While i < n
                Dim c = sql(i)
                If c = "'"c OrElse c = """"c OrElse c = "`"c OrElse c = "["c Then
                    Dim closer = If(c = "["c, "]"c, c)
                    Dim j = i + 1
                    While j < n
                        If sql(j) = closer Then
                            If closer <> "]"c AndAlso j + 1 < n AndAlso sql(j + 1) = closer Then
                                j += 2
                                Continue While
                            End If
                            Exit While
                        End If
                        j += 1
                    End While
                    Dim stop1 = Math.Min(j + 1, n)
                    sb.Append(sql, i, stop1 - i)
                    lastToken = "#name"
                    i = stop1
                ElseIf IsWordChar(c) Then
                    Dim j = i
                    While j < n AndAlso IsWordChar(sql(j))
                        j += 1
                    End While
                    Dim word = sql.Substring(i, j - i)
                    Dim u = word.ToUpperInvariant()
                    Dim prevDot = i > 0 AndAlso sql(i - 1) = "."c
                    Dim nextDot = j < n AndAlso sql(j) = "."c
                    ' Only unqualified YES and NO outside DDL become 1 and 0, so a yes inside a
                    ' CREATE or ALTER reaches SQLite as the word itself, whereas Jet reads it as
                    ' true.
                    If Not ddl AndAlso Not prevDot AndAlso Not nextDot AndAlso (u = "YES" OrElse u = "NO") Then
                        sb.Append(If(u = "YES", "1", "0"))
                    ElseIf ddl AndAlso (u = "TEXT" OrElse u = "MEMO") AndAlso lastToken <> "" AndAlso
                           Array.IndexOf(Keywords, lastToken) < 0 Then
                        ' a column type: keep a size such as TEXT(50), then add the collation
                        sb.Append("TEXT")
                        Dim k = j
                        While k < n AndAlso Char.IsWhiteSpace(sql(k))
                            k += 1
                        End While
                        If k < n AndAlso sql(k) = "("c Then
                            Dim e = sql.IndexOf(")"c, k)
                            If e > 0 Then
                                sb.Append(sql, k, e + 1 - k)
                                j = e + 1
                            End If
                        End If
                        If Not Regex.IsMatch(sql.Substring(j), "^\s*collate\b", RegexOptions.IgnoreCase) Then
                            ' SQLite's NOCASE folds only the ASCII letters A to Z, so accented and
                            ' other non-ASCII letters still compare case-sensitively here, unlike
                            ' Jet, whose text comparison ignores case for those letters too.
                            sb.Append(" COLLATE NOCASE")
                        End If
                    Else
                        sb.Append(word)
                    End If
                    lastToken = u
                    i = j
                Else
                    sb.Append(c)
                    If Not Char.IsWhiteSpace(c) AndAlso c <> "."c Then lastToken = ""
                    i += 1
                End If
            End While
            Return sb.ToString()
        End Function

    End Module

End Namespace
