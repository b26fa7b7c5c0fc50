' Shared helpers that run SQL through OLE DB on the shared connection string Cnstr, fill Windows
' Forms controls from query results, and write amounts out in words as rupees and paise. Each data
' method builds its own adapter or connection from Cnstr, so Cnstr must be set before any of them
' is called. SaveRecord fetches or creates a row and passes it back to a numbered SaveTableN
' method on the calling form, which fills it before the change is written. AmountInWords splits a
' number into Indian digit groups, GroupText words each group, and NumberToText supplies the
' single words. The grid helpers export a DataGridView to Excel or total its cells.
Imports System.Data.OleDb
Imports System.Windows.Forms

Public Class DBHandel

    ''' <summary>
    ''' Starts empty and is read by every data method, so it must be assigned before the first
    ''' query.
    ''' </summary>
    Public Shared Cnstr As String = ""
    ''' <summary>
    ''' AmountInWords takes this as CurrencyStyle but only passes it on in its own recursive call,
    ''' so the wording does not change with it.
    ''' </summary>
    Public Enum Country
        Indian = 0
        American = 1
        British = 2
    End Enum
    ''' <summary>
    ''' OB is late bound and must expose Controls; only its direct children are checked, so controls
    ''' inside a nested panel or group box are not visited.
    ''' </summary>
    Public Shared Function CheckError(ByVal ErrP As ErrorProvider, ByVal OB As Object) As Boolean
        ' This Function will return True if any Control marked with Tag Value is empty
        Dim cnt As Control
        Dim Er As Boolean
        Er = False
        ErrP.Clear()
        For Each cnt In OB.Controls
            ' A Tag of Nothing compares equal to "" here, so untagged controls are skipped.
            If cnt.Tag <> "" Then
                If cnt.Text = "" Then
                    ' The Tag doubles as the field name in the message, so Tag "Name" gives "Enter
                    ' Name"; the loop keeps going after a hit, so every empty tagged control gets
                    ' its own mark.
                    ErrP.SetError(cnt, "Enter " & cnt.Tag)
                    Er = True
                End If
            End If
        Next
        Return Er
    End Function
    ''' <summary>
    ''' With UPD False a new row is built; with UPD True the first row returned by SQL is edited, so
    ''' an update query must return at least one row.
    ''' </summary>
    Public Shared Sub SaveRecord(ByVal SQL As String, ByVal UPD As Boolean, ByVal ProcNo As Integer, ByVal ObjFrm As Object)
        Dim adp As New OleDb.OleDbDataAdapter(SQL, Cnstr)
        ' The builder generates from the select the insert and update commands that adp.Update
        ' uses, so it has to exist before Update runs.
        Dim Cmdbr As New OleDb.OleDbCommandBuilder(adp)
        Dim ds As New DataSet, rw As DataRow

        ' Fill creates the table's columns even when no rows come back, which lets NewRow work for
        ' an insert whose select finds nothing.
        adp.Fill(ds, "Tbl1")
        If UPD = False Then
            rw = ds.Tables("Tbl1").NewRow
        Else
            rw = ds.Tables("Tbl1").Rows(0)
        End If
        ' ObjFrm is late bound: ProcNo picks which SaveTableN fills the row, so the form must
        ' define the method with that number, and a ProcNo outside 1 to 10 leaves the row
        ' unchanged.
        If ProcNo = 1 Then ObjFrm.SaveTable1(rw)
        If ProcNo = 2 Then ObjFrm.SaveTable2(rw)
        If ProcNo = 3 Then ObjFrm.SaveTable3(rw)
        If ProcNo = 4 Then ObjFrm.SaveTable4(rw)
        If ProcNo = 5 Then ObjFrm.SaveTable5(rw)
        If ProcNo = 6 Then ObjFrm.SaveTable6(rw)
        If ProcNo = 7 Then ObjFrm.SaveTable7(rw)
        If ProcNo = 8 Then ObjFrm.SaveTable8(rw)
        If ProcNo = 9 Then ObjFrm.SaveTable9(rw)
        If ProcNo = 10 Then ObjFrm.SaveTable10(rw)
        ' A new row joins the table only after the form has filled it.
        If UPD = False Then ds.Tables("Tbl1").Rows.Add(rw)
        ' An added row is written as an insert and a modified row as an update.
        adp.Update(ds, "Tbl1")
        adp = Nothing
        ds = Nothing
        Cmdbr = Nothing
    End Sub
    ''' <summary>
    ''' Only direct children of ob are touched: text boxes are emptied, combo boxes lose their
    ''' selection, and other controls keep their values.
    ''' </summary>
    Public Shared Sub ClearForm(ByVal ob As Object)
        Dim cmp As Control
        For Each cmp In ob.Controls
            If TypeOf (cmp) Is TextBox Then
                cmp.Text = ""
            End If
            If TypeOf (cmp) Is ComboBox Then
                Dim cb As ComboBox = DirectCast(cmp, ComboBox)
                cb.SelectedIndex = -1
            End If
        Next
    End Sub
    ''' <summary>
    ''' Returns Nothing when the query finds no row, so callers have to test before reading columns.
    ''' </summary>
    Public Shared Function ViewRecord(ByVal Sql As String) As DataRow
        Dim r As DataRow
        Dim ds As DataSet = New DataSet
        Dim adp As OleDbDataAdapter = New OleDbDataAdapter(Sql, Cnstr)
        adp.Fill(ds, "Tbl1")
        If ds.Tables("Tbl1").Rows.Count > 0 Then
            r = ds.Tables("Tbl1").Rows(0)
        Else
            r = Nothing
        End If
        Return r
    End Function
    ''' <summary>
    ''' Returns the first column of the first row as text; "" comes back both when no row exists and
    ''' when that value is empty or null.
    ''' </summary>
    Public Shared Function ViewSingleRecord(ByVal Sql As String) As String
        Dim ds As DataSet = New DataSet
        Dim adp As OleDbDataAdapter = New OleDbDataAdapter(Sql, Cnstr)
        adp.Fill(ds, "Tbl1")
        If ds.Tables("Tbl1").Rows.Count > 0 Then
            Return ds.Tables("Tbl1").Rows(0).Item(0).ToString
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Str must return the current highest number in its first column, and the result is one more,
    ''' so 41 gives 42; no rows, or a null read by Val as 0, gives 1.
    ''' </summary>
    Public Shared Function NextNo(ByVal Str As String) As Integer
        Dim ds As DataSet = New DataSet
        Dim adp As OleDbDataAdapter = New OleDbDataAdapter(Str, Cnstr)
        adp.Fill(ds, "Tbl1")
        Dim No As Integer
        If ds.Tables("Tbl1").Rows.Count > 0 Then
            No = Val(ds.Tables("Tbl1").Rows(0).Item(0).ToString) + 1
        Else
            No = 1
        End If
        adp = Nothing
        ds = Nothing
        Return No
    End Function
    ''' <summary>
    ''' Does not change the stored number; UpdateSeries has to be called afterwards to record the
    ''' one that was used.
    ''' </summary>
    Public Shared Function SeriesNextNo(ByVal SeriesName As String) As Integer
        Dim Sql As String = "Select SeriesNo from SeriesMast where SeriesName=?"
        Dim ds As DataSet = New DataSet
        Dim adp As OleDbDataAdapter = New OleDbDataAdapter(Sql, Cnstr)
        ' OLE DB binds ? markers by position, and a SeriesName of Nothing is sent as "".
        adp.SelectCommand.Parameters.AddWithValue("?", If(SeriesName, ""))
        adp.Fill(ds, "Tbl1")
        Dim No As Integer
        If ds.Tables("Tbl1").Rows.Count > 0 Then
            No = Val(ds.Tables("Tbl1").Rows(0).Item(0).ToString) + 1
        Else
            No = 1
        End If
        adp = Nothing
        ds = Nothing
        Return No
    End Function
    ''' <summary>
    ''' Parameters are added in the order of the ? markers, number first and name second; if no
    ''' series has that name, no row is changed or created.
    ''' </summary>
    Public Shared Sub UpdateSeries(ByVal SeriesName As String, ByVal SeriesNo As Double)
        Dim Cnst As OleDbConnection = New OleDbConnection(Cnstr)
        Cnst.Open()
        Dim StrSql As String = "Update SeriesMast Set SeriesNo=? where SeriesName=?"
        Dim Cmd As OleDbCommand = New OleDbCommand(StrSql, Cnst)
        Cmd.Parameters.AddWithValue("?", SeriesNo)
        Cmd.Parameters.AddWithValue("?", If(SeriesName, ""))
        ' Open happens before the Try, so the Finally only closes a connection that did open, and
        ' it does so even when the command throws.
        Try
            Cmd.ExecuteNonQuery()
        Finally
            Cnst.Close()
        End Try
        Cmd = Nothing
        Cnst = Nothing
    End Sub
    ''' <summary>
    ''' Replaces all items; a non-empty DefaultItem goes first, followed by the first column of each
    ''' row as text.
    ''' </summary>
    Public Shared Sub AddCombo(ByVal Sql As String, ByVal Cmb As ComboBox, Optional ByVal DefaultItem As String = "")
        Cmb.Items.Clear()
        If DefaultItem <> "" Then
            Cmb.Items.Add(DefaultItem)
        End If
        Dim ds As DataSet = New DataSet
        Dim adp As OleDbDataAdapter = New OleDbDataAdapter(Sql, Cnstr)
        adp.Fill(ds, "Tbl1")
        Dim I As Integer
        For I = 0 To ds.Tables("Tbl1").Rows.Count - 1
            Cmb.Items.Add(ds.Tables("Tbl1").Rows(I)(0).ToString)
        Next
        adp = Nothing
        ds = Nothing
    End Sub
    Public Shared Function RowStatus(ByVal Sql As String) As Boolean
        Dim ds As DataSet = New DataSet
        Dim adp As OleDbDataAdapter = New OleDbDataAdapter(Sql, Cnstr)
        adp.Fill(ds, "Tbl1")
        If ds.Tables("Tbl1").Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' The table is filled as "TBl1" and read back as "Tbl1"; DataSet table names match without
    ''' regard to case when only one table fits, so both refer to the same table.
    ''' </summary>
    Public Shared Function GridSet(ByVal Sql As String) As DataTable
        Dim Ds As DataSet = New DataSet
        Dim ada As OleDbDataAdapter = New OleDbDataAdapter(Sql, Cnstr)
        ada.Fill(Ds, "TBl1")
        Return Ds.Tables("Tbl1")
    End Function
    ''' <summary>
    ''' Runs a statement that returns no rows, with the same open and close pattern as UpdateSeries.
    ''' </summary>
    Public Shared Sub ExecuteCmd(ByVal SQL As String)
        Dim Cnst As OleDbConnection = New OleDbConnection(Cnstr)
        Cnst.Open()
        Dim Cmdf As OleDbCommand = New OleDbCommand(SQL, Cnst)
        Try
            Cmdf.ExecuteNonQuery()
        Finally
            Cnst.Close()
        End Try
    End Sub
    '*** This function will return any amount into Words
    Public Shared Function AmountInWords(ByVal Amount As Object, ByVal CurrencyStyle As Country, ByVal ShowCurrencySign As Boolean, ByVal PrintOnly As Boolean) As String
        Dim strNumber As String
        Dim strGroup As String
        Dim decimalPosition As Byte
        Dim strDecimalValue As String

        ' Str puts a leading space before positive numbers, so the result is trimmed. The cases
        ' below cover integer parts of one to nine digits, grouped the Indian way: 2356789 gives
        ' Twenty Three Lakh Fifty Six Thousand Seven Hundred Eighty Nine. Digits ahead of the last
        ' seven in a longer part are read as a number of Crore.
        strNumber = Trim(Str(Fix(Amount)))
        ' Position of the decimal point in the printed amount, or 0 when there is no fraction.
        decimalPosition = InStr(1, Trim(Str(Amount)), ".", CompareMethod.Text)
        ' A zero or negative integer part adds no rupee words; Str gives a minus sign, which Val
        ' reads as below zero.
        If Val(strNumber) > 0 Then
            If ShowCurrencySign = True Then
                strGroup = " Rupees"
            End If
            While Val(strNumber) > 0
                ' Each case words the leading digits and keeps the rest; the loop stops once the
                ' rest is zero, so 5000 gives Five Thousand, and 105 gives One Hundred, then "05"
                ' gives Five.
                Select Case Len(strNumber)
                    Case 1, 2
                        strGroup = strGroup & GroupText(strNumber)
                        strNumber = ""
                    Case 3
                        strGroup = strGroup & GroupText(Left(strNumber, 1))
                        If Val(Left(strNumber, 1)) > 0 Then strGroup = strGroup & " Hundred"
                        strNumber = Right(strNumber, 2)
                    Case 4
                        strGroup = strGroup & GroupText(Left(strNumber, 1))
                        If Val(Left(strNumber, 1)) > 0 Then strGroup = strGroup & " Thousand"
                        strNumber = Right(strNumber, 3)
                    Case 5
                        strGroup = strGroup & GroupText(Left(strNumber, 2))
                        If Val(Left(strNumber, 2)) > 0 Then strGroup = strGroup & " Thousand"
                        strNumber = Right(strNumber, 3)
                    Case 6
                        strGroup = strGroup & GroupText(Left(strNumber, 1))
                        If Val(Left(strNumber, 1)) > 0 Then strGroup = strGroup & " Lakh"
                        strNumber = Right(strNumber, 5)
                    Case 7
                        strGroup = strGroup & GroupText(Left(strNumber, 2))
                        If Val(Left(strNumber, 2)) > 0 Then strGroup = strGroup & " Lakh"
                        strNumber = Right(strNumber, 5)
                    Case 8
                        strGroup = strGroup & GroupText(Left(strNumber, 1))
                        If Val(Left(strNumber, 1)) > 0 Then strGroup = strGroup & " Crore"
                        strNumber = Right(strNumber, 7)
                    Case 9
                        strGroup = strGroup & GroupText(Left(strNumber, 2))
                        If Val(Left(strNumber, 2)) > 0 Then strGroup = strGroup & " Crore"
                        strNumber = Right(strNumber, 7)
                    Case Else
                        ' Over nine digits, the digits ahead of the last seven are worded by a
                        ' recursive call without sign or Only: 1234567890 gives One Hundred Twenty
                        ' Three Crore, then "4567890" continues.
                        strGroup = strGroup & AmountInWords(Val(Left(strNumber, Len(strNumber) - 7)), CurrencyStyle, False, False) & " Crore"
                        strNumber = Right(strNumber, 7)
                End Select
            End While

        End If
        If decimalPosition > 0 Then
            ' Takes at most two digits after the point and pads a single digit with "0", so .5
            ' gives Fifty Paise and .05 gives Five; later digits are dropped, not rounded.
            strDecimalValue = Str(Left(Mid(Trim(Str(Amount)), decimalPosition + 1, 2) & "0", 2))
            If Val(strDecimalValue) > 0 Then
                strGroup = strGroup & " And" & GroupText(strDecimalValue) & " Paise"
            End If
        End If
        ' The recursive call passes False, so Only is added once, at the end.
        If PrintOnly = True Then
            strGroup = strGroup & " Only"
        End If
        ' Every word piece begins with a space, so the result does too; a zero amount with
        ' PrintOnly gives just " Only".
        Return strGroup
    End Function
    ''' <summary>
    ''' Words a one- or two-digit string: a value above 19 first adds its tens word, then its units,
    ''' so "47" gives Forty Seven, and "05" reads as Five.
    ''' </summary>
    Public Shared Function GroupText(ByVal strNumber As String) As String
        Dim strGroup As String
        strNumber = Trim(strNumber)
        While Val(strNumber) > 0
            Select Case Len(strNumber)
                Case 1
                    strGroup = strGroup & NumberToText(Val(strNumber))
                    strNumber = ""
                Case 2
                    If Val(strNumber) > 19 Then
                        strGroup = strGroup & NumberToText((Val(strNumber) \ 10) * 10)
                        ' Str adds a leading space, so the units left over are two characters long
                        ' and go through the branch for values up to 19; units of 0 end the loop,
                        ' so "40" gives only Forty.
                        strNumber = Str(Val(strNumber) Mod 10)
                    Else
                        strGroup = strGroup & NumberToText(Val(strNumber))
                        strNumber = ""
                    End If
            End Select
        End While
        Return strGroup
    End Function
    ''' <summary>
    ''' Covers 0 to 20 and the tens; each word carries a leading space so pieces join directly, and
    ''' 0 gives "".
    ''' </summary>
    Private Shared Function NumberToText(ByVal Num As Integer) As String
        Dim strGroup As String
        Select Case Num
            Case 0
                strGroup = ""
            Case 1
                strGroup = " One"
            Case 2
                strGroup = " Two"
            Case 3
                strGroup = " Three"
            Case 4
                strGroup = " Four"
            Case 5
                strGroup = " Five"
            Case 6
                strGroup = " Six"
            Case 7
                strGroup = " Seven"
            Case 8
                strGroup = " Eight"
            Case 9
                strGroup = " Nine"
            Case 10
                strGroup = " Ten"
            Case 11
                strGroup = " Eleven"
            Case 12
                strGroup = " Twelve"
            Case 13
                strGroup = " Thirteen"
            Case 14
                strGroup = " Fourteen"
            Case 15
                strGroup = " Fifteen"
            Case 16
                strGroup = " Sixteen"
            Case 17
                strGroup = " Seventeen"
            Case 18
                strGroup = " Eighteen"
            Case 19
                strGroup = " Nineteen"
            Case 20
                strGroup = " Twenty"
            Case 30
                strGroup = " Thirty"
            Case 40
                strGroup = " Forty"
            Case 50
                strGroup = " Fifty"
            Case 60
                strGroup = " Sixty"
            Case 70
                strGroup = " Seventy"
            Case 80
                strGroup = " Eighty"
            Case 90
                strGroup = " Ninety"
        End Select
        Return strGroup
    End Function
    Public Shared Sub DGVToExcel(ByVal DGV As DataGridView, ByVal RptName As String, Optional ByVal PortLand As Integer = 1)
        ' Any failing step below is skipped and the export goes on with the next one.
        On Error Resume Next
        Dim r As Integer
        With DGV
            ' GetChar picks the letter at the column count, so five columns give "E", the last
            ' column's letter for the ranges below.
            Dim ColCaption As String = GetChar("ABCDEFGHIJKLMNOPQRSTUVWXYZ", .Columns.Count)
            Dim oApp As Object = New Microsoft.Office.Interop.Excel.ApplicationClass
            Dim oWb As Object = oApp.Workbooks.Add()
            oWb.ActiveSheet.Name = "Report"

            oApp.Range("A1:" & ColCaption & 1).Select()
            oApp.Selection.Font.Bold = True
            oApp.Selection.Interior.ColorIndex = 40
            oApp.Range("A2:" & ColCaption & 2).Select()
            oApp.Selection.Font.Bold = True
            oApp.Selection.Interior.ColorIndex = 35
            Dim rg As Microsoft.Office.Interop.Excel.Range = oApp.Range("A1:" & ColCaption & 2)
            rg.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            oApp.Range("A1:" & ColCaption & 1).MergeCells = True
            oApp.Cells(1, 1).Value = RptName

            For c As Integer = 1 To .Columns.Count
                oApp.Cells(2, c).Value = DGV.Columns(c - 1).HeaderText
            Next
            ' Row 1 is the merged title and row 2 the headers, so data starts at row 3; rows 3, 5,
            ' 7 and so on are shaded.
            r = 3
            For i As Integer = 1 To .Rows.Count
                For j As Integer = 1 To .Columns.Count
                    oApp.Cells(r, j).Value = .Rows(i - 1).Cells(j - 1).Value
                    If r Mod 2 <> 0 Then
                        oApp.Range("A" & r & ":" & ColCaption & r).Select()
                        oApp.Selection.Interior.ColorIndex = 19
                    End If
                Next
                r = r + 1
            Next

            ' r has moved one past the last data row, so r - 1 closes the bordered range.
            Dim rg1 As Microsoft.Office.Interop.Excel.Range = oApp.Range("A1:" & ColCaption & r - 1)
            rg1.Borders.Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
            rg1.EntireColumn.AutoFit()

            With oApp.activesheet.PageSetup
                .PaperSize = Microsoft.Office.Interop.Excel.XlPaperSize.xlPaperA4
                .LeftMargin = oApp.InchesToPoints(1)
                .RightMargin = oApp.InchesToPoints(0.5)
                .TopMargin = oApp.InchesToPoints(0.5)
                .BottomMargin = oApp.InchesToPoints(0.5)
                ' PortLand 1 means portrait; any other value gives landscape.
                If PortLand = 1 Then .Orientation = Microsoft.Office.Interop.Excel.XlPageOrientation.xlPortrait Else .Orientation = Microsoft.Office.Interop.Excel.XlPageOrientation.xlLandscape
                ' Title and header rows repeat on each printed page; with Zoom off, one page wide
                ' and up to 1000 tall, the width fits one page while the rows run on.
                .PrintTitleRows = "$1:$2"
                .Zoom = False
                .FitToPagesWide = 1
                .HCenterOnPage = True
                .FitToPagesTall = 1000
                .CenterHorizontally = True
                .RightFooter = "Page &P Of &N"
            End With
            ' The workbook is only shown; saving is left to the user.
            oApp.Visible = True

        End With
    End Sub
    ''' <summary>
    ''' ColNo is zero-based; Val reads each value's leading number, so "12abc" adds 12 and an empty
    ''' cell adds 0.
    ''' </summary>
    Public Shared Function GetColumnTotal(ByVal DG As DataGridView, ByVal ColNo As Integer) As Double
        With DG
            Dim T As Integer, Tot As Double
            Tot = 0
            For T = 0 To .Rows.Count - 1
                Tot = Tot + Val(Convert.ToString(.Rows(T).Cells(ColNo).Value))
            Next
            Return Tot
        End With
    End Function
    ''' <summary>
    ''' Sums the selected cells from any columns with the same Val rule and shows the total in a
    ''' message box instead of returning it.
    ''' </summary>
    Public Shared Sub GetSelectedTotal(ByVal DG As DataGridView)
        Dim J As Integer
        Dim Tot As Double = 0
        With DG
            For J = 0 To .SelectedCells.Count - 1
                Tot = Tot + Val(Convert.ToString(.SelectedCells(J).Value))
            Next
        End With
        MsgBox("Total is:" & Tot)
    End Sub
End Class
