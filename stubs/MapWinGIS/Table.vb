' Stand-in for MapWinGIS's Table class (the attribute table of a shapefile) and its expression evaluation, done by System.Data.
Imports System.Data
Imports System.Globalization
Imports System.Text.RegularExpressions

Namespace MapWinGIS
    Public Class Table
        Private ReadOnly _sf As Shapefile
        Friend Sub New(sf As Shapefile)
            _sf = sf
        End Sub

        ' indices of the rows the expression picks; result stays Nothing when none
        Public Function Query(expression As String, ByRef result As Object, ByRef errorString As String) As Boolean
            result = Nothing
            Try
                ' Rows are picked by System.Data's DataTable.Select after ToDataExpression
                ' rewrites quotes and numbers, so this stub accepts System.Data's expression
                ' syntax. MapWinGIS evaluates expressions with its own parser.
                Dim found = Expressions.Matching(Expressions.BuildTable(_sf), expression, True)
                errorString = ""
                If found.Count = 0 Then Return False
                result = found.ToArray()
                Return True
            Catch ex As Exception
                errorString = ex.Message
                Return False
            End Try
        End Function

        Public Function Calculate(expression As String, rowIndex As Integer, ByRef result As Object, ByRef errorString As String) As Boolean
            Try
                Dim dt = Expressions.BuildTable(_sf, rowIndex)
                Dim col = dt.Columns.Add("__result", GetType(Object), Expressions.ToDataExpression(expression))
                result = dt.Rows(0)(col)
                errorString = ""
                Return True
            Catch ex As Exception
                result = Nothing
                errorString = ex.Message
                Return False
            End Try
        End Function

        ''' <summary>
        ''' This method and EditDeleteField both ignore cBack here, whereas MapWinGIS's Table
        ''' reports progress and errors to that callback.
        ''' </summary>
        Public Function EditInsertField(newField As Field, fieldIndex As Integer, Optional cBack As Object = Nothing) As Boolean
            Return _sf.EditInsertField(newField, fieldIndex)
        End Function

        Public Function EditDeleteField(fieldIndex As Integer, Optional cBack As Object = Nothing) As Boolean
            Return _sf.EditDeleteField(fieldIndex)
        End Function
    End Class

    Friend Module Expressions
        ' the attribute table as a DataTable (one row, or all rows), with the shape index in column "__index"
        Function BuildTable(sf As Shapefile, Optional onlyRow As Integer = -1) As DataTable
            Dim dt As New DataTable With {.Locale = CultureInfo.InvariantCulture}
            For Each f In sf.Fields
                Dim name = f.Name
                While dt.Columns.Contains(name)
                    name &= "_"
                End While
                Dim t = If(f.Type = FieldType.INTEGER_FIELD, GetType(Integer), If(f.Type = FieldType.DOUBLE_FIELD, GetType(Double), GetType(String)))
                dt.Columns.Add(name, t)
            Next
            dt.Columns.Add("__index", GetType(Integer))
            For i = 0 To sf.Rows.Count - 1
                If onlyRow >= 0 AndAlso i <> onlyRow Then Continue For
                Dim vals = sf.Rows(i).Select(Function(v) If(v, DBNull.Value)).ToList()
                vals.Add(i)
                dt.Rows.Add(vals.ToArray())
            Next
            If onlyRow >= 0 AndAlso dt.Rows.Count = 0 Then Throw New ArgumentOutOfRangeException("rowIndex")
            Return dt
        End Function

        Function Matching(dt As DataTable, expression As String, Optional throwErrors As Boolean = False) As List(Of Integer)
            Dim res As New List(Of Integer)
            If String.IsNullOrWhiteSpace(expression) Then Return res
            Try
                For Each r In dt.Select(ToDataExpression(expression), "__index")
                    res.Add(CInt(r("__index")))
                Next
            Catch ex As Exception
                If throwErrors Then Throw
            End Try
            Return res
        End Function

        ' the program writes strings in double quotes and numbers in the current culture; System.Data wants single quotes and a dot.
        ' System.Data reads a number with a point as a Decimal (15 digits against a double column), one with an exponent as a Double.
        Function ToDataExpression(expression As String) As String
            Dim sb As New System.Text.StringBuilder
            Dim comma = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = ","
            Dim parts = Regex.Split(expression, "(""[^""]*""|'[^']*'|\[[^\]]*\])")
            For Each p In parts
                If p.StartsWith("""") AndAlso p.EndsWith("""") AndAlso p.Length >= 2 Then
                    sb.Append("'").Append(p.Substring(1, p.Length - 2).Replace("'", "''")).Append("'")
                ElseIf p.StartsWith("'") OrElse p.StartsWith("[") Then
                    sb.Append(p)
                Else
                    If comma Then p = Regex.Replace(p, "(\d),(\d)", "$1.$2")
                    sb.Append(Regex.Replace(p, "(?<![\w.])\d+\.\d+(?![\w.])", Function(m) Double.Parse(m.Value, CultureInfo.InvariantCulture).ToString("E16", CultureInfo.InvariantCulture)))
                End If
            Next
            Return sb.ToString()
        End Function

        Function CompareValues(a As Object, b As Object) As Integer
            If a Is Nothing OrElse b Is Nothing Then Return (a IsNot Nothing).CompareTo(b IsNot Nothing)
            If TypeOf a Is String OrElse TypeOf b Is String Then Return String.Compare(a.ToString(), b.ToString(), StringComparison.CurrentCulture)
            Return CDbl(a).CompareTo(CDbl(b))
        End Function
    End Module
End Namespace
