' A stand-in for the SQL Server the application's code expects: it speaks TDS to the
' application's SqlClient and hands every statement to PostgreSQL.
' This file: turns the T-SQL the application sends into PostgreSQL statements. It splits a
' batch into its statements, maps multi-part names to schemas, rewrites [brackets], TOP and
' CONVERT, and turns @name parameters into positional $n ones. Values never enter the text;
' what else T-SQL means (getdate(), + on strings, bit = 1, ...) lives in PostgreSQL (tsql.sql).
Imports System.Text

Friend Enum TokenKind
    Space
    Comment
    Str
    Word
    QuotedWord
    Variable
    Number
    Symbol
End Enum

Friend Class Token
    Public Kind As TokenKind
    Public Text As String      ' what goes out
    Public Value As String     ' a quoted word without its quotes; a variable without @

    Public Sub New(kind As TokenKind, text As String, Optional value As String = Nothing)
        Me.Kind = kind
        Me.Text = text
        Me.Value = If(value, text)
    End Sub

    Public ReadOnly Property Significant As Boolean
        Get
            Return Kind <> TokenKind.Space AndAlso Kind <> TokenKind.Comment
        End Get
    End Property

    Public Function IsWord(word As String) As Boolean
        Return Kind = TokenKind.Word AndAlso String.Equals(Text, word, StringComparison.OrdinalIgnoreCase)
    End Function

    Public Function IsSymbol(symbol As String) As Boolean
        Return Kind = TokenKind.Symbol AndAlso Text = symbol
    End Function
End Class

''' <summary>One PostgreSQL statement made from one T-SQL statement.</summary>
Friend Class PgStatement
    Public Sql As String
    ''' <summary>The T-SQL parameter names (without @) behind $1, $2, ...</summary>
    Public Parameters As New List(Of String)
    ''' <summary>Identifiers as the T-SQL text spells them, to name result columns.</summary>
    Public Spellings As New List(Of String)
    Public Command As Integer

    ''' <summary>The statement's own spelling of a column name PostgreSQL returned folded.</summary>
    Public Function ColumnName(pgName As String) As String
        For Each s In Spellings
            If String.Equals(s, pgName, StringComparison.OrdinalIgnoreCase) Then Return s
        Next
        Return pgName
    End Function
End Class

Friend Module TSql

    ''' <summary>The statements of a T-SQL batch, in order, as PostgreSQL statements.
    ''' currentDatabase is the login's database: its tables live in schema dbo.</summary>
    Public Function Translate(batch As String, currentDatabase As String) As List(Of PgStatement)
        Dim result As New List(Of PgStatement)
        For Each statementTokens In Split(Tokenize(batch))
            result.Add(TranslateStatement(statementTokens, currentDatabase))
        Next
        Return result
    End Function

    Private Function IsWordStart(c As Char) As Boolean
        Return Char.IsLetter(c) OrElse c = "_"c OrElse c = "#"c
    End Function

    Private Function IsWordChar(c As Char) As Boolean
        Return Char.IsLetterOrDigit(c) OrElse c = "_"c OrElse c = "#"c OrElse c = "$"c OrElse c = "@"c
    End Function

    Public Function Tokenize(text As String) As List(Of Token)
        Dim tokens As New List(Of Token)
        Dim i = 0
        Dim n = text.Length
        While i < n
            Dim c = text(i)
            Dim start = i
            If Char.IsWhiteSpace(c) Then
                While i < n AndAlso Char.IsWhiteSpace(text(i))
                    i += 1
                End While
                tokens.Add(New Token(TokenKind.Space, text.Substring(start, i - start)))
            ElseIf c = "-"c AndAlso i + 1 < n AndAlso text(i + 1) = "-"c Then
                While i < n AndAlso text(i) <> ControlChars.Lf
                    i += 1
                End While
                tokens.Add(New Token(TokenKind.Comment, text.Substring(start, i - start)))
            ElseIf c = "/"c AndAlso i + 1 < n AndAlso text(i + 1) = "*"c Then
                Dim close = text.IndexOf("*/", i + 2, StringComparison.Ordinal)
                i = If(close < 0, n, close + 2)
                tokens.Add(New Token(TokenKind.Comment, text.Substring(start, i - start)))
            ElseIf c = "'"c OrElse ((c = "N"c OrElse c = "n"c) AndAlso i + 1 < n AndAlso text(i + 1) = "'"c) Then
                ' 'text' with '' for a quote; N'text' is the same string for PostgreSQL
                If c <> "'"c Then i += 1
                Dim quoteStart = i
                i += 1
                While i < n
                    If text(i) = "'"c Then
                        If i + 1 < n AndAlso text(i + 1) = "'"c Then
                            i += 2
                            Continue While
                        End If
                        Exit While
                    End If
                    i += 1
                End While
                i = Math.Min(i + 1, n)
                tokens.Add(New Token(TokenKind.Str, text.Substring(quoteStart, i - quoteStart)))
            ElseIf c = "["c OrElse c = """"c Then
                Dim closer = If(c = "["c, "]"c, """"c)
                Dim sb As New StringBuilder()
                i += 1
                While i < n
                    If text(i) = closer Then
                        If i + 1 < n AndAlso text(i + 1) = closer Then
                            sb.Append(closer)
                            i += 2
                            Continue While
                        End If
                        Exit While
                    End If
                    sb.Append(text(i))
                    i += 1
                End While
                i = Math.Min(i + 1, n)
                tokens.Add(New Token(TokenKind.QuotedWord, text.Substring(start, i - start), sb.ToString()))
            ElseIf c = "@"c AndAlso i + 1 < n AndAlso IsWordChar(text(i + 1)) Then
                i += 1
                While i < n AndAlso IsWordChar(text(i))
                    i += 1
                End While
                tokens.Add(New Token(TokenKind.Variable, text.Substring(start, i - start), text.Substring(start + 1, i - start - 1)))
            ElseIf IsWordStart(c) Then
                While i < n AndAlso IsWordChar(text(i))
                    i += 1
                End While
                tokens.Add(New Token(TokenKind.Word, text.Substring(start, i - start)))
            ElseIf Char.IsDigit(c) OrElse (c = "."c AndAlso i + 1 < n AndAlso Char.IsDigit(text(i + 1))) Then
                While i < n AndAlso (Char.IsDigit(text(i)) OrElse text(i) = "."c)
                    i += 1
                End While
                tokens.Add(New Token(TokenKind.Number, text.Substring(start, i - start)))
            Else
                i += 1
                tokens.Add(New Token(TokenKind.Symbol, c.ToString()))
            End If
        End While
        Return tokens
    End Function

    ''' <summary>Splits a batch into statements: at ';' and where a new INSERT, UPDATE, DELETE
    ''' or SELECT starts at the top level (T-SQL needs no separator between statements).</summary>
    Private Function Split(tokens As List(Of Token)) As List(Of List(Of Token))
        Dim statements As New List(Of List(Of Token))
        Dim current As New List(Of Token)
        Dim depth = 0
        Dim firstWord As String = Nothing
        Dim sawValues = False
        Dim previous As Token = Nothing

        Dim finish = Sub()
                         If current.Exists(Function(t) t.Significant) Then statements.Add(current)
                         current = New List(Of Token)
                         firstWord = Nothing
                         sawValues = False
                         previous = Nothing
                     End Sub

        For Each t In tokens
            If t.IsSymbol("(") Then depth += 1
            If t.IsSymbol(")") Then depth = Math.Max(0, depth - 1)
            If depth = 0 AndAlso t.IsSymbol(";") Then
                finish()
                Continue For
            End If
            If depth = 0 AndAlso t.Kind = TokenKind.Word AndAlso firstWord IsNot Nothing Then
                Dim word = t.Text.ToUpperInvariant()
                Dim starts = word = "INSERT" OrElse word = "UPDATE" OrElse word = "DELETE" OrElse word = "SELECT"
                If starts AndAlso word = "SELECT" Then
                    ' INSERT ... SELECT and SELECT ... UNION SELECT stay one statement
                    If firstWord = "INSERT" AndAlso Not sawValues Then starts = False
                    If previous IsNot Nothing AndAlso (previous.IsWord("UNION") OrElse previous.IsWord("ALL") OrElse
                        previous.IsWord("EXCEPT") OrElse previous.IsWord("INTERSECT")) Then starts = False
                End If
                If starts Then finish()
            End If
            current.Add(t)
            If t.Significant Then
                If firstWord Is Nothing AndAlso t.Kind = TokenKind.Word Then firstWord = t.Text.ToUpperInvariant()
                If depth = 0 AndAlso t.IsWord("VALUES") Then sawValues = True
                previous = t
            End If
        Next
        finish()
        Return statements
    End Function

    Private Function TranslateStatement(tokens As List(Of Token), currentDatabase As String) As PgStatement
        Dim st As New PgStatement()
        For Each t In tokens
            If t.Kind = TokenKind.Word OrElse t.Kind = TokenKind.QuotedWord Then st.Spellings.Add(t.Value)
        Next
        Dim first = tokens.Find(Function(t) t.Significant)
        Select Case If(first Is Nothing, "", first.Text.ToUpperInvariant())
            Case "SELECT" : st.Command = CmdSelect
            Case "INSERT" : st.Command = CmdInsert
            Case "UPDATE" : st.Command = CmdUpdate
            Case "DELETE" : st.Command = CmdDelete
            Case Else : st.Command = 0
        End Select

        tokens = MapNames(tokens, currentDatabase)
        tokens = RewriteConvert(tokens)
        Dim limit = RemoveTop(tokens)

        Dim sql As New StringBuilder()
        For Each t In tokens
            If t.Kind = TokenKind.Variable Then
                Dim index = st.Parameters.FindIndex(Function(p) String.Equals(p, t.Value, StringComparison.OrdinalIgnoreCase))
                If index < 0 Then
                    st.Parameters.Add(t.Value)
                    index = st.Parameters.Count - 1
                End If
                sql.Append("$"c).Append(index + 1)
            Else
                sql.Append(t.Text)
            End If
        Next
        Dim text = sql.ToString().Trim()
        If limit IsNot Nothing Then text &= " LIMIT " & limit.Text
        st.Sql = text
        Return st
    End Function

    Private Function IsPlainIdentifier(s As String) As Boolean
        If s.Length = 0 OrElse Not (Char.IsLetter(s(0)) OrElse s(0) = "_"c) Then Return False
        For Each c In s
            If Not (Char.IsLetterOrDigit(c) OrElse c = "_"c) Then Return False
        Next
        Return True
    End Function

    ''' <summary>A name part as PostgreSQL should read it: [x] and "x" become x (folded like
    ''' the rest of the schema's unquoted names) unless x needs quotes.</summary>
    Private Function NamePart(t As Token) As String
        If t.Kind <> TokenKind.QuotedWord Then Return t.Text
        If IsPlainIdentifier(t.Value) Then Return t.Value
        Return """" & t.Value.Replace("""", """""") & """"
    End Function

    ''' <summary>Multi-part names: server.database.schema.object and database.schema.object
    ''' become schema.object, where the login's database is schema dbo and any other database
    ''' is the schema of its own name in lower case (Maestro_Seguridad.dbo.T -> maestro_seguridad.T).</summary>
    Private Function MapNames(tokens As List(Of Token), currentDatabase As String) As List(Of Token)
        Dim output As New List(Of Token)
        Dim i = 0
        While i < tokens.Count
            Dim t = tokens(i)
            If t.Kind <> TokenKind.Word AndAlso t.Kind <> TokenKind.QuotedWord Then
                output.Add(t)
                i += 1
                Continue While
            End If
            ' gather name(.name)* ; an empty part (db..object) counts too
            Dim parts As New List(Of Token) From {t}
            Dim j = i + 1
            While j < tokens.Count AndAlso tokens(j).IsSymbol(".")
                If j + 1 < tokens.Count AndAlso (tokens(j + 1).Kind = TokenKind.Word OrElse tokens(j + 1).Kind = TokenKind.QuotedWord) Then
                    parts.Add(tokens(j + 1))
                    j += 2
                ElseIf j + 1 < tokens.Count AndAlso tokens(j + 1).IsSymbol(".") Then
                    parts.Add(New Token(TokenKind.Word, ""))
                    j += 1
                Else
                    Exit While
                End If
            End While
            Dim text As String
            If parts.Count >= 3 Then
                Dim database = parts(parts.Count - 3).Value
                Dim schema = parts(parts.Count - 2).Value
                Dim mapped As String
                If String.Equals(database, currentDatabase, StringComparison.OrdinalIgnoreCase) Then
                    mapped = If(schema.Length = 0, "dbo", schema.ToLowerInvariant())
                Else
                    mapped = database.ToLowerInvariant()
                End If
                If Not IsPlainIdentifier(mapped) Then mapped = """" & mapped.Replace("""", """""") & """"
                text = mapped & "." & NamePart(parts(parts.Count - 1))
            Else
                Dim pieces As New List(Of String)
                For Each p In parts
                    pieces.Add(NamePart(p))
                Next
                text = String.Join(".", pieces)
            End If
            output.Add(New Token(TokenKind.Word, text))
            i = j
        End While
        Return output
    End Function

    ''' <summary>CONVERT(type, expression) -> CAST(expression AS type).</summary>
    Private Function RewriteConvert(tokens As List(Of Token)) As List(Of Token)
        Dim output As New List(Of Token)
        Dim i = 0
        While i < tokens.Count
            Dim t = tokens(i)
            Dim open = NextSignificant(tokens, i + 1)
            If t.IsWord("CONVERT") AndAlso open >= 0 AndAlso tokens(open).IsSymbol("(") Then
                Dim depth = 1
                Dim comma = -1
                Dim close = -1
                For j = open + 1 To tokens.Count - 1
                    If tokens(j).IsSymbol("(") Then depth += 1
                    If tokens(j).IsSymbol(")") Then
                        depth -= 1
                        If depth = 0 Then
                            close = j
                            Exit For
                        End If
                    End If
                    If depth = 1 AndAlso comma < 0 AndAlso tokens(j).IsSymbol(",") Then comma = j
                Next
                ' Only the first top-level comma separates the type from the expression, so a
                ' style argument, as in CONVERT(varchar(10), d, 103), stays inside the CAST
                ' parentheses; SQL Server uses that argument to choose the format.
                If comma > 0 AndAlso close > comma Then
                    Dim typeText As New StringBuilder()
                    For j = open + 1 To comma - 1
                        typeText.Append(tokens(j).Text)
                    Next
                    output.Add(New Token(TokenKind.Word, "CAST"))
                    output.Add(New Token(TokenKind.Symbol, "("))
                    output.AddRange(RewriteConvert(tokens.GetRange(comma + 1, close - comma - 1)))
                    output.Add(New Token(TokenKind.Space, " AS " & PgType(typeText.ToString())))
                    output.Add(New Token(TokenKind.Symbol, ")"))
                    i = close + 1
                    Continue While
                End If
            End If
            output.Add(t)
            i += 1
        End While
        Return output
    End Function

    Private Function PgType(tsqlType As String) As String
        Dim t = tsqlType.Trim().ToLowerInvariant()
        Select Case True
            Case t = "datetime" OrElse t = "smalldatetime" OrElse t.StartsWith("datetime2") : Return "timestamp"
            Case t = "int" : Return "integer"
            Case t = "bit" : Return "boolean"
            Case t.StartsWith("nvarchar") : Return "varchar" & t.Substring(8)
            Case t.StartsWith("nchar") : Return "char" & t.Substring(5)
            Case Else : Return t
        End Select
    End Function

    Private Function NextSignificant(tokens As List(Of Token), start As Integer) As Integer
        For j = start To tokens.Count - 1
            If tokens(j).Significant Then Return j
        Next
        Return -1
    End Function

    ''' <summary>Removes SELECT [DISTINCT] TOP (n) and returns n (a number or a variable token),
    ''' to become LIMIT n at the end of the statement.</summary>
    Private Function RemoveTop(tokens As List(Of Token)) As Token
        Dim k = NextSignificant(tokens, 0)
        If k < 0 OrElse Not tokens(k).IsWord("SELECT") Then Return Nothing
        k = NextSignificant(tokens, k + 1)
        If k >= 0 AndAlso (tokens(k).IsWord("DISTINCT") OrElse tokens(k).IsWord("ALL")) Then k = NextSignificant(tokens, k + 1)
        If k < 0 OrElse Not tokens(k).IsWord("TOP") Then Return Nothing
        Dim topAt = k
        Dim v = NextSignificant(tokens, k + 1)
        If v < 0 Then Return Nothing
        Dim last As Integer
        Dim limit As Token
        If tokens(v).IsSymbol("(") Then
            Dim inner = NextSignificant(tokens, v + 1)
            Dim close = If(inner < 0, -1, NextSignificant(tokens, inner + 1))
            If close < 0 OrElse Not tokens(close).IsSymbol(")") Then Return Nothing
            limit = tokens(inner)
            last = close
        Else
            limit = tokens(v)
            last = v
        End If
        ' TOP (@n) and any TOP inside a subquery stay in the text as written, and with TOP n
        ' PERCENT or WITH TIES only TOP n is removed; SQL Server accepts all of these forms.
        If limit.Kind <> TokenKind.Number Then Return Nothing
        tokens.RemoveRange(topAt, last - topAt + 1)
        Return limit
    End Function
End Module
