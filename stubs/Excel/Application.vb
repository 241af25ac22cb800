' Stand-in for Microsoft Excel: no Excel runs here, so the application, its workbooks and their
' sheets live in memory, and a workbook is read from and written to an Excel 2003 XML
' Spreadsheet (SpreadsheetML).
Imports System.Runtime.InteropServices
Imports System.Xml

<ProgId("Excel.Application")>
Public Class Application
    Public Property Visible As Boolean
    Public Property UserControl As Boolean
    Public Property ActiveWorkbook As Workbook
    Public ReadOnly Property ActiveWindow As New Window
    Public ReadOnly Property Workbooks As Workbooks
    Friend CopiedRange As Range, SelectedRange As Range

    Public Sub New()
        Workbooks = New Workbooks(Me)
    End Sub
End Class

Public Class Window
    Public Property View As XlWindowView
End Class

Public Class Workbooks
    Private ReadOnly App As Application

    Friend Sub New(ByVal app As Application)
        Me.App = app
    End Sub

    ''' <summary>A new workbook with one empty sheet, made active.</summary>
    Public Function Add() As Workbook
        Dim book As New Workbook(App)
        book.Worksheets.Add()
        Return book
    End Function

    ''' <summary>Reads a SpreadsheetML file: sheet names and cell values.</summary>
    Public Function Open(ByVal Filename As Object) As Workbook
        Dim book As New Workbook(App)
        Dim ns As XNamespace = Workbook.SpreadsheetNs
        For Each ws In XDocument.Load(CStr(Filename)).Root.Elements(ns + "Worksheet")
            Dim sheet As New Worksheet(book, ws.Attribute(ns + "Name").Value)
            book.SheetList.Add(sheet)
            Dim r As Integer = 0
            For Each row In ws.Elements(ns + "Table").Elements(ns + "Row")
                r = If(row.Attribute(ns + "Index") Is Nothing, r + 1, CInt(row.Attribute(ns + "Index")))
                Dim c As Integer = 0
                For Each cell In row.Elements(ns + "Cell")
                    c = If(cell.Attribute(ns + "Index") Is Nothing, c + 1, CInt(cell.Attribute(ns + "Index")))
                    ' Only each cell's Data value is read, so a formula cell is loaded as its
                    ' stored value and its formula is dropped.
                    Dim data = cell.Element(ns + "Data")
                    If data Is Nothing Then Continue For
                    sheet.SetCell(r, c, If(data.Attribute(ns + "Type").Value = "Number", XmlConvert.ToDouble(data.Value), CObj(data.Value)))
                Next
            Next
        Next
        book.ActiveSheet = book.SheetList(0)
        book.FullName = CStr(Filename)
        Return book
    End Function
End Class

Public Class Workbook
    Friend Shared ReadOnly SpreadsheetNs As XNamespace = "urn:schemas-microsoft-com:office:spreadsheet"
    Friend ReadOnly App As Application
    Friend ReadOnly SheetList As New List(Of Worksheet)
    Friend FullName As String
    Public ReadOnly Property Worksheets As Sheets
    Public Property ActiveSheet As Object

    Friend Sub New(ByVal app As Application)
        Me.App = app
        Worksheets = New Sheets(Me)
        app.ActiveWorkbook = Me
    End Sub

    Public ReadOnly Property Sheets As Sheets
        Get
            Return Worksheets
        End Get
    End Property

    ''' <summary>
    ''' This stub always writes SpreadsheetML, whatever the file name's extension, unlike Excel,
    ''' which chooses the format from its FileFormat argument or its default.
    ''' </summary>
    Public Sub SaveAs(ByVal Filename As Object)
        FullName = CStr(Filename)
        AutoSave()
    End Sub

    ''' <summary>Once the workbook has a file name, writes it again, as Excel's AutoSave does.
    ''' A formula cell holds its R1C1 formula and its computed value.</summary>
    Friend Sub AutoSave()
        If FullName Is Nothing Then Exit Sub
        Dim ns = SpreadsheetNs
        Dim doc As New XDocument(New XProcessingInstruction("mso-application", "progid=""Excel.Sheet"""),
            New XElement(ns + "Workbook", New XAttribute(XNamespace.Xmlns + "ss", ns.NamespaceName), New XAttribute("xmlns", ns.NamespaceName),
                From sheet In SheetList Select New XElement(ns + "Worksheet", New XAttribute(ns + "Name", sheet.Name),
                    New XElement(ns + "Table",
                        From key In sheet.CellData.Keys Group By r = CInt(key \ Worksheet.RowKey) Into Row = Group
                        Select New XElement(ns + "Row", New XAttribute(ns + "Index", r),
                            From k In Row Select sheet.CellXml(r, CInt(k Mod Worksheet.RowKey)))))))
        doc.Save(FullName)
    End Sub
End Class

Public Class Sheets
    Private ReadOnly Book As Workbook

    Friend Sub New(ByVal book As Workbook)
        Me.Book = book
    End Sub

    ''' <summary>A new sheet before the active one, made active.</summary>
    Public Function Add() As Worksheet
        Dim sheet As New Worksheet(Book, "Sheet" & (Book.SheetList.Count + 1))
        Book.SheetList.Insert(Math.Max(Book.SheetList.IndexOf(TryCast(Book.ActiveSheet, Worksheet)), 0), sheet)
        Book.ActiveSheet = sheet
        Return sheet
    End Function

    ''' <summary>A sheet by its name or its 1-based position.</summary>
    Default Public ReadOnly Property Item(ByVal Index As Object) As Worksheet
        Get
            ' A name that matches no sheet throws InvalidOperationException here, where Excel
            ' raises a COM error, and the match is case-sensitive, while Excel matches sheet names
            ' regardless of case.
            If TypeOf Index Is String Then Return Book.SheetList.First(Function(s) s.Name = CStr(Index))
            Return Book.SheetList(CInt(Index) - 1)
        End Get
    End Property
End Class

Public Class PageSetup
    Public Property TopMargin As Double
    Public Property BottomMargin As Double
    Public Property LeftMargin As Double
    Public Property RightMargin As Double
    Public Property PrintTitleRows As String
End Class
