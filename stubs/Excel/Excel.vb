' Stand-in for the Excel host program, which can't be had here. It holds only the members that
' FrmSaveData calls: a workbook keeps the cells it is given and Save writes them to its file, one
' row a line, a tab between cells.
Imports System.IO
Imports System.Runtime.InteropServices

Namespace Global.Excel

    <ProgId("Excel.Application")>
    Public Class Application
        Public Visible As Boolean
        Public ReadOnly Workbooks As New Workbooks
    End Class

    Public Class ApplicationClass
        Inherits Application
    End Class

    Public Class Workbooks
        Private ReadOnly Books As New List(Of Workbook)

        Public Function Open(ByVal Filename As String) As Workbook
            Dim Book As Workbook = Add()
            Book.FullName = Filename
            Return Book
        End Function

        Public Function Add() As Workbook
            Dim Book As New Workbook
            Books.Add(Book)
            Return Book
        End Function

        Public Sub Close()
            Books.Clear()
        End Sub
    End Class

    Public Class Workbook
        Public FullName As String
        Public ReadOnly Worksheets As New Sheets

        Public Sub Save()
            Dim Lines As New List(Of String)
            For Each Sheet As Worksheet In Worksheets.List
                Lines.AddRange(Sheet.Cells.Rows())
            Next
            File.WriteAllLines(FullName, Lines)
        End Sub

        Public Sub SaveAs(ByVal Filename As String)
            FullName = Filename
            Save()
        End Sub
    End Class

    Public Class Sheets
        Friend ReadOnly List As New List(Of Worksheet)

        Public Function Add() As Worksheet
            Dim Sheet As New Worksheet
            List.Add(Sheet)
            Return Sheet
        End Function

        ''' <summary>
        ''' Sheets count from 1; a workbook that has none gets one when the first is asked for.
        ''' </summary>
        Public ReadOnly Property Item(ByVal Index As Integer) As Worksheet
            Get
                While List.Count < Index
                    Add()
                End While
                Return List(Index - 1)
            End Get
        End Property
    End Class

    Public Class Worksheet
        Public ReadOnly Cells As New Range

        Public Sub Activate()
        End Sub
    End Class

    Public Class Range
        Private ReadOnly Values As New SortedDictionary(Of Integer, SortedDictionary(Of Integer, Object))

        ''' <summary>
        ''' Rows and columns count from 1, as in Excel.
        ''' </summary>
        Default Public Property Item(ByVal Row As Integer, ByVal Column As Integer) As Object
            Get
                If Values.ContainsKey(Row) AndAlso Values(Row).ContainsKey(Column) Then Return Values(Row)(Column)
                Return Nothing
            End Get
            Set(ByVal value As Object)
                If Not Values.ContainsKey(Row) Then Values(Row) = New SortedDictionary(Of Integer, Object)
                Values(Row)(Column) = value
            End Set
        End Property

        ''' <summary>
        ''' Copies the rows of a grid, from the first cell on.
        ''' </summary>
        Public Sub CopyFromRecordset(ByVal Data As Object)
            Dim Grid As Windows.Forms.DataGridView = CType(Data, Windows.Forms.DataGridView)
            For Each Row As Windows.Forms.DataGridViewRow In Grid.Rows
                For Each Cell As Windows.Forms.DataGridViewCell In Row.Cells
                    Item(Row.Index + 1, Cell.ColumnIndex + 1) = Cell.Value
                Next
            Next
        End Sub

        Friend Function Rows() As List(Of String)
            Dim Lines As New List(Of String)
            For Each Row As KeyValuePair(Of Integer, SortedDictionary(Of Integer, Object)) In Values
                Dim Line As New List(Of String)
                For Each Cell As KeyValuePair(Of Integer, Object) In Row.Value
                    While Line.Count < Cell.Key - 1
                        Line.Add("")
                    End While
                    Line.Add(CStr(Cell.Value))
                Next
                Lines.Add(String.Join(vbTab, Line))
            Next
            Return Lines
        End Function
    End Class

End Namespace
