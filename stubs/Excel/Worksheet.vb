' Stand-in for Microsoft Excel: a sheet keeps its cells in memory and computes formulas made of
' numbers, A1 references (with or without $), + - * /, unary minus and parentheses.
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports System.Xml

''' <summary>
''' Cells live in CellData under row * RowKey + column, so the dictionary's key order is row by row.
''' Ranges come cached from GetRange. GetValue computes a formula through Tokenize and then the
''' mutually recursive Sum, Product and Factor, following each reference back into GetValue. CellXml
''' writes a cell of the saved workbook with its formula in R1C1 form.
''' </summary>
Public Class Worksheet
    Friend Const RowKey As Long = 100000
    Private Shared ReadOnly CellRef As New Regex("^(\$?)([A-Z]+)(\$?)(\d+)$")
    Friend ReadOnly Book As Workbook
    ''' <summary>Cell contents by row * RowKey + column: a Double, a text, or a formula text
    ''' that starts with "=".</summary>
    Friend ReadOnly CellData As New SortedDictionary(Of Long, Object)
    Private ReadOnly Ranges As New Dictionary(Of String, Range)
    Public Property Name As String
    Public ReadOnly Property PageSetup As New PageSetup

    Friend Sub New(ByVal book As Workbook, ByVal name As String)
        Me.Book = book
        Me.Name = name
    End Sub

    Public ReadOnly Property Cells As Range
        Get
            Return GetRange(1, 1, 1048576, 16384)
        End Get
    End Property

    ''' <summary>"A1", "A1:B2" or Range("A1", "B2"); of comma-separated areas, the first holds the
    ''' cells and the whole keeps the formatting.</summary>
    Public ReadOnly Property Range(ByVal Cell1 As Object, Optional ByVal Cell2 As Object = Nothing) As Range
        Get
            Dim address As String = CStr(Cell1).ToUpperInvariant()
            If Cell2 IsNot Nothing AndAlso Not TypeOf Cell2 Is System.Reflection.Missing Then address &= ":" & CStr(Cell2).ToUpperInvariant()
            Dim corners = address.Split(","c)(0).Split(":"c)
            Dim r1, c1, r2, c2 As Integer
            ParseCell(corners(0), r1, c1)
            ParseCell(corners(corners.Length - 1), r2, c2)
            Return GetRange(r1, c1, r2, c2, address)
        End Get
    End Property

    Friend Function GetRange(ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer, Optional ByVal address As String = Nothing) As Range
        Dim key As String = If(address IsNot Nothing AndAlso address.Contains(","), address, String.Join(",", r1, c1, r2, c2))
        ' Formatting stays on this cached object, so formatting set on one range is not seen
        ' through a range with other corners over the same cells, unlike Excel, where it belongs
        ' to the cells.
        If Not Ranges.ContainsKey(key) Then Ranges(key) = New Range(Me, r1, c1, r2, c2)
        Return Ranges(key)
    End Function

    ''' <summary>Pastes the copied block at the selected cell.</summary>
    Public Sub Paste()
        Dim source = Book.App.CopiedRange, target = Book.App.SelectedRange
        For r = source.Row1 To source.Row2
            For c = source.Col1 To source.Col2
                ' Formula text is copied unchanged and no formatting is copied, unlike an Excel
                ' paste, which shifts relative references and carries formats.
                SetCell(target.Row1 + r - source.Row1, target.Col1 + c - source.Col1, source.Sheet.GetCell(r, c))
            Next
        Next
        Book.AutoSave()
    End Sub

    Friend Function GetCell(ByVal r As Integer, ByVal c As Integer) As Object
        Dim content As Object = Nothing
        CellData.TryGetValue(r * RowKey + c, content)
        Return content
    End Function

    Friend Sub SetCell(ByVal r As Integer, ByVal c As Integer, ByVal content As Object)
        If content Is Nothing Then CellData.Remove(r * RowKey + c) Else CellData(r * RowKey + c) = content
    End Sub

    ''' <summary>The cell's value: a formula is computed.</summary>
    Friend Function GetValue(ByVal r As Integer, ByVal c As Integer) As Object
        Dim content = GetCell(r, c)
        If Not IsFormula(content) Then Return content
        Dim tokens = Tokenize(CStr(content))
        Return Sum(tokens, 0)
    End Function

    Friend Shared Function IsFormula(ByVal content As Object) As Boolean
        Return TypeOf content Is String AndAlso CStr(content).StartsWith("=")
    End Function

    Friend Function CellXml(ByVal r As Integer, ByVal c As Integer) As XElement
        Dim ns = Workbook.SpreadsheetNs
        Dim content = GetCell(r, c), value = GetValue(r, c)
        Dim cell As New XElement(ns + "Cell", New XAttribute(ns + "Index", c))
        If IsFormula(content) Then cell.Add(New XAttribute(ns + "Formula", "=" & String.Concat(Tokenize(CStr(content)).Select(Function(t) ToR1C1(t, r, c)))))
        If TypeOf value Is Double Then
            cell.Add(New XElement(ns + "Data", New XAttribute(ns + "Type", "Number"), XmlConvert.ToString(CDbl(value))))
        Else
            cell.Add(New XElement(ns + "Data", New XAttribute(ns + "Type", "String"), value))
        End If
        Return cell
    End Function

    Private Shared Function ToR1C1(ByVal token As String, ByVal r As Integer, ByVal c As Integer) As String
        Dim m = CellRef.Match(token)
        If Not m.Success Then Return token
        Dim row, col As Integer
        ParseCell(token, row, col)
        Return "R" & Offset(m.Groups(3).Value <> "", row, r) & "C" & Offset(m.Groups(1).Value <> "", col, c)
    End Function

    Private Shared Function Offset(ByVal absolute As Boolean, ByVal n As Integer, ByVal origin As Integer) As String
        If absolute Then Return CStr(n)
        Return If(n = origin, "", "[" & (n - origin) & "]")
    End Function

    Friend Shared Sub ParseCell(ByVal address As String, ByRef row As Integer, ByRef col As Integer)
        Dim m = CellRef.Match(address)
        If Not m.Success Then Throw New ArgumentException("Bad cell reference: " & address)
        col = 0
        For Each letter In m.Groups(2).Value
            col = col * 26 + AscW(letter) - AscW("A"c) + 1
        Next
        row = CInt(m.Groups(4).Value)
    End Sub

    Private Shared Function Tokenize(ByVal formula As String) As List(Of String)
        Return Regex.Matches(formula.Substring(1), "\$?[A-Z]+\$?\d+|(\d+\.?\d*|\.\d+)(E[+-]?\d+)?|\S").Cast(Of Match)().Select(Function(m) m.Value).ToList()
    End Function

    Private Function Sum(ByVal tokens As List(Of String), ByRef i As Integer) As Double
        Dim result = Product(tokens, i)
        Do While i < tokens.Count AndAlso (tokens(i) = "+" OrElse tokens(i) = "-")
            i += 1
            If tokens(i - 1) = "+" Then result += Product(tokens, i) Else result -= Product(tokens, i)
        Loop
        Return result
    End Function

    Private Function Product(ByVal tokens As List(Of String), ByRef i As Integer) As Double
        Dim result = Factor(tokens, i)
        Do While i < tokens.Count AndAlso (tokens(i) = "*" OrElse tokens(i) = "/")
            i += 1
            ' Dividing by zero gives an infinite Double here, where Excel shows #DIV/0!.
            If tokens(i - 1) = "*" Then result *= Factor(tokens, i) Else result /= Factor(tokens, i)
        Loop
        Return result
    End Function

    Private Function Factor(ByVal tokens As List(Of String), ByRef i As Integer) As Double
        Dim token = tokens(i)
        i += 1
        Select Case token
            Case "-" : Return -Factor(tokens, i)
            Case "+" : Return Factor(tokens, i)
            Case "("
                Dim result = Sum(tokens, i)
                i += 1
                Return result
        End Select
        If Not CellRef.IsMatch(token) Then Return Double.Parse(token, CultureInfo.InvariantCulture)
        Dim row, col As Integer
        ParseCell(token, row, col)
        Dim value = GetValue(row, col)
        ' A cell holding text makes CDbl throw here, where Excel gives #VALUE!.
        Return If(value Is Nothing, 0, CDbl(value))
    End Function
End Class
