' Stand-in for Microsoft Excel: a block of cells of a sheet. Values go to and come from the
' sheet; the formatting members keep what they are given.
Imports System.Globalization

''' <summary>
''' Worksheet.GetRange creates and caches each Range by its corners. Value and Merge write through
''' the sheet's SetCell and then call AutoSave. Item counts cells from Row1 and Col1. Copy and
''' Select leave this range on the application, where Worksheet.Paste reads them.
''' </summary>
Public Class Range
    Friend ReadOnly Sheet As Worksheet
    Friend ReadOnly Row1, Col1, Row2, Col2 As Integer
    Public ReadOnly Property Font As New Font
    Public ReadOnly Property Borders As New Borders
    Public ReadOnly Property FormatConditions As New FormatConditions
    Public Property VerticalAlignment As Object
    Public Property HorizontalAlignment As Object
    Public Property NumberFormatLocal As Object
    Public Property ColumnWidth As Object
    Public Property RowHeight As Object
    Public Property WrapText As Object
    Public Property MergeCells As Object

    Friend Sub New(ByVal sheet As Worksheet, ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer)
        Me.Sheet = sheet
        Row1 = r1 : Col1 = c1 : Row2 = r2 : Col2 = c2
    End Sub

    ''' <summary>The value of the first cell; setting it fills every cell. A text that starts
    ''' with "=" is a formula, and one that reads as a number is stored as that number.</summary>
    Public Property Value As Object
        Get
            ' A block of several cells gives only its first cell's value here, unlike Excel, which
            ' gives a two-dimensional array.
            Return Sheet.GetValue(Row1, Col1)
        End Get
        Set(ByVal value As Object)
            Dim number As Double
            If TypeOf value Is String AndAlso Double.TryParse(CStr(value), NumberStyles.AllowLeadingSign Or NumberStyles.AllowDecimalPoint Or NumberStyles.AllowExponent, CultureInfo.CurrentCulture, number) Then
                value = number
            ElseIf TypeOf value Is String AndAlso CStr(value) = "" Then
                value = Nothing
            ElseIf Not TypeOf value Is String AndAlso IsNumeric(value) Then
                value = CDbl(value)
            End If
            For r = Row1 To Row2
                For c = Col1 To Col2
                    Sheet.SetCell(r, c, value)
                Next
            Next
            Sheet.Book.AutoSave()
        End Set
    End Property

    Public Property Value2 As Object
        Get
            Return Value
        End Get
        Set(ByVal value As Object)
            Me.Value = value
        End Set
    End Property

    ''' <summary>The cell at a row and column counted from this range's first cell.</summary>
    Default Public Property Item(ByVal RowIndex As Integer, ByVal ColumnIndex As Integer) As Object
        Get
            Return Sheet.GetRange(Row1 + RowIndex - 1, Col1 + ColumnIndex - 1, Row1 + RowIndex - 1, Col1 + ColumnIndex - 1)
        End Get
        Set(ByVal value As Object)
            DirectCast(Me(RowIndex, ColumnIndex), Range).Value = value
        End Set
    End Property

    Public ReadOnly Property Columns As Range
        Get
            Return Me
        End Get
    End Property

    ''' <summary>As in Excel, the merged cell keeps only the contents of the upper-left cell.</summary>
    Public Sub Merge(Optional ByVal Across As Object = Nothing)
        For r = Row1 To Row2
            For c = Col1 To Col2
                If r > Row1 Or c > Col1 Then Sheet.SetCell(r, c, Nothing)
            Next
        Next
        MergeCells = True
        Sheet.Book.AutoSave()
    End Sub

    Public Sub Copy()
        Sheet.Book.App.CopiedRange = Me
    End Sub

    Public Sub [Select]()
        Sheet.Book.App.SelectedRange = Me
    End Sub

    ''' <summary>
    ''' The body is empty, so the active cell never moves, unlike Excel.
    ''' </summary>
    Public Sub Activate()
    End Sub
End Class

Public Class Font
    Public Property Bold As Object
    Public Property Size As Object
    Public Property Name As Object
    Public Property ColorIndex As Object
End Class

Public Class Interior
    Public Property ColorIndex As Object
End Class

Public Class Border
    Public Property LineStyle As Object
    Public Property Weight As Object
End Class

Public Class Borders
    Inherits Border
    Private ReadOnly Edges As New Dictionary(Of Integer, Border)

    Default Public ReadOnly Property Item(ByVal Index As Integer) As Border
        Get
            If Not Edges.ContainsKey(Index) Then Edges(Index) = New Border
            Return Edges(Index)
        End Get
    End Property
End Class

Public Class FormatCondition
    Public ReadOnly Property Type As Object
    Public ReadOnly Property [Operator] As Object
    Public ReadOnly Property Formula1 As Object
    Public ReadOnly Property Interior As New Interior

    Friend Sub New(ByVal type As Object, ByVal [operator] As Object, ByVal formula1 As Object)
        Me.Type = type : Me.Operator = [operator] : Me.Formula1 = formula1
    End Sub
End Class

Public Class FormatConditions
    Private ReadOnly Conditions As New List(Of FormatCondition)

    Public Function Add(ByVal Type As Object, Optional ByVal [Operator] As Object = Nothing, Optional ByVal Formula1 As Object = Nothing) As FormatCondition
        Conditions.Add(New FormatCondition(Type, [Operator], Formula1))
        Return Conditions(Conditions.Count - 1)
    End Function

    Public Sub Delete()
        Conditions.Clear()
    End Sub

    Default Public ReadOnly Property Item(ByVal Index As Integer) As FormatCondition
        Get
            Return Conditions(Index - 1)
        End Get
    End Property
End Class
