' A stand-in for Microsoft Excel, which can't run here (no Office, no COM). It holds only what
' DBHandel.DGVToExcel calls and keeps what it is given. Setting Visible to True shows the workbook
' the way this machine can: it writes the sheet to standard output.
Namespace Global.Microsoft.Office.Interop.Excel
    Public Enum XlHAlign
        xlHAlignCenter = -4108
    End Enum
    Public Enum XlBorderWeight
        xlThin = 2
    End Enum
    Public Enum XlPaperSize
        xlPaperA4 = 9
    End Enum
    Public Enum XlPageOrientation
        xlPortrait = 1
        xlLandscape = 2
    End Enum

    Public Class ApplicationClass
        Public ReadOnly Workbooks As New Workbooks
        Public Selection As Range

        Public ReadOnly Property ActiveSheet As Worksheet
            Get
                Return Workbooks.Last.ActiveSheet
            End Get
        End Property
        ''' <summary>
        ''' Ranges are kept by their exact address text, so differing spellings or overlapping
        ''' addresses give separate objects here, whereas in Excel they refer to the same cells.
        ''' </summary>
        Public Function Range(ByVal Address As String) As Range
            If Not ActiveSheet.Ranges.ContainsKey(Address) Then ActiveSheet.Ranges(Address) = New Range(Me)
            Return ActiveSheet.Ranges(Address)
        End Function
        Public ReadOnly Property Cells(ByVal Row As Integer, ByVal Column As Integer) As Range
            Get
                Dim Key As New Tuple(Of Integer, Integer)(Row, Column)
                If Not ActiveSheet.Cells.ContainsKey(Key) Then ActiveSheet.Cells(Key) = New Range(Me)
                Return ActiveSheet.Cells(Key)
            End Get
        End Property
        Public Function InchesToPoints(ByVal Inches As Double) As Double
            Return Inches * 72
        End Function
        Public WriteOnly Property Visible As Boolean
            Set(ByVal value As Boolean)
                If value Then ActiveSheet.Show()
            End Set
        End Property
    End Class

    Public Class Workbooks
        Inherits List(Of Workbook)
        Public Overloads Function Add() As Workbook
            MyBase.Add(New Workbook)
            Return Last
        End Function
    End Class

    Public Class Workbook
        Public ReadOnly ActiveSheet As New Worksheet
    End Class

    Public Class Worksheet
        Public Name As String = "Sheet1"
        Public ReadOnly PageSetup As New PageSetup
        Friend ReadOnly Ranges As New Dictionary(Of String, Range)
        Friend ReadOnly Cells As New Dictionary(Of Tuple(Of Integer, Integer), Range)

        Friend Sub Show()
            Console.WriteLine("Sheet: " & Name)
            Dim Rows As Integer = Cells.Keys.Max(Function(k) k.Item1)
            Dim Cols As Integer = Cells.Keys.Max(Function(k) k.Item2)
            For r As Integer = 1 To Rows
                Dim Line(Cols - 1) As String
                For c As Integer = 1 To Cols
                    Dim Cell As Range = Nothing
                    If Cells.TryGetValue(New Tuple(Of Integer, Integer)(r, c), Cell) Then Line(c - 1) = Convert.ToString(Cell.Value)
                Next
                Console.WriteLine(String.Join(vbTab, Line))
            Next
            For Each Kv As KeyValuePair(Of String, Range) In Ranges
                If Kv.Value.MergeCells Then Console.WriteLine("Merged: " & Kv.Key)
            Next
            Console.WriteLine("Orientation: " & Convert.ToString(PageSetup.Orientation))
        End Sub
    End Class

    Public Class PageSetup
        Public PaperSize, LeftMargin, RightMargin, TopMargin, BottomMargin, Orientation As Object
        Public PrintTitleRows, Zoom, FitToPagesWide, FitToPagesTall, CenterHorizontally, RightFooter As Object
    End Class

    Public Class Range
        Private ReadOnly App As ApplicationClass
        Public Value As Object
        Public MergeCells As Boolean
        Public HorizontalAlignment As Object
        Public ReadOnly Font As New Font
        Public ReadOnly Interior As New Interior
        Public ReadOnly Borders As New Borders

        Friend Sub New(ByVal App As ApplicationClass)
            Me.App = App
        End Sub
        Public Sub [Select]()
            App.Selection = Me
        End Sub
        ''' <summary>
        ''' Excel returns the whole column of the range, but this stub returns the same object, so
        ''' settings made through it stay on that one range.
        ''' </summary>
        Public ReadOnly Property EntireColumn As Range
            Get
                Return Me
            End Get
        End Property
        Public Sub AutoFit()
            ' Column widths only matter on a screen, which this stand-in does not have.
        End Sub
    End Class

    Public Class Font
        Public Bold As Object
    End Class
    Public Class Interior
        Public ColorIndex As Object
    End Class
    Public Class Borders
        Public Weight As Object
    End Class
End Namespace
