' Stand-in for Excel's COM API (Microsoft.Office.Interop.Excel), which can't be had here.
' It keeps the values written and prints each with its cell address, one line each ("A1: text").
' Formatting properties are only kept. Only the members the program calls exist.
Imports System.Collections.Generic

Public Class ApplicationClass
    Public ReadOnly Property Workbooks As New Workbooks
    Public Property Visible As Boolean
End Class

Public Class Workbooks
    Private ReadOnly books As New List(Of Workbook)
    Public Function Add() As Workbook
        Dim wb As New Workbook
        books.Add(wb)
        Return wb
    End Function
End Class

Public Class Workbook
    Private ReadOnly sheets As New List(Of Worksheet) From {New Worksheet}
    ' Excel counts sheets from 1.
    Public ReadOnly Property Worksheets(index As Integer) As Worksheet
        Get
            Return sheets(index - 1)
        End Get
    End Property
End Class

Public Class Worksheet
    Friend ReadOnly Cells As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
    Public ReadOnly Property PageSetup As New PageSetup
    Public ReadOnly Property Range(address As String) As Range
        Get
            Return New Range(Me, address)
        End Get
    End Property
End Class

Public Class PageSetup
    Public Property FitToPagesWide As Object
    Public Property FitToPagesTall As Object
    Public Property Zoom As Object
    Public Property LeftMargin As Double
    Public Property RightMargin As Double
    Public Property TopMargin As Double
    Public Property BottomMargin As Double
End Class

Public Class Range
    Private ReadOnly sheet As Worksheet
    Private ReadOnly first As String   ' address of the range's first cell, e.g. "B9" for "B9:J9"
    Private ReadOnly borderList As New Dictionary(Of Integer, Border)

    Friend Sub New(ws As Worksheet, address As String)
        sheet = ws
        first = address.Split(":"c)(0).Trim().ToUpperInvariant()
    End Sub

    Public ReadOnly Property EntireColumn As Range
        Get
            Return Me
        End Get
    End Property
    Public Property ColumnWidth As Object
    Public ReadOnly Property Interior As New Interior
    Public ReadOnly Property Font As New Font
    Public Property HorizontalAlignment As Object
    Public Property WrapText As Object
    Public Property NumberFormat As Object

    Public Sub Merge()
    End Sub

    Public Property Value As Object
        Get
            Dim v As Object = Nothing
            sheet.Cells.TryGetValue(first, v)
            Return v
        End Get
        Set(v As Object)
            sheet.Cells(first) = v
            Console.WriteLine(first & ": " & Convert.ToString(v))
        End Set
    End Property

    Public ReadOnly Property Borders(index As Integer) As Border
        Get
            If Not borderList.ContainsKey(index) Then borderList(index) = New Border
            Return borderList(index)
        End Get
    End Property
End Class

Public Class Interior
    Public Property ColorIndex As Object
End Class

Public Class Font
    Public Property Bold As Object
    Public Property Size As Object
    Public Property ColorIndex As Object
End Class

Public Class Border
    Public Property Weight As Object
    Public Property LineStyle As Object
End Class
